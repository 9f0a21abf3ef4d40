' Dialog that shows the taper ratio from MdMain.G_RETD and MdMain.G_DIST in TX1, either as is
' (RD1) or with the distance doubled (RD2), and lets the user draw or cancel.
Option Explicit On
Public Class fmMain
    ''' <summary>
    ''' True only when the form was closed through the draw button; cancel or the window's close box
    ''' leave it False.
    ''' </summary>
    Public C_BOO As Boolean = False
    Private Sub fmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Checking RD1 raises its CheckedChanged event, which fills TX1 before the form is shown.
        RD1.Checked = True
    End Sub

    Private Sub btn_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.Click
        Me.Close()
    End Sub

    Private Sub btn_dw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_dw.Click
        C_BOO = True
        Me.Close()


    End Sub

    Private Sub RD1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RD1.CheckedChanged
        If RD1.Checked = True Then

            Dim Kari3 As Double
            Dim objR As mVecCalc
            objR = New mVecCalc

            Kari3 = objR.Round4(MdMain.G_RETD / MdMain.G_DIST, 3)

            TX1.Text = "1:" + Kari3.ToString
        End If

    End Sub

    Private Sub RD2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RD2.CheckedChanged
        If RD2.Checked = True Then
            Dim Kari3 As Double
            Dim objR As mVecCalc
            objR = New mVecCalc

            ' With G_RETD = 1 and G_DIST = 20, RD1 uses 0.05 and RD2 uses 1 / 40 = 0.025, each
            ' passed through Round4.
            Kari3 = objR.Round4(MdMain.G_RETD / (MdMain.G_DIST * 2), 3)
            TX1.Text = "1:" + Kari3.ToString
        End If
    End Sub
End Class
