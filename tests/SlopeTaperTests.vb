Imports MDrafWin
Imports SlopeTaper
Imports Xunit

''' <summary>
''' Runs the slope-and-taper command end to end: each test loads a drawing and a pick script into
''' Host, runs MdMain.Main, and checks the resulting drawing, messages, prompts or picks. Picks are
''' separated by bars and R is a right click. The first pick selects the base line, the second the
''' sloped line and the third the placement point. Tests that drive fmMain register their handler
''' through Host.WhenShown before Main runs. VectorHelpers checks the geometry and rounding helpers
''' directly.
''' </summary>
Public Class SlopeTaperTests
    Private Const BASE As String = "LINE 0 0 100 0"
    Private Const LINES As String = BASE & "|LINE 0 10 100 0"

    ''' <summary>
    ''' Both ends of the sloped line first: the two branches of Calc_TX2.
    ''' </summary>
    <Theory>
    <InlineData("LINE 0 10 100 0")>
    <InlineData("LINE 100 0 0 10")>
    Public Sub DrawsTheSlopeMarkAtThePickedPoint(ByVal sloped As String)
        ' Pick 20 8 lies on the sloped line (10 - 20/10 = 8), so it selects that line and not the
        ' base.
        Host.Start(BASE & "|" & sloped, "50 0|20 8|200 100")
        Dim slope As String = Nothing
        Dim taper As String = Nothing
        ' TX1 shows the ratio for the checked option: with RD1 it is drop over run, 10 over 100 as
        ' 1:10, and with RD2 the drop is doubled, 20 over 100 as 1:5. RD1 is checked again before
        ' drawing, so the drawn text is 1:10.
        Host.WhenShown(Of fmMain)(Sub(f)
                                      slope = f.TX1.Text
                                      f.RD2.Checked = True
                                      taper = f.TX1.Text
                                      f.RD1.Checked = True
                                      f.btn_dw.PerformClick()
                                  End Sub)
        MdMain.Main()
        Assert.Equal("1:10", slope)
        Assert.Equal("1:5", taper)
        ' The 3 x 9 triangle at the placement point, and the slope past its long side.
        Assert.Equal(BASE & "|" & sloped & "|LINE 200 100 209 100|LINE 209 100 200 103|LINE 200 103 200 100|TEXT 210.5 100 3.5 3.5 1:10", Host.Drawing())
    End Sub

    ''' <summary>
    ''' R at the first, second and third prompt: each stage must end quietly, with no drawing change
    ''' and no message.
    ''' </summary>
    <Theory>
    <InlineData("R")>
    <InlineData("50 0|R")>
    <InlineData("50 0|20 8|R")>
    Public Sub RightClickEndsWithoutDrawing(ByVal picks As String)
        Host.Start(LINES, picks)
        Host.WhenShown(Of fmMain)(Sub(f) f.btn_dw.PerformClick())
        MdMain.Main()
        Assert.Equal(LINES, Host.Drawing())
        Assert.Empty(Host.Messages)
    End Sub

    <Fact>
    Public Sub CancelDrawsNothing()
        Host.Start(LINES, "50 0|20 8|200 100")
        Host.WhenShown(Of fmMain)(Sub(f) f.btn_cancel.PerformClick())
        MdMain.Main()
        Assert.Equal(LINES, Host.Drawing())
        ' One entry remains in Session.Picks, as in the parallel-lines case, where the command
        ' stops after two picks.
        Assert.Single(Session.Picks)
    End Sub

    <Fact>
    Public Sub PickOnNoLineAsksAgain()
        ' A miss at 50 50 gives one message and the base-line prompt comes back; the R then ends
        ' the command.
        Host.Start(LINES, "50 50|R")
        MdMain.Main()
        Assert.Equal({"線が見つかりませんでした。"}, Host.Messages)
        Assert.Equal({"基準線を指示してください", "基準線を指示してください"}, Session.Prompts)
    End Sub

    <Fact>
    Public Sub ParallelLinesEndWithAMessage()
        ' Lines at y 0 and y 10 never cross, so no slope can be found.
        Host.Start(BASE & "|LINE 0 10 100 10", "50 0|50 10|200 100")
        MdMain.Main()
        Assert.Equal({"2本の線が平行です。"}, Host.Messages)
        Assert.Single(Session.Picks)
    End Sub

    <Fact>
    Public Sub NoHostWindowEndsWithAMessage()
        Host.Start(LINES, "50 0|20 8|200 100", hostRunning:=False)
        MdMain.Main()
        Assert.Equal({"M-Drafを起動してください。"}, Host.Messages)
        ' All three picks remain here, unlike the single entry left in the other tests.
        Assert.Equal(3, Session.Picks.Count)
    End Sub

    <Fact>
    Public Sub VectorHelpers()
        Dim vc As New mVecCalc
        Dim foot As mVecCalc.Vector
        ' Point 3 4 lies 4 from the x-axis, and its foot on that line is 3 0.
        Assert.Equal(4, vc._kVecCalcPerLin(V(0, 0), V(10, 0), V(3, 4), foot))
        Assert.Equal(V(3, 0), foot)

        Dim crs As New mCalCrs
        Dim vx As mVecCalc.Vector
        Assert.True(crs.kVecCalcCross2Lin({V(0, 0), V(10, 10)}, {V(0, 10), V(10, 0)}, vx))
        Assert.Equal(V(5, 5), vx)
        Assert.False(crs.kVecCalcCross2Lin({V(0, 0), V(10, 0)}, {V(0, 5), V(10, 5)}, vx))
        ' Segments whose lines cross outside them do not cross.
        Dim l1 As mVecCalc.CMxLine
        Dim l2 As mVecCalc.CMxLine
        l1.m_vts0 = V(0, 0) : l1.m_vts1 = V(4, 4)
        l2.m_vts0 = V(0, 10) : l2.m_vts1 = V(10, 0)
        ' The lines meet at 5 5, beyond l1's end at 4 4, so the result is false; stretching l1 to
        ' 6 6 takes in 5 5.
        Assert.False(crs._kVecCalcCross2L(l1, l2, vx))
        l1.m_vts1 = V(6, 6)
        Assert.True(crs._kVecCalcCross2L(l1, l2, vx))

        ' Half away from zero, not to even.
        Assert.Equal(0.063, vc.Round4(0.0625, 3))
        Assert.Equal(-0.063, vc.Round4(-0.0625, 3))
    End Sub

    ''' <summary>
    ''' Builds a Vector by setting X and Y on an uninitialized local, the same way the test sets up
    ''' CMxLine.
    ''' </summary>
    Friend Shared Function V(ByVal x As Double, ByVal y As Double) As mVecCalc.Vector
        Dim r As mVecCalc.Vector
        r.X = x
        r.Y = y
        Return r
    End Function
End Class
