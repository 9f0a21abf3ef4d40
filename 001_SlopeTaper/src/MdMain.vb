Option Explicit On
''' <summary>
''' The start of the slope / taper command: two picked lines, the ratio in fmMain, the mark on 作画.
''' </summary>
Module MdMain
    ''' <summary>
    ''' The two lengths of the last ratio that Calc_TX2 found; fmMain shows G_RETD / G_DIST.
    ''' </summary>
    Public G_RETD As Double
    Public G_DIST As Double

    Sub Main()
        Dim mdraf As New CsMdraf
        If mdraf.Serch() = False Then
            MsgBox("M-Drafを起動してください。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If

        Dim p1() As Double = Nothing
        Dim p2() As Double = Nothing
        Dim p3() As Double = Nothing
        Dim p4() As Double = Nothing
        If GET_LINE(mdraf, "基準線を指示してください", p1, p2) = False Then Exit Sub
        If GET_LINE(mdraf, "勾配線を指示してください", p3, p4) = False Then Exit Sub

        ' The mark is 3 mm on paper.
        Dim MDApp As Object = mdraf.GetAppObj()
        mdraf.G_ww = 3 * MDApp.ActiveDocument.DB.GetEnvPscale()
        If mdraf.Calc_TX2(p1, p2, p3, p4) = "" Then
            MsgBox("2本の線が平行です。", MsgBoxStyle.Exclamation, "勾配テーパ")
            Exit Sub
        End If

        fmMain.ShowDialog()
        If fmMain.C_BOO = True Then
            mdraf.DRAW_Taper()
        End If
        fmMain.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for a line until one is picked: its two points into ps and pe. False on a right click.
    ''' </summary>
    Private Function GET_LINE(ByVal mdraf As CsMdraf, ByVal sMsg As String, ByRef ps() As Double, ByRef pe() As Double) As Boolean
        Dim MDApp As Object = mdraf.GetAppObj()
        Dim MDDoc As Object = MDApp.ActiveDocument
        Dim mdDB As Object = MDDoc.DB
        Dim x As Double
        Dim y As Double
        Do
            mdraf.SetStber(sMsg, sMsg, "勾配テーパ", "勾配テーパ")
            If MDDoc.OpGetPoint(x, y) <> 1 Then
                MDDoc.OpToDefault()
                Return False
            End If
            Dim pt() As Double = {x, y}
            Dim ent As Integer = mdDB.FindEntPoint(mdDB.NewEntAttr, 1, pt)
            If ent >= 0 Then
                Dim pts(3) As Double
                mdDB.GetEntObjAt(ent).GetPoints(pts)
                ps = {pts(0), pts(1)}
                pe = {pts(2), pts(3)}
                Return True
            End If
            MsgBox("線が見つかりませんでした。", MsgBoxStyle.Exclamation, "勾配テーパ")
        Loop
    End Function
End Module
