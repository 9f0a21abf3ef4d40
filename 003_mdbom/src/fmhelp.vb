' Implements a small help window that shows text in LA_TEXT and positions itself over the drawing
' application's main window. On load it looks up that window by either of two class names. It then
' places itself 65 pixels below the top of the window's MDIClient child and centres itself
' horizontally. Set_Help_TX replaces the text and refits the width. Pressing the left mouse button
' and dragging anywhere on the form moves it.
Imports System.Runtime.InteropServices
Public Class fmhelp
    ''' <summary>
    ''' Sequential layout with four Integer fields matches the Win32 RECT structure, so
    ''' GetWindowRect can fill it by reference in screen coordinates.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure Rect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <DllImport("user32.dll", EntryPoint:="FindWindow")>
    Private Shared Function FindWindow(ByVal strClassName As String, ByVal strWindowName As String) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="IsIconic")>
    Private Shared Function IsIconic(ByVal hwnd As Integer) As Integer 'アイコン表示ならTrueが返ってくる
    End Function
    <DllImport("user32.dll", EntryPoint:="ShowWindowAsync")>
    Private Shared Function ShowWindowAsync(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer 'アイコン表示を解除する関数
    End Function
    <DllImport("user32.dll", EntryPoint:="FindWindowEx")>
    Public Shared Function FindWindowEx(ByVal hwndParent As Integer, ByVal hwndChildAfter As Integer, ByVal lpszClass As String, ByVal lpszWindow As String) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowRect")>
    Public Shared Function GetWindowRect(ByVal hwnd As Integer, ByRef lpRect As Rect) As Integer
    End Function

    Private mousePoint As Point
    Private m_AppObj As Object
    Const HKEY_LOCAL_MACHINE = &H80000002

    Private mdraf As New CsMdraf
    Public Sub Set_Help_TX(tx As String)
        LA_TEXT.Text = tx
        ' The form is made 20 pixels wider than the label's current width, and it is repainted at
        ' once so the new text shows immediately.
        Width = LA_TEXT.Width + 20
        Update()
        Refresh()
        Validate()
    End Sub

    Private Sub fmhelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim hdl As Integer
        ' Passing vbNullString as the window name means only the class name has to match; the
        ' second class name is tried if the first finds nothing.
        hdl = FindWindow("MDSpt04MainClass", vbNullString)
        If hdl = 0 Then
            hdl = FindWindow("MDSpt04MainClassOLE", vbNullString)
        End If

        Dim r2 As Rect
        If 0 <> hdl Then
            ' The MDI client area supplies the left and top reference points, while the main
            ' window's rectangle supplies only the width.
            Dim hwClient = FindWindowEx(hdl, 0, "MDIClient", vbNullString)
            GetWindowRect(hdl, r2)
            Dim r3 As Rect
            GetWindowRect(hwClient, r3)

            Width = LA_TEXT.Width + 20
            Top = r3.Top + 65

            Dim ww = r2.Right - r2.Left
            ' For example, with r3.Left = 100, a main window 1000 wide and a form 300 wide, Left =
            ' 100 + 500 - 150 = 450.
            Left = r3.Left + (ww / 2) - (Width / 2)

            Top = r3.Top + 65
        End If
    End Sub

    Private Sub fmhelp_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' Records where the cursor was pressed, relative to the form.
            mousePoint = New Point(e.X, e.Y)
        End If
    End Sub

    Private Sub fmhelp_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' Shifts the form by how far the cursor has moved from the pressed point; because the
            ' form follows the cursor, that offset stays small on each move.
            Left = Left + (e.X - mousePoint.X)
            Top = Top + (e.Y - mousePoint.Y)
        End If
    End Sub

    Private Sub LA_TEXT_Click(sender As Object, e As EventArgs) Handles LA_TEXT.Click

    End Sub
End Class
