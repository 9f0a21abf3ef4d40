' STAND-IN: not user32. A managed window table with the host's main window and its MDIClient
' child, and the user32 functions that the parts call, working on that table. Install redirects
' the parts' calls to user32 here (there is no user32.dll under Mono, see shared/notes.md), lets
' Marshal.ReleaseComObject accept the stand-in's objects, and GetObject find the running host.
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Runtime.InteropServices
Imports System.Text
Imports HarmonyLib

Public Class Wnd
    Public Handle As Integer
    Public ClassName As String
    Public Caption As String
    Public Parent As Integer
    Public Rect() As Integer
End Class

Public Class User32
    Public Const HOST As Integer = &H10010
    Public Const MDICLIENT As Integer = &H10020

    ''' <summary>
    ''' The windows, top-level ones in z-order, topmost first.
    ''' </summary>
    Public Shared Windows As New List(Of Wnd)
    Public Shared Foreground As Integer = 0
    Public Shared WindowLongs As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' The host's main window with the given caption, and its MDIClient; Nothing leaves no window.
    ''' </summary>
    Public Shared Sub Reset(ByVal caption As String)
        Windows.Clear()
        WindowLongs.Clear()
        Foreground = 0
        If caption Is Nothing Then Return
        Windows.Add(New Wnd With {.Handle = HOST, .ClassName = "MDSpt04MainClass", .Caption = caption, .Rect = {0, 0, 1280, 960}})
        Windows.Add(New Wnd With {.Handle = MDICLIENT, .ClassName = "MDIClient", .Caption = "", .Parent = HOST, .Rect = {0, 80, 1280, 940}})
        Foreground = HOST
    End Sub

    Private Shared Function Find(ByVal hwnd As Integer) As Wnd
        Return Windows.Find(Function(w) w.Handle = hwnd)
    End Function

    Private Shared Function FindIn(ByVal parent As Integer, ByVal after As Integer, ByVal cls As String, ByVal caption As String) As Integer
        Dim passed As Boolean = (after = 0)
        For Each w As Wnd In Windows
            If w.Parent <> parent Then Continue For
            If Not passed Then
                passed = (w.Handle = after)
                Continue For
            End If
            If (String.IsNullOrEmpty(cls) OrElse w.ClassName = cls) AndAlso (String.IsNullOrEmpty(caption) OrElse w.Caption = caption) Then Return w.Handle
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The forms of a VB Declare, whose ByVal String parameters are by reference in IL.
    ''' </summary>
    Public Class DeclareForm
        Public Shared Function FindWindow(ByRef lpClassName As String, ByRef lpWindowName As String) As Integer
            Return FindIn(0, 0, lpClassName, lpWindowName)
        End Function
    End Class

    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
        Return FindIn(0, 0, lpClassName, lpWindowName)
    End Function

    Public Shared Function FindWindowEx(ByVal hwndParent As Integer, ByVal hwndChildAfter As Integer, ByVal lpszClass As String, ByVal lpszWindow As String) As Integer
        Return FindIn(hwndParent, hwndChildAfter, lpszClass, lpszWindow)
    End Function

    ''' <summary>
    ''' Writes the caption and a terminating null into the caller's buffer, as the ANSI call does.
    ''' </summary>
    Public Shared Function GetWindowText(ByVal hwnd As Integer, ByRef lpString As String, ByVal cch As Integer) As Integer
        Dim w As Wnd = Find(hwnd)
        If w Is Nothing OrElse cch <= 0 Then Return 0
        Dim text As String = Left(w.Caption, Math.Min(cch - 1, lpString.Length - 1))
        lpString = text & Chr(0) & Mid(lpString, text.Length + 2)
        Return text.Length
    End Function

    Public Shared Function GetWindowText(ByVal hwnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
        Dim w As Wnd = Find(hwnd.ToInt32())
        lpString.Length = 0
        If w Is Nothing OrElse nMaxCount <= 0 Then Return 0
        lpString.Append(Left(w.Caption, nMaxCount - 1))
        Return lpString.Length
    End Function

    Public Shared Function GetWindowTextLength(ByVal hwnd As IntPtr) As Integer
        Dim w As Wnd = Find(hwnd.ToInt32())
        If w Is Nothing Then Return 0
        Return w.Caption.Length
    End Function

    Public Shared Function GetForegroundWindow() As Integer
        Return Foreground
    End Function

    ''' <summary>
    ''' Brings a top-level window of the table to the front; 0 for any other handle.
    ''' </summary>
    Public Shared Function SetForegroundWindow(ByVal hwnd As Integer) As Integer
        Dim w As Wnd = Find(hwnd)
        If w Is Nothing OrElse w.Parent <> 0 Then Return 0
        Windows.Remove(w)
        Windows.Insert(0, w)
        Foreground = hwnd
        Return 1
    End Function

    ''' <summary>
    ''' wCmd 2 (GW_HWNDNEXT): the next top-level window below hwnd, or 0.
    ''' </summary>
    Public Shared Function GetWindow(ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
        If wCmd <> 2 Then Return 0
        Dim tops As List(Of Wnd) = Windows.FindAll(Function(w) w.Parent = 0)
        Dim i As Integer = tops.FindIndex(Function(w) w.Handle = hwnd)
        If i < 0 OrElse i + 1 >= tops.Count Then Return 0
        Return tops(i + 1).Handle
    End Function

    ''' <summary>
    ''' Fills the caller's own RECT structure, field by field in declaration order.
    ''' </summary>
    Public Shared Function GetWindowRect(Of T As Structure)(ByVal hwnd As Integer, ByRef lpRect As T) As Integer
        Dim w As Wnd = Find(hwnd)
        If w Is Nothing Then Return 0
        Dim boxed As Object = lpRect
        Dim fields() As FieldInfo = GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Array.Sort(fields, Function(a, b) a.MetadataToken.CompareTo(b.MetadataToken))
        For i As Integer = 0 To 3
            fields(i).SetValue(boxed, w.Rect(i))
        Next
        lpRect = DirectCast(boxed, T)
        Return 1
    End Function

    ''' <summary>
    ''' Keeps the value for (hwnd, nIndex) and returns the one it replaces.
    ''' </summary>
    Public Shared Function SetWindowLong(ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
        Dim key As String = hwnd & ":" & nIndex
        Dim old As Integer = 0
        WindowLongs.TryGetValue(key, old)
        WindowLongs(key) = dwNewLong
        Return old
    End Function

    Public Shared Function SetWindowPos(ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
        Return 1
    End Function

    '------------------------------------------------------------------------------------------
    ' Install: a Harmony transpiler on every method of the given assemblies that calls user32
    ' swaps each such call for the function above with the same IL signature.
    '------------------------------------------------------------------------------------------
    Private Shared ReadOnly Harmony As New Harmony("MDrafWin.User32")
    Private Shared ReadOnly Patched As New HashSet(Of Assembly)

    Public Shared Sub Install(ByVal ParamArray assemblies() As Assembly)
        If Patched.Count = 0 Then
            Harmony.Patch(GetType(Marshal).GetMethod("ReleaseComObject"), prefix:=New HarmonyMethod(GetType(User32).GetMethod("ReleasePrefix", BindingFlags.Static Or BindingFlags.NonPublic)))
            Harmony.Patch(GetType(Interaction).GetMethod("GetObject"), prefix:=New HarmonyMethod(GetType(MDrafApplication).GetMethod("GetObjectPrefix", BindingFlags.Static Or BindingFlags.NonPublic)))
        End If
        Dim transpiler As New HarmonyMethod(GetType(User32).GetMethod("Transpiler", BindingFlags.Static Or BindingFlags.NonPublic))
        For Each asm As Assembly In assemblies
            If Not Patched.Add(asm) Then Continue For
            For Each t As Type In asm.GetTypes().Where(Function(x) Not x.ContainsGenericParameters)
                Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly
                Dim methods As New List(Of MethodBase)(t.GetMethods(flags))
                methods.AddRange(t.GetConstructors(flags))
                For Each m As MethodBase In methods
                    If m.GetMethodBody() Is Nothing OrElse m.IsGenericMethodDefinition Then Continue For
                    If PatchProcessor.ReadMethodBody(m).Any(Function(op) Replacement(TryCast(op.Value, MethodInfo)) IsNot Nothing) Then
                        Harmony.Patch(m, transpiler:=transpiler)
                    End If
                Next
            Next
        Next
    End Sub

    Private Shared Function Transpiler(ByVal instructions As IEnumerable(Of CodeInstruction)) As IEnumerable(Of CodeInstruction)
        Dim list As New List(Of CodeInstruction)(instructions)
        For Each ci As CodeInstruction In list
            Dim target As MethodInfo = Replacement(TryCast(ci.operand, MethodInfo))
            If target IsNot Nothing Then
                ci.opcode = OpCodes.Call
                ci.operand = target
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' For a call to a user32 function, the function of this class with its name (without the A
    ''' or W suffix) and the same parameter types; else Nothing.
    ''' </summary>
    Private Shared Function Replacement(ByVal m As MethodInfo) As MethodInfo
        If m Is Nothing OrElse (m.Attributes And MethodAttributes.PinvokeImpl) = 0 Then Return Nothing
        Dim dll As DllImportAttribute = m.GetCustomAttributes(GetType(DllImportAttribute), False).OfType(Of DllImportAttribute)().FirstOrDefault()
        If dll Is Nothing OrElse Not dll.Value.ToLowerInvariant().StartsWith("user32") Then Return Nothing
        Dim name As String = If(String.IsNullOrEmpty(dll.EntryPoint), m.Name, dll.EntryPoint)
        Dim wanted() As Type = m.GetParameters().Select(Function(p) p.ParameterType).ToArray()
        For Each n As String In {name, name.TrimEnd("A"c, "W"c)}
            For Each c As MethodInfo In GetType(User32).GetMethods(BindingFlags.Public Or BindingFlags.Static).Concat(GetType(DeclareForm).GetMethods())
                If c.Name <> n Then Continue For
                Dim r As MethodInfo = c
                If c.IsGenericMethodDefinition Then r = c.MakeGenericMethod(wanted(wanted.Length - 1).GetElementType())
                If r.GetParameters().Select(Function(p) p.ParameterType).SequenceEqual(wanted) Then Return r
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function ReleasePrefix(ByVal o As Object, ByRef __result As Integer) As Boolean
        If o IsNot Nothing AndAlso o.GetType().Assembly Is GetType(User32).Assembly Then
            __result = 0
            Return False
        End If
        Return True
    End Function
End Class
