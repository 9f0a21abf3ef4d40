' Holds the state and helpers that the form shares. It keeps module-level COM references to the
' application, its active document and its drawing database, along with Win32 declarations for
' window placement and INI access. GetAppObj obtains the application object by ProgID through
' GetObject, and MdrafEnable uses it to make the application visible. GetAppFile builds paths
' under the style folder found by GetM_DrafStPath, which ends the process when the registry data
' is absent. LanrilorSetStber sends status and command-bar text through the shared AppObj, so
' cmdOK_Click assigns AppObj before any prompt is shown.
Imports System.Runtime.InteropServices
Imports System.IO

Module MkitGlobal

    Public G_PROG_TITLE As String = "新JIS対応 仕上げ記号"
    Public AppObj As Object
    Public DocObj As Object
    Public DbObj As Object
    Public BW_MODE As Boolean = False
    Public gJISOK As Boolean

    Public gTxStyleName As String
    Public gStSwtch As Boolean

    ''2.4
    Public gSh As Double
    Public gSw As Double
    Public gShh As Double
    Public gRitu As Double

    ''追０３
    Public gstrPrm1 As String ''パラメータ１（スタイルに設定されている1st文字）
    Public gstrPrm2 As String ''パラメータ２（スタイルに設定されている2nd文字）
    Public gstrSuzimeb As String ''寸法のみ入力用（＠＠を文字に置き換え）

    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOZORDER As Integer = &H4
    Public Const SWP_NOREDRAW As Integer = &H8
    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_DRAWFRAME As Integer = &H20
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public Const SWP_HIDEWINDOW As Integer = &H80
    Public Const SWP_NOCOPYBITS As Integer = &H100
    Public Const SWP_NOREPOSITION As Integer = &H200

    Public Const HWND_TOP As Short = 0
    Public Const HWND_BOTTOM As Short = 1
    Public Const HWND_TOPMOST As Short = -1
    Public Const HWND_NOTOPMOST As Short = -2

    Public Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''--------------------------------------------------------------------------
    ''   関数名 : GetAppObj
    ''   機能  : アプリケーションオブジェクトを返す。
    ''   戻り  : アプリケーションオブジェクト
    ''--------------------------------------------------------------------------
    Function GetAppObj() As Object

        GetAppObj = GetObject("", "MDrafWin.Application")

    End Function

    Public Sub MdrafEnable(ByRef Flg As Boolean)
        ' This local shadows the module-level AppObj, so only this temporary reference is released
        ' at the end and the shared one is left as it is.
        Dim AppObj As Object
        AppObj = GetAppObj()
        ' Only True has an effect; with False the object is fetched and released without touching
        ' visibility, which is how the form's Load handler calls it.
        If Flg Then
            AppObj.Visible = True
        End If
        AppObj = Nothing
    End Sub


    '' 2.4新規追加
    ''   共通部品系
    '' M-Draf Spiritインストールフォルダパス取得 (3/8:テンプレートインストール先変更）
    Function GetM_DrafStPath() As String
        Dim strPath As String = ""
        ' The newer version's key is tried first, and the older one only when the newer is absent;
        ' both are opened read-only.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2024\General", False)
        If (key Is Nothing) Then
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2023\General", False)
            If (key Is Nothing) Then
                MsgBox("Spirit2024/Spirit2023が正常にインストールされていません。" & vbLf & "再インストールを行って下さい。")
                End
            End If
        End If

        strPath = key.GetValue("StylePath")
        key.Close()
        ' A missing StylePath value comes back as Nothing, and End then stops the whole process
        ' instead of returning an empty path.
        If (strPath Is Nothing) Then
            MsgBox("Spirit2024/Spirit2023が正常にインストールされていません。" & vbLf & "再インストールを行って下さい。")
            End
        End If
        GetM_DrafStPath = Trim(strPath)
    End Function

    Public Declare Function GetPrivateProfileString _
      Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" _
        (ByVal lpAppName As String, _
        ByVal lpKeyName As String, ByVal lpDefault As String, _
        ByVal lpReturnedString As String, ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    Public Declare Function WritePrivateProfileString _
    Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" _
    (ByVal lpAppName As String, _
    ByVal lpKeyName As String, ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    '//////////////////////////////////////////////////////////////////////////////*
    '*
    '*     機能 : INIファイルの読み込み               
    '*     引数 : 1 : セクション
    '*            2 : KEY
    '*            3 : INIファイル名
    '*     戻値 : 設定されている値を返す
    '*
    '//////////////////////////////////////////////////////////////////////////////*
    Public Function GetINIString(ByVal Section As String, ByVal Key As String _
        , ByVal iniName As String, Optional ByVal strRetFalse As String = "") As String

        Dim ret As String
        ' The buffer holds 255 characters and the same size goes in nSize, so the API truncates
        ' longer values to fit.
        ret = New String(" ", 255)
        Dim defstr As String

        defstr = ""

        GetPrivateProfileString(Section, Key, defstr, ret, 255, iniName)
        ' The API ends the value with a NUL, and everything from it on is cut: for the value abc,
        ' InStr finds the NUL at 4 and Left keeps 3 characters.
        GetINIString = Microsoft.VisualBasic.Left(ret, InStr(ret, vbNullChar) - 1)
        ' A missing key and an empty value both read as an empty string, so either one is replaced
        ' by strRetFalse.
        If GetINIString = "" Then GetINIString = strRetFalse

    End Function

    '*
    '*      機能 : INIファイルの書き込み               
    '*      引数 : 1 : セクション
    '*             2 : KEY
    '*             3 : 書き込む値
    '*             4 : INIファイル名
    '*      戻値 : 成功(True)・失敗(False)
    '*
    '/////////////////////////////////////////////////////////////////////////////;
    Public Function SetINIString(ByVal Section As String, ByVal Key As String _
            , ByVal str As String, ByVal iniName As String) As Boolean

        ' WritePrivateProfileString returns 0 on failure and nonzero on success.
        If WritePrivateProfileString(Section, Key, str, iniName) = 0 Then
            SetINIString = False
        Else
            SetINIString = True
        End If

    End Function

    '//////////////////////////////////////////////////////////////////////////////*
    '*
    '*     機能 : ファイルのパスを含むファイル名を返す
    '*     引数 : 1:ファイル名
    '*     戻値 : フルパスを返す 
    '*
    '//////////////////////////////////////////////////////////////////////////////*
    Function GetAppFile(ByRef strFileName As String) As String

        ' The registry lookup runs again on every call, so a missing installation ends the process
        ' here as well.
        GetAppFile = GetM_DrafStPath() & "\" & strFileName

    End Function

    Public Sub LanrilorSetStber(ByRef Msg1 As String, ByRef Msg2 As String, ByRef msg3 As String, ByRef Msg4 As String)

        AppObj.SetPrompt(Msg1)              ''ステータスバーメッセージ１
        AppObj.SetStatLine(Msg2)       ''ステータスバーメッセージ２ (M-Draf)
        AppObj.SetCmdName(msg3, Msg4)     ''MDrafのコマンドバーを設定

    End Sub

    Public Function GetAppPath() As String
        ' Location is the full path of the running assembly file, and only its directory is
        ' returned.
        Dim appPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        GetAppPath = System.IO.Path.GetDirectoryName(appPath)
    End Function

End Module
