''' <summary>
''' The start: the parts list of a picked area to CSV, or, given /sepr, Form1 (separate every
''' symbol of the drawing).
''' </summary>
Module MdMain

    ''' <summary>
    ''' Exactly one argument, /sepr, runs Form1 in its own message loop instead; any other arguments
    ''' take the area path below.
    ''' </summary>
    Sub Main(ByVal args() As String)
        If args.Length = 1 AndAlso args(0) = "/sepr" Then
            Application.Run(New Form1)
            Exit Sub
        End If

        Dim mdraf As New CsMdraf
        If mdraf.Serch() = False Then
            MsgBox("M-Drafを起動してください。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If
        Dim MDApp As Object = mdraf.GetAppObj()
        Dim MDDoc As Object = MDApp.ActiveDocument
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        Dim frm As New fmhelp
        frm.Set_Help_TX("表の1点目を指示して下さい。（右ボタンで終了）")
        frm.Show()
        ' A return other than 1 (such as the right button) closes the prompt form and calls
        ' defMdraf before leaving.
        If MDDoc.OpGetPoint(x1, y1) <> 1 Then
            frm.Close()
            mdraf.defMdraf()
            Exit Sub
        End If
        frm.Set_Help_TX("表の2点目を指示して下さい。（右ボタンで終了）")
        If MDDoc.OpGetPoint(x2, y2) <> 1 Then
            frm.Close()
            mdraf.defMdraf()
            Exit Sub
        End If
        frm.Close()

        ' 左下と右上
        Dim rp() As Double = {Math.Min(x1, x2), Math.Min(y1, y2)}
        ' The two picks may come in any order: picks (50,10) and (20,40) give rp (20,10) and ep
        ' (50,40).
        Dim ep() As Double = {Math.Max(x1, x2), Math.Max(y1, y2)}
        If mdraf.GET_TXT_ON2(rp, ep) = False Then
            MsgBox("範囲内に文字が見つかりませんでした。", MsgBoxStyle.Exclamation, "カスタムコマンド")
        End If
    End Sub

End Module
