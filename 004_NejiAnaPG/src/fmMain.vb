' Lets the user pick a size, pitch, colours, pens and line types, then passes them to
' cMdraf.DRAW_ANA together with a block name built from the size. On load the form reads saved
' settings from the INI file at G_INIFILE, the eight user colours from a per-version mdcolr.INI,
' and the size table ANASIZE.dat into NEJI_SIZE. Choosing a size in CB2 fills CB5 with that size's
' pitches from NEJI_SIZE. Choosing a pitch copies that row's D and D1 into TX2 and TX3. The OK
' button validates the text boxes, asks before using D or D1 values that differ from the table
' row, saves the settings and then draws, while the colour and line-type combos are owner-drawn
' from UColor and SET_LINE_TYPE.
Imports System.Drawing.Drawing2D

Public Class fmMain
    ''' <summary>
    ''' cMdraf.Serch must return True before OK does anything, and fmMain_Load asks it for the
    ''' active version string that names the colour INI folder.
    ''' </summary>
    Friend cMdraf As New CsMdraf
    ''' <summary>
    ''' Filled by GET_NEJI_SIZE from NAMIME.dat; HOSO_SIZE below is filled by the same routine from
    ''' HOSOME.dat.
    ''' </summary>
    Friend NAMI_SIZE As New List(Of MDSIZE)
    Friend HOSO_SIZE As New List(Of MDSIZE)
    ''' <summary>
    ''' Rows of ANASIZE.dat in file order, loaded by GET_NEJI_SIZE2; GET_MDSIZE, GET_PITCH and
    ''' GET_SIZE_SS all scan it linearly, so it must be loaded before CB2 is filled.
    ''' </summary>
    Friend NEJI_SIZE As New List(Of MDSIZE)

    ''' <summary>
    ''' Reads Color1 to Color8 from the UserColor section of sINiPath into UColor(0) to UColor(7).
    ''' Each value is three integers separated by single spaces, and a missing or empty key uses the
    ''' default string written next to it. If any part fails to parse, or fewer than three parts
    ''' exist, that colour becomes white. For example, '191 0 0' gives (191, 0, 0), while '191  0 0'
    ''' with a double space splits into an empty part and yields white.
    ''' </summary>
    Public Function GET_UCOLOR(ByVal sINiPath As String) As Boolean

        Dim sTemp As String
        sTemp = cIniFile.GetINIString("UserColor", "Color1", sINiPath, "")
        If sTemp = "" Then sTemp = "191 0 0"
        Dim wK() = sTemp.Split(" ")
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer
        Try
            R = Convert.ToInt32(wK(0))
            G = Convert.ToInt32(wK(1))
            B = Convert.ToInt32(wK(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(0) = Color.FromArgb(R, G, B)


        sTemp = cIniFile.GetINIString("UserColor", "Color2", sINiPath, "")
        If sTemp = "" Then sTemp = "0 191 0"
        Dim wK2() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK2(0))
            G = Convert.ToInt32(wK2(1))
            B = Convert.ToInt32(wK2(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(1) = Color.FromArgb(R, G, B)

        sTemp = cIniFile.GetINIString("UserColor", "Color3", sINiPath, "")
        If sTemp = "" Then sTemp = "191 191 0"
        Dim wK3() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK3(0))
            G = Convert.ToInt32(wK3(1))
            B = Convert.ToInt32(wK3(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(2) = Color.FromArgb(R, G, B)

        sTemp = cIniFile.GetINIString("UserColor", "Color4", sINiPath, "")
        If sTemp = "" Then sTemp = "0 0 191"
        Dim wK4() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK4(0))
            G = Convert.ToInt32(wK4(1))
            B = Convert.ToInt32(wK4(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(3) = Color.FromArgb(R, G, B)

        sTemp = cIniFile.GetINIString("UserColor", "Color5", sINiPath, "")
        If sTemp = "" Then sTemp = "191 0 191"
        Dim wK5() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK5(0))
            G = Convert.ToInt32(wK5(1))
            B = Convert.ToInt32(wK5(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(4) = Color.FromArgb(R, G, B)

        sTemp = cIniFile.GetINIString("UserColor", "Color6", sINiPath, "")
        If sTemp = "" Then sTemp = "0 191 191"
        Dim wK6() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK6(0))
            G = Convert.ToInt32(wK6(1))
            B = Convert.ToInt32(wK6(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(5) = Color.FromArgb(R, G, B)

        sTemp = cIniFile.GetINIString("UserColor", "Color7", sINiPath, "")
        If sTemp = "" Then sTemp = "192 192 192"
        Dim wK7() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK7(0))
            G = Convert.ToInt32(wK7(1))
            B = Convert.ToInt32(wK7(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(6) = Color.FromArgb(R, G, B)

        sTemp = cIniFile.GetINIString("UserColor", "Color8", sINiPath, "")
        If sTemp = "" Then sTemp = "85 85 85"
        Dim wK8() = sTemp.Split(" ")
        Try
            R = Convert.ToInt32(wK8(0))
            G = Convert.ToInt32(wK8(1))
            B = Convert.ToInt32(wK8(2))
        Catch ex As Exception
            R = &HFF
            G = &HFF
            B = &HFF
        End Try
        UColor(7) = Color.FromArgb(R, G, B)


        ' Always returns True, even when every key fell back to white, so fmMain_Load's white
        ' fallback only runs when this call is skipped.
        Return True
    End Function
    ''' <summary>
    ''' One table row; yobi is matched against CB2 text after an M is prefixed. ANASIZE.dat stores
    ''' columns as yobi, Pitch, D, D2, D1, so D2 comes before D1 in the file.
    ''' </summary>
    Friend Structure MDSIZE
        Dim yobi As String
        Dim Pitch As Double
        Dim D As Double
        Dim D1 As Double
        Dim D2 As Double
    End Structure

    ''' <summary>
    ''' Returns the first row whose 'M' &amp; trimmed yobi equals sSize and whose Pitch.ToString
    ''' equals sPitch. CB5 items are built with the same Double.ToString, so a pitch chosen there
    ''' round-trips: yobi ' 3' with Pitch 0.5 matches 'M3' and '0.5'. With no match it returns False
    ''' and leaves rMD untouched, so callers that reset rMD to Nothing see zero in every numeric
    ''' field.
    ''' </summary>
    Friend Function GET_MDSIZE(sSize As String, sPitch As String, ByRef rMD As MDSIZE) As Boolean
        For Each mdss In NEJI_SIZE
            Dim sSS As String = "M" & mdss.yobi.Trim
            If sSize = sSS AndAlso sPitch = mdss.Pitch.ToString Then
                rMD = mdss
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Collects the Pitch of every row whose 'M' &amp; trimmed yobi equals sSize, in file order,
    ''' into a new list that replaces whatever rDb held. Duplicate rows give duplicate pitches.
    ''' Returns False only when no row matches.
    ''' </summary>
    Public Function GET_PITCH(sSize As String, ByRef rDb As List(Of Double)) As Boolean
        rDb = New List(Of Double)

        For Each mdss In NEJI_SIZE
            Dim sSS As String = "M" & mdss.yobi.Trim
            If sSize = sSS Then
                rDb.Add(mdss.Pitch)
            End If
        Next
        If rDb.Count = 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Appends trimmed yobi values to rStr without clearing it first. A new entry starts only when
    ''' the value differs from the previous row, so one size's rows must be adjacent: the yobi
    ''' sequence 3,3,4,3 yields 3,4,3. Because sY starts empty, leading rows with an empty yobi add
    ''' nothing. Always returns True.
    ''' </summary>
    Public Function GET_SIZE_SS(ByRef rStr As List(Of String)) As Boolean

        Dim sY As String = ""
        For Each mdss In NEJI_SIZE
            If sY <> mdss.yobi.Trim Then
                rStr.Add(mdss.yobi.Trim)
                sY = mdss.yobi.Trim
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads ANASIZE.dat from the GetAppPath folder into NEJI_SIZE, one MDSIZE per comma-separated
    ''' line. A missing file shows a message and returns False before the list is cleared, so
    ''' earlier contents survive. A numeric column that is absent or unparsable becomes 0 rather
    ''' than aborting: the line '3,0.5,x' gives Pitch 0.5 and D, D2, D1 all 0, because the index
    ''' error for a missing column is caught like a format error.
    ''' </summary>
    Public Function GET_NEJI_SIZE2() As Boolean
        Dim sDatName As String = GetAppPath() + "\ANASIZE.dat"
        If Not IO.File.Exists(sDatName) Then
            MsgBox("ネジ穴定義データが存在しません。", MsgBoxStyle.Critical, "カスタムコマンド")
            Return False
        End If

        Dim iFn As Integer
        NEJI_SIZE.Clear()

        ' FreeFile returns an unused VB file number; FileClose after the loop releases both the
        ' number and the file.
        iFn = FreeFile()
        FileOpen(iFn, sDatName, OpenMode.Input)
        While Not EOF(iFn)

            Dim rData As New MDSIZE


            Dim sData As String
            sData = LineInput(iFn)
            Dim wData() = sData.Split(",")

            ' yobi is trimmed here, unlike in GET_NEJI_SIZE, and the lookups trim it again anyway.
            rData.yobi = wData(0).Trim
            Try
                rData.Pitch = Convert.ToDouble(wData(1))
            Catch ex As Exception
                rData.Pitch = 0.0#
            End Try
            Try
                rData.D = Convert.ToDouble(wData(2))
            Catch ex As Exception
                rData.D = 0.0#
            End Try
            Try
                rData.D2 = Convert.ToDouble(wData(3))
            Catch ex As Exception
                rData.D2 = 0.0#
            End Try
            Try
                rData.D1 = Convert.ToDouble(wData(4))
            Catch ex As Exception
                rData.D1 = 0.0#
            End Try

            NEJI_SIZE.Add(rData)
        End While
        FileClose(iFn)

        Return True

    End Function

    ''' <summary>
    ''' Loads NAMIME.dat into NAMI_SIZE and HOSOME.dat into HOSO_SIZE with the layout yobi, D, D2,
    ''' D1; there is no Pitch column, so Pitch stays 0. Both files are checked before either list is
    ''' cleared, so a missing second file leaves both lists as they were. yobi is kept untrimmed,
    ''' and bad or missing numbers become 0 as in GET_NEJI_SIZE2.
    ''' </summary>
    Public Function GET_NEJI_SIZE() As Boolean
        Dim nami_dat As String
        Dim hoso_dat As String
        nami_dat = GetAppPath() + "\NAMIME.dat"
        hoso_dat = GetAppPath() + "\HOSOME.dat"
        If Not IO.File.Exists(nami_dat) Then
            MsgBox("ネジ穴定義データが存在しません。", MsgBoxStyle.Critical, "カスタムコマンド")
            Return False
        End If
        If Not IO.File.Exists(hoso_dat) Then
            MsgBox("ネジ穴定義データが存在しません。", MsgBoxStyle.Critical, "カスタムコマンド")
            Return False
        End If

        Dim iFn As Integer
        NAMI_SIZE.Clear()
        HOSO_SIZE.Clear()

        iFn = FreeFile()
        FileOpen(iFn, nami_dat, OpenMode.Input)
        While Not EOF(iFn)

            Dim rData As New MDSIZE


            Dim sData As String
            sData = LineInput(iFn)
            Dim wData() = sData.Split(",")

            rData.yobi = wData(0)
            Try
                rData.D = Convert.ToDouble(wData(1))
            Catch ex As Exception
                rData.D = 0.0#
            End Try
            Try
                rData.D2 = Convert.ToDouble(wData(2))
            Catch ex As Exception
                rData.D2 = 0.0#
            End Try
            Try
                rData.D1 = Convert.ToDouble(wData(3))
            Catch ex As Exception
                rData.D1 = 0.0#
            End Try

            NAMI_SIZE.Add(rData)
        End While
        FileClose(iFn)


        iFn = FreeFile()
        FileOpen(iFn, hoso_dat, OpenMode.Input)
        While Not EOF(iFn)

            Dim rData As New MDSIZE


            Dim sData As String
            sData = LineInput(iFn)
            Dim wData() = sData.Split(",")

            rData.yobi = wData(0)
            Try
                rData.D = Convert.ToDouble(wData(1))
            Catch ex As Exception
                rData.D = 0.0#
            End Try
            Try
                rData.D2 = Convert.ToDouble(wData(2))
            Catch ex As Exception
                rData.D2 = 0.0#
            End Try
            Try
                rData.D1 = Convert.ToDouble(wData(3))
            Catch ex As Exception
                rData.D1 = 0.0#
            End Try

            HOSO_SIZE.Add(rData)
        End While
        FileClose(iFn)


        Return True

    End Function
    ''' <summary>
    ''' Order matters here. The INI file is created if needed before any setting is read, and user
    ''' colours are loaded before the colour combos are filled so Draw_CB paints them. NEJI_SIZE is
    ''' loaded before CB2 is filled from it. G_LOAD_S is set only at the end, after every
    ''' SelectedIndex change has raised its event.
    ''' </summary>
    Private Sub fmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = G_PROG_TITLE

        Dim wIni As New CsIniCreate
        ' Whether or not CREATE_INI runs, wIni.INIFILE becomes G_INIFILE, the path every later
        ' read and write in this form uses.
        If Not wIni.CHECK_INIFILE() Then

            wIni.CREATE_INI()
        End If
        G_INIFILE = wIni.INIFILE
        Dim iItem As Integer
        iItem = cIniFile.GetINIInt("SYSTEM", "CB1", G_INIFILE)
        ' The saved value is assigned directly, so it must be a valid index into CB1's items.
        CB1.SelectedIndex = iItem
        '
        '　色　線種　ペン
        '
        Dim sBool As Boolean = False
        ' An empty version string skips the colour file and falls through to the all-white default
        ' below.
        Dim sActive As String = cMdraf.GET_Active_Ver
        If sActive <> "" Then
            Dim sINiPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            ' The version string becomes part of the folder name, so each version has its own
            ' colour file.
            sINiPath = sINiPath + "\Mutoh\M-DrafSpirit " + sActive + "\Style\mdcolr.INI"
            If System.IO.File.Exists(sINiPath) Then

                sBool = GET_UCOLOR(sINiPath)

            End If

        End If
        ' Reached when there is no version or no colour file, since GET_UCOLOR itself never
        ' returns False.
        If Not sBool Then
            For iY As Integer = 0 To 7
                'ユーザー定義色を設定
                UColor(iY) = Color.White
            Next
        End If
        CB_Color1.Items.Clear()
        CB_Color2.Items.Clear()
        CB_Color3.Items.Clear()
        ' The items are placeholders '0' to '15'. Draw_CB paints what the user sees, and the
        ' selected index is what gets saved and later sent as index + 1.
        For iX As Integer = 0 To 15
            CB_Color1.Items.Add(iX.ToString())
            CB_Color2.Items.Add(iX.ToString())
            CB_Color3.Items.Add(iX.ToString())
        Next

        iItem = cIniFile.GetINIInt("SYSTEM", "COLOR1", G_INIFILE, 0)
        CB_Color1.SelectedIndex = iItem

        iItem = cIniFile.GetINIInt("SYSTEM", "COLOR2", G_INIFILE, 0)
        CB_Color2.SelectedIndex = iItem

        iItem = cIniFile.GetINIInt("SYSTEM", "COLOR3", G_INIFILE, 0)
        CB_Color3.SelectedIndex = iItem

        iItem = cIniFile.GetINIInt("SYSTEM", "PEN1", G_INIFILE, 0)
        CB_Pen1.SelectedIndex = iItem

        iItem = cIniFile.GetINIInt("SYSTEM", "PEN2", G_INIFILE, 0)
        CB_Pen2.SelectedIndex = iItem

        iItem = cIniFile.GetINIInt("SYSTEM", "PEN3", G_INIFILE, 0)
        CB_Pen3.SelectedIndex = iItem

        CB_Line1.Items.Clear()
        CB_Line2.Items.Clear()
        CB_Line3.Items.Clear()
        ' Same placeholder scheme for the line-type combos, which Draw_CB2 paints.
        For iX As Integer = 0 To 15
            CB_Line1.Items.Add(iX.ToString())
            CB_Line2.Items.Add(iX.ToString())
            CB_Line3.Items.Add(iX.ToString())
        Next

        iItem = cIniFile.GetINIInt("SYSTEM", "LINE1", G_INIFILE, 0)
        CB_Line1.SelectedIndex = iItem

        iItem = cIniFile.GetINIInt("SYSTEM", "LINE2", G_INIFILE, 0)
        CB_Line2.SelectedIndex = iItem

        ' LINE3 defaults to index 3 rather than 0, which Draw_CB2 shows with the {15, 3, 4, 3}
        ' pattern.
        iItem = cIniFile.GetINIInt("SYSTEM", "LINE3", G_INIFILE, 3)
        CB_Line3.SelectedIndex = iItem

        ' The result is ignored. If the file is missing, the message has already been shown and
        ' NEJI_SIZE stays empty, which leaves CB2 with no items.
        GET_NEJI_SIZE2()


        TX1.Text = cIniFile.GetINIString("SYSTEM", "LINE_LENG", G_INIFILE, "1.3")

        iItem = cIniFile.GetINIInt("SYSTEM", "CB3", G_INIFILE, 0)
        CB3.SelectedIndex = iItem

        CB4.Items.Clear()
        ' 255 entries, L1 to L255; the saved 0-based index becomes number index + 1 in
        ' btn_ok_Click.
        For iX As Integer = 0 To 254
            CB4.Items.Add("L" & (iX + 1).ToString)
        Next
        iItem = cIniFile.GetINIInt("SYSTEM", "CB4", G_INIFILE, 0)
        CB4.SelectedIndex = iItem
        ' Same rule as CB3_SelectedIndexChanged. It is repeated because assigning an unchanged
        ' SelectedIndex does not raise that handler.
        If CB3.SelectedIndex = 0 Then
            CB4.Visible = False
        Else
            CB4.Visible = True
        End If


        CB2.Items.Clear()

        ' The saved CB2 index is not read back; the size starts at M3 when the table has it,
        ' otherwise at the first entry.
        Dim sList As New List(Of String)
        GET_SIZE_SS(sList)

        Dim iSelect As Integer = 0
        Dim iCnt As Integer = 0
        For Each mdss In sList
            Dim sSS As String = "M" & mdss
            CB2.Items.Add(sSS)
            ' If M3 appears more than once (non-adjacent rows), its last occurrence is selected.
            If sSS = "M3" Then iSelect = iCnt
            iCnt += 1
        Next
        ' Setting the index raises CB2_SelectedIndexChanged, which fills CB5. That raises
        ' CB5_SelectedIndexChanged, which writes the standard D and D1 into TX2 and TX3. With no
        ' sizes (ANASIZE.dat missing or empty) nothing is selected, and D and D1 are typed in.
        If CB2.Items.Count > 0 Then CB2.SelectedIndex = iSelect
        G_LOAD_S = True

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub

    ''' <summary>
    ''' Paints one colour item: a black label at x = 1 and a 40 x 8 swatch at x = 30, both placed
    ''' relative to the item's top. Indexes 0 to 7 are fixed RGB colours labelled 1 to 8. Indexes 8
    ''' to 15 use UColor(0) to UColor(7) labelled Y1 to Y8, so index 9 is painted with UColor(1) and
    ''' labelled Y2. Any other index, including -1, draws white labelled 1.
    ''' </summary>
    Private Sub Draw_CB(ByRef e As DrawItemEventArgs)
        Dim sPRINT As String = ""
        e.DrawBackground()

        Dim wBrush As SolidBrush = Nothing
        Select Case e.Index
            Case 0 : wBrush = New SolidBrush(Color.FromArgb(&HFF, &HFF, &HFF)) : sPRINT = "1"
            Case 1 : wBrush = New SolidBrush(Color.FromArgb(&HFF, 0, 0)) : sPRINT = "2"
            Case 2 : wBrush = New SolidBrush(Color.FromArgb(0, &HFF, 0)) : sPRINT = "3"
            Case 3 : wBrush = New SolidBrush(Color.FromArgb(&HFF, &HFF, 0)) : sPRINT = "4"
            Case 4 : wBrush = New SolidBrush(Color.FromArgb(0, 0, &HFF)) : sPRINT = "5"
            Case 5 : wBrush = New SolidBrush(Color.FromArgb(&HFF, 0, &HFF)) : sPRINT = "6"
            Case 6 : wBrush = New SolidBrush(Color.FromArgb(0, &HFF, &HFF)) : sPRINT = "7"
            Case 7 : wBrush = New SolidBrush(Color.FromArgb(128, 128, 128)) : sPRINT = "8"
            Case 8 : wBrush = New SolidBrush(UColor(0)) : sPRINT = "Y1"
            Case 9 : wBrush = New SolidBrush(UColor(1)) : sPRINT = "Y2"
            Case 10 : wBrush = New SolidBrush(UColor(2)) : sPRINT = "Y3"
            Case 11 : wBrush = New SolidBrush(UColor(3)) : sPRINT = "Y4"
            Case 12 : wBrush = New SolidBrush(UColor(4)) : sPRINT = "Y5"
            Case 13 : wBrush = New SolidBrush(UColor(5)) : sPRINT = "Y6"
            Case 14 : wBrush = New SolidBrush(UColor(6)) : sPRINT = "Y7"
            Case 15 : wBrush = New SolidBrush(UColor(7)) : sPRINT = "Y8"
            Case Else
                wBrush = New SolidBrush(Color.FromArgb(&HFF, &HFF, &HFF)) : sPRINT = "1"
        End Select

        Dim sFont As Font
        sFont = New Font("MSゴシック", 8)

        e.Graphics.DrawString(sPRINT, sFont, Brushes.Black, 1, e.Bounds.Y + 1)

        Dim rect As Rectangle = New Rectangle(30, e.Bounds.Y + 2, 40, 8)

        e.Graphics.FillRectangle(wBrush, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect)
        ' The brush and font are created for each item, so they are disposed here; Brushes.Black
        ' and Pens.Black are shared system objects and are left alone.
        wBrush.Dispose()
        sFont.Dispose()

    End Sub
    ''' <summary>
    ''' Paints one line-type item: its name at the left, then a sample line from the measured name
    ''' width + 4 to 5 pixels short of the item width, 2 pixels below the vertical middle. For an
    ''' item 100 wide and 14 high with a name 40 wide, the line runs from x = 44 to x = 95 at y =
    ''' top + 9. SET_LINE_TYPE has no case for indexes 8 to 15 or -1, so those samples stay solid.
    ''' </summary>
    Private Sub Draw_CB2(ByRef e As DrawItemEventArgs)
        Dim sPRINT As String = ""
        e.DrawBackground()

        Dim rect As Rectangle = New Rectangle(e.Bounds.X + 5, e.Bounds.Y + 2, e.Bounds.Width - 10, 8)

        Dim sFont As Font
        sFont = New Font("MSゴシック", 8)
        Dim sf As New StringFormat
        Dim str As String = ""
        Select Case e.Index
            Case 0 : str = "実線"
            Case 1 : str = "短破線"
            Case 2 : str = "点線"
            Case 3 : str = "短1点鎖線"
            Case 4 : str = "短2点鎖線"
            Case 5 : str = "長破線"
            Case 6 : str = "長1点鎖線"
            Case 7 : str = "長2点鎖線"
            Case 8 : str = "ユーザー定義1"
            Case 9 : str = "ユーザー定義2"
            Case 10 : str = "ユーザー定義3"
            Case 11 : str = "ユーザー定義4"
            Case 12 : str = "ユーザー定義5"
            Case 13 : str = "ユーザー定義6"
            Case 14 : str = "ユーザー定義7"
            Case 15 : str = "ユーザー定義8"
        End Select
        e.Graphics.DrawString(str, sFont, Brushes.Black, e.Bounds.X + 1, e.Bounds.Y + 1)

        Dim he As SizeF = e.Graphics.MeasureString(str, sFont, 1000, sf)

        Dim wPen As New Pen(Color.Black, 0.0)
        SET_LINE_TYPE(wPen, e.Index)
        Dim sH As Single = e.Bounds.Height / 2
        e.Graphics.DrawLine(wPen, he.Width + 4, e.Bounds.Y + sH + 2, e.Bounds.Width - 5, e.Bounds.Y + sH + 2)
        wPen.Dispose()

        e.DrawFocusRectangle()
        sFont.Dispose()
        sf.Dispose()
    End Sub

    Private Sub CB_Color1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles CB_Color1.DrawItem
        Draw_CB(e)
    End Sub
    ''' <summary>
    ''' Sets pp's dash pattern for line type L_TYPE. Each array alternates dash and gap lengths in
    ''' multiples of the pen width, so {15, 3, 4, 3} is a long dash, a gap, a short dash and a gap.
    ''' Assigning DashPattern switches the pen to a custom dash style. Indexes outside 0 to 7 leave
    ''' the pen unchanged, and the function always returns True.
    ''' </summary>
    Private Function SET_LINE_TYPE(ByRef pp As Pen, ByVal L_TYPE As Integer) As Boolean

        Dim PitchX() As Single
        Select Case L_TYPE
            Case 0
                pp.DashStyle = DashStyle.Solid

            Case 1
                PitchX = {8, 3, 8, 3}    '破線
                pp.DashPattern = PitchX
            Case 2
                PitchX = {3, 3, 3, 3}
                pp.DashPattern = PitchX
            Case 3
                PitchX = {15, 3, 4, 3}   '一点鎖線
                pp.DashPattern = PitchX
            Case 4
                PitchX = {15, 3, 4, 3, 4, 3}
                pp.DashPattern = PitchX
            Case 5
                PitchX = {16, 6, 16, 6}    '破線
                pp.DashPattern = PitchX
            Case 6
                PitchX = {30, 6, 8, 6}   '一点鎖線
                pp.DashPattern = PitchX
            Case 7
                PitchX = {30, 6, 8, 6, 8, 6}
                pp.DashPattern = PitchX
        End Select
        Return True
    End Function
    Private Sub CB_Line1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles CB_Line1.DrawItem
        Draw_CB2(e)
    End Sub

    Private Sub CB_Color2_DrawItem(sender As Object, e As DrawItemEventArgs) Handles CB_Color2.DrawItem
        Draw_CB(e)
    End Sub

    Private Sub CB_Line2_DrawItem(sender As Object, e As DrawItemEventArgs) Handles CB_Line2.DrawItem
        Draw_CB2(e)
    End Sub

    Private Sub CB_Color3_DrawItem(sender As Object, e As DrawItemEventArgs) Handles CB_Color3.DrawItem
        Draw_CB(e)
    End Sub

    Private Sub CB_Line3_DrawItem(sender As Object, e As DrawItemEventArgs) Handles CB_Line3.DrawItem
        Draw_CB2(e)

    End Sub

    Private Sub RD1_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub RD2_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub TX1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TX1.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) Then
            '０～９以外の時は、イベントをキャンセルする
            If e.KeyChar <> ChrW(13) AndAlso e.KeyChar <> ChrW(8) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ChrW(27) Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same key filter as TX1_KeyPress, applied to the D field.
    ''' </summary>
    Private Sub TX2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TX2.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) Then
            '０～９以外の時は、イベントをキャンセルする
            If e.KeyChar <> ChrW(13) AndAlso e.KeyChar <> ChrW(8) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ChrW(27) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TX3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TX3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) Then
            '０～９以外の時は、イベントをキャンセルする
            If e.KeyChar <> ChrW(13) AndAlso e.KeyChar <> ChrW(8) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ChrW(27) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds CB5 from GET_PITCH for the chosen size and selects the first pitch in file order.
    ''' When the size has no rows, CB5 keeps its old items and TX2 and TX3 are not refreshed.
    ''' </summary>
    Private Sub CB2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB2.SelectedIndexChanged
        Dim str As String = CB2.Text.Trim
        Dim lstDb As New List(Of Double)
        If GET_PITCH(str, lstDb) Then
            CB5.Items.Clear()
            For Each db As Double In lstDb
                CB5.Items.Add(db.ToString())
            Next
            CB5.SelectedIndex = 0
        End If

    End Sub


    ''' <summary>
    ''' Each check returns before anything is saved, in this order. cMdraf.Serch must succeed, and
    ''' TX1 must be present and between 1 and 1.0E+15. TX2 and TX3 must be present and numeric, D
    ''' must be strictly greater than D1, and the user confirms when D or D1 differs from the table
    ''' row. Only then are settings written to G_INIFILE and DRAW_ANA called.
    ''' </summary>
    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        If Not cMdraf.Serch() Then
            MsgBox("M-Drafを起動してください。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If
        '　バリデート
        If TX1.Text = "" Then
            MsgBox("はみ出し線長が入力されていません", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If
        Dim LINE_MIN As Double = 1
        Dim LINE_MAX As Double = 1000000000000000
        Dim sLINE As Double = 0.0
        Try
            sLINE = Convert.ToDouble(TX1.Text)
        Catch ex As Exception
            MsgBox("はみ出し線長が不正です。", MsgBoxStyle.Critical, "カスタムコマンド")
            TX1.SelectAll()
            Exit Sub
        End Try
        ' For example, '0.5' is below LINE_MIN, so TX1 is reset to the saved LINE_LENG value, or
        ' to 1.2 if none is saved.
        If Not (sLINE >= LINE_MIN And sLINE <= LINE_MAX) Then
            MsgBox("はみ出し線長は、1 以上 1.0E+15 の範囲で入力してください。 ", MsgBoxStyle.Critical, "カスタムコマンド")
            TX1.Text = cIniFile.GetINIString("SYSTEM", "LINE_LENG", G_INIFILE, 1.2)
            TX1.SelectAll()
            Exit Sub
        End If
        If TX2.Text = "" Then
            MsgBox("谷の径 D が入力されていません", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If
        If TX3.Text = "" Then
            MsgBox("内径 D1 が入力されていません", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If
        Dim sTanic As Double = 0.0#
        Dim sTanic1 As Double = 0.0#
        Try
            sTanic = Convert.ToDouble(TX2.Text)
        Catch ex As Exception
            MsgBox("谷の径 D が不正です。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End Try
        Try
            sTanic1 = Convert.ToDouble(TX3.Text)
        Catch ex As Exception
            MsgBox("内径 D1 が不正です。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End Try
        ' With D 3, D1 3.5 fails here, and D1 3 fails at the equality check next.
        If sTanic < sTanic1 Then
            MsgBox("D1 が D より大きくなっています。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If
        If sTanic = sTanic1 Then
            MsgBox("D と D1 が同じになっています。", MsgBoxStyle.Critical, "カスタムコマンド")
            Exit Sub
        End If

        Dim sSS As String
        Dim sP As String
        Dim md As MDSIZE
        md = Nothing
        sSS = CB2.Text
        sP = CB5.Text
        ' The result is ignored. With no matching row md stays zeroed, so any non-zero D or D1
        ' raises the confirmation prompts below.
        GET_MDSIZE(sSS, sP, md)


        '   D チェック
        If sTanic <> md.D Then
            Dim res As MsgBoxResult
            res = MsgBox(CB2.Text + " Dが JIS 規格と異なりますが宜しいですか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "カスタムコマンド")
            If res = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        '   D1
        If sTanic1 <> md.D1 Then
            Dim res As MsgBoxResult
            res = MsgBox(CB2.Text + " D1が JIS 規格と異なりますが宜しいですか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "カスタムコマンド")
            If res = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Settings are written before the drawing call, so they stay saved whatever that call
        ' does.
        cIniFile.SetINIString("SYSTEM", "CB1", CB1.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "COLOR1", CB_Color1.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "COLOR2", CB_Color2.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "COLOR3", CB_Color3.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "PEN1", CB_Pen1.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "PEN2", CB_Pen2.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "PEN3", CB_Pen3.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "LINE1", CB_Line1.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "LINE2", CB_Line2.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "LINE3", CB_Line3.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "LINE_LENG", TX1.Text.Trim, G_INIFILE)

        cIniFile.SetINIString("SYSTEM", "CB2", CB2.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "CB3", CB3.SelectedIndex.ToString, G_INIFILE)
        cIniFile.SetINIString("SYSTEM", "CB4", CB4.SelectedIndex.ToString, G_INIFILE)

        ' Colour, line, pen and layer indexes become 1-based codes: CB_Color1 index 8 (Y1) is
        ' passed as 9, and CB4 'L1' as 1. CB1 and CB3 are passed 0-based as they stand.
        Dim iTrim As Integer = CB1.SelectedIndex
        Dim iCOLOR1 As Integer = CB_Color1.SelectedIndex + 1
        Dim iCOLOR2 As Integer = CB_Color2.SelectedIndex + 1
        Dim iCOLOR3 As Integer = CB_Color3.SelectedIndex + 1
        Dim iLINE1 As Integer = CB_Line1.SelectedIndex + 1
        Dim iLINE2 As Integer = CB_Line2.SelectedIndex + 1
        Dim iLINE3 As Integer = CB_Line3.SelectedIndex + 1
        Dim iPEN1 As Integer = CB_Pen1.SelectedIndex + 1
        Dim iPEN2 As Integer = CB_Pen2.SelectedIndex + 1
        Dim iPEN3 As Integer = CB_Pen3.SelectedIndex + 1
        ' Same TX1 text that was validated into sLINE above, parsed again.
        Dim dL_LEN As Double = Convert.ToDouble(TX1.Text)
        Dim isystem As Integer = CB3.SelectedIndex
        Dim ilayer As Integer = CB4.SelectedIndex + 1

        ' For example, CB2 text 'M2.5' gives the block name 'ネジ穴 M2_5'.
        Dim wPath As String = CB2.Text.Replace(".", "_")
        Dim wADD_BLOCK As String = "ネジ穴 " + wPath
        ' The form stays hidden until DRAW_ANA returns, then reappears.
        Me.Hide()

        cMdraf.DRAW_ANA(iTrim, sTanic, sTanic1, dL_LEN, iCOLOR1, iCOLOR2, iCOLOR3, iPEN1, iPEN2, iPEN3, iLINE1, iLINE2, iLINE3,
                        isystem, ilayer, wADD_BLOCK)
        Me.Show()

    End Sub

    Private Sub TX2_TextChanged(sender As Object, e As EventArgs) Handles TX2.TextChanged
        If G_LOAD_S Then
        End If

    End Sub

    Private Sub btn_close_Click(sender As Object, e As EventArgs) Handles btn_close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the first CB3 choice hides CB4, and CB4's index is still sent to DRAW_ANA either way.
    ''' </summary>
    Private Sub CB3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB3.SelectedIndexChanged
        If CB3.SelectedIndex = 0 Then
            CB4.Visible = False
        Else
            CB4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up the row for the current CB2 size and CB5 pitch and writes its D and D1 into TX2 and
    ''' TX3 as Double.ToString text. When no row matches, the text boxes keep whatever the user
    ''' typed.
    ''' </summary>
    Private Sub CB5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB5.SelectedIndexChanged
        Dim sSS As String = CB2.Text
        Dim sP As String = CB5.Text
        Dim md As MDSIZE
        md = Nothing
        If GET_MDSIZE(sSS, sP, md) Then
            TX2.Text = md.D.ToString
            TX3.Text = md.D1.ToString
        End If
    End Sub
End Class
