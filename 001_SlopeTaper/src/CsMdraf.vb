' Links this add-in to a running drafting application, then computes and draws a slope-taper
' marker. Load starts the application from a folder stored in the current user's registry. Serch,
' Active and Child find its main window by one of two class names. Lock, SetStber and DRAW_Taper
' work through the COM object from GetAppObj. Calc_TX or Calc_TX2 compares how the two ends of a
' second segment lie against a first segment, returns a "1:" ratio text, and leaves a triangle
' scaled by G_ww in simP1 to simP3. DRAW_Taper reads those shared points, so one of these must run
' before it.
Option Explicit On
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Public Class CsMdraf

    Private Declare Function FindWindow Lib "user32" Alias _
        "FindWindowA" (ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Integer

    Private Declare Function SetForegroundWindow Lib "user32" ( _
        ByVal hwnd As Integer) As Integer

    Private Declare Function SetWindowLong Lib "user32" Alias _
        "SetWindowLongA" (ByVal hwnd As Integer, ByVal _
        nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer


    ''' <summary>
    ''' Index that makes SetWindowLong replace the owner of a top-level window; Child uses it.
    ''' </summary>
    Const GWL_HWNDPARENT As Integer = -8

    ''' <summary>
    ''' Tolerance below which the two end values in Calc_TX and Calc_TX2 count as equal.
    ''' </summary>
    Dim NERZERO As Double = 0.00000001
    ''' <summary>
    ''' Class name of the application's main window; the OLE variant below is searched only when
    ''' this one is not found.
    ''' </summary>
    Private MDRAFCLASS As String = "MDSpt04MainClass"

    Private MDRAFCLASS2 As String = "MDSpt04MainClassOLE"

    Private InsertFile As String
    Private F_Wari As Boolean
    Const PI As Double = 3.14159265358973
    ''' <summary>
    ''' Size factor for the marker: the long side of the triangle is G_ww * 3 and the short side is
    ''' G_ww. At the default of 0, all three points fall on the origin.
    ''' </summary>
    Public G_ww As Double = 0

#Disable Warning BC42105 ' 関数は、すべてのコード パスで値を返すとは限りません。
    ''' <summary>
    ''' GetObject with no path attaches to an instance that is already running rather than starting
    ''' one, so every caller here needs the application open.
    ''' </summary>
    Public Function GetAppObj()
        GetAppObj = GetObject(, "MDrafWin.Application")
    End Function
#Enable Warning BC42105 ' 関数は、すべてのコード パスで値を返すとは限りません。

    ''' <summary>
    ''' Truncates X toward negative infinity at s decimals; a negative s truncates to tens, hundreds
    ''' and so on. For example, X = 3.14159 and s = 2 has 5 decimals, which is more than 2, so
    ''' Int(314.159) / 100 gives 3.14. For X = -3.14159, Int(-314.159) = -315, which gives -3.15.
    ''' </summary>
    Private Function RoundDown(ByVal X As Double, ByVal s As Integer) As Double
        Dim Kari1 As Double
        Dim Kari3 As Double
        Dim Kari As Double
        Kari1 = 10 ^ Math.Abs(s)
        If s > 0 Then
            ' Counts the digits after the point in CStr(X). When there is no point, InStr gives 0
            ' and the whole length is counted, so 12 with s = 2 is returned unchanged.
            If Len(CStr(X)) - Len(Left(CStr(X), InStr(CStr(X), "."))) <= s Then
                Kari = X
            Else
                Kari3 = Int(X * Kari1)
                Kari = Kari3 / Kari1
            End If
        Else
            ' Whole-number truncation: X = 1234 with s = -2 gives Int(12.34) * 100 = 1200, and s =
            ' 0 reduces to Int(X).
            Kari3 = Int(X / Kari1)
            Kari = Kari3 * Kari1
        End If
        RoundDown = Kari
    End Function

#Disable Warning BC42105 ' 関数は、すべてのコード パスで値を返すとは限りません。
    ''' <summary>
    ''' Reads the ExecPath value under the current user's registry key and launches the executable
    ''' in that folder minimised with focus. Returns False when the key or the value is missing, or
    ''' when Shell returns 0.
    ''' </summary>
    Public Function Load() As Boolean
        'レジストリー から起動パスの読み込み
        Dim myRegKey As Microsoft.Win32.RegistryKey
        Dim execpath As String
        myRegKey = Registry.CurrentUser.OpenSubKey("Software\Mutoh\Spirit\2024\General", False)
        If myRegKey Is Nothing = True Then
            Return False
        End If

        ' The key is closed as soon as the value has been read, before the Nothing check, so both
        ' return paths leave it closed.
        execpath = CStr(myRegKey.GetValue("ExecPath"))
        myRegKey.Close()
        If execpath Is Nothing = True Then
            Return False
        End If

        'レジストリー から起動パスの読み込み 終了
        'タスク実行・マウス関数で操作できるようにする
        If Shell(ControlChars.Quote + execpath + "\MDrafSpr64.exe" + ControlChars.Quote, AppWinStyle.MinimizedFocus) = 0 Then
            Return False
        End If
        Return True

    End Function
#Enable Warning BC42105 ' 関数は、すべてのコード パスで値を返すとは限りません。

    ''' <summary>
    ''' True disables the application through its Enable property and False enables it again; the
    ''' two calls are meant to be paired around work done from this side.
    ''' </summary>
    Public Sub Lock(ByVal sSet As Boolean)
        Dim app As Object
        app = GetAppObj()
        If sSet = True Then
            app.Enable = False
        Else
            app.Enable = True
        End If
        app = Nothing
    End Sub
    ''' <summary>
    ''' Uses the same two-class lookup as Serch, then brings the window to the front. Returns False
    ''' when neither window exists or when SetForegroundWindow refuses.
    ''' </summary>
    Public Function Active() As Boolean
        Dim kari As Integer
        kari = 0
        kari = FindWindow(MDRAFCLASS, vbNullString)
        If kari = 0 Then
            kari = FindWindow(MDRAFCLASS2, vbNullString)
        End If
        If kari = 0 Then
            Return False
        End If
        If SetForegroundWindow(kari) = 0 Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Only reports whether either main-window class exists and does not activate it.
    ''' </summary>
    Public Function Serch() As Boolean
        Dim kari As Integer
        kari = 0
        If FindWindow(MDRAFCLASS, vbNullString) = 0 Then
            kari = FindWindow(MDRAFCLASS2, vbNullString)
        Else
            Return True
        End If
        If kari = 0 Then
            Return False
        End If
        Return True


    End Function
    ''' <summary>
    ''' Sets the found main window as the owner of mHwnd, so that the form stays above the
    ''' application and is minimised with it. The value SetWindowLong returns is not checked.
    ''' </summary>
    Public Function Child(ByVal mHwnd As Integer) As Boolean
        Dim kari As Integer
        kari = 0
        kari = FindWindow(MDRAFCLASS, vbNullString)
        If kari = 0 Then
            kari = FindWindow(MDRAFCLASS2, vbNullString)
        End If
        If kari = 0 Then
            Return False
        End If
        SetWindowLong(mHwnd, GWL_HWNDPARENT, kari)
        Return True
    End Function
    ''' <summary>
    ''' Sets the prompt, the status line and the command name, then releases the COM reference
    ''' straight away.
    ''' </summary>
    Public Sub SetStber(ByRef Msg1 As String, ByRef Msg2 As String, ByRef Msg3 As String, ByRef Msg4 As String)
        Dim MD As Object
        MD = GetAppObj()     '呼び出し

        MD.SetPrompt(Msg1)
        MD.SetStatLine(Msg2)
        MD.SetCmdName(Msg3, Msg4)

        System.Runtime.InteropServices.Marshal.ReleaseComObject(MD)
        MD = Nothing

    End Sub
    ''' <summary>
    ''' Returns "" when the ends of the second segment (p3, p4) lie equally against the first
    ''' segment (p1, p2). Otherwise it returns "1:" plus Round4 of a ratio, and it also overwrites
    ''' simP1 to simP3.
    ''' </summary>
    Public Function Calc_TX(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal p4() As Double) As String
        Dim rv2 As mVecCalc
        rv2 = New mVecCalc
        Dim v1s As mVecCalc.Vector
        Dim v1e As mVecCalc.Vector
        v1s.X = p1(0)
        v1s.Y = p1(1)
        v1e.X = p2(0)
        v1e.Y = p2(1)

        Dim v2s As mVecCalc.Vector
        Dim v2e As mVecCalc.Vector
        v2s.X = p3(0)
        v2s.Y = p3(1)
        v2e.X = p4(0)
        v2e.Y = p4(1)

        Dim v3s As mVecCalc.Vector
        Dim v3e As mVecCalc.Vector

        Dim Kari_S As Double
        ' Kari_S and Kari_E are the values _kVecCalcPerLin gives for each end of the second
        ' segment against the first segment; their order picks the branch below.
        Kari_S = rv2._kVecCalcPerLin(v1s, v1e, v2s, v3s)

        Dim Kari_E As Double
        Kari_E = rv2._kVecCalcPerLin(v1s, v1e, v2e, v3e)


        Dim RET_T As String


        ' Equal values within 1e-8, as with two parallel segments, give no taper, and the triangle
        ' fields keep their earlier contents.
        If Math.Abs(Kari_S - Kari_E) < NERZERO Then
            Return ""

        End If


        Dim wup As Double
        Dim wdn As Double
        Dim wdn2 As Double

        RET_T = ""

        ' The side with the larger value supplies the base point, so the ratio is measured from
        ' that end toward the other.
        If Kari_S > Kari_E Then
            Dim v3p As mVecCalc.Vector
            wup = rv2._kVecCalcPerLin(v2s, v3s, v2e, v3p)
            wdn = 0
            rv2._kVecCalcDist(v2s, v3p, wdn)
            ' Double division does not throw: a zero wdn gives Infinity or NaN in the text.
            wdn2 = rv2.Round4(wup / wdn, 3)
            RET_T = "1:" + wdn2.ToString
            Dim sp1 As Double
            Dim sp2 As Double
            sp1 = rv2._kVecCalcAngle2P(v3p, v2e)
            sp2 = rv2._kVecCalcAngle2P(v3p, v2s)

            ' The triangle is built at the origin so that DRAW_Taper can move it by the picked
            ' point.
            simP1.X = 0
            simP1.Y = 0

            Dim ang90 As Double
            Dim ang180 As Double
            ang90 = rv2._kVecCalcAngle2P(v1s, v1e)
            ang180 = rv2._kVecCalcAngle2P(v1e, v1s)
            Dim wang As Double
            wang = 0
            ' Takes the smaller of the first segment's two opposite direction angles, so the
            ' result does not depend on which end was given first.
            If ang90 > ang180 Then
                wang = ang180
            Else
                wang = ang90
            End If

            ' With G_ww = 2, simP2 lies 6 from the origin and simP3 lies 2 from it, each at its
            ' measured angle rotated back by wang.
            rv2._kVecCalcPolar(simP1, sp1 - wang, G_ww * 3, simP2)
            rv2._kVecCalcPolar(simP1, sp2 - wang, G_ww, simP3)


        Else
            Dim v3e2 As mVecCalc.Vector
            Dim wup2 As Double
            Dim wdn2_2 As Double
            Dim wdn3_2 As Double


            ' Mirror of the branch above, with the roles of the start and end of the second
            ' segment swapped.
            wup2 = rv2._kVecCalcPerLin(v2e, v3e, v2s, v3e2)
            wdn2_2 = 0
            rv2._kVecCalcDist(v2e, v3e2, wdn2_2)
            wdn3_2 = rv2.Round4(wup2 / wdn2_2, 3)
            RET_T = "1:" + wdn3_2.ToString

            Dim sp12 As Double
            Dim sp22 As Double
            sp12 = rv2._kVecCalcAngle2P(v3e2, v2s)
            sp22 = rv2._kVecCalcAngle2P(v3e2, v2e)

            simP1.X = 0
            simP1.Y = 0

            Dim ang902 As Double
            Dim ang1802 As Double
            ang902 = rv2._kVecCalcAngle2P(v1s, v1e)
            ang1802 = rv2._kVecCalcAngle2P(v1e, v1s)
            Dim wang2 As Double

            wang2 = 0
            If ang902 > ang1802 Then
                wang2 = ang1802
            Else
                wang2 = ang902
            End If

            rv2._kVecCalcPolar(simP1, sp12 - wang2, G_ww * 3, simP2)
            rv2._kVecCalcPolar(simP1, sp22 - wang2, G_ww, simP3)

        End If


        Return RET_T
    End Function

    ''' <summary>
    ''' Same as Calc_TX, except that it first returns "" when kVecCalcCross2Lin reports False for
    ''' the two segments. It also stores the numerator and denominator in MdMain.G_RETD and
    ''' MdMain.G_DIST for fmMain.
    ''' </summary>
    Public Function Calc_TX2(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal p4() As Double) As String
        Dim rv2 As mVecCalc
        rv2 = New mVecCalc
        Dim v1s As mVecCalc.Vector
        Dim v1e As mVecCalc.Vector

        v1s.X = p1(0)
        v1s.Y = p1(1)

        v1e.X = p2(0)
        v1e.Y = p2(1)

        Dim v2s As mVecCalc.Vector
        Dim v2e As mVecCalc.Vector
        v2s.X = p3(0)
        v2s.Y = p3(1)

        v2e.X = p4(0)
        v2e.Y = p4(1)

        Dim v3s As mVecCalc.Vector
        Dim v3e As mVecCalc.Vector

        Dim Kari_S As Double
        Kari_S = rv2._kVecCalcPerLin(v1s, v1e, v2s, v3s)

        Dim Kari_E As Double
        Kari_E = rv2._kVecCalcPerLin(v1s, v1e, v2e, v3e)

        Dim CrsSub As mCalCrs
        CrsSub = New mCalCrs

        Dim p1cc(1) As mVecCalc.Vector
        Dim p2cc(1) As mVecCalc.Vector

        p1cc(0) = v1s
        p1cc(1) = v1e

        p2cc(0) = v2s
        p2cc(1) = v2e

        Dim vxcc As mVecCalc.Vector
        vxcc = Nothing

        If CrsSub.kVecCalcCross2Lin(p1cc, p2cc, vxcc) = False Then
            Return ""
        End If

        If Math.Abs(Kari_S - Kari_E) < NERZERO Then
            Return ""

        End If

        Dim wup As Double
        Dim wdn As Double
        Dim wdn2 As Double

        Dim RET_T As String
        RET_T = ""

        If Kari_S > Kari_E Then
            Dim v3p As mVecCalc.Vector
            wup = rv2._kVecCalcPerLin(v2s, v3s, v2e, v3p)
            wdn = 0
            rv2._kVecCalcDist(v2s, v3p, wdn)
            wdn2 = rv2.Round4(wup / wdn, 3)
            ' Kept unrounded so that fmMain can rebuild the ratio itself or halve it.
            MdMain.G_DIST = wdn
            MdMain.G_RETD = wup
            RET_T = "1:" + wdn2.ToString
            Dim sp1 As Double
            Dim sp2 As Double
            sp1 = rv2._kVecCalcAngle2P(v3p, v2e)
            sp2 = rv2._kVecCalcAngle2P(v3p, v2s)

            simP1.X = 0
            simP1.Y = 0

            Dim ang90 As Double
            Dim ang180 As Double
            ang90 = rv2._kVecCalcAngle2P(v1s, v1e)
            ang180 = rv2._kVecCalcAngle2P(v1e, v1s)
            Dim wang As Double
            wang = 0
            If ang90 > ang180 Then
                wang = ang180
            Else
                wang = ang90
            End If

            rv2._kVecCalcPolar(simP1, sp1 - wang, G_ww * 3, simP2)
            rv2._kVecCalcPolar(simP1, sp2 - wang, G_ww, simP3)


        Else
            Dim v3e2 As mVecCalc.Vector
            Dim wup2 As Double
            Dim wdn2_2 As Double
            Dim wdn3_2 As Double


            wup2 = rv2._kVecCalcPerLin(v2e, v3e, v2s, v3e2)
            wdn2_2 = 0
            rv2._kVecCalcDist(v2e, v3e2, wdn2_2)
            wdn3_2 = rv2.Round4(wup2 / wdn2_2, 3)
            MdMain.G_DIST = wdn2_2
            MdMain.G_RETD = wup2
            RET_T = "1:" + wdn3_2.ToString
            Dim sp12 As Double
            Dim sp22 As Double
            sp12 = rv2._kVecCalcAngle2P(v3e2, v2s)
            sp22 = rv2._kVecCalcAngle2P(v3e2, v2e)

            simP1.X = 0
            simP1.Y = 0

            Dim ang902 As Double
            Dim ang1802 As Double
            ang902 = rv2._kVecCalcAngle2P(v1s, v1e)
            ang1802 = rv2._kVecCalcAngle2P(v1e, v1s)
            Dim wang2 As Double

            wang2 = 0
            If ang902 > ang1802 Then
                wang2 = ang1802
            Else
                wang2 = ang902
            End If

            rv2._kVecCalcPolar(simP1, sp12 - wang2, G_ww * 3, simP2)
            rv2._kVecCalcPolar(simP1, sp22 - wang2, G_ww, simP3)

        End If

        Return RET_T
    End Function

#Disable Warning BC42105 ' 関数は、すべてのコード パスで値を返すとは限りません。
    ''' <summary>
    ''' Shows a prompt, waits for one picked point, draws the triangle and its label there, and then
    ''' returns the application to its default operation. Returns False when the pick does not
    ''' return 1.
    ''' </summary>
    Public Function DRAW_Taper() As Boolean
        Dim MDApp As Object = GetAppObj()
        Dim MDDoc As Object = MDApp.ActiveDocument
        Dim mdDB As Object = MDDoc.DB
        Dim x As Double
        Dim y As Double
        SetStber("配置点を指示", "配置位置を指定してください", "勾配テーパ", "勾配テーパ")
        ' A cancelled pick also resets the operation, so the application is never left waiting for
        ' a point.
        If MDDoc.OpGetPoint(x, y) <> 1 Then
            MDDoc.OpToDefault()
            Return False
        End If
        ' The triangle that Calc_TX2 left, moved to the picked point, and the text past its long side.
        mdDB.putLine(x + simP1.X, y + simP1.Y, x + simP2.X, y + simP2.Y)
        mdDB.putLine(x + simP2.X, y + simP2.Y, x + simP3.X, y + simP3.Y)
        mdDB.putLine(x + simP3.X, y + simP3.Y, x + simP1.X, y + simP1.Y)
        ' The label starts half of G_ww to the right of simP2 and uses whatever text fmMain.TX1
        ' holds.
        mdDB.putString(x + simP2.X + G_ww / 2, y + simP2.Y, fmMain.TX1.Text)
        MDDoc.ReDrawAll()
        MDDoc.OpToDefault()
        Return True
    End Function
#Enable Warning BC42105 ' 関数は、すべてのコード パスで値を返すとは限りません。

    ''' <summary>
    ''' Triangle corners relative to the origin; Calc_TX and Calc_TX2 write them and DRAW_Taper
    ''' reads them.
    ''' </summary>
    Public simP1 As mVecCalc.Vector
    Public simP2 As mVecCalc.Vector
    Public simP3 As mVecCalc.Vector

    Public simPP1 As mVecCalc.Vector
    Public simPP2 As mVecCalc.Vector

End Class
