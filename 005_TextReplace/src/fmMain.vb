''' <summary>
''' On load, passes its window handle to mdraf.Child, runs mdraf.TextReplace between Lock(False) and
''' Active calls, then closes itself.
''' </summary>
Public Class fmMain

    Private mdraf As New CsMdraf

    Private Sub btn_end_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_end.Click
        mdraf.Lock(False)
        mdraf.Active()
        Me.Close()
    End Sub

    Private Sub fmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        mdraf.Child(Me.Handle)

        mdraf.Lock(False)
        mdraf.Active()
        mdraf.TextReplace()

        mdraf.Lock(False)
        mdraf.Active()

        Me.Close()

    End Sub

    Private Sub btn_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ok.Click
        ' The form stays hidden while TextReplace runs, then Lock(True) precedes showing it again.
        Me.Hide()
        mdraf.Lock(False)
        mdraf.Active()

        mdraf.TextReplace()

        mdraf.Lock(True)
        Me.Show()

    End Sub
End Class
