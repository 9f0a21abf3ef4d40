Imports MDrafWin
Imports SlopeTaper
Imports Xunit

Public Class SlopeTaperTests
    Private Const LINES As String = "LINE 0 0 100 0|LINE 0 10 100 0"

    <Fact>
    Public Sub DrawsTheSlopeMarkAtThePickedPoint()
        Host.Start(LINES, "50 0|20 8|200 100")
        Dim slope As String = Nothing
        Dim taper As String = Nothing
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
        Assert.Equal(LINES & "|LINE 200 100 209 100|LINE 209 100 200 103|LINE 200 103 200 100|TEXT 210.5 100 3.5 3.5 1:10", Host.Drawing())
    End Sub
End Class
