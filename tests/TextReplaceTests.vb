Imports MDrafWin
Imports TextReplace
Imports Xunit

''' <summary>
''' Drives the text-swap command by showing fmMain over a drawing and a pick script, then checks the
''' drawing, messages and prompts. A good pick pair swaps the strings of two text or leader elements
''' and leaves their positions alone. A refused pick leaves the drawing untouched and gives exactly
''' one message.
''' </summary>
Public Class TextReplaceTests
    Private Const TEXTS As String = "TEXT 0 0 3.5 3.5 ABC|TEXT 0 20 3.5 3.5 XYZ"
    Private Const SWAPPED As String = "TEXT 0 0 3.5 3.5 XYZ|TEXT 0 20 3.5 3.5 ABC"
    Private Const SOURCE As String = "入替元文字列を指定して下さい"
    Private Const TARGET As String = "入替先文字列を指定して下さい"

    ''' <summary>
    ''' fmMain runs the command on load and closes when it ends.
    ''' </summary>
    Private Shared Sub Run(ByVal drawing As String, ByVal picks As String)
        Host.Start(drawing, picks)
        ' Using disposes the form once Show returns.
        Using f As New fmMain
            f.Show()
        End Using
    End Sub

    <Theory>
    <InlineData(TEXTS, "2 1|2 21|R", SWAPPED)>
    <InlineData("LEADER 0 0 10 10 3.5 3.5 ABC|LEADER 50 0 60 10 3.5 3.5 XYZ", "11 11|61 11|R", "LEADER 0 0 10 10 3.5 3.5 XYZ|LEADER 50 0 60 10 3.5 3.5 ABC")>
    Public Sub SwapsTheStringsOfTwoPickedElements(ByVal drawing As String, ByVal picks As String, ByVal swapped As String)
        Run(drawing, picks)
        Assert.Equal(swapped, Host.Drawing())
        Assert.Empty(Host.Messages)
    End Sub

    ''' <summary>
    ''' A leader then a balloon, or the reverse, is refused with a message naming the kind that the
    ''' second pick must be; the two Rs then end the command.
    ''' </summary>
    <Theory>
    <InlineData(TEXTS, "50 50|R", "文字列を持つ対象の要素が見つかりませんでした。")>
    <InlineData("LEADER 0 0 10 10 3.5 3.5 ABC|BALLOON 50 10 3.5 3.5 XYZ", "11 11|51 11|R|R", "文字付引出線を指定してください。")>
    <InlineData("LEADER 0 0 10 10 3.5 3.5 ABC|BALLOON 50 10 3.5 3.5 XYZ", "51 11|11 11|R|R", "バルーン、マーカーを指定してください。")>
    Public Sub RefusedPickChangesNothing(ByVal drawing As String, ByVal picks As String, ByVal message As String)
        Run(drawing, picks)
        Assert.Equal({message}, Host.Messages)
        Assert.Equal(drawing, Host.Drawing())
    End Sub

    <Fact>
    Public Sub RightClickAtTheTargetGoesBackToTheSource()
        ' R at the target prompt returns to the source prompt instead of ending; the last R, given
        ' at the source prompt after the swap, ends the command.
        Run(TEXTS, "2 1|R|2 21|2 1|R")
        Assert.Equal({SOURCE, TARGET, SOURCE, TARGET, SOURCE}, Session.Prompts)
        Assert.Equal(SWAPPED, Host.Drawing())
    End Sub
End Class
