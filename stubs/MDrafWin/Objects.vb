' STAND-IN: not the M-Draf CAD. The objects that the host hands out through its COM object
' MDrafWin.Application, with only the members that the parts call. Every instance works on the
' one Session.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("MDrafWin.Application")>
Public Class MDrafApplication
    Public ReadOnly Property ActiveDocument As Object
        Get
            Return New Document
        End Get
    End Property

    ''' <summary>
    ''' Harmony prefix on Interaction.GetObject, whose Mono form finds no running object: with no
    ''' path and this ProgId, the running host while its window is open; else GetObject goes on.
    ''' </summary>
    Friend Shared Function GetObjectPrefix(ByVal PathName As String, ByVal [Class] As String, ByRef __result As Object) As Boolean
        If PathName IsNot Nothing OrElse [Class] <> "MDrafWin.Application" OrElse User32.FindWindow("MDSpt04MainClass", Nothing) = 0 Then Return True
        __result = New MDrafApplication
        Return False
    End Function

    Public Property Enable As Boolean
        Get
            Return Session.Enable
        End Get
        Set(ByVal value As Boolean)
            Session.Enable = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return Session.Visible
        End Get
        Set(ByVal value As Boolean)
            Session.Visible = value
        End Set
    End Property

    Public ReadOnly Property cmdEnable As Boolean
        Get
            Return Session.CmdEnable
        End Get
    End Property

    Public Sub SetPrompt(ByVal msg As String)
        Session.Prompts.Add(msg)
        If Session.Echo Then Console.Error.WriteLine("prompt: " & msg)
    End Sub

    Public Sub SetStatLine(ByVal msg As String)
    End Sub

    Public Sub SetCmdName(ByVal name As String, ByVal name2 As String)
    End Sub

    Public Sub SetWndForeground()
        User32.SetForegroundWindow(User32.HOST)
    End Sub
End Class

Public Class Document
    Public ReadOnly Property DB As Object
        Get
            Return New Database
        End Get
    End Property

    ''' <summary>
    ''' The next pick: 1 with its point, or 2 (right button) for "R" or when no pick is left.
    ''' </summary>
    Public Function OpGetPoint(ByRef x As Double, ByRef y As Double) As Integer
        If Session.Picks.Count = 0 Then Return 2
        Dim pick As String = Session.Picks.Dequeue()
        If pick.ToUpperInvariant() = "R" Then Return 2
        Dim tok() As String = pick.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        x = Double.Parse(tok(0), Globalization.CultureInfo.InvariantCulture)
        y = Double.Parse(tok(1), Globalization.CultureInfo.InvariantCulture)
        Return 1
    End Function

    Public Sub OpToDefault()
    End Sub

    Public Sub ReDrawAll()
    End Sub

    ''' <summary>
    ''' Writes the selected entities, relative to org, to a symbol file in the drawing file's form.
    ''' </summary>
    Public Function SaveSymb(ByVal name As String, ByVal org() As Double, ByVal flag As Boolean) As Integer
        Dim list As New List(Of Ent)
        For Each i As Integer In Session.Selected
            list.Add(Session.Ents(i))
        Next
        File.WriteAllText(name, Session.Format(list, org(0), org(1)))
        Return 1
    End Function
End Class

Public Class EntAttr
    Public Property [Const] As Integer
End Class

Public Class IndexArray
    Public Items As New List(Of Integer)

    Public Function GetAt(ByVal n As Integer) As Integer
        Return Items(n)
    End Function
End Class

Public Class Database
    Public Function NewEntAttr() As Object
        Return New EntAttr
    End Function

    Public Function NewIndexArray() As Object
        Return New IndexArray
    End Function

    Public Function FindEntAll(ByVal idx As IndexArray, ByVal attr As EntAttr, ByVal filter As Integer) As Integer
        idx.Items.Clear()
        For i As Integer = 0 To Session.Ents.Count - 1
            If Session.Live(i) AndAlso Session.Ents(i).Matches(filter) Then idx.Items.Add(i)
        Next
        Return idx.Items.Count
    End Function

    ''' <summary>
    ''' The matching entities that lie wholly inside the area p1-p2.
    ''' </summary>
    Public Function FindEntArea(ByVal idx As IndexArray, ByVal attr As EntAttr, ByVal filter As Integer, ByVal p1() As Double, ByVal p2() As Double) As Integer
        FindEntAll(idx, attr, filter)
        idx.Items.RemoveAll(Function(i)
                                Dim b() As Double = Session.Ents(i).Box()
                                Return b(0) < Math.Min(p1(0), p2(0)) OrElse b(2) > Math.Max(p1(0), p2(0)) OrElse
                                       b(1) < Math.Min(p1(1), p2(1)) OrElse b(3) > Math.Max(p1(1), p2(1))
                            End Function)
        Return idx.Items.Count
    End Function

    ''' <summary>
    ''' The nearest matching entity within the pick distance (2 x scale) of the point, or -1.
    ''' </summary>
    Public Function FindEntPoint(ByVal attr As EntAttr, ByVal filter As Integer, ByVal pts() As Double) As Integer
        Dim best As Integer = -1
        Dim bestD As Double = 2 * Session.Scale
        For i As Integer = 0 To Session.Ents.Count - 1
            If Session.Live(i) AndAlso Session.Ents(i).Matches(filter) Then
                Dim d As Double = Session.Ents(i).Dist(pts(0), pts(1))
                If d <= bestD Then
                    best = i
                    bestD = d
                End If
            End If
        Next
        Return best
    End Function

    Public Function GetEntObjAt(ByVal i As Integer) As Object
        Return New Entity(i)
    End Function

    Public Function SelOnEnt(ByVal i As Integer) As Boolean
        If Not Session.Live(i) Then Return False
        If Not Session.Selected.Contains(i) Then Session.Selected.Add(i)
        Return True
    End Function

    Public Function SelOffEnt(ByVal i As Integer) As Boolean
        Return Session.Selected.Remove(i)
    End Function

    Public Sub SelOffAll()
        Session.Selected.Clear()
    End Sub

    ''' <summary>
    ''' The bounding box of the selection; False when nothing is selected.
    ''' </summary>
    Public Function GetSelRect(ByVal p1() As Double, ByVal p2() As Double) As Boolean
        Dim r() As Double = Nothing
        For Each i As Integer In Session.Selected
            r = Ent.Union(r, Session.Ents(i).Box())
        Next
        If r Is Nothing Then Return False
        p1(0) = r(0) : p1(1) = r(1) : p2(0) = r(2) : p2(1) = r(3)
        Return True
    End Function

    Public Function GetEnvPscale() As Double
        Return Session.Scale
    End Function

    Public Sub ClearSFilter()
    End Sub

    Public Sub setUndoMode(ByVal mode As Integer)
    End Sub

    Public Property DefLayer As Integer
        Get
            Return Session.DefLayer
        End Get
        Set(ByVal value As Integer)
            Session.DefLayer = value
        End Set
    End Property

    Public Function putLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Integer
        Return Session.Add(New Ent With {.Kind = "LINE", .P = {x1, y1, x2, y2}, .Layer = Session.DefLayer})
    End Function

    Public Function putCircle(ByVal x As Double, ByVal y As Double, ByVal r As Double) As Integer
        Return Session.Add(New Ent With {.Kind = "CIRCLE", .P = {x, y, r}, .Layer = Session.DefLayer})
    End Function

    ''' <summary>
    ''' A text with the lower left corner at (x, y), 3.5 high and 3.5 wide a character.
    ''' </summary>
    Public Function putString(ByVal x As Double, ByVal y As Double, ByVal text As String) As Integer
        Return Session.Add(New Ent With {.Kind = "TEXT", .P = {x, y}, .H = 3.5, .W = 3.5, .Str = text, .Layer = Session.DefLayer})
    End Function

    ''' <summary>
    ''' Adds the symbol file's entities as one symbol at org. Scale and angle are not applied.
    ''' </summary>
    Public Function putSymb(ByVal name As String, ByVal org() As Double, ByVal scale As Double, ByVal angle As Double, ByVal mode As Integer, ByVal flag As Boolean) As Integer
        Dim sym As New Ent With {.Kind = "SYMBOL", .P = {org(0), org(1)}, .Layer = Session.DefLayer}
        sym.Members = Session.Parse(File.ReadAllText(name), org(0), org(1))
        Return Session.Add(sym)
    End Function

    Public Function putSymbEx(ByVal name As String, ByVal org() As Double, ByVal scale As Double, ByVal angle As Double, ByVal mode As Integer, ByVal flag As Boolean, ByVal flag2 As Boolean) As Integer
        Return putSymb(name, org, scale, angle, mode, flag)
    End Function

    Public Function CmdSDel() As Boolean
        For Each i As Integer In Session.Selected
            Session.Ents(i) = Nothing
        Next
        Session.Selected.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Replaces the string of each selected text, leader or balloon.
    ''' </summary>
    Public Function CmdSChxStr(ByVal str As String) As Boolean
        For Each i As Integer In Session.Selected
            If Session.Ents(i).TextBox() IsNot Nothing Then Session.Ents(i).Str = str
        Next
        Return Session.Selected.Count > 0
    End Function

    ''' <summary>
    ''' Replaces each selected symbol with its members, which go to the end of the drawing.
    ''' </summary>
    Public Function CmdSseprSymb() As Boolean
        Dim done As Boolean = False
        For Each i As Integer In Session.Selected
            Dim e As Ent = Session.Ents(i)
            If e.Kind = "SYMBOL" Then
                Session.Ents(i) = Nothing
                Session.Ents.AddRange(e.Members)
                done = True
            End If
        Next
        Session.Selected.Clear()
        Return done
    End Function
End Class

''' <summary>
''' The entity at one index of the drawing.
''' </summary>
Public Class Entity
    Private ReadOnly E As Ent

    Public Sub New(ByVal i As Integer)
        E = Session.Ents(i)
    End Sub

    Public ReadOnly Property EntType As Integer
        Get
            Return E.EntType
        End Get
    End Property

    Public Property Color As Integer
        Get
            Return E.Color
        End Get
        Set(ByVal value As Integer)
            E.Color = value
        End Set
    End Property

    Public Property Pen As Integer
        Get
            Return E.Pen
        End Get
        Set(ByVal value As Integer)
            E.Pen = value
        End Set
    End Property

    Public Property LType As Integer
        Get
            Return E.LType
        End Get
        Set(ByVal value As Integer)
            E.LType = value
        End Set
    End Property

    Public Property Layer As Integer
        Get
            Return E.Layer
        End Get
        Set(ByVal value As Integer)
            E.Layer = value
        End Set
    End Property

    ''' <summary>
    ''' A line x1 y1 x2 y2, a circle x y r, a text or balloon x y, a leader x1 y1 x2 y2.
    ''' </summary>
    Public Function GetPoints(ByVal pts() As Double) As Integer
        Dim n As Integer = Math.Min(pts.Length, E.P.Length)
        Array.Copy(E.P, pts, n)
        Return n
    End Function

    Public Function GetString(ByRef str As String) As Integer
        str = E.Str
        Return str.Length
    End Function

    Public Function GetFontSpec(ByRef h As Double, ByRef w As Double, ByRef space As Double, ByRef daku As Double, ByRef angle As Double, ByRef align As Short) As Integer
        h = E.H
        w = E.W
        Return 1
    End Function

    Public Function GetTextBox(ByVal pts() As Double) As Integer
        Dim b() As Double = E.TextBox()
        If b Is Nothing Then Return 0
        Array.Copy(b, pts, 4)
        Return 1
    End Function
End Class
