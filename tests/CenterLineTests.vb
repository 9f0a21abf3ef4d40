Imports CenterLine
Imports MDrafWin
Imports Xunit

Public Class CenterLineTests
    ''' <summary>
    ''' Two horizontal segments: one along y=0 drawn left to right, one along y=20 drawn right to
    ''' left. A centre line between them lies at y=10 and spans x 0 to 100.
    ''' </summary>
    Private Const LINES As String = "LINE 0 0 100 0|LINE 100 20 0 20"

    ''' <summary>
    ''' Host.Start resets the session and the window table before the form exists. Show runs the
    ''' form's Load before the checkbox and ratio are set. The form is returned still open, so each
    ''' test disposes it through Using.
    ''' </summary>
    Private Shared Function Run(ByVal picks As String, ByVal virtualLine As Boolean, Optional ByVal ritu As String = "10", Optional ByVal hostRunning As Boolean = True) As frmCenterLine
        Host.Start(LINES, picks, hostRunning)
        Dim f As New frmCenterLine
        f.Show()
        f.CHK1.Checked = virtualLine
        f.TB1.Text = ritu
        f.cmdOK.PerformClick()
        Return f
    End Function

    ''' <summary>
    ''' The ratio defaults to "10". The extra line is 10 × 100 = 1000 long and centred on x=50, so
    ''' it runs from -450 to 550.
    ''' </summary>
    <Theory>
    <InlineData(False, "")>
    <InlineData(True, "|LINE -450 10 550 10 ltype=5")>
    Public Sub DrawsTheCentreLine(ByVal virtualLine As Boolean, ByVal virtualDrawn As String)
        ' One pick on each line, then "R" to end picking.
        Using f As frmCenterLine = Run("50 0|50 20|R", virtualLine)
            Assert.Equal(LINES & "|LINE 0 10 100 10 ltype=4" & virtualDrawn, Host.Drawing())
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PickOnNoLineAsksAgain()
        ' The first pick at (50, 50) touches neither line. It raises one message, and the next two
        ' picks still draw the centre line.
        Using f As frmCenterLine = Run("50 50|50 0|50 20|R", False)
            Assert.Equal({"線が見つかりませんでした。"}, Host.Messages)
            Assert.Equal(LINES & "|LINE 0 10 100 10 ltype=4", Host.Drawing())
        End Using
    End Sub

    <Theory>
    <InlineData("abc")>
    <InlineData("0")>
    Public Sub BadRituDrawsNothing(ByVal ritu As String)
        ' "abc" is not a number and "0" is not above zero. Both give the same single message and
        ' leave the drawing unchanged. The pick count stays at the three entries passed to Start.
        Using f As frmCenterLine = Run("50 0|50 20|R", True, ritu)
            Assert.Equal({"倍率は0より大きい数値を入力してください。"}, Host.Messages)
            Assert.Equal(LINES, Host.Drawing())
            Assert.Equal(3, Session.Picks.Count)
        End Using
    End Sub

    <Fact>
    Public Sub NoHostWindowDrawsNothing()
        ' With hostRunning False, User32.Reset gets Nothing, which leaves the window table empty.
        Using f As frmCenterLine = Run("50 0|50 20|R", False, hostRunning:=False)
            Assert.Equal({"M-Drafを起動してください。"}, Host.Messages)
            Assert.Equal(3, Session.Picks.Count)
        End Using
    End Sub

    <Fact>
    Public Sub VirtualLineCheckEnablesRitu()
        ' No Show here; ticking CHK1 is enough to switch both labels and the text box on and off.
        Using f As New frmCenterLine
            f.CHK1.Checked = True
            Assert.True(f.LB1.Enabled AndAlso f.TB1.Enabled AndAlso f.LB2.Enabled)
            f.CHK1.Checked = False
            Assert.False(f.LB1.Enabled OrElse f.TB1.Enabled OrElse f.LB2.Enabled)
        End Using
    End Sub
End Class
