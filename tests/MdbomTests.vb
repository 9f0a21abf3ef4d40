Imports System.IO
Imports MDrafWin
Imports mdbom
Imports Xunit

Public Class MdbomTests
    ''' <summary>
    ''' A three-by-three grid of texts in rows y=20, 10 and 0 and columns x=10, 40 and 80. The pick
    ''' box from (0, -5) to (100, 30) encloses every one of them.
    ''' </summary>
    Private Const TABLE As String = "TEXT 10 20 3.5 3.5 No|TEXT 40 20 3.5 3.5 品名|TEXT 80 20 3.5 3.5 数量|" &
        "TEXT 10 10 3.5 3.5 1|TEXT 40 10 3.5 3.5 ボルト|TEXT 80 10 3.5 3.5 4|" &
        "TEXT 10 0 3.5 3.5 2|TEXT 40 0 3.5 3.5 ナット|TEXT 80 0 3.5 3.5 4"

    ''' <summary>
    ''' Shows the next fmMain, keeps its grid's rows and presses CSV出力 into a new file; returns
    ''' the file's name.
    ''' </summary>
    Private Shared Function SaveTableAsCsv(ByVal rows As List(Of String)) As String
        ' GetTempFileName creates an empty file, and DialogPrefix answers the save dialog with
        ' this name. A length of 0 afterwards therefore means nothing was written.
        Host.SaveAs = Path.GetTempFileName()
        ' LoadPostfix runs this action through BeginInvoke after fmMain's OnLoad. The grid rows
        ' are read first, then Button1 writes the file.
        Host.WhenShown(Of fmMain)(Sub(f)
                                      For Each r As DataGridViewRow In f.DataGridView1.Rows
                                          rows.Add(String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
                                      Next
                                      f.Button1.PerformClick()
                                  End Sub)
        ' The name is returned before Main runs; the file is filled only while Main executes.
        Return Host.SaveAs
    End Function

    <Fact>
    Public Sub WritesThePickedTableAsCsv()
        Host.Start(TABLE, "0 -5|100 30")
        Dim rows As New List(Of String)
        Dim csv As String = SaveTableAsCsv(rows)
        ' Main drives the whole run: picking, the fmMain action, the save dialog and the final
        ' message box.
        MdMain.Main({})
        Dim expected() As String = {"No,品名,数量", "1,ボルト,4", "2,ナット,4"}
        Assert.Equal(expected, rows)
        Assert.Equal(expected, File.ReadAllLines(csv))
        Assert.Equal({"CSVが出力されました"}, Host.Messages)
    End Sub

    <Fact>
    Public Sub WritesAOneColumnTable()
        Host.Start("TEXT 10 10 3.5 3.5 A|TEXT 10 0 3.5 3.5 B", "0 -5|100 30")
        Dim csv As String = SaveTableAsCsv(New List(Of String))
        MdMain.Main({})
        Assert.Equal({"A", "B"}, File.ReadAllLines(csv))
    End Sub

    <Fact>
    Public Sub SeprSeparatesEverySymbol()
        ' Two SYMBOL … END groups around one plain line, with no picks. The expected drawing keeps
        ' the plain line first and then lists each symbol's members in order as plain entities.
        Host.Start("SYMBOL 0 0|LINE 0 0 10 0|CIRCLE 5 5 2|END|LINE 20 20 30 30|SYMBOL 50 0|TEXT 50 0 3.5 3.5 A|END", "")
        Host.WhenShown(Of Form1)(Sub(f)
                                     f.Button1.PerformClick()
                                     f.Close()
                                 End Sub)
        MdMain.Main({"/sepr"})
        Assert.Equal("LINE 20 20 30 30|LINE 0 0 10 0|CIRCLE 5 5 2|TEXT 50 0 3.5 3.5 A", Host.Drawing())
    End Sub

    <Theory>
    <InlineData("R")>
    <InlineData("0 -5|R")>
    Public Sub RightClickEnds(ByVal picks As String)
        ' "R" as the first pick, or after the first corner, ends quietly: no message and an empty
        ' file.
        Host.Start(TABLE, picks)
        Dim csv As String = SaveTableAsCsv(New List(Of String))
        MdMain.Main({})
        Assert.Empty(Host.Messages)
        Assert.Equal(0L, New FileInfo(csv).Length)
    End Sub

    <Fact>
    Public Sub AreaWithoutTextShowsAMessage()
        ' The box from (200, 200) to (300, 300) holds none of the table's texts.
        Host.Start(TABLE, "200 200|300 300")
        MdMain.Main({})
        Assert.Equal({"範囲内に文字が見つかりませんでした。"}, Host.Messages)
    End Sub

    <Fact>
    Public Sub NoHostWindowEndsWithAMessage()
        Host.Start(TABLE, "0 -5|100 30", hostRunning:=False)
        MdMain.Main({})
        Assert.Equal({"M-Drafを起動してください。"}, Host.Messages)
        Assert.Equal(2, Session.Picks.Count)
    End Sub

    <Theory>
    <InlineData(2, 2, 5, 5, True)>
    <InlineData(-5, 5, 15, 5, True)>
    <InlineData(-5, 0, 5, 0, True)>
    <InlineData(-5, 15, 15, 12, False)>
    Public Sub SegmentTouchesBox(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal touches As Boolean)
        ' The box is (0, 0) to (10, 10). The rows test a segment inside it, one crossing it at
        ' y=5, and one lying on its bottom edge. The last, from (-5, 15) to (15, 12), stays above
        ' y=10 and misses.
        Dim md As New CsMdraf
        Assert.Equal(touches, md.CHeckPT(V(0, 0), V(10, 10), {x1, y1, x2, y2}))
    End Sub

    <Fact>
    Public Sub PointCodesAgainstBox()
        Dim md As New CsMdraf
        ' The codes fit bit flags of left 1, right 2, below 4 and above 8. Below-left gives 1+4=5,
        ' and a point on the right edge x=10 gives 2.
        Assert.Equal(0, md.CHECK_POINT(V(5, 5), V(0, 0), V(10, 10)))
        Assert.Equal(8, md.CHECK_POINT(V(5, 12), V(0, 0), V(10, 10)))
        Assert.Equal(5, md.CHECK_POINT(V(-1, -1), V(0, 0), V(10, 10)))
        Assert.Equal(2, md.CHECK_POINT(V(10, 5), V(0, 0), V(10, 10)))
    End Sub

    ''' <summary>
    ''' An empty cell is an empty field, a cell with a comma or quote is quoted, line breaks in a
    ''' cell go, the top row is dropped when it is blank, and so is a last column that is blank in
    ''' every row.
    ''' </summary>
    <Fact>
    Public Sub CsvRules()
        ' No drawing and no picks; the form is filled directly through CX, CY and TXBASE.
        Host.Start("", "")
        Dim csv As String = SaveTableAsCsv(New List(Of String))
        ' TXBASE is indexed (column, row) and row 2 is never set. Rows are written from the
        ' highest index down, so row 2 is first; being blank, it is dropped. Column 2 holds " ",
        ' "" and Nothing, so it goes as well. That leaves row 1 as c,"d,""e""" and row 0 as "ab"
        ' plus an empty field.
        Using f As New fmMain With {.CX = 3, .CY = 3}
            ReDim f.TXBASE(2, 2)
            f.TXBASE(0, 0) = "a" & vbCrLf & "b" : f.TXBASE(1, 0) = Nothing : f.TXBASE(2, 0) = " "
            f.TXBASE(0, 1) = "c" : f.TXBASE(1, 1) = "d,""e""" : f.TXBASE(2, 1) = ""
            ' The action queued by SaveTableAsCsv runs on this form's load and presses Button1.
            f.ShowDialog()
            Assert.Equal({"c,""d,""""e""""""", "ab,"}, File.ReadAllLines(csv))
            Assert.True(f.flg)
        End Using
    End Sub

    Private Shared Function V(ByVal x As Double, ByVal y As Double) As mVecCalc.Vector
        Dim r As mVecCalc.Vector
        r.X = x
        r.Y = y
        Return r
    End Function
End Class
