' Shows a draggable help form sized to its label and, on load, places it over another
' application's MDI client area, found by Win32 window-class lookups. Set_Help_TX swaps the text
' and resizes the form, while the mouse handlers drag it using the press point stored in
' mousePoint.
Imports System.Runtime.InteropServices

Public Class fmhelp

    Private mousePoint As Point
    Private m_AppObj As Object
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002


    ''' <summary>
    ''' Sequential layout keeps the fields in the order GetWindowRect fills them.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure Rect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure


    <DllImport("user32.dll")> _
    Private Shared Function FindWindow(ByVal strClassName As String, ByVal strWindowName As String) As Integer
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function IsIconic(ByVal hwnd As Integer) As Integer
    End Function
    <DllImport("user32.dll")> _
    Private Shared Function ShowWindowAsync(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    End Function

    <DllImport("user32.dll")> _
    Public Shared Function FindWindowEx(ByVal hwndParent As Integer, _
     ByVal hwndChildAfter As Integer, _
     ByVal lpszClass As String, _
     ByVal lpszWindow As String) As Integer
    End Function


    Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As Rect) As Integer


    Private mdraf As New CsMdraf

    ''' <summary>
    ''' The width comes from the label after the text change: a 200-pixel label gives a 220-pixel
    ''' form.
    ''' </summary>
    Public Sub Set_Help_TX(ByVal tx As String)
        LA_TEXT.Text = tx
        Me.Width = LA_TEXT.Width + 20
        Me.Update()
        Me.Refresh()
        Me.Validate()
    End Sub


    Private Sub fmhelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        mdraf.Child(Me.Handle)

        Dim hwnd1 As Integer
        ' Falls back to the OLE class name; if both lookups return 0, the form keeps its default
        ' position.
        hwnd1 = FindWindow("MDSpt04MainClass", Nothing)

        If hwnd1 = 0 Then
            hwnd1 = FindWindow("MDSpt04MainClassOLE", Nothing)
        End If
        Dim hwnd2 As Integer
        Dim rctParent As Rect
        Dim rctWindow As Rect
        If hwnd1 Then
            hwnd2 = FindWindowEx(hwnd1, 0, "MDIClient", Nothing)
            GetWindowRect(hwnd1, rctParent)
            GetWindowRect(hwnd2, rctWindow)
            Me.Width = LA_TEXT.Width + 20
            Me.Top = rctWindow.Top + 65
            Dim w As Integer = rctParent.Right - rctParent.Left

            ' Centres across the main window's width, measured from the client's left edge: client
            ' left 10, width 1000, form 220 gives 10 + 500 - 110 = 400.
            Me.Left = rctWindow.Left + w / 2 - Me.Width / 2
            Me.Top = rctWindow.Top + 65
        End If

    End Sub

    Private Sub fmhelp_MouseDown(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.MouseEventArgs) _
                            Handles Me.MouseDown

        If (e.Button And System.Windows.Forms.MouseButtons.Left) = _
            System.Windows.Forms.MouseButtons.Left Then
            mousePoint = New Point(e.X, e.Y)
        End If
    End Sub
    Private Sub fmhelp_MouseMove(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.MouseEventArgs) _
                            Handles Me.MouseMove

        If (e.Button And System.Windows.Forms.MouseButtons.Left) = _
            System.Windows.Forms.MouseButtons.Left Then
            ' e.X and e.Y are form-relative, so shifting by their offset from the press point
            ' keeps the cursor on the same spot.
            Me.Left = Me.Left + (e.X - mousePoint.X)
            Me.Top = Me.Top + (e.Y - mousePoint.Y)
        End If
    End Sub

    Private Sub LA_TEXT_Click(sender As Object, e As EventArgs) Handles LA_TEXT.Click

    End Sub
End Class
