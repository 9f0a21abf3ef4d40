Public Class frmCenterLine

    Private VPX As Single = 0 '' 画面ビュー左上座標（座標値）
    Private VPY As Single = 0 '' 画面ビュー右下座標（座標値）
    Private CW As Single = 2000 '' ビュー幅（座標値）
    Private CH As Single = 1500 '' ビュー高さ（座標値）

    Public Sub New()
        InitializeComponent()

        ' UBound of the processes with this name is 0 when only this copy runs. Any higher value
        ' means another copy exists, and End quits this one at once, before the form is shown.
        Dim intRet As Integer = UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName))
        If intRet > 0 Then
            End
        End If

        ' cmdOK is wired here, not with Handles. Adding Handles as well would run the click
        ' handler twice.
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub

    Private Sub cmdCan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCan.Click

        Me.Close()

    End Sub


    Private Sub frmCenterLine_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Makes the host visible again, however the dialog is closed.
        Call MkitGlobal.MdrafEnable(True)
    End Sub

    Private Sub frmCenterLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)
        ' NOMOVE and NOSIZE make the zero position and size ignored, so only the z-order changes.
        Call MkitGlobal.SetWindowPos(Me.Handle.ToInt32(), HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        '画面中央に表示
        Me.Location = New System.Drawing.Point((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2, (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)
        Call MkitGlobal.MdrafEnable(False)

    End Sub

    Private Sub CHK1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK1.CheckedChanged
        If CHK1.Checked = False Then
            LB1.Enabled = False
            LB2.Enabled = False
            TB1.Enabled = False
        Else
            LB1.Enabled = True
            LB2.Enabled = True
            TB1.Enabled = True
        End If
    End Sub

End Class
