''' <summary>
''' Dialog that draws a center line between two lines picked in the active drawing, optionally
''' adding a line stretched by a ratio. The constructor quits if another process with the same name
''' is running. Load pins the form topmost and centres it, and closing calls MdrafEnable(True).
''' cmdOK_Click confirms the application window through CLanrilor, validates the ratio, hides the
''' form and loops: GetLinePoints supplies each picked line's endpoints, LEN2P decides how the
''' endpoints pair up, and their midpoints become the new line. A right click at either prompt ends
''' the loop and shows the form again.
''' </summary>
Public Class frmCenterLine

    Private VPX As Single = 0 '' 画面ビュー左上座標（座標値）
    Private VPY As Single = 0 '' 画面ビュー右下座標（座標値）
    Private CW As Single = 2000 '' ビュー幅（座標値）
    Private CH As Single = 1500 '' ビュー高さ（座標値）

    Public Sub New()
        InitializeComponent()

        ' The returned array includes this process, so its upper bound is 0 when it runs alone and
        ' greater than 0 when another copy exists.
        Dim intRet As Integer = UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName))
        If intRet > 0 Then
            End
        End If

        ' cmdOK_Click has no Handles clause, so this registration is its only wiring.
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub

    Private Sub cmdCan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCan.Click

        Me.Close()

    End Sub


    Private Sub frmCenterLine_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call MkitGlobal.MdrafEnable(True)
    End Sub

    Private Sub frmCenterLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)
        Call MkitGlobal.SetWindowPos(Me.Handle.ToInt32(), HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        '画面中央に表示
        Me.Location = New System.Drawing.Point((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2, (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)
        Call MkitGlobal.MdrafEnable(False)

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim clsLan As New CLanrilor
        If clsLan.WMActive() = False Then
            MsgBox("M-Drafを起動してください。", MsgBoxStyle.Critical, "中心線作図")
            Exit Sub
        End If
        Dim dRitu As Double = 0
        If CHK1.Checked = True Then
            ' The ratio is checked only while the checkbox is on; non-numeric text, zero or a
            ' negative value stops here, before the form is hidden.
            If Double.TryParse(TB1.Text, dRitu) = False OrElse dRitu <= 0 Then
                MsgBox("倍率は0より大きい数値を入力してください。", MsgBoxStyle.Exclamation, "中心線作図")
                Exit Sub
            End If
        End If

        Me.Hide()
        AppObj = GetAppObj()
        DocObj = AppObj.ActiveDocument
        DbObj = DocObj.DB
        ' Each array receives x1, y1, x2, y2 of one picked line.
        Dim P1(3) As Double
        Dim P2(3) As Double
        Do
            If GetLinePoints("1本目の線を指示して下さい（右ボタンで終了）", P1) = False Then Exit Do
            If GetLinePoints("2本目の線を指示して下さい（右ボタンで終了）", P2) = False Then Exit Do
            ' 近い端点同士を組にして、中心線が交差しないようにする
            If LEN2P(P1(0), P1(1), P2(0), P2(1)) + LEN2P(P1(2), P1(3), P2(2), P2(3)) > LEN2P(P1(0), P1(1), P2(2), P2(3)) + LEN2P(P1(2), P1(3), P2(0), P2(1)) Then
                ' Reversing P2 pairs the nearer ends: for P1 (0,0)-(10,0) and P2 (10,5)-(0,5), the
                ' direct sum is about 22.4 and the crossed sum is 10, so P2 becomes (0,5)-(10,5)
                ' and the center runs (0,2.5)-(10,2.5).
                P2 = {P2(2), P2(3), P2(0), P2(1)}
            End If
            Dim sx As Double = (P1(0) + P2(0)) / 2
            Dim sy As Double = (P1(1) + P2(1)) / 2
            Dim ex As Double = (P1(2) + P2(2)) / 2
            Dim ey As Double = (P1(3) + P2(3)) / 2
            ' 中心線は短1点鎖線
            Dim ObjId As Integer = DbObj.putLine(sx, sy, ex, ey)
            DbObj.GetEntObjAt(ObjId).LType = 4
            If CHK1.Checked = True Then
                ' 仮想線は中点を中心に倍率倍へ伸ばした短2点鎖線
                Dim mx As Double = (sx + ex) / 2
                Dim my As Double = (sy + ey) / 2
                ' Each end's offset from the midpoint is scaled by dRitu: the center
                ' (0,2.5)-(10,2.5) with a ratio of 1.2 gives (-1,2.5)-(11,2.5).
                ObjId = DbObj.putLine(mx + (sx - mx) * dRitu, my + (sy - my) * dRitu, mx + (ex - mx) * dRitu, my + (ey - my) * dRitu)
                DbObj.GetEntObjAt(ObjId).LType = 5
            End If
            ' Redrawing after each pair shows the new lines before the next prompt.
            DocObj.ReDrawAll()
        Loop

        DocObj.ReDrawAll()
        DocObj.OpToDefault()
        Me.Show()

    End Sub

    ''' <summary>
    ''' Asks for a line until one is picked; its two points go into P. False on a right click.
    ''' </summary>
    Private Function GetLinePoints(ByVal sMsg As String, ByVal P() As Double) As Boolean
        Dim x As Double
        Dim y As Double
        Do
            Call LanrilorSetStber(sMsg, sMsg, "中心線作図", "中心線作図")
            ' Any result other than 1 from OpGetPoint ends picking and makes the caller leave its
            ' loop.
            If DocObj.OpGetPoint(x, y) <> 1 Then
                Return False
            End If
            Dim pt() As Double = {x, y}
            Dim ObjId As Integer = DbObj.FindEntPoint(DbObj.NewEntAttr, 1, pt)
            ' A negative id means nothing was found at the point, so a message is shown and the
            ' same prompt repeats.
            If ObjId >= 0 Then
                ' P refers to the caller's array, so whatever GetPoints stores there is seen as P1
                ' or P2 in cmdOK_Click.
                DbObj.GetEntObjAt(ObjId).GetPoints(P)
                Return True
            End If
            MsgBox("線が見つかりませんでした。", MsgBoxStyle.Exclamation, "中心線作図")
        Loop
    End Function

    Private Function LEN2P(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    Private Sub CHK1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK1.CheckedChanged
        ' The ratio label and text box are enabled only while the checkbox is on, matching when
        ' cmdOK_Click reads the ratio.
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
