' Drives a running CAD drawing application from .NET through Win32 window calls and late-bound
' COM, which is why Option Strict is Off. Load starts the program from a path in the current
' user's registry. Active, Serch and Child find its main window by class name, and GetAppObj
' reaches its active document. CHECK_POINT and CHeckPT test points and segments against an
' axis-aligned rectangle. GET_TXT_ON and GET_TXT_ON2 read every entity that FindEntArea returns
' inside a rectangle, group their texts into rows and columns and show the grid in an fmMain
' dialog. The document methods call GetAppObj themselves, so the application must already be
' running.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Public Class CsMdraf
    ''' <summary>
    ''' Tolerance used by CHECK_POINT, so a coordinate within 1e-8 of a rectangle edge counts as
    ''' lying on that edge rather than inside.
    ''' </summary>
    Private NERZERO As Double = 0.00000001
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    'USER32.DLL
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer 'SetForegroundWindow API
    ''' <summary>
    ''' Active, Serch and Child look for a top-level window of this class first and fall back to
    ''' MDRAFCLASS2 only when none is found.
    ''' </summary>
    Private MDRAFCLASS As String = "MDSpt04MainClass" '//[10]
    Private MDRAFCLASS2 As String = "MDSpt04MainClassOLE" '//[11]

    ''' <summary>
    ''' Index passed to SetWindowLong in Child; at -8 it sets the owner window of a top-level
    ''' window.
    ''' </summary>
    Private Const GWL_HWNDPARENT As Integer = -8
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

    Private InsertFile As String
    Private F_Wari As Boolean '’ji“IO(0)‚©ŒŒ(1)‚©


    Const PI = 3.14159265358973
#Region "Œ^Žè"
    ''' <summary>
    ''' This nested Vector is a separate type from mVecCalc.Vector; the geometry and text methods
    ''' below use only the mVecCalc one.
    ''' </summary>
    Public Structure Vector
        Dim X As Double
        Dim Y As Double
    End Structure
    ''' <summary>
    ''' Pairs two corner points from mVecCalc with a text string.
    ''' </summary>
    Public Structure CELL
        Dim P1 As mVecCalc.Vector
        Dim P2 As mVecCalc.Vector
        Dim TXT As String
    End Structure
#End Region
    ''' <summary>
    ''' Omitting the path makes GetObject fetch the running application, with its open drawing,
    ''' instead of creating a new one. Every member below uses the late-bound result.
    ''' </summary>
    Public Function GetAppObj()
        ' If no instance is running, GetObject throws, so callers get an exception rather than
        ' Nothing.
        Return GetObject(, "MDrafWin.Application")
    End Function
    ''' <summary>
    ''' Truncates X toward negative infinity. Positive s keeps s decimal places; zero or negative s
    ''' keeps multiples of 10^|s|. Example: RoundDown(3.14159, 2) gives ss = 100, so Int(314.159) /
    ''' 100 = 3.14. RoundDown(1234, -2) gives Int(12.34) * 100 = 1200. RoundDown(-3.141, 2) gives
    ''' Int(-314.1) = -315, so the result is -3.15.
    ''' </summary>
    Private Function RoundDown(ByVal X As Double, ByVal s As Integer) As Double
        '// s”‚¾‚¯²“x‚ÌˆÊ’u‚©‚çˆÈ~‚ð…‚é‚Æ‚«‚Ìˆ—
        Dim ss As Double
        ss = 10 ^ Math.Abs(s)
        If s > 0 Then ' // ¬‚ÌˆÊ’u
            ' Counts the characters after the decimal point in the string form of X. When there
            ' are already s or fewer, X is returned untouched, which avoids the floating error of
            ' X * ss / ss. With no point, InStr gives 0, so the whole length is counted: "12" with
            ' s = 2 is returned as is.
            If Len(CStr(X)) - Len(Left(CStr(X), InStr(CStr(X), "."))) <= s Then
                RoundDown = X
            Else
                RoundDown = Int(X * ss) / ss
            End If
        Else
            RoundDown = Int(X / ss) * ss
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the registry value exists and Shell reports a started process. Shell
    ''' does not wait for the program to finish starting, so a following GetAppObj can still find no
    ''' running instance.
    ''' </summary>
    Public Function Load() As Boolean

        Dim rKey As RegistryKey  '// –¼‘O‹óŠÔ
        Dim appPath As String = Nothing '// ƒoƒbƒtƒ@
        rKey = Registry.CurrentUser
        ' Opens the subkey read-only; a missing key makes Load return False before anything is
        ' launched.
        Dim Key As RegistryKey = rKey.OpenSubKey("Software\Mutoh\Spirit\2024\General", False)
        If Key Is Nothing Then
            Return (False)
        End If

        ' GetValue yields Nothing when ExecPath is absent, which the next test turns into False.
        appPath = Key.GetValue("ExecPath")
        Key.Close()
        If appPath Is Nothing Then
            Return (False)
        End If
        '–¼‘O‚É“ü‚è‚MD‚ð‹N“®
        If (Shell("""" + appPath + "\MDrafSpr64.exe" + """", AppWinStyle.MinimizedFocus) = 0) Then
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Passing True disables the application through its Enable property until Lock(False) is
    ''' called. Nothing here restores it automatically, so every Lock(True) needs a matching
    ''' Lock(False).
    ''' </summary>
    Public Sub Lock(ByVal sSet As Boolean)
        Dim MDApp
        MDApp = GetAppObj()
        If sSet Then
            MDApp.Enable = False
        Else
            MDApp.Enable = True
        End If
        ' Only drops the reference here; unlike defMdraf, the COM object is not released
        ' explicitly.
        MDApp = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same two-class lookup as Serch and Child, then asks Windows to bring the found
    ''' window to the front.
    ''' </summary>
    Public Function Active() As Boolean
        Dim mHwnd As Integer = 0
        mHwnd = FindWindow(MDRAFCLASS, Nothing)
        If mHwnd = 0 Then
            mHwnd = FindWindow(MDRAFCLASS2, Nothing)
        End If

        If mHwnd = 0 Then
            Return (False)
        End If

        ' SetForegroundWindow returns zero when Windows refuses the foreground change, and that is
        ' reported as False even though the window exists.
        If SetForegroundWindow(mHwnd) = 0 Then    'SetForegroundWindow API‚ðŒÄ‚Ño‚·
            Return (False)
        End If
        Return (True)
    End Function
    ''' <summary>
    ''' Reports only whether a window of either class exists; nothing is activated or changed.
    ''' </summary>
    Public Function Serch() As Boolean
        Dim mHwnd As Integer = 0
        If FindWindow(MDRAFCLASS, Nothing) = 0 Then
            mHwnd = FindWindow(MDRAFCLASS2, Nothing)
        Else
            Return True
        End If

        If mHwnd = 0 Then
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Makes the application's main window the owner of the window mHwnd. Windows then keeps mHwnd
    ''' above its owner and hides it when the owner is minimised.
    ''' </summary>
    Public Function Child(ByVal mHwnd As Integer) As Boolean
        Dim wHwnd As Integer = 0
        wHwnd = FindWindow(MDRAFCLASS, Nothing)
        If wHwnd = 0 Then
            wHwnd = FindWindow(MDRAFCLASS2, Nothing)
        End If

        If wHwnd = 0 Then
            Return (False)
        End If
        ' The result of SetWindowLong is ignored, so True means only that the owner window was
        ' found.
        SetWindowLong(mHwnd, GWL_HWNDPARENT, wHwnd)

        Return (True)
    End Function
    ''' <summary>
    ''' Runs the same OpToDefault reset on the active document that the text-reading methods run
    ''' before and after their work.
    ''' </summary>
    Public Sub defMdraf()
        Dim MDApp
        MDApp = GetAppObj()
        MDApp.ActiveDocument.OpToDefault()
        ' Releases the runtime callable wrapper at once instead of waiting for garbage collection.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(MDApp)

    End Sub
    '----------------------------------------------
    '–ÚŒã      : ’¼ŒðŠÜ‚Ý’ < ç•\Oí‚ÌˆÊ’u”»’è߀۰
    '‹@”\      : ç•\Oí‚Ì‚P“_A‚P‚ÂˆÊ’u‚ðŒŸ‚·‚é
    '“ü—Í      : Point    - ç•\Oí
    '            Window1  - ’¼ŒðŠÜ‚Ý’Ê‚Ìç•\w™“_
    '            Window2  - ’¼ŒðŠÜ‚Ý’Ê‚Ìç•\w™“_
    'o—Í      : ˆÊ’u       - ç•\Oí‚ªŠY“–’¼ŒñŠÜ’Ê“à‚É‘¶Ý
    '            - - - - - --<ç•\Oí‚ÌˆÊ’u’l> - - - - - - - - - - - - - - - - - -
    '            1000 ‚o‚P‚a‚P‚a
    '            1001 P3P4/P1P2‚íwindow1window2
    '            1002 window1P1/window2p2 P3P4‚ÌA‚aw…•ûŒü‚É‚ÌŠO‘¤‚É‚ ‚é
    '            1003 window1P2/window2p2 P3P4‚ÌB‚aw…•ûŒü‚É‚ÌŠO‘¤‚É‚ ‚é
    '            - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    '•ÏX—š—ð  : --/--/-- v0.00
    '----------------------------------------------
    Public Function CHECK_POINT(ByVal P As mVecCalc.Vector, ByVal W1 As mVecCalc.Vector, ByVal W2 As mVecCalc.Vector) As Integer
        ' Builds a four-bit outcode for P against the rectangle W1 to W2. Bit 8 is P.Y at or above
        ' W2.Y, bit 4 at or below W1.Y, bit 2 at or right of W2.X, and bit 1 at or left of W1.X. A
        ' result of 0 means strictly inside, and only when W1 is the lower-left and W2 the
        ' upper-right corner. Example with W1 = (0,0) and W2 = (10,5): P = (12,-1) gives 2 Or 4 =
        ' 6, P = (10,2) gives 2 because it is on the edge, and P = (5,2) gives 0.
        Dim AreaNo As Integer
        AreaNo = 0
        If P.Y - W2.Y > -NERZERO Then
            AreaNo = AreaNo Or 8
        End If
        '//////////
        If P.Y - W1.Y < NERZERO Then
            AreaNo = AreaNo Or 4
        End If

        '///////////
        '//////////
        If P.X - W2.X > -NERZERO Then
            AreaNo = AreaNo Or 2
        End If

        '///////////
        If P.X - W1.X < NERZERO Then
            AreaNo = AreaNo Or 1
        End If

        '/////////
        Return AreaNo
    End Function

    '----------------------------------------------
    '–ÚŒã      : Axğã <ç•\Oí‚Ì‚Ò‚ñ‚©•K
    '‹@”\       :
    '‚Ì“_‚ðŒŸ‚·‚é
    '“ü—Í      : p1 - ’¼ŒðŠÜ‚Ý’Ê‚Ìç•\P’¸“_
    '       p2  - ’¼ŒðŠÜ‚Ý’Ê‚Ìç•\Q’¸“_
    '       ps()– sub()‚Ìç•\A’1C’2
    '       [].x - xç•\
    '       []y - y”
    'o—Í      : axğã   - ç•\Oí‚Ì‚Ò‚ñ‚©•K
    '                        o—Í  - True = ç•\Oí‚Ì‚Ò‚ñ‚© —L
    '                                - False = ç•\Oí‚Ì‚Ò‚ñ‚© ‚È‚µ
    '•ÏX—š—ð  : --/--/-- v0.00
    '----------------------------------------------
    Public Function CHeckPT(ByVal p1 As mVecCalc.Vector, ByVal p2 As mVecCalc.Vector, ByVal ps() As Double) As Boolean
        ' ps must hold at least four values, x1, y1, x2 and y2, of one segment. The result is True
        ' as soon as either end lies strictly inside the rectangle p1 to p2, or the segment meets
        ' one of its four sides.
        Dim i As Integer=0

        Dim q1 As mVecCalc.Vector 'ç•\Oí‚ÌA’1
        Dim q2 As mVecCalc.Vector 'ç•\Oí‚ÌA’2
        Dim wp As mVecCalc.Vector 'Œð“_
        q1.X = ps(0)
        q1.Y = ps(1)
        q2.X = ps(2)
        q2.Y = ps(3)
        ' These two tests are the quick exit. Endpoints on an edge get a nonzero code from
        ' CHECK_POINT, so they fall through to the side tests below.
        If CHECK_POINT(q1, p1, p2) = 0 Then
            Return (True)
        End If
        If CHECK_POINT(q2, p1, p2) = 0 Then
            Return (True)
        End If

        '//////////
        Dim CrsCls As New mCalCrs
        Dim Line0 As mVecCalc.CMxLine
        Dim Wline(3) As mVecCalc.CMxLine
        Dim wVT() As mVecCalc.Vector
        Dim wv() As mVecCalc.Vector


        Line0.m_vts0 = q1
        Line0.m_vts1 = q2
        'direct : x = p1.x
        Wline(0).m_vts0.X = p1.X
        Wline(0).m_vts0.Y = p1.Y
        Wline(0).m_vts1.X = p1.X
        Wline(0).m_vts1.Y = p2.Y

        'direct : y = p2.y
        Wline(1).m_vts0.X = p1.X
        Wline(1).m_vts0.Y = p2.Y
        Wline(1).m_vts1.X = p2.X
        Wline(1).m_vts1.Y = p2.Y
        'direct : x = p2.x
        Wline(2).m_vts0.X = p2.X
        Wline(2).m_vts0.Y = p2.Y
        Wline(2).m_vts1.X = p2.X
        Wline(2).m_vts1.Y = p1.Y

        'direct : y = p1.y
        Wline(3).m_vts0.X = p2.X
        Wline(3).m_vts0.Y = p1.Y
        Wline(3).m_vts1.X = p1.X
        Wline(3).m_vts1.Y = p1.Y

        '//////////
        For i = 0 To 3
            ' Any intersection reported between the segment and the current side ends the search
            ' with True; the crossing point in wp is not used.
            If CrsCls._kVecCalcCross2L(Line0, Wline(i), wp) = True Then
                Return (True)
            End If

            ' A fresh mVecCalc is created for each side. Each side is passed to veEntOnCheck as a
            ' two-point array, together with one segment endpoint at a time.
            Dim vec As New mVecCalc
            ReDim wVT(1)

            wVT(0) = Wline(i).m_vts0
            wVT(1) = Wline(i).m_vts1
            '-------
            ReDim wv(0)

            wv(0) = Line0.m_vts0
            ' A positive result for either endpoint against the current side also counts as
            ' contact, which covers ends lying on the border that the outcode test does not
            ' accept.
            If vec.veEntOnCheck(1, wVT, wv, 1) > 0 Then
                Return (True)
            End If

            wv(0) = Line0.m_vts1
            If vec.veEntOnCheck(1, wVT, wv, 1) > 0 Then
                Return (True)
            End If

            '//////////////
        Next i
        ' False is reached only when neither end is inside and no side produced a hit for any of
        ' the four sides.
        Return (False)
    End Function
    ''' <summary>
    ''' Selection sort in place by ascending X, with O(n²) comparisons. An empty array skips the
    ''' loop, but a Nothing array fails on Length.
    ''' </summary>
    Public Sub SortX(ByRef AT() As mVecCalc.Vector)
        Dim MinVt As mVecCalc.Vector
        Dim MinNo As Integer
        Dim VT As mVecCalc.Vector
        Dim i As Integer
        Dim J As Integer
        For i = 0 To AT.Length - 2
            MinVt = AT(i)
            MinNo = i
            For J = i + 1 To AT.Length - 1
                ' The strict less-than keeps the first of equal X values as the minimum, but the
                ' swap can still change the order of equal items, so the sort is not stable.
                If AT(J).X < MinVt.X Then
                    MinVt = AT(J)
                    MinNo = J
                End If
            Next
            VT = AT(i)
            AT(i) = AT(MinNo)
            AT(MinNo) = VT

        Next
    End Sub
    ''' <summary>
    ''' Same selection sort as SortX, keyed on Y instead of X.
    ''' </summary>
    Public Sub SortY(ByRef AT() As mVecCalc.Vector)
        Dim MinVt As mVecCalc.Vector
        Dim MinNo As Integer
        Dim VT As mVecCalc.Vector
        Dim i As Integer
        Dim J As Integer
        For i = 0 To AT.Length - 2
            MinVt = AT(i)
            MinNo = i
            For J = i + 1 To AT.Length - 1
                If AT(J).Y < MinVt.Y Then
                    MinVt = AT(J)
                    MinNo = J
                End If
            Next
            VT = AT(i)
            AT(i) = AT(MinNo)
            AT(MinNo) = VT

        Next
    End Sub

    ''' <summary>
    ''' One text entity as read by GET_TXT_ON: X and Y are the centre of its selection box, H and W
    ''' are the first and second font-size outputs of GetFontSpec, and TX is its string.
    ''' </summary>
    Public Structure bText
        Dim X As Double
        Dim Y As Double
        Dim H As Double
        Dim W As Double
        Dim TX As String
        Dim FLG As Boolean
    End Structure

    ''' <summary>
    ''' One text entity as read by GET_TXT_ON2. CPX and CPY are the first two values from GetPoints,
    ''' and P1 and P2 are the selection-box corners. W is W2 times the character count, and FLG
    ''' marks a record already assigned to a row.
    ''' </summary>
    Public Structure bText2
        Dim CPX As Double
        Dim CPY As Double
        Dim X As Double
        Dim Y As Double
        Dim H As Double
        Dim W As Double
        Dim W2 As Double
        Dim TX As String
        Dim P1 As mVecCalc.Vector
        Dim P2 As mVecCalc.Vector
        Dim FLG As Boolean
    End Structure

    ''' <summary>
    ''' Works in four passes over the found texts, each pass walking rows from the lowest Y upward.
    ''' The first counts rows and the widest row, the second takes column bounds from a row of that
    ''' width, the third widens those bounds, and the fourth fills the text grid. Returns True only
    ''' when at least one entity was found, after the dialog closes.
    ''' </summary>
    Public Function GET_TXT_ON2(ByVal rp() As Double, ByVal ep() As Double) As Boolean


        GET_TXT_ON2 = False

        Dim MDApp
        Dim MDDoc
        MDApp = GetAppObj()
        MDDoc = MDApp.ActiveDocument
        Dim mdDB
        mdDB = MDDoc.DB
        ' Clearing the filter, the selection and the current operation first gives FindEntArea and
        ' the later SelOnEnt and GetSelRect calls a clean starting state.
        mdDB.ClearSFilter()
        mdDB.SelOffAll()
        MDDoc.OpToDefault()
        Dim EntAttr, IndexArray
        EntAttr = mdDB.NewEntAttr
        IndexArray = mdDB.NewIndexArray
        Dim Ent As Integer
        ' FindEntArea fills IndexArray with the indices of matching entities between rp and ep and
        ' returns their count; 10 is passed as its search argument.
        Ent = mdDB.FindEntArea(IndexArray, EntAttr, 10, rp, ep)
        Dim bT() As bText2 = Nothing


        Dim UB As Integer
        Dim ENTno As Integer
        UB = 0
        ENTno = -1
        Dim mdEnt
        '//////////////
        If Ent > 0 Then
            Dim n As Integer
            For n = 0 To Ent - 1
                ' bT grows by one element per entity with ReDim Preserve, so UB always equals the
                ' index of the record being filled.
                ReDim Preserve bT(UB)
                ENTno = IndexArray.GetAt(n)
                mdEnt = mdDB.GetEntObjAt(ENTno)
                Dim FSIZEX As Double
                Dim FSIZEY As Double
                Dim DS As Double
                Dim DAKU As Double
                Dim ANG As Double
                Dim AR As Short
                Dim rt As Integer

                rt = mdEnt.GetFontSpec(FSIZEX, FSIZEY, DS, DAKU, ANG, AR)
                '/////////
                Dim wtx As String = ""
                rt = mdEnt.GetString(wtx)
                Dim lw As Integer
                ' Replaces only the first two-character sequence Chr(28) followed by "n" with a
                ' single space; for example, "AB" & Chr(28) & "nCD" becomes "AB CD".
                lw = wtx.IndexOf(Chr(28) & Chr(110))
                If lw >= 0 Then
                    wtx = wtx.Substring(0, lw) & " " & wtx.Substring(lw + 2, wtx.Length - (lw + 2))
                End If

                bT(UB).H = FSIZEX
                ' Text width is estimated as the second font size times the character count: a
                ' value of 3.5 with 4 characters gives 14.
                bT(UB).W = FSIZEY * wtx.Length
                bT(UB).W2 = FSIZEY
                bT(UB).TX = wtx
                Dim CP(2) As Double
                Dim l As Integer
                l = mdEnt.GetPoints(CP)

                bT(UB).CPX = CP(0)
                bT(UB).CPY = CP(1)
                '/////////
                mdDB.SelOffAll()
                If mdDB.SelOnEnt(ENTno) Then
                    Dim P1() As Double
                    Dim P2() As Double
                    ReDim P1(1)
                    ReDim P2(1)
                    Dim rb As Boolean
                    rb = mdDB.GetSelRect(P1, P2)
                    bT(UB).X = (P1(0) + P2(0)) / 2
                    bT(UB).Y = (P1(1) + P2(1)) / 2
                    bT(UB).P1.X = P1(0)
                    bT(UB).P1.Y = P1(1)
                    bT(UB).P2.X = P2(0)
                    bT(UB).P2.Y = P2(1)
                End If
                '///////////
                UB = UB + 1
            Next
            '///////////
            Dim MX As Double
            Dim MY As Double
            Dim MH As Double
            ' MX and MY are the smallest X and Y among all records, taken independently. MH is the
            ' height of the record with the lowest Y, because it changes only when MY does.
            For I = 0 To bT.Length - 1
                If I = 0 Then
                    MX = bT(I).X
                    MY = bT(I).Y
                    MH = bT(I).H
                Else
                    If MX > bT(I).X Then
                        MX = bT(I).X
                    End If
                    If MY > bT(I).Y Then
                        MY = bT(I).Y
                        MH = bT(I).H
                    End If
                End If
            Next
            Dim MDP As Double = mdDB.GetEnvPscale
            Dim PH As Double
            ' The row band is the seed Y plus or minus PH/2, where PH is that height times
            ' GetEnvPscale. For example, a height of 2.5 and a scale of 2 give PH = 5, so a band
            ' of SY ± 2.5.
            PH = MH * MDP
            Dim bT2() As bText2
            ReDim bT2(bT.Length - 1)
            Dim col As Integer
            For I = 0 To bT.Length - 1

                bT2(I) = bT(I)
                bT2(I).FLG = False
            Next
            '///////////
            Dim COUNT As Integer
            Dim LCK As Integer
            LCK = 0
            COUNT = 0
            Dim SX As Double
            Dim SY As Double
            SX = MX
            SY = MY
            ' First pass: each loop flags every unflagged record within the band around SY as one
            ' row and counts it in col. COUNT ends as the largest row size and LCK counts the
            ' loops.
            Do
                LCK = LCK + 1
                col = 0
                Dim EFG As Boolean = False
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then

                        EFG = True
                        If bT2(I).Y >= SY - PH / 2 And bT2(I).Y <= SY + PH / 2 Then

                            col = col + 1
                            bT2(I).FLG = True
                        End If
                    End If
                Next

                If LCK = 1 Then
                    COUNT = col
                Else
                    If col > COUNT Then
                        COUNT = col
                    End If
                End If
                ' EFG is True when any record was still unflagged at the start of this loop. Since
                ' the seed is the lowest remaining Y, each such loop flags at least one record, so
                ' the loop ends. The final empty loop is why LCK is reduced by one afterwards.
                If EFG = False Then
                    Exit Do
                End If
                ' The next seed takes the lowest remaining Y; SX is also tracked, but only SY
                ' decides row membership.
                Dim FG As Boolean = False
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then
                        If FG = False Then
                            SX = bT2(I).X
                            SY = bT2(I).Y
                            FG = True
                        Else
                            If SX > bT2(I).X Then
                                SX = bT2(I).X
                            End If
                            If SY > bT2(I).Y Then
                                SY = bT2(I).Y
                            End If
                        End If
                    End If
                Next
            Loop
            LCK = LCK - 1

            '//////////////
            Dim bt3(,) As Object
            ' Grid of COUNT columns by LCK rows, typed Object so cells that no text reaches stay
            ' Nothing.
            ReDim bt3(COUNT - 1, LCK - 1)
            For I = 0 To bT2.Length - 1
                bT2(I).FLG = False
            Next
            ' bt4 keeps one column per index, with P1.X as its left bound, P2.X as its right bound
            ' and W as the text width that set them.
            Dim bt4(COUNT - 1) As bText2
            SX = MX
            SY = MY
            '//////////
            Do
                Dim EFG As Boolean = False
                col = 0
                Dim bT5() As bText2
                bT5 = Nothing
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then
                        If bT2(I).Y >= SY - PH / 2 And bT2(I).Y <= SY + PH / 2 Then
                            EFG = True
                            ReDim Preserve bT5(col)
                            bT5(col) = bT2(I)
                            col = col + 1
                            bT2(I).FLG = True
                        End If
                    End If
                Next
                If EFG = False Then
                    Exit Do
                End If
                Call SortTXT_X(bT5)
                If bT5.Length = COUNT Then
                    For I = 0 To bT5.Length - 1
                        If I = 0 Then
                            ' Column 0 starts one whole text width left of its box and ends one
                            ' character width right of it. Example: P1.X = 10, P2.X = 20, W = 12
                            ' and W2 = 3 give a span from -2 to 23.
                            bt4(I).P1.X = bT5(I).P1.X - bT5(I).W
                            bt4(I).P1.Y = bT5(I).P1.Y
                            If bT5.Length - 1 > 0 Then
                                bt4(I).P2.X = bT5(I).P2.X + (bT5(I).W2 * 1)
                                bt4(I).P2.Y = bT5(I + 1).P1.Y
                            Else
                                bt4(I).P2.X = bT5(I).P2.X + bT5(I).W
                            End If

                            bt4(I).W = bT5(I).W
                        Else
                            ' Each later column starts one character width right of the previous
                            ' item's box. It ends past its own box by the next item's character
                            ' width, or by its own whole width for the last column.
                            bt4(I).P1.X = bT5(I - 1).P2.X + (bT5(I - 1).W2 * 1)
                            If I < bT5.Length - 1 Then
                                bt4(I).P2.X = bT5(I).P2.X + (bT5(I + 1).W2 * 1)
                            Else
                                bt4(I).P2.X = bT5(I).P2.X + bT5(I).W
                            End If
                            bt4(I).W = bT5(I).W
                        End If
                    Next
                    Exit Do
                Else
                    Dim FG As Boolean = False
                    For I = 0 To bT2.Length - 1
                        If bT2(I).FLG = False Then
                            If FG = False Then
                                SX = bT2(I).X
                                SY = bT2(I).Y
                                FG = True
                            Else
                                If SX > bT2(I).X Then
                                    SX = bT2(I).X
                                End If
                                If SY > bT2(I).Y Then
                                    SY = bT2(I).Y
                                End If
                            End If
                        End If
                    Next
                End If
            Loop
            '///////////
            For I = 0 To bT2.Length - 1
                bT2(I).FLG = False
            Next
            SX = MX
            SY = MY
            Do
                Dim EFG As Boolean = False
                col = 0
                Dim bT5() As bText2
                bT5 = Nothing
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then
                        If bT2(I).Y >= SY - PH / 2 And bT2(I).Y <= SY + PH / 2 Then
                            EFG = True
                            ReDim Preserve bT5(col)
                            bT5(col) = bT2(I)
                            col = col + 1
                            bT2(I).FLG = True
                        End If
                    End If
                Next
                If EFG = False Then
                    Exit Do
                End If
                Call SortTXT_X(bT5)
                For I = 0 To bT5.Length - 1
                    If bT5(I).X > bt4(I).P1.X And bT5(I).X < bt4(I).P2.X AndAlso bt4(I).W < bT5(I).W Then
                        If I = 0 Then
                            bt4(I).P1.X = bT5(I).P1.X - bT5(I).W
                        ElseIf bT5.Length - 1 > I Then
                            If bt4(I).P2.X < bT5(I).P2.X + (bT5(I + 1).W2 * 1) Then
                                bt4(I).P2.X = bT5(I).P2.X + (bT5(I + 1).W2 * 1)
                            End If
                        Else
                            If bt4(I).P2.X < bT5(I).P2.X + bT5(I).W Then
                                bt4(I).P2.X = bT5(I).P2.X + bT5(I).W
                            End If
                        End If
                        bt4(I).W = bT5(I).W
                    End If
                Next
                Dim FG As Boolean = False
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then
                        If FG = False Then
                            SX = bT2(I).X
                            SY = bT2(I).Y
                            FG = True
                        Else
                            If SX > bT2(I).X Then
                                SX = bT2(I).X
                            End If
                            If SY > bT2(I).Y Then
                                SY = bT2(I).Y
                            End If
                        End If
                    End If
                Next
            Loop
            '///////////
            For I = 0 To bT2.Length - 1
                bT2(I).FLG = False
            Next
            SX = MX
            SY = MY
            Dim row As Integer
            row = 0
            ' Fourth pass: each row's texts are put into bt3 at (column, row) wherever the centre
            ' falls strictly between a column's bounds. A later match overwrites an earlier one in
            ' the same cell, and a text outside every column is left out of the grid.
            Do
                Dim bT5() As bText2
                bT5 = Nothing
                Dim EFG As Boolean = False
                col = 0
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then
                        If bT2(I).Y >= SY - PH / 2 And bT2(I).Y <= SY + PH / 2 Then
                            EFG = True
                            ReDim Preserve bT5(col)
                            bT5(col) = bT2(I)
                            col = col + 1
                            bT2(I).FLG = True
                        End If
                    End If
                Next
                If EFG = False Then
                    Exit Do
                End If
                Dim II As Integer
                For II = 0 To COUNT - 1
                    For I = 0 To bT5.Length - 1
                        If bT5(I).X > bt4(II).P1.X And bT5(I).X < bt4(II).P2.X Then
                            bt3(II, row) = bT5(I).TX
                        End If
                    Next
                Next
                ' EFG is reused here as the "first unflagged record seen" flag for choosing the
                ' next seed.
                EFG = False
                For I = 0 To bT2.Length - 1
                    If bT2(I).FLG = False Then
                        If EFG = False Then
                            SX = bT2(I).X
                            SY = bT2(I).Y
                            EFG = True
                        Else
                            If SX > bT2(I).X Then
                                SX = bT2(I).X
                            End If
                            If SY > bT2(I).Y Then
                                SY = bT2(I).Y
                            End If
                        End If
                    End If
                Next
                row = row + 1
            Loop
            '/////////////
            Dim dt As New fmMain
            ReDim dt.TXBASE(COUNT - 1, LCK - 1)
            Dim FX As Integer
            Dim FY As Integer
            For FX = 0 To COUNT - 1
                For FY = 0 To LCK - 1
                    dt.TXBASE(FX, FY) = CStr(bt3(FX, FY))
                Next
            Next

            '///////////



            MDDoc.OpToDefault()
            dt.CX = COUNT
            dt.CY = LCK
            dt.ShowDialog()
            '///////////
            GET_TXT_ON2 = True
        Else
            GET_TXT_ON2 = False
        End If

        ' Redraw and reset run on both branches, so the per-entity selections made above do not
        ' stay on screen.
        MDDoc.ReDrawAll()
        MDDoc.OpToDefault()

        mdDB = Nothing
        MDDoc = Nothing
        System.Runtime.InteropServices.Marshal.ReleaseComObject(MDApp)
        MDApp = Nothing
        Return GET_TXT_ON2
    End Function

    Public Sub SortTXT_X(ByRef AT() As bText2)

        Dim MinVt As bText2
        Dim MinNo As Integer
        Dim VT As bText2
        Dim i As Integer
        Dim J As Integer
        For i = 0 To AT.Length - 2
            MinVt = AT(i)
            MinNo = i
            For J = i + 1 To AT.Length - 1
                If AT(J).X < MinVt.X Then
                    MinVt = AT(J)
                    MinNo = J
                End If
            Next
            VT = AT(i)
            AT(i) = AT(MinNo)
            AT(MinNo) = VT

        Next
    End Sub
    ''' <summary>
    ''' Builds the grid in another way. Row positions come from banding the texts by Y, and column
    ''' positions from banding them by X. Each row-column crossing is then looked up with
    ''' FindEntPoint, and a text is kept only if its box centre is close enough to that crossing.
    ''' The result is the dialog's flg value, or False when nothing was found.
    ''' </summary>
    Public Function GET_TXT_ON(ByVal rp() As Double, ByVal ep() As Double) As Boolean

        GET_TXT_ON = False

        Dim MDApp
        Dim MDDoc
        MDApp = GetAppObj()
        MDDoc = MDApp.ActiveDocument
        Dim mdDB
        mdDB = MDDoc.DB
        mdDB.ClearSFilter()
        mdDB.SelOffAll()
        MDDoc.OpToDefault()
        Dim EntAttr, IndexArray
        EntAttr = mdDB.NewEntAttr
        IndexArray = mdDB.NewIndexArray
        Dim Ent As Integer
        Ent = mdDB.FindEntArea(IndexArray, EntAttr, 10, rp, ep)


        Dim bT() As bText = Nothing
        Dim UB As Integer
        Dim ENTno As Integer
        UB = 0
        ENTno = -1
        Dim mdEnt
        '//////////////
        If Ent > 0 Then
            Dim n As Integer
            For n = 0 To Ent - 1
                ReDim Preserve bT(UB)
                ENTno = IndexArray.GetAt(n)
                mdEnt = mdDB.GetEntObjAt(ENTno)
                Dim FSIZEX As Double
                Dim FSIZEY As Double
                Dim DS As Double
                Dim DAKU As Double
                Dim ANG As Double
                Dim AR As Short
                Dim rt As Integer

                rt = mdEnt.GetFontSpec(FSIZEX, FSIZEY, DS, DAKU, ANG, AR)
                '/////////
                Dim wtx As String = ""
                rt = mdEnt.GetString(wtx)
                Dim lw As Integer
                lw = wtx.IndexOf(Chr(28) & Chr(110))
                If lw >= 0 Then
                    wtx = wtx.Substring(0, lw) & " " & wtx.Substring(lw + 2, wtx.Length - (lw + 2))
                End If
                bT(UB).H = FSIZEX
                ' Here W is the per-character second font size, not the whole text width used in
                ' GET_TXT_ON2.
                bT(UB).W = FSIZEY
                bT(UB).TX = wtx
                '/////////
                mdDB.SelOffAll()
                If mdDB.SelOnEnt(ENTno) Then
                    Dim P1() As Double
                    Dim P2() As Double
                    ReDim P1(1)
                    ReDim P2(1)
                    Dim rb As Boolean
                    rb = mdDB.GetSelRect(P1, P2)
                    bT(UB).X = (P1(0) + P2(0)) / 2
                    bT(UB).Y = (P1(1) + P2(1)) / 2
                End If
                '///////////
                UB = UB + 1
            Next
            '///////////
            Dim MDP As Double = mdDB.GetEnvPscale()

            Dim XM As Integer

            XM = 0
            Dim bloc As Integer
            bloc = 0
            Dim X_block As bText() = Nothing
            Dim x_block2() As bText = Nothing
            Dim CC As Integer
            '//////////

            Dim BCount As Integer = 0
            Dim bT2() As bText
            bT2 = Nothing
            ReDim bT2(bT.Length - 1)
            Dim I As Integer

            For I = 0 To bT.Length - 1
                bT2(I) = bT(I)
            Next
            '///////////
            Dim R_Sx As Double
            Dim STY() As Double
            XM = 0
            bloc = 0
            Dim sT_W As Double
            Dim ref_SyR As Integer = 0
            Dim FG As Boolean
            Dim SnT() As Double
            '//////////
            Do
                X_block = Nothing
                bloc = 0
                x_block2 = Nothing
                BCount = 0
                R_Sx = bT2(0).H * MDP

                sT_W = (bT2(0).W * bT2(0).TX.Length / 2) * MDP
                ReDim SnT(1)

                FG = False
                For Each ITM In bT2

                    If FG = False Then
                        SnT(0) = ITM.X
                        SnT(1) = ITM.Y
                        FG = True
                    Else

                        If SnT(0) > ITM.X Then
                            SnT(0) = ITM.X
                        End If
                        If SnT(1) > ITM.Y Then
                            SnT(1) = ITM.Y
                        End If
                    End If
                Next

                For I = 0 To bT2.Length - 1

                    Dim Ud As Double = SnT(1) + R_Sx
                    Dim Dd As Double = SnT(1) - R_Sx
                    If bT2(I).Y >= Dd And bT2(I).Y <= Ud Then
                        ReDim Preserve X_block(bloc)
                        X_block(bloc) = bT2(I)
                        bloc = bloc + 1
                    Else
                        ReDim Preserve x_block2(BCount)
                        x_block2(BCount) = bT2(I)
                        BCount = BCount + 1
                    End If
                Next
                If XM < X_block.Length Then
                    XM = X_block.Length
                End If
                ' Each row's position is the lowest Y in its block. The record with the lowest Y
                ' always falls in its own band, so X_block is never empty here.
                ReDim Preserve STY(ref_SyR)
                STY(ref_SyR) = X_block(0).Y
                For CC = 1 To X_block.Length - 1
                    If STY(ref_SyR) > X_block(CC).Y Then
                        STY(ref_SyR) = X_block(CC).Y
                    End If
                Next
                ref_SyR = ref_SyR + 1
                ' The loop ends when no record falls outside the band; otherwise the leftovers
                ' become bT2 for the next row.
                If IsNothing(x_block2) = True OrElse x_block2.Length <= 0 Then
                    Exit Do
                End If
                '///////////
                ReDim bT2(0)
                For I = 0 To x_block2.Length - 1
                    ReDim Preserve bT2(I)
                    bT2(I) = x_block2(I)
                Next
                '///////////
            Loop
            '//////////////
            ReDim bT2(bT.Length - 1)
            For I = 0 To bT.Length - 1
                bT2(I) = bT(I)
            Next
            '///////////
            Dim STX() As Double
            XM = 0
            bloc = 0

            Dim ref_sx2R As Integer = 0
            ' Column pass, with the same scheme on X. The half-width is the character width times
            ' the character count times the scale, taken from the first remaining record. For
            ' example, 3 × 4 / 2 × 1 gives a band of plus or minus 6.
            Do
                X_block = Nothing
                bloc = 0
                x_block2 = Nothing
                BCount = 0
                R_Sx = bT2(0).H * MDP

                sT_W = (bT2(0).W * bT2(0).TX.Length / 2) * MDP
                FG = False
                For Each ITM In bT2

                    If FG = False Then
                        SnT(0) = ITM.X
                        SnT(1) = ITM.Y
                        FG = True
                    Else

                        If SnT(0) > ITM.X Then
                            SnT(0) = ITM.X
                        End If
                        If SnT(1) > ITM.Y Then
                            SnT(1) = ITM.Y
                        End If
                    End If
                Next
                For I = 0 To bT2.Length - 1

                    Dim Rg As Double = SnT(0) + sT_W
                    Dim Lf As Double = SnT(0) - sT_W
                    If bT2(I).X >= Lf And bT2(I).X <= Rg Then
                        ReDim Preserve X_block(bloc)
                        X_block(bloc) = bT2(I)
                        bloc = bloc + 1
                    Else
                        ReDim Preserve x_block2(BCount)
                        x_block2(BCount) = bT2(I)
                        BCount = BCount + 1
                    End If
                Next
                If XM < X_block.Length Then
                    XM = X_block.Length
                End If
                ReDim Preserve STX(ref_sx2R)
                ' Each column's position is the lowest X in its block, which is the SnT(0) seed
                ' itself.
                STX(ref_sx2R) = X_block(0).X
                For CC = 1 To X_block.Length - 1
                    If STX(ref_sx2R) > X_block(CC).X Then
                        STX(ref_sx2R) = X_block(CC).X
                    End If
                Next
                ref_sx2R = ref_sx2R + 1
                If IsNothing(x_block2) = True OrElse x_block2.Length <= 0 Then
                    Exit Do
                End If

                '///////////
                ReDim bT2(0)
                For I = 0 To x_block2.Length - 1
                    ReDim Preserve bT2(I)
                    bT2(I) = x_block2(I)
                Next
                '///////////
            Loop
            '/////////
            ReDim bT2(bT.Length - 1)
            For I = 0 To bT.Length - 1
                bT2(I) = bT(I)
            Next
            FG = False
            For Each ITM In bT2

                If FG = False Then
                    SnT(0) = ITM.X
                    SnT(1) = ITM.Y
                    FG = True
                Else

                    If SnT(0) > ITM.X Then
                        SnT(0) = ITM.X
                    End If
                    If SnT(1) > ITM.Y Then
                        SnT(1) = ITM.Y
                    End If
                End If

            Next


            Dim RDdoc As New fmMain
            ' TXBASE is indexed as (column, row), matching the STX and STY counts passed as CX and
            ' CY.
            ReDim RDdoc.TXBASE(STX.Length - 1, STY.Length - 1)
            Dim cc2 As Integer
            Dim dr As Object
            Dim P1P As Double()
            For cc1 = 0 To STY.Length - 1
                For cc = 0 To STX.Length - 1
                    dr = mdDB.NewEntAttr
                    ReDim P1P(1)
                    P1P(0) = STX(cc)
                    P1P(1) = STY(cc1)
                    ' Looks up the entity at this row-column crossing; a negative index is treated
                    ' as no entity there.
                    cc2 = mdDB.FindEntPoint(dr, 10, P1P)
                    If cc2 >= 0 Then

                        Dim mdEnt1

                        mdEnt1 = mdDB.GetEntObjAt(cc2)
                        Dim FSIZEX As Double
                        Dim FSIZEY As Double
                        Dim DS As Double
                        Dim DAKU As Double
                        Dim ANG As Double
                        Dim AR As Short
                        Dim rt As Integer

                        rt = mdEnt1.GetFontSpec(FSIZEX, FSIZEY, DS, DAKU, ANG, AR)
                        '/////////
                        Dim wtx As String = ""
                        rt = mdEnt1.GetString(wtx)
                        Dim lw As Integer
                        lw = wtx.IndexOf(Chr(28) & Chr(110))
                        If lw >= 0 Then
                            wtx = wtx.Substring(0, lw) & " " & wtx.Substring(lw + 2, wtx.Length - (lw + 2))
                        End If
                        '///////////
                        mdDB.SelOffAll()
                        If mdDB.SelOnEnt(cc2) Then
                            Dim P1() As Double
                            Dim P2() As Double
                            ReDim P1(1)
                            ReDim P2(1)
                            Dim rb As Boolean
                            rb = mdDB.GetSelRect(P1, P2)


                            Dim mve As New mVecCalc
                            Dim Vec1 As mVecCalc.Vector
                            Vec1.X = P1P(0)
                            Vec1.Y = P1P(1)

                            Dim vec2 As mVecCalc.Vector

                            vec2.X = (P1(0) + P2(0)) / 2
                            vec2.Y = (P1(1) + P2(1)) / 2

                            Dim dstL As Double = 0
                            ' The text is kept when the distance from the crossing to its box
                            ' centre is within half its width times the scale, for example 3 × 4 /
                            ' 2 = 6 at scale 1. If the distance call returns False, the text is
                            ' kept without that test.
                            If mve._kVecCalcDist(Vec1, vec2, dstL) Then
                                Dim dst As Double = (FSIZEY * wtx.Length / 2) * MDP
                                If dstL <= dst Then

                                    RDdoc.TXBASE(cc, cc1) = wtx
                                Else
                                    RDdoc.TXBASE(cc, cc1) = ""
                                End If
                            Else
                                RDdoc.TXBASE(cc, cc1) = wtx
                            End If

                        Else
                            ' Cells whose entity could not be selected, or where no entity was
                            ' found, are set to an empty string so every grid cell holds a string.
                            RDdoc.TXBASE(cc, cc1) = ""
                        End If
                    Else
                        RDdoc.TXBASE(cc, cc1) = ""
                    End If

                Next
            Next
            '//////////////////
            MDDoc.OpToDefault()
            RDdoc.CX = STX.Length
            RDdoc.CY = STY.Length
            ' The dialog is modal, so the flg value returned below is read only after the user has
            ' closed it.
            RDdoc.ShowDialog()
            '///////////
            GET_TXT_ON = RDdoc.flg
        Else
            GET_TXT_ON = False
        End If

        ' Runs on both branches: it redraws and resets the document after the selections made
        ' while reading the texts, then releases the application object.
        MDDoc.ReDrawAll()
        MDDoc.OpToDefault()

        mdDB = Nothing
        MDDoc = Nothing
        System.Runtime.InteropServices.Marshal.ReleaseComObject(MDApp)
        MDApp = Nothing

    End Function

End Class
