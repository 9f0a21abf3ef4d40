''' <summary>
''' Finds the drawing application's main window among the top-level windows and brings it to the
''' front. GetWMFrameWind starts at the foreground window and walks down the window order, comparing
''' the first 13 characters of each caption with a fixed prefix. WMActive calls it and returns False
''' when no window matched. Otherwise it calls SetForegroundWindow on the handle it found and
''' returns True. Window handles are kept as 32-bit Integers throughout these declarations.
''' </summary>
Class CLanrilor
    '32ビット API宣言 ================

    Private Structure rect

        Dim Left As Integer

        Dim Top As Integer

        Dim Right As Integer

        Dim Bottom As Integer

    End Structure

    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Function GetNextWindow Lib "user32" Alias "GetWindow" (ByVal hwnd As Integer, ByVal wFlag As Integer) As Integer
    Private Declare Function GetWindowRect Lib "user32" Alias "GetWindowRect" (ByVal hwnd As Integer, ByRef lpRect As rect) As Integer
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer ''2.4新規追加
    Private Declare Function GetClientRect Lib "user32" Alias "GetClientRect" (ByVal hwnd As Integer, ByRef lpRect As rect) As Integer ''2.4新規追加
    Private Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As Integer) As Integer ''2.4新規追加

    ''' <summary>
    ''' GetWindow flag that asks for the next window below the given one in Z order.
    ''' </summary>
    Const GW_HWNDNEXT As Short = 2

    ''--------------------------------------------------------------
    ''   WMのアクティブ
    ''--------------------------------------------------------------
    Private Function GetWMFrameWind() As Integer
        Dim strCaption As String = New String(Chr(0), 256)
        Dim hwndWM As Integer = GetForegroundWindow()

        ' The walk stops either on a caption match or when GetWindow returns 0 past the last
        ' window, and in that case 0 is returned.
        While (hwndWM <> 0)

            Call GetWindowText(hwndWM, strCaption, 256)
            If Microsoft.VisualBasic.Left(strCaption, 13) = "M-Draf Spirit" Then Exit While
            hwndWM = GetNextWindow(hwndWM, GW_HWNDNEXT)
        End While


        ' Returning 0 is the only not-found signal that WMActive checks.
        GetWMFrameWind = hwndWM

    End Function
    Public Function WMActive() As Boolean
        Dim lWindHndl As Integer
        lWindHndl = GetWMFrameWind()
        If lWindHndl = 0 Then
            WMActive = False
            Exit Function
        End If

        Dim strCaption As String = New String(Chr(0), 255)
        Dim IRet As Integer = GetWindowText(lWindHndl, strCaption, 255)
        If IRet = 0 Then
            WMActive = False
        End If

        SetForegroundWindow(lWindHndl)   ''ウインドウのフォーカスを設定
        WMActive = True

    End Function

End Class
