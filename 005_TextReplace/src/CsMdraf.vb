' Wraps a running external drawing application for a Windows Forms program: it starts the
' executable found through a per-user registry entry, finds its main window by one of two window
' class names, and drives it through late-bound COM objects from GetAppObj. The window helpers
' repeat the same two-class FindWindow lookup, while the COM helpers fetch a fresh application
' object on each call. TextReplace is the interactive command: it unlocks the application through
' MdrafEnable(True), has the user pick two text-bearing entities of matching kind, swaps their
' strings, and repeats until a cancel or pick error, which calls MdrafEnable(False). Option Strict
' Off is what allows the late-bound member calls on Object.
Option Strict Off
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Imaging

Public Class CsMdraf

    ''' <summary>
    ''' Window handles are declared as Integer and passed straight back into SetForegroundWindow and
    ''' SetWindowLong; zero from FindWindow means no window of that class exists.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32" _
                 Alias "SetWindowLongA" (ByVal hwnd As Integer, _
                                         ByVal nIndex As Integer, _
                                         ByVal dwNewLong As Integer) As Integer
    ''' <summary>
    ''' Index -8 makes SetWindowLong set the owner window of a top-level window, which Child uses to
    ''' keep a form tied to the application window.
    ''' </summary>
    Private Const GWL_HWNDPARENT = -8
    ''' <summary>
    ''' The main window is looked up under this class first and under MDRAFCLASS2 only when this one
    ''' is not found, in every lookup method below.
    ''' </summary>
    Private MDRAFCLASS As String = "MDSpt04MainClass"
    Private MDRAFCLASS2 As String = "MDSpt04MainClassOLE"
    Private Const PI As Double = 3.14159265358973

    Private Function GetAppObj() As Object
        ' GetObject with an omitted path attaches to an instance that is already running and does
        ' not start one, so Load must have run first.
        GetAppObj = GetObject(, "MDrafWin.Application")
    End Function

    '///////////////////////////////////////////////////////////////////////////
    '/////////////////////////////  基本的な関数  //////////////////////////////
    '///////////////////////////////////////////////////////////////////////////
    'Nを小数点第何位で丸めるかを計算
    Private Function RoundDown(ByVal X As Double, ByVal s As Integer) As Double

        Dim anN As Double
        Dim N As Double

        ' Truncates X to s decimal places when s is positive, or to a multiple of 10^|s| when s is
        ' zero or negative; for example X = 3.14159, s = 2 gives N = 100, Int(314.159) = 314 and
        ' 3.14, while X = 1234, s = -2 gives Int(12.34) * 100 = 1200.
        N = 10 ^ Math.Abs(s)

        If s > 0 Then
            ' Counts the characters after the decimal point in the string form; for X = 3.1 and s
            ' = 2 that is 3 - 2 = 1, so X is returned unchanged, and with no "." at all the whole
            ' length is counted, so 5 comes back as 5.
            If Len(CStr(X)) - Len(Left(CStr(X), InStr(CStr(X), "."))) <= s Then
                RoundDown = X
                Exit Function
            End If
            ' Int rounds toward negative infinity, so negative values move away from zero:
            ' -3.14159 with s = 2 gives Int(-314.159) = -315 and -3.15.
            anN = Int(X * N)
            RoundDown = anN / N
        Else
            anN = Int(X / N)
            RoundDown = anN * N
        End If
    End Function

    'プログラム起動
    Function Load() As Boolean

        Dim MDRKEY As String
        ' The key is opened read-only; a missing key, a missing ExecPath value or a missing
        ' executable each return False before anything is started.
        Dim objReg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2021\General", False)
        If objReg Is Nothing Then
            Load = False
            Exit Function
        End If

        MDRKEY = CStr(objReg.GetValue("ExecPath"))
        objReg.Close()
        If MDRKEY Is Nothing Then
            Load = False
            Exit Function
        End If

        Dim MDRAF As String
        MDRAF = MDRKEY & "\MDrafSpr64.exe"
        If Not File.Exists(MDRAF) Then
            Load = False
            Exit Function
        End If

        ' Shell returns the new process ID without waiting for the program to finish, so zero is
        ' treated as a failed start and the application may still be loading when True is
        ' returned.
        If Shell("""" & MDRAF & """", AppWinStyle.MinimizedFocus) = 0 Then
            Load = False
            Exit Function
        End If
        Load = True

    End Function
    'ロック
    Public Sub Lock(ByVal sSet As Boolean)

        ' sSet True turns the application's Enable property off and False turns it back on.
        Dim App As Object = GetAppObj()
        If sSet = True Then
            App.Enable = False
        Else
            App.Enable = True
        End If
        App = Nothing

    End Sub
    '入力クラス接続
    Public Function Active() As Boolean

        Dim hWnd As Integer

        hWnd = FindWindow(MDRAFCLASS, vbNullString)

        If hWnd = 0 Then
            hWnd = FindWindow(MDRAFCLASS2, vbNullString)
            If hWnd = 0 Then
                Active = False
                Exit Function
            End If
        End If

        ' Returns False when the window is found but cannot be brought to the foreground.
        If SetForegroundWindow(hWnd) = 0 Then
            Active = False
            Exit Function
        End If
        Active = True

    End Function

    ''' <summary>
    ''' Only reports whether a main window of either class exists; nothing is activated.
    ''' </summary>
    Public Function Serch() As Boolean

        Dim hWnd As Integer

        hWnd = FindWindow(MDRAFCLASS, vbNullString)

        If hWnd = 0 Then
            hWnd = FindWindow(MDRAFCLASS2, vbNullString)
        Else
            Serch = True
            Exit Function
        End If

        If hWnd = 0 Then
            Serch = False
            Exit Function
        End If
        Serch = True
    End Function

    ''' <summary>
    ''' Makes the application's main window the owner of the window mHwnd; the return value of
    ''' SetWindowLong is not checked, so True only means the main window was found.
    ''' </summary>
    Public Function Child(ByVal mHwnd As Integer) As Boolean

        Dim hWnd As Integer

        hWnd = FindWindow(MDRAFCLASS, vbNullString)
        If hWnd = 0 Then
            hWnd = FindWindow(MDRAFCLASS2, vbNullString)
            If hWnd = 0 Then
                Child = False
                Exit Function
            End If
        End If
        Call SetWindowLong(mHwnd, GWL_HWNDPARENT, hWnd)
        Child = True

    End Function

    '画像ファイル入力(イメージにしてしまう)
    Public Function GetFileImage(ByVal lpszInFile As String, ByVal lpszOutFile As String) As Boolean

        Dim App As Object
        Dim Doc As Object
        Dim Db As Object

        App = GetAppObj()
        ' A new document is created only when the application is visible with no documents open;
        ' in every other case the active document receives the image.
        If App.Visible = True And App.DocCount = 0 Then
            Doc = App.NewDocument
        Else
            Doc = App.ActiveDocument
        End If
        Db = Doc.WorkDB
        ' picBmp is given both the input and output file names; its result is not read, so
        ' GetFileImage returns True whenever no exception is thrown.
        Db.picBmp(lpszInFile, lpszOutFile)

        System.Runtime.InteropServices.Marshal.ReleaseComObject(App)
        App = Nothing
        GetFileImage = True

    End Function

    ''' <summary>
    ''' Returns the result of the application's OpenFile as the Boolean.
    ''' </summary>
    Public Function Open(ByVal F_Name As String) As Boolean

        Dim App As Object = GetAppObj()

        Open = App.OpenFile(F_Name)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(App)
        App = Nothing

    End Function

    ''' <summary>
    ''' Returns -1 instead of 0 when neither window class is found, so callers must test for -1.
    ''' </summary>
    Public Function GET_HWND() As Integer

        Dim hWnd As Integer

        hWnd = FindWindow(MDRAFCLASS, vbNullString)

        If hWnd = 0 Then
            hWnd = FindWindow(MDRAFCLASS2, vbNullString)
            If hWnd = 0 Then
                GET_HWND = -1
                Exit Function
            End If
        End If
        GET_HWND = hWnd
    End Function

    ''' <summary>
    ''' Reports the application's cmdEnable flag, the same check TextReplace makes before starting.
    ''' </summary>
    Public Function Check_Mdraf() As Boolean

        Dim App As Object

        Check_Mdraf = False

        App = GetAppObj()
        Check_Mdraf = App.cmdEnable
        System.Runtime.InteropServices.Marshal.ReleaseComObject(App)
        App = Nothing

    End Function

    Public Sub TextReplace()

        Dim ReturnFlag As Short
        Dim Pt_EntID As Integer
        Dim Line_EntID As Integer
        Dim Pts(10) As Double
        Dim Wk_Pts(4) As Double
        Dim beforeEntID As Integer
        Dim beforeEnt As Object
        Dim beforeTextFlag As Integer
        Dim afterEntID As Integer
        Dim afterEnt As Object
        Dim Ent_Type As Integer
        Dim Hit_Flg As Boolean
        Dim Frm As fmhelp
        Dim before_str As String
        Dim after_str As String
        Dim before_Point As Vector
        Dim after_Point As Vector
        Dim it As Vector
        Dim ib As Vector

        '使用可能にする
        Call MdrafEnable(True)

        ' The application, document and database objects are held in AppObj, DocObj and DbObj for
        ' the whole command.
        AppObj = GetAppObj()
        AppObj.SetWndForeground()
        AppObj.Visible = True
        ' When commands cannot run, the application is relocked and the command ends before any
        ' pick.
        If AppObj.cmdEnable = False Then
            MsgBox("M-Draf Spiritは、コマンドが実行できない状態にあります！！！", MsgBoxStyle.Critical, "文字入替")
            Call MdrafEnable(False)
            Exit Sub
        End If
        DocObj = AppObj.ActiveDocument
        DbObj = DocObj.DB

        'メインループ
        Hit_Flg = False
        ' Each pass swaps one pair of strings; the loop only ends through a cancel or pick error
        ' on the first pick, or a pick error on the second.
        While True

            '入替対象となる文字列を持つ要素の指定-------------------------------------
            Frm = New fmhelp
            ' Clearing the selection at the start of each pass leaves only the entities selected
            ' below, which the later string replacement acts on.
            DbObj.SelOffAll()
            Call LanrilorSetStber("入替元文字列を指定して下さい", "入替元文字列を指定して下さい", "文字入替", "文字入替")
            Frm.Set_Help_TX("入替元文字列を持つ要素を指定して下さい。（右ボタンで終了）")
            Frm.Show()
            Try
                ' OpGetPoint returns 1 for a picked point. Any other result, or an error, ends the
                ' command and re-locks through MdrafEnable(False).
                ReturnFlag = DocObj.OpGetPoint(before_Point.x, before_Point.y)
            Catch ex As Exception
                Frm.Close()
                DocObj.OpToDefault()
                Call MdrafEnable(False)
                Exit While
            End Try
            Frm.Close()
            ' A right-click or other non-1 result on the first pick clears the shared objects,
            ' relocks and ends the command.
            If ReturnFlag <> 1 Then
                DocObj.OpToDefault()
                DbObj = Nothing
                DocObj = Nothing
                AppObj = Nothing
                Call MdrafEnable(False)
                Exit Sub
            End If
            Pts(0) = before_Point.x
            Pts(1) = before_Point.y
            '入替元文字列を持つエンティティを探す
            Dim FindBeforeEnt_String As Object
            ' The same pick is searched twice, with 10 and with 42, each through a fresh attribute
            ' object whose Const is 1; the second object is reused by both searches in the inner
            ' Do loop.
            FindBeforeEnt_String = DbObj.NewEntAttr
            FindBeforeEnt_String.Const = 1
            Pt_EntID = DbObj.FindEntPoint(FindBeforeEnt_String, 10, Pts)
            '入替元の文字列を持つ引出線を探す
            FindBeforeEnt_String = DbObj.NewEntAttr
            FindBeforeEnt_String.Const = 1
            Line_EntID = DbObj.FindEntPoint(FindBeforeEnt_String, 42, Pts)

            ' When neither search finds anything the user is asked to pick again from the top of
            ' the loop.
            If (Pt_EntID < 0 And Line_EntID < 0) Then
                MsgBox("文字列を持つ対象の要素が見つかりませんでした。", MsgBoxStyle.Exclamation, "文字入替")
                Continue While
            End If

            '文字列のあるエンティティを探す----------------------------------------
            beforeEntID = -1
            Hit_Flg = False
            'バルーン、立ち消えて線、フリーフェイスの場合
            If Pt_EntID >= 0 Then
                beforeEnt = DbObj.GetEntObjAt(Pt_EntID)
                beforeEnt.GetTextBox(Wk_Pts)
                ' Wk_Pts holds the text box as minimum x, minimum y, maximum x, maximum y; a pick
                ' at (3, 4) hits a box from (0, 0) to (10, 5), so finding an entity near the point
                ' is not enough on its own.
                If before_Point.x >= Wk_Pts(0) And before_Point.x <= Wk_Pts(2) And before_Point.y >= Wk_Pts(1) And before_Point.y <= Wk_Pts(3) Then
                    ReturnFlag = beforeEnt.GetPoints(Pts)
                    beforeEntID = Pt_EntID
                    it.x = Pts(0)
                    it.y = Pts(1)
                    beforeTextFlag = 10
                    Hit_Flg = True
                End If
            End If
            '引出線が選択された場合
            If Line_EntID >= 0 Then
                ' For the 42 result the reference point is taken from Pts(2) and Pts(3), and
                ' beforeTextFlag records its EntType instead of 10.
                afterEnt = DbObj.GetEntObjAt(Line_EntID)
                afterEnt.GetTextBox(Wk_Pts)
                Ent_Type = afterEnt.EntType
                If before_Point.x >= Wk_Pts(0) And before_Point.x <= Wk_Pts(2) And before_Point.y >= Wk_Pts(1) And before_Point.y <= Wk_Pts(3) Then
                    ReturnFlag = afterEnt.GetPoints(Pts)
                    ib.x = Pts(2)
                    ib.y = Pts(3)
                    If Hit_Flg = False Then
                        Hit_Flg = True
                        beforeEntID = Line_EntID
                        it = ib
                        beforeTextFlag = afterEnt.EntType
                    Else
                        ' When both text boxes contain the pick, the entity whose reference point
                        ' is nearer wins by mdsVclcVecLeng; with distances 5 for it and 3 for ib
                        ' the 42 entity is chosen, and on a tie the 10 entity stays because the
                        ' test is strict.
                        Dim b As Vector
                        b = mdsVclcSubVec(it, before_Point)
                        Dim t As Vector
                        t = mdsVclcSubVec(ib, before_Point)
                        If mdsVclcVecLeng(t) < mdsVclcVecLeng(b) Then
                            beforeEntID = Line_EntID
                            it = ib
                            beforeTextFlag = afterEnt.EntType
                        End If
                    End If
                End If
            End If

            If beforeEntID < 0 Then
                MsgBox("文字列を持つ対象の要素が見つかりませんでした。", MsgBoxStyle.Exclamation, "文字入替")
                Continue While
            End If

            ' The chosen source entity stays selected and is redrawn so the user can see it while
            ' picking the target.
            ReturnFlag = DbObj.SelOnEnt(beforeEntID)
            DocObj.ReDrawAll()

            '入替先文字列を持つエンティティを選択 
            Do
                Dim afterFrm As fmhelp
                afterFrm = New fmhelp
                Call LanrilorSetStber("入替先文字列を指定して下さい", "入替先文字列を指定して下さい", "文字入替", "文字入替")
                afterFrm.Set_Help_TX("入替先文字列を持つ要素を指定して下さい。（右ボタンで戻り）")
                afterFrm.Show()
                Try
                    ReturnFlag = DocObj.OpGetPoint(before_Point.x, before_Point.y)
                Catch ex As Exception
                    ReturnFlag = DbObj.SelOffEnt(beforeEntID)
                    DocObj.ReDrawAll()
                    afterFrm.Close()
                    Call MdrafEnable(False)
                    Exit Sub
                End Try
                afterFrm.Close()
                ' A right-click on the second pick deselects the source and returns to the first
                ' pick instead of ending the command.
                If ReturnFlag <> 1 Then
                    ReturnFlag = DbObj.SelOffEnt(beforeEntID)
                    DocObj.ReDrawAll()
                    Continue While
                End If
                Pts(0) = before_Point.x
                Pts(1) = before_Point.y
                ' The target must match the source kind: a 10 source is searched with 10, a source
                ' of EntType 22 needs a 42 result of EntType 22, and any other source needs a 42
                ' result that is not EntType 22.
                afterEntID = -1

                '選択されたものが文字を持つエンティティの場合-----------------
                If beforeTextFlag = 10 Then
                    '文字列を持つエンティティを探す
                    Pt_EntID = DbObj.FindEntPoint(FindBeforeEnt_String, 10, Pts)
                    ' Continue Do repeats only the target pick, keeping the chosen source.
                    If Pt_EntID < 0 Then
                        MsgBox("文字列を持つ対象の要素が見つかりませんでした。", MsgBoxStyle.Exclamation, "文字入替")
                        Continue Do
                    End If
                    beforeEnt = DbObj.GetEntObjAt(Pt_EntID)
                    beforeEnt.GetTextBox(Wk_Pts)
                    If before_Point.x >= Wk_Pts(0) And before_Point.x <= Wk_Pts(2) And before_Point.y >= Wk_Pts(1) And before_Point.y <= Wk_Pts(3) Then
                        ReturnFlag = beforeEnt.GetPoints(Pts)
                        afterEntID = Pt_EntID
                        If beforeTextFlag = 10 Then
                            after_Point.x = Pts(0)
                            after_Point.y = Pts(1)
                        End If
                    End If
                    '選択されたものが文字付き引出線の場合---------------------------
                ElseIf beforeTextFlag = 22 Then
                    '引出線を探す
                    Line_EntID = DbObj.FindEntPoint(FindBeforeEnt_String, 42, Pts)
                    If Line_EntID < 0 Then
                        MsgBox("文字列を持つ対象の要素が見つかりませんでした。", MsgBoxStyle.Exclamation, "文字入替")
                        Continue Do
                    End If
                    afterEnt = DbObj.GetEntObjAt(Line_EntID)
                    Ent_Type = afterEnt.EntType
                    afterEnt.GetTextBox(Wk_Pts)
                    If before_Point.x >= Wk_Pts(0) And before_Point.x <= Wk_Pts(2) And before_Point.y >= Wk_Pts(1) And before_Point.y <= Wk_Pts(3) Then
                        ' Rejects a target of a different kind and asks again without leaving the
                        ' target loop.
                        If afterEnt.EntType <> 22 Then
                            MsgBox("文字付引出線を指定してください。", MsgBoxStyle.Exclamation)
                            Continue Do
                        End If
                        ReturnFlag = afterEnt.GetPoints(Pts)
                        afterEntID = Line_EntID
                        after_Point.x = Pts(2)
                        after_Point.y = Pts(3)
                    End If
                Else
                    '引出線を探す
                    Line_EntID = DbObj.FindEntPoint(FindBeforeEnt_String, 42, Pts)
                    If Line_EntID < 0 Then
                        MsgBox("文字列を持つ対象の要素が見つかりませんでした。", MsgBoxStyle.Exclamation, "文字入替")
                        Continue Do
                    End If

                    '文字列のあるエンティティを探す
                    If Line_EntID >= 0 Then
                        beforeEnt = DbObj.GetEntObjAt(Line_EntID)
                        beforeEnt.GetTextBox(Wk_Pts)
                        If before_Point.x >= Wk_Pts(0) And before_Point.x <= Wk_Pts(2) And before_Point.y >= Wk_Pts(1) And before_Point.y <= Wk_Pts(3) Then
                            If beforeEnt.EntType = 22 Then
                                MsgBox("バルーン、マーカーを指定してください。", MsgBoxStyle.Exclamation)
                                Continue Do
                            End If
                            ReturnFlag = beforeEnt.GetPoints(Pts)
                            afterEntID = Line_EntID
                            after_Point.x = Pts(2)
                            after_Point.y = Pts(3)
                        End If
                    End If
                End If

                ' afterEntID stays -1 when the target's text box does not contain the pick, which
                ' shows the message and repeats the target pick.
                If afterEntID >= 0 Then Exit Do
                '引出線を含め、見つからなかった場合
                MsgBox("入替元文字列を持つ要素と同じ対象の要素が見つかりませんでした。", MsgBoxStyle.Exclamation, "文字入替")
            Loop
            '入替を行う----------------------------------------------------------
            before_str = ""
            after_str = ""
            '文字列の取得
            beforeEnt = DbObj.GetEntObjAt(beforeEntID)
            ' Both strings are read before either entity is changed, so the second write still
            ' uses the source's original text.
            ReturnFlag = beforeEnt.GetString(before_str)
            afterEnt = DbObj.GetEntObjAt(afterEntID)
            ReturnFlag = afterEnt.GetString(after_str)

            'アンドゥの始まり
            DbObj.SetUndoMode(1)
            ''入替先に検索文字列を転記
            ReturnFlag = DbObj.SelOnEnt(beforeEntID)
            ' CmdSChxStr takes no entity ID, so each replacement is aimed by selecting just that
            ' entity and deselecting it afterwards.
            beforeEnt = DbObj.GetEntObjAt(beforeEntID)
            ReturnFlag = DbObj.CmdSChxStr(after_str)
            ReturnFlag = DbObj.SelOffEnt(beforeEntID)

            '入替元に変換文字列を転記
            ReturnFlag = DbObj.SelOnEnt(afterEntID)
            ' Undo mode is set to 1 before the first replacement, to 0 before the second and back
            ' to 1 after both.
            DbObj.SetUndoMode(0)
            afterEnt = DbObj.GetEntObjAt(afterEntID)
            ReturnFlag = DbObj.CmdSChxStr(before_str)
            ReturnFlag = DbObj.SelOffEnt(afterEntID)

            ' After the redraw the loop starts the next pair with a new first pick.
            DbObj.SetUndoMode(1)
            DocObj.ReDrawAll()

        End While

    End Sub

End Class
