' Drives a running external CAD application through COM automation and Win32 window calls. Every
' window-based helper finds the application's main window by trying the class name in MDRAFCLASS
' first and then the one in MDRAFCLASS2. Other helpers check registry keys to report an installed
' version or launch the executable. DRAW_ANA is the main routine: it repeatedly asks the user for
' a point and draws a threaded-hole mark there (two concentric circles and four crosshair lines).
' When mode is nonzero, it also saves the new entities as a temporary symbol file and reinserts
' them as a symbol at the same point.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Text
Public Class CsMdraf
    Private NERZERO As Double = 0.00000001

    'MDrafSprの変数(Classの10)
    Const GWL_HWNDPARENT As Integer = (-8)
    ''' <summary>
    ''' Window class names looked up in order; the second is tried only when no window of the first
    ''' class exists.
    ''' </summary>
    Private MDRAFCLASS As String = "MDSpt04MainClass"
    Private MDRAFCLASS2 As String = "MDSpt04MainClassOLE"

    '文字列取得ApiのDefine
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function MoveWindow Lib "user32" Alias "MoveWindow" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer


    'これからタイトルを文字列取得
    Private Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    Private Declare Auto Function GetWindowTextLength Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer

    Private InsertFile As String
    Private F_Wari As Boolean
    Const PI As Double = 3.14159265358973
    Public Function GetAppObj() As Object
        Return GetObject(, "MDrafWin.Application")
    End Function
    ''' <summary>
    ''' Truncates X to s decimal places when s &gt; 0, or to a multiple of 10^|s| when s &lt;= 0.
    ''' For example, 3.14159 with s=2 gives Int(314.159)/100 = 3.14, and 1234 with s=-2 gives
    ''' Int(12.34)*100 = 1200. Int floors, so -3.147 with s=2 gives -3.15.
    ''' </summary>
    Private Function RoundDown(ByVal X As Double, ByVal s As Integer) As Double
        Dim sp As Double = 10 ^ Math.Abs(s)
        If s > 0 Then
            ' Counts the characters after "." in the string form of X. If X has no ".", InStr
            ' returns 0 and the whole length is counted, so the value is still truncated (12 with
            ' s=1 stays 12).
            If (Len(CStr(X)) - Len(Left(X, InStr(X, ".")))) <= s Then
                '小数点以下の桁数が有効数字以下なら
                RoundDown = X
            Else
                RoundDown = Int((X * sp)) / sp
            End If
        Else
            RoundDown = Int((X / sp)) * sp
        End If
    End Function
    ''' <summary>
    ''' Checks a fixed series of registry keys in ascending order and lets each later hit overwrite
    ''' the result. The newest installed key therefore wins, and the result is "" when none exist.
    ''' </summary>
    Public Function GET_MDVER() As String
        Dim mdkey As RegistryKey
        GET_MDVER = ""

        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2022\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2022"
            mdkey.Close()
        End If
        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2023\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2023"
            mdkey.Close()
        End If
        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2024\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2024"
            mdkey.Close()
        End If
        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2025\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2025"
            mdkey.Close()
        End If
        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2026\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2026"
            mdkey.Close()
        End If
        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2027\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2027"
            mdkey.Close()
        End If
        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2028\General", False)
        If Not mdkey Is Nothing Then
            GET_MDVER = "2028"
            mdkey.Close()
        End If
    End Function
    Public Function GET_Active_Ver() As String
        'マルチ起動版で、アクテイブなMDrafSpr.WinのVerを取得
        Dim flg As Boolean
        Dim FoundHwnd As Integer = 0
        Dim getText As String
        Dim textLength As Integer
        Dim textBuilder As StringBuilder

        ' Active also brings the window to the foreground, so this lookup changes focus as a side
        ' effect. If that call fails, no title is read.
        flg = Me.Active
        If flg = False Then
            GET_Active_Ver = ""
            Exit Function
        End If

        FoundHwnd = FindWindow(MDRAFCLASS, Nothing)
        If FoundHwnd = 0 Then
            FoundHwnd = FindWindow(MDRAFCLASS2, Nothing)
        End If
        If FoundHwnd = 0 Then
            GET_Active_Ver = ""
            Exit Function
        End If

        ' Vistaからタイトルバーに改行や&が含まれている時にフォームのタイトルを取得できない問題を解決する。
        textLength = GetWindowTextLength(CType(FoundHwnd, IntPtr))
        ' Adds one to the reported title length to leave room for the terminating null that
        ' GetWindowText writes.
        textBuilder = New StringBuilder(textLength + 1)
        GetWindowText(CType(FoundHwnd, IntPtr), textBuilder, textBuilder.Capacity)
        getText = textBuilder.ToString()

        ' Strips the fixed product-name prefix from the title and keeps the next four characters
        ' as the version text.
        GET_Active_Ver = Left(getText.Replace("M-Draf Spirit ", ""), 4)
    End Function
    ''' <summary>
    ''' Reads ExecPath from the first of three keys that exists, then launches the 64-bit executable
    ''' in that folder. It returns False when no key or value is found, or when Shell returns a zero
    ''' process id.
    ''' </summary>
    Public Function Load() As Boolean
        Dim mdkey As RegistryKey
        Dim VerNO As String = ""
        Dim ExecPath As String

        mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2022\General", False)
        If mdkey Is Nothing Then
            mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2023\General", False)
        End If
        If mdkey Is Nothing Then
            mdkey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2024\General", False)
        End If
        If mdkey Is Nothing Then
            Return False
        End If
        ExecPath = mdkey.GetValue("ExecPath")
        mdkey.Close()
        If ExecPath Is Nothing Then
            Return False
        End If
        ' The path is wrapped in quotes so folders containing spaces are launched as a single
        ' argument.
        If Shell("""" & ExecPath & "\MDrafSpr64.exe""") = 0 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Passing True sets the application's Enable property to False, blocking user input to it;
    ''' False re-enables it.
    ''' </summary>
    Public Sub Lock(ByVal sSet As Boolean)
        Dim objMdsprApp As Object

        objMdsprApp = GetAppObj()
        If sSet = True Then
            objMdsprApp.Enable = False
        Else
            objMdsprApp.Enable = True
        End If
        objMdsprApp = Nothing
    End Sub
    ''' <summary>
    ''' Returns True only when a matching window exists and SetForegroundWindow reports success.
    ''' </summary>
    Public Function Active() As Boolean
        Dim FoundHwnd As Integer = 0
        Dim OsStat As Integer
        FoundHwnd = FindWindow(MDRAFCLASS, Nothing)
        If FoundHwnd = 0 Then
            FoundHwnd = FindWindow(MDRAFCLASS2, Nothing)
        End If
        If FoundHwnd = 0 Then
            Return False
        End If
        OsStat = SetForegroundWindow(FoundHwnd)
        If OsStat = 0 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True as soon as either window class is found; nothing is activated.
    ''' </summary>
    Public Function Serch() As Boolean
        Dim FoundHwnd As Integer = 0
        FoundHwnd = FindWindow(MDRAFCLASS, Nothing)
        If FoundHwnd = 0 Then
            FoundHwnd = FindWindow(MDRAFCLASS2, Nothing)
        Else
            Return True
        End If
        If FoundHwnd = 0 Then
            Return False

        Else

            Return True
        End If

    End Function
    ''' <summary>
    ''' Makes the found application window the owner of mHwnd. It returns True whenever that window
    ''' is found, whatever SetWindowLong returns.
    ''' </summary>
    Public Function Child(ByVal mHwnd As Integer) As Boolean
        Dim FoundHwnd As Integer = 0
        Dim OsStat As Integer
        FoundHwnd = FindWindow(MDRAFCLASS, Nothing)
        If FoundHwnd = 0 Then
            FoundHwnd = FindWindow(MDRAFCLASS2, Nothing)
        End If
        If FoundHwnd = 0 Then
            Return False
        End If
        OsStat = SetWindowLong(mHwnd, GWL_HWNDPARENT, FoundHwnd)
        Return True
    End Function
    ''' <summary>
    ''' Loops until the point prompt is cancelled or throws. It returns True if at least one hole
    ''' mark was placed.
    ''' </summary>
    Public Function DRAW_ANA(ByVal mode As Integer, ByVal D As Double, ByVal D1 As Double, ByVal L_LEN As Double, ByVal C1 As Integer, ByVal C2 As Integer, _
    ByVal C3 As Integer, ByVal P1 As Integer, ByVal P2 As Integer, ByVal P3 As Integer, _
    ByVal L1 As Integer, ByVal L2 As Integer, ByVal L3 As Integer, ByVal Lmode As Integer, ByVal LA As Integer, ByVal sName As String) As Boolean
        Dim result As Boolean = False
        Dim objMdsprApp As Object
        Dim objMdspDwg As Object
        Dim objMdspDB As Object
        Dim FlgVar As Boolean
        Dim StrVar As String

        objMdsprApp = GetAppObj()
        objMdspDwg = objMdsprApp.ActiveDocument()
        objMdspDB = objMdspDwg.DB()

        FlgVar = Active()
        ' R1 is the crosshair arm length measured from the centre. For D=10 and L_LEN=1.2, R1=6,
        ' so each line runs 1 past the outer circle of radius 5. When L_LEN=0, the arms stop
        ' exactly at radius D/2.
        Dim R1 As Double = D * L_LEN / 2
        If L_LEN = 0 Then
            R1 = D / 2
        End If
        Dim ip As Double
        Dim jp As Double
        Dim OpRes As Integer
        OpRes = 0
        Do
            objMdspDB.setUndoMode(1)
            objMdspDB.SelOffAll()
            ' Prompt, status line and command name are all refreshed on each pass, before the
            ' point is requested.
            SetStber("挿入点を指示", "挿入位置を指定してください", "ネジ穴作図", "ネジ穴作図")
            Try
                OpRes = objMdspDwg.OpGetPoint(ip, jp)
            Catch ex As Exception
                Exit Do
            End Try
            ' Any result other than 1 from OpGetPoint ends the loop, like an exception does.
            If OpRes <> 1 Then
                Exit Do
            End If
            ' Clears the selection so that only the six entities drawn below are selected;
            ' mode-specific output relies on that selection.
            objMdspDB.SelOffAll()

            Dim ObjId1 As Integer
            Dim ObjId2 As Integer
            Dim ObjId3 As Integer
            Dim ObjId4 As Integer
            Dim ObjId5 As Integer
            Dim ObjId6 As Integer
            Dim Layer As Integer

            ObjId1 = objMdspDB.putCircle(ip, jp, D / 2)
            ' Undo mode is switched to 0 after the first circle and set back to 1 at the end of
            ' each pass.
            objMdspDB.setUndoMode(0)
            Dim ET1 = objMdspDB.GetEntObjAt(ObjId1)
            ET1.Color = C1
            ET1.Pen = P1
            ET1.LType = L1
            Layer = LA
            ' With Lmode 0, the entities go on the document's current default layer; otherwise
            ' they go on layer LA.
            If Lmode = 0 Then Layer = objMdspDB.DefLayer
            ET1.Layer = Layer
            FlgVar = objMdspDB.SelOnEnt(ObjId1)

            ObjId2 = objMdspDB.putCircle(ip, jp, D1 / 2)
            Dim ET2 = objMdspDB.GetEntObjAt(ObjId2)
            ET2.Color = C2
            ET2.Pen = P2
            ET2.LType = L2
            ET2.Layer = Layer
            FlgVar = objMdspDB.SelOnEnt(ObjId2)


            ' The four lines start at the centre and extend R1 left, right, down and up. All four
            ' share colour C3, pen P3 and line type L3.
            ObjId3 = objMdspDB.putLine(ip, jp, ip - (R1), jp)
            Dim ET3 = objMdspDB.GetEntObjAt(ObjId3)
            ET3.Color = C3
            ET3.Pen = P3
            ET3.LType = L3
            ET3.Layer = Layer
            FlgVar = objMdspDB.SelOnEnt(ObjId3)

            ObjId4 = objMdspDB.putLine(ip, jp, ip + (R1), jp)
            Dim ET4 = objMdspDB.GetEntObjAt(ObjId4)
            ET4.Color = C3
            ET4.Pen = P3
            ET4.LType = L3
            ET4.Layer = Layer
            FlgVar = objMdspDB.SelOnEnt(ObjId4)

            ObjId5 = objMdspDB.putLine(ip, jp, ip, jp - (R1))
            Dim ET5 = objMdspDB.GetEntObjAt(ObjId5)
            ET5.Color = C3
            ET5.Pen = P3
            ET5.LType = L3
            ET5.Layer = Layer
            FlgVar = objMdspDB.SelOnEnt(ObjId5)

            ObjId6 = objMdspDB.putLine(ip, jp, ip, jp + (R1))
            Dim ET6 = objMdspDB.GetEntObjAt(ObjId6)
            ET6.Color = C3
            ET6.Pen = P3
            ET6.LType = L3
            ET6.Layer = Layer
            FlgVar = objMdspDB.SelOnEnt(ObjId6)

            'マップファイル出力の場合

            If mode <> 0 Then
                Dim SymName As String
                Dim sFolder As String = ""
                Dim SymOrg(1) As Double
                sFolder = System.IO.Path.GetTempPath()
                ' The symbol file is named from sName and placed in the user's temp folder. A
                ' backslash is added only when the temp path lacks one.
                StrVar = sName & ".SYD"
                If sFolder.EndsWith("\") = False Then
                    SymName = sFolder & "\" & StrVar
                Else
                    SymName = sFolder & StrVar
                End If
                SymOrg(0) = ip
                SymOrg(1) = jp
                ' The selected entities are saved with the picked point as the symbol origin, then
                ' removed with CmdSDel, so the reinserted symbol replaces them in the same place.
                OpRes = objMdspDwg.SaveSymb(SymName, SymOrg, False)
                objMdspDB.CmdSDel()
                objMdspDB.setUndoMode(0)
                Dim cLayer As Integer = 1
                Layer = LA
                ' With Lmode 1, the default layer is switched to LA for the insertion and restored
                ' afterwards. cLayer's initial 1 is used only if that branch runs.
                If Lmode = 0 Then
                    Layer = objMdspDB.DefLayer
                Else
                    cLayer = objMdspDB.DefLayer
                    objMdspDB.DefLayer = Layer
                End If

                ' Modes 1 and 2 use putSymbEx and differ only in its last flag. Any other nonzero
                ' mode uses plain putSymb. All three insert at scale 1 and angle 0.
                If mode = 1 Then    'レイヤオーバーライトの場合
                    objMdspDB.putSymbEx(SymName, SymOrg, 1.0#, 0.0#, 0, True, False)
                ElseIf mode = 2 Then
                    objMdspDB.putSymbEx(SymName, SymOrg, 1.0#, 0.0#, 0, True, True)
                Else
                    objMdspDB.putSymb(SymName, SymOrg, 1.0#, 0.0#, 0, True)
                End If
                objMdspDB.setUndoMode(0)
                ' Deletes the temporary symbol file once it has been inserted, so each pass writes
                ' and removes its own file.
                Kill(SymName)
                If Lmode = 1 Then
                    objMdspDB.DefLayer = cLayer
                End If
            End If
            result = True
            objMdspDB.setUndoMode(1)
        Loop
        ' Runs once after the loop: redraws, returns the application to its default operation, and
        ' releases the application COM object.
        objMdspDwg.ReDrawAll()
        objMdspDwg.OpToDefault()
        objMdspDB = Nothing
        objMdspDwg = Nothing
        System.Runtime.InteropServices.Marshal.ReleaseComObject(objMdsprApp)
        objMdsprApp = Nothing
        Return result
    End Function
    ''' <summary>
    ''' Sets the prompt, status line and command-name fields of the running application, then
    ''' releases its COM reference.
    ''' </summary>
    Public Sub SetStber(ByRef Msg1 As String, ByRef Msg2 As String, ByRef Msg3 As String, ByRef Msg4 As String)
        Dim objMdspApp As Object
        objMdspApp = GetAppObj()
        With objMdspApp
            .SetPrompt(Msg1)  ' ステータスバー表示
            .SetStatLine(Msg2)
            .SetCmdName(Msg3, Msg4)   'タスク番号設定
        End With
        Marshal.ReleaseComObject(objMdspApp)
        objMdspApp = Nothing
    End Sub
End Class
