Imports System.Reflection
Imports HarmonyLib
Imports MDrafWin
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the parts unattended under the stand-in: resets it with a drawing and picks, answers
''' message boxes and the save dialog, and acts on a form once it is shown.
''' </summary>
Public Class Host
    Public Shared Messages As New List(Of String)
    Public Shared Answers As New Queue(Of MsgBoxResult)
    ''' <summary>
    ''' The file name that a save dialog answers with; Nothing cancels it.
    ''' </summary>
    Public Shared SaveAs As String
    Private Shared ReadOnly OnShown As New List(Of KeyValuePair(Of Type, Action(Of Form)))

    Shared Sub New()
        User32.Install(GetType(SlopeTaper.CsMdraf).Assembly, GetType(CenterLine.frmCenterLine).Assembly,
                       GetType(mdbom.CsMdraf).Assembly, GetType(NejiAnaPG.CsMdraf).Assembly, GetType(TextReplace.CsMdraf).Assembly)
        Dim h As New Harmony("MDraf.Tests")
        Dim flags As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic
        h.Patch(GetType(Interaction).GetMethod("MsgBox"), prefix:=New HarmonyMethod(GetType(Host).GetMethod("MsgBoxPrefix", flags)))
        For Each m As MethodInfo In GetType(CommonDialog).GetMethods().Where(Function(x) x.Name = "ShowDialog")
            h.Patch(m, prefix:=New HarmonyMethod(GetType(Host).GetMethod("DialogPrefix", flags)))
        Next
        h.Patch(GetType(Form).GetMethod("OnLoad", BindingFlags.Instance Or BindingFlags.NonPublic), postfix:=New HarmonyMethod(GetType(Host).GetMethod("LoadPostfix", flags)))
    End Sub

    ''' <summary>
    ''' A new session: the drawing and the picks (one "x y" or "R" a line, "|" between lines), with
    ''' the host's window open unless hostRunning is False.
    ''' </summary>
    Public Shared Sub Start(ByVal drawing As String, ByVal picks As String, Optional ByVal hostRunning As Boolean = True)
        Session.Reset()
        Session.LoadDrawing(drawing.Replace("|", vbLf))
        Session.LoadPicks(picks.Replace("|", vbLf))
        User32.Reset(If(hostRunning, "M-Draf Spirit 2024 - test.drw", Nothing))
        Messages.Clear()
        Answers.Clear()
        OnShown.Clear()
        SaveAs = Nothing
    End Sub

    ''' <summary>
    ''' Runs act on the next form of type T once it is shown.
    ''' </summary>
    Public Shared Sub WhenShown(Of T As Form)(ByVal act As Action(Of T))
        OnShown.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T))))
    End Sub

    ''' <summary>
    ''' The drawing in the file's form, "|" between lines.
    ''' </summary>
    Public Shared Function Drawing() As String
        Return Session.Format(Session.Ents).TrimEnd(CChar(vbLf)).Replace(vbLf, "|")
    End Function

    Private Shared Function MsgBoxPrefix(ByVal Prompt As Object, ByVal Buttons As MsgBoxStyle, ByRef __result As MsgBoxResult) As Boolean
        Messages.Add(CStr(Prompt))
        If Answers.Count > 0 Then
            __result = Answers.Dequeue()
        ElseIf (Buttons And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
            __result = MsgBoxResult.Yes
        Else
            __result = MsgBoxResult.Ok
        End If
        Return False
    End Function

    Private Shared Function DialogPrefix(ByVal __instance As CommonDialog, ByRef __result As DialogResult) As Boolean
        If SaveAs Is Nothing Then
            __result = DialogResult.Cancel
        Else
            DirectCast(__instance, FileDialog).FileName = SaveAs
            __result = DialogResult.OK
        End If
        Return False
    End Function

    Private Shared Sub LoadPostfix(ByVal __instance As Form)
        Dim i As Integer = OnShown.FindIndex(Function(p) p.Key Is __instance.GetType())
        If i < 0 Then Return
        Dim act As Action(Of Form) = OnShown(i).Value
        OnShown.RemoveAt(i)
        __instance.BeginInvoke(Sub() act(__instance))
    End Sub
End Class
