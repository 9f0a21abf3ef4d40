' STAND-IN: not the M-Draf CAD. One drawing held in memory, shared by every object that the
' stand-in hands out (GetObject makes a new Application each call), with the picks that
' OpGetPoint answers. See README.md for the drawing and picks files.
Imports System.Globalization
Imports System.IO

''' <summary>
''' One entity of the drawing. P holds the numbers of its file line; texts keep H, W and Str.
''' </summary>
Public Class Ent
    Public Kind As String
    Public P() As Double
    Public H As Double
    Public W As Double
    Public Str As String = ""
    Public Color As Integer = 1
    Public Pen As Integer = 1
    Public LType As Integer = 1
    Public Layer As Integer = 1
    Public Members As New List(Of Ent)

    Public ReadOnly Property EntType As Integer
        Get
            Select Case Kind
                Case "LINE" : Return 1
                Case "CIRCLE" : Return 2
                Case "TEXT" : Return 10
                Case "LEADER" : Return 22
                Case "BALLOON" : Return 23
                Case Else : Return 50
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Filters: 1 lines, 2 circles, 10 texts, 42 leaders and balloons, 99 every entity.
    ''' </summary>
    Public Function Matches(ByVal filter As Integer) As Boolean
        Select Case filter
            Case 99 : Return True
            Case 42 : Return EntType = 22 OrElse EntType = 23
            Case Else : Return filter = EntType
        End Select
    End Function

    ''' <summary>
    ''' The text's box as x1 y1 x2 y2: its lower left corner is the text point, w x length x
    ''' scale wide and h x scale high. Nothing for an entity without text.
    ''' </summary>
    Public Function TextBox() As Double()
        Dim n As Integer
        Select Case Kind
            Case "TEXT", "BALLOON" : n = 0
            Case "LEADER" : n = 2
            Case Else : Return Nothing
        End Select
        Dim s As Double = Session.Scale
        Return {P(n), P(n + 1), P(n) + W * Str.Length * s, P(n + 1) + H * s}
    End Function

    ''' <summary>
    ''' The bounding box as x1 y1 x2 y2.
    ''' </summary>
    Public Function Box() As Double()
        Select Case Kind
            Case "LINE"
                Return {Math.Min(P(0), P(2)), Math.Min(P(1), P(3)), Math.Max(P(0), P(2)), Math.Max(P(1), P(3))}
            Case "CIRCLE"
                Return {P(0) - P(2), P(1) - P(2), P(0) + P(2), P(1) + P(2)}
            Case "LEADER"
                Dim b() As Double = TextBox()
                Return {Math.Min(P(0), b(0)), Math.Min(P(1), b(1)), Math.Max(P(0), b(2)), Math.Max(P(1), b(3))}
            Case "SYMBOL"
                Dim r() As Double = Nothing
                For Each m As Ent In Members
                    r = Union(r, m.Box())
                Next
                If r Is Nothing Then r = {P(0), P(1), P(0), P(1)}
                Return r
            Case Else
                Return TextBox()
        End Select
    End Function

    Public Shared Function Union(ByVal a() As Double, ByVal b() As Double) As Double()
        If a Is Nothing Then Return b
        Return {Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(2), b(2)), Math.Max(a(3), b(3))}
    End Function

    ''' <summary>
    ''' Distance from (x, y) to the entity: to a segment, a circle's rim, or a text box (0 inside).
    ''' </summary>
    Public Function Dist(ByVal x As Double, ByVal y As Double) As Double
        Select Case Kind
            Case "LINE"
                Return SegDist(x, y, P(0), P(1), P(2), P(3))
            Case "CIRCLE"
                Return Math.Abs(Math.Sqrt((x - P(0)) ^ 2 + (y - P(1)) ^ 2) - P(2))
            Case "LEADER"
                Return Math.Min(SegDist(x, y, P(0), P(1), P(2), P(3)), BoxDist(x, y, TextBox()))
            Case "SYMBOL"
                Dim d As Double = Double.MaxValue
                For Each m As Ent In Members
                    d = Math.Min(d, m.Dist(x, y))
                Next
                Return d
            Case Else
                Return BoxDist(x, y, TextBox())
        End Select
    End Function

    Private Shared Function SegDist(ByVal x As Double, ByVal y As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim dx As Double = x2 - x1
        Dim dy As Double = y2 - y1
        Dim t As Double = 0
        If dx * dx + dy * dy > 0 Then t = Math.Max(0, Math.Min(1, ((x - x1) * dx + (y - y1) * dy) / (dx * dx + dy * dy)))
        Return Math.Sqrt((x - x1 - t * dx) ^ 2 + (y - y1 - t * dy) ^ 2)
    End Function

    Private Shared Function BoxDist(ByVal x As Double, ByVal y As Double, ByVal b() As Double) As Double
        Dim dx As Double = Math.Max(0, Math.Max(b(0) - x, x - b(2)))
        Dim dy As Double = Math.Max(0, Math.Max(b(1) - y, y - b(3)))
        Return Math.Sqrt(dx * dx + dy * dy)
    End Function

    ''' <summary>
    ''' A copy moved by (dx, dy), members included.
    ''' </summary>
    Public Function Moved(ByVal dx As Double, ByVal dy As Double) As Ent
        Dim e As Ent = DirectCast(MemberwiseClone(), Ent)
        e.P = CType(P.Clone(), Double())
        Dim pairs As Integer = If(Kind = "CIRCLE", 1, P.Length \ 2)
        For i As Integer = 0 To pairs - 1
            e.P(2 * i) += dx
            e.P(2 * i + 1) += dy
        Next
        e.Members = New List(Of Ent)
        For Each m As Ent In Members
            e.Members.Add(m.Moved(dx, dy))
        Next
        Return e
    End Function
End Class

''' <summary>
''' The one running session: the drawing, the selection, the picks and the prompts.
''' </summary>
Public Class Session
    ''' <summary>
    ''' The drawing; an entity's index is its place here. A deleted entity leaves Nothing, so the
    ''' other indexes stay as they were.
    ''' </summary>
    Public Shared Ents As New List(Of Ent)
    Public Shared Selected As New List(Of Integer)
    Public Shared Scale As Double = 1
    Public Shared DefLayer As Integer = 1
    Public Shared Picks As New Queue(Of String)
    Public Shared Prompts As New List(Of String)
    Public Shared Enable As Boolean = True
    Public Shared Visible As Boolean = True
    Public Shared CmdEnable As Boolean = True
    ''' <summary>
    ''' Set by the launcher: each prompt is echoed to standard error.
    ''' </summary>
    Public Shared Echo As Boolean = False

    Public Shared Sub Reset()
        Ents.Clear()
        Selected.Clear()
        Picks.Clear()
        Prompts.Clear()
        Scale = 1
        DefLayer = 1
        Enable = True
        Visible = True
        CmdEnable = True
    End Sub

    ''' <summary>
    ''' Adds the entities of a drawing file's text, moved by (dx, dy); a SCALE line sets the scale.
    ''' </summary>
    Public Shared Function Parse(ByVal text As String, Optional ByVal dx As Double = 0, Optional ByVal dy As Double = 0) As List(Of Ent)
        Dim result As New List(Of Ent)
        Dim stack As New Stack(Of List(Of Ent))
        stack.Push(result)
        For Each raw As String In text.Split({vbLf}, StringSplitOptions.None)
            Dim line As String = raw.Trim()
            If line = "" OrElse line.StartsWith("#") Then Continue For
            Dim tok() As String = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim kind As String = tok(0).ToUpperInvariant()
            Select Case kind
                Case "SCALE"
                    Scale = Num(tok(1))
                    Continue For
                Case "END"
                    stack.Pop()
                    Continue For
            End Select
            Dim count As Integer
            Select Case kind
                Case "LINE", "LEADER" : count = 4
                Case "CIRCLE" : count = 3
                Case "TEXT", "BALLOON", "SYMBOL" : count = 2
                Case Else : Throw New FormatException("unknown drawing line: " & line)
            End Select
            Dim e As New Ent With {.Kind = kind}
            ReDim e.P(count - 1)
            For i As Integer = 0 To count - 1
                e.P(i) = Num(tok(i + 1))
            Next
            If kind = "TEXT" OrElse kind = "LEADER" OrElse kind = "BALLOON" Then
                e.H = Num(tok(count + 1))
                e.W = Num(tok(count + 2))
                ' The string is the rest of the line after the h and w fields.
                Dim rest As String = line
                For i As Integer = 0 To count + 2
                    rest = rest.Substring(rest.IndexOf(tok(i)) + tok(i).Length).TrimStart()
                Next
                e.Str = rest
            Else
                For i As Integer = count + 1 To tok.Length - 1
                    Dim kv() As String = tok(i).Split("="c)
                    Dim v As Integer = CInt(kv(1))
                    Select Case kv(0).ToLowerInvariant()
                        Case "color" : e.Color = v
                        Case "pen" : e.Pen = v
                        Case "ltype" : e.LType = v
                        Case "layer" : e.Layer = v
                    End Select
                Next
            End If
            stack.Peek().Add(e.Moved(dx, dy))
            If kind = "SYMBOL" Then stack.Push(stack.Peek()(stack.Peek().Count - 1).Members)
        Next
        Return result
    End Function

    Public Shared Sub LoadDrawing(ByVal text As String)
        Ents.AddRange(Parse(text))
    End Sub

    ''' <summary>
    ''' One pick a line: "x y" for a point, "R" for the right button.
    ''' </summary>
    Public Shared Sub LoadPicks(ByVal text As String)
        For Each raw As String In text.Split({vbLf}, StringSplitOptions.None)
            If raw.Trim() <> "" Then Picks.Enqueue(raw.Trim())
        Next
    End Sub

    ''' <summary>
    ''' The given entities in the drawing file's form, moved by (-ox, -oy).
    ''' </summary>
    Public Shared Function Format(ByVal list As IEnumerable(Of Ent), Optional ByVal ox As Double = 0, Optional ByVal oy As Double = 0, Optional ByVal indent As String = "") As String
        Dim sb As New System.Text.StringBuilder
        For Each e0 As Ent In list
            If e0 Is Nothing Then Continue For
            Dim e As Ent = e0.Moved(-ox, -oy)
            sb.Append(indent & e.Kind)
            For Each v As Double In e.P
                sb.Append(" " & Num(v))
            Next
            Select Case e.Kind
                Case "TEXT", "LEADER", "BALLOON"
                    sb.Append(" " & Num(e.H) & " " & Num(e.W) & " " & e.Str)
                Case "LINE", "CIRCLE"
                    ' Attributes other than 1 (the default) follow as key=value.
                    Dim attrs() As Integer = {e.Color, e.Pen, e.LType, e.Layer}
                    Dim keys() As String = {"color", "pen", "ltype", "layer"}
                    For i As Integer = 0 To 3
                        If attrs(i) <> 1 Then sb.Append(" " & keys(i) & "=" & attrs(i))
                    Next
            End Select
            sb.Append(vbLf)
            If e.Kind = "SYMBOL" Then
                sb.Append(Format(e.Members, 0, 0, indent & "  "))
                sb.Append(indent & "END" & vbLf)
            End If
        Next
        Return sb.ToString()
    End Function

    Public Shared Function Save() As String
        Return "SCALE " & Num(Scale) & vbLf & Format(Ents)
    End Function

    Private Shared Function Num(ByVal s As String) As Double
        Return Double.Parse(s, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Num(ByVal v As Double) As String
        Return (Math.Round(v, 6) + 0.0).ToString(CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Live(ByVal i As Integer) As Boolean
        Return i >= 0 AndAlso i < Ents.Count AndAlso Ents(i) IsNot Nothing
    End Function

    Public Shared Function Add(ByVal e As Ent) As Integer
        Ents.Add(e)
        Return Ents.Count - 1
    End Function
End Class
