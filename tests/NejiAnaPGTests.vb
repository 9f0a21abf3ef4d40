Imports System.IO
Imports MDrafWin
Imports NejiAnaPG
Imports Xunit

Public Class NejiAnaPGTests
    ''' <summary>
    ''' A form loaded from a new INI file, set to M10 x 1.5 and the given picks.
    ''' </summary>
    Private Shared Function Open(ByVal picks As String, Optional ByVal hostRunning As Boolean = True, Optional ByVal size As String = "M10") As fmMain
        ' Deleting the INI file makes the form start from its defaults, such as an overhang of
        ' 1.3.
        File.Delete(New CsIniCreate().INIFILE)
        Host.Start("", picks, hostRunning)
        Dim f As New fmMain
        f.Show()
        ' A size of Nothing keeps the form's initial choice, which SizeAndPitchLookups shows to be
        ' M3.
        If size IsNot Nothing Then f.CB2.SelectedItem = size
        Return f
    End Function

    ''' <summary>
    ''' The expected entities of one M10 hole centred at (x, 0). The circles have radii 5 (D 10 / 2)
    ''' and 4.188 (D1 8.376 / 2). Four centre-line arms each reach 5 + 1.3 = 6.5 from the centre.
    ''' </summary>
    Private Shared Function Hole(ByVal x As Integer) As String
        Return String.Format("CIRCLE {0} 0 5 color=2 layer=5|CIRCLE {0} 0 4.188 pen=3 layer=5|LINE {0} 0 {1} 0 ltype=4 layer=5|LINE {0} 0 {2} 0 ltype=4 layer=5|LINE {0} 0 {0} -6.5 ltype=4 layer=5|LINE {0} 0 {0} 6.5 ltype=4 layer=5", x, x - 6.5, x + 6.5)
    End Function

    <Fact>
    Public Sub PlacesAHoleAtEachPick()
        Using f As fmMain = Open("0 0|50 0|R")
            Assert.Equal("ネジ穴作図", f.Text)
            Assert.Equal({"1.5", "1.25", "1", "0.75"}, f.CB5.Items.Cast(Of String)())
            Assert.Equal("8.376", f.TX3.Text)
            f.CB_Color1.SelectedIndex = 1
            f.CB_Pen2.SelectedIndex = 2
            f.CB3.SelectedIndex = 1
            f.CB4.SelectedIndex = 4
            f.btn_ok.PerformClick()
            ' One hole for each point pick, in pick order; the "R" adds none.
            Assert.Equal(Hole(0) & "|" & Hole(50), Host.Drawing())
            Assert.Empty(Host.Messages)
            Assert.True(f.Visible)
            Dim ini As String = New CsIniCreate().INIFILE
            ' After drawing, the chosen indices and the overhang length are read back from the INI
            ' file's SYSTEM section.
            Assert.Equal({"1", "2", "3", "4", "1.3"}, {"COLOR1", "PEN2", "LINE3", "CB4", "LINE_LENG"}.Select(Function(k) cIniFile.GetINIString("SYSTEM", k, ini)))
        End Using
    End Sub

    <Fact>
    Public Sub BlockModeLeavesOneSymbolAHole()
        Using f As fmMain = Open("0 0|R")
            ' With CB1 at index 1, the same hole becomes the members of a single SYMBOL on layer
            ' 5. Session.DefLayer is 1 afterwards. Only entries that are not Nothing are counted.
            f.CB1.SelectedIndex = 1
            f.CB_Color1.SelectedIndex = 1
            f.CB_Pen2.SelectedIndex = 2
            f.CB3.SelectedIndex = 1
            f.CB4.SelectedIndex = 4
            f.btn_ok.PerformClick()
            Dim live As List(Of Ent) = Session.Ents.Where(Function(e) e IsNot Nothing).ToList()
            Assert.Equal("SYMBOL", live.Single().Kind)
            Assert.Equal(5, live.Single().Layer)
            Assert.Equal(Hole(0), Session.Format(live.Single().Members).TrimEnd(CChar(vbLf)).Replace(vbLf, "|"))
            Assert.Equal(1, Session.DefLayer)
        End Using
    End Sub

    ''' <summary>
    ''' Each row trips exactly one check and yields one message, compared as exact text including
    ''' any trailing space. The drawing stays empty in every case.
    ''' </summary>
    <Theory>
    <InlineData("", "10", "8.376", "はみ出し線長が入力されていません")>
    <InlineData("x", "10", "8.376", "はみ出し線長が不正です。")>
    <InlineData("0.5", "10", "8.376", "はみ出し線長は、1 以上 1.0E+15 の範囲で入力してください。 ")>
    <InlineData("1.3", "", "8.376", "谷の径 D が入力されていません")>
    <InlineData("1.3", "10", "", "内径 D1 が入力されていません")>
    <InlineData("1.3", "x", "8.376", "谷の径 D が不正です。")>
    <InlineData("1.3", "10", "x", "内径 D1 が不正です。")>
    <InlineData("1.3", "8", "8.376", "D1 が D より大きくなっています。")>
    <InlineData("1.3", "8.376", "8.376", "D と D1 が同じになっています。")>
    Public Sub InvalidInputDrawsNothing(ByVal hami As String, ByVal d As String, ByVal d1 As String, ByVal message As String)
        Using f As fmMain = Open("0 0|R")
            f.TX1.Text = hami
            f.TX2.Text = d
            f.TX3.Text = d1
            f.btn_ok.PerformClick()
            Assert.Equal({message}, Host.Messages)
            Assert.Equal("", Host.Drawing())
        End Using
    End Sub

    <Fact>
    Public Sub OutOfRangeLengthGoesBackToTheSavedOne()
        ' An overhang of 0.5 is out of range, so the box shows the INI value again: 1.3 here.
        Using f As fmMain = Open("0 0|R")
            f.TX1.Text = "0.5"
            f.btn_ok.PerformClick()
            Assert.Equal("1.3", f.TX1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NoHostWindowDrawsNothing()
        Using f As fmMain = Open("0 0|R", hostRunning:=False)
            f.btn_ok.PerformClick()
            Assert.Equal({"M-Drafを起動してください。"}, Host.Messages)
            ' The two pick entries are still there, matching what Start loaded.
            Assert.Equal(2, Session.Picks.Count)
        End Using
    End Sub

    <Theory>
    <InlineData(MsgBoxResult.No, 0)>
    <InlineData(MsgBoxResult.Yes, 6)>
    Public Sub DiameterOffTheTableAsks(ByVal answer As MsgBoxResult, ByVal drawn As Integer)
        ' 10.5 is not the table's D for M10, so the form asks first. No leaves 0 entities; Yes
        ' draws the six entities of one hole.
        Using f As fmMain = Open("0 0|R")
            f.TX2.Text = "10.5"
            Host.Answers.Enqueue(answer)
            f.btn_ok.PerformClick()
            Assert.Equal("M10 Dが JIS 規格と異なりますが宜しいですか？", Host.Messages.First())
            Assert.Equal(drawn, Session.Ents.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SizeAndPitchLookups()
        ' GET_PITCH fills the list for a known size and returns False for M99. GET_MDSIZE returns
        ' False for a pitch the size does not list, such as 0.5 for M24.
        Using f As fmMain = Open("", size:=Nothing)
            Assert.Equal({"M3", "0.5", "3", "2.459"}, {f.CB2.Text, f.CB5.Text, f.TX2.Text, f.TX3.Text})
            Dim pitches As List(Of Double) = Nothing
            Assert.True(f.GET_PITCH("M3", pitches))
            Assert.Equal({0.5, 0.35}, pitches)
            Assert.False(f.GET_PITCH("M99", pitches))
            Dim md As fmMain.MDSIZE
            Assert.True(f.GET_MDSIZE("M24", "3", md))
            Assert.Equal(20.752, md.D1)
            Assert.False(f.GET_MDSIZE("M24", "0.5", md))
            ' A new size or pitch fills D and D1 from the table.
            f.CB2.SelectedItem = "M10"
            ' Choosing M10 with pitch 1 refills D with 10 and D1 with 8.917.
            f.CB5.SelectedItem = "1"
            Assert.Equal({"10", "8.917"}, {f.TX2.Text, f.TX3.Text})
        End Using
    End Sub

    <Fact>
    Public Sub UserColoursFallBack()
        Dim colr As String = Path.GetTempFileName()
        ' Color1 parses, Color2 is malformed, Color3 is empty and Color4 is absent. The last three
        ' take the fallbacks shown below.
        File.WriteAllLines(colr, {"[UserColor]", "Color1=1 2 3", "Color2=bad", "Color3="})
        Using f As fmMain = Open("")
            Assert.Equal(Color.White.ToArgb(), UColor(0).ToArgb())
            f.GET_UCOLOR(colr)
        End Using
        ' UColor is read after the form is disposed. Rebuilding each colour from ToArgb compares
        ' only ARGB values, not colour names.
        Assert.Equal({Color.FromArgb(1, 2, 3), Color.FromArgb(255, 255, 255), Color.FromArgb(191, 191, 0), Color.FromArgb(0, 0, 191)}, UColor.Take(4).Select(Function(c) Color.FromArgb(c.ToArgb())))
    End Sub
End Class
