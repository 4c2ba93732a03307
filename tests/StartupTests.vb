''' <summary>
''' Tests startup configuration: multi_init with the shipped ini, the mapping from service to
''' comment channel, read_ini's parsing rules, and the normalising done by set_parameter. ReadIni
''' leaves its temporary folder as the process's current folder after it returns.
''' </summary>
Public Class StartupTests
    ''' <summary>Writes an ini into a new folder, makes it the current folder and runs read_ini.</summary>
    Private Function ReadIni(ByVal ParamArray lines() As String) As Integer
        Dim d As String = TempFolder()
        ' Written in Shift_JIS so that Japanese values read back intact; read_ini is given no path
        ' and is fed through the current folder.
        File.WriteAllLines(Path.Combine(d, "NicojHLS.ini"), lines, Text.Encoding.GetEncoding("shift_jis"))
        Directory.SetCurrentDirectory(d)
        ' The count returned is the number of recognised settings: in the parsing test, unknown
        ' keys and commented lines don't add to it.
        Return read_ini()
    End Function

    <Fact>
    Public Sub StartUpReadsTheShippedIni()
        ' Each value is preset to something other than what the ini holds, so the asserts prove
        ' that multi_init replaced them.
        testmode = 2 : past_comment = -3 : icon_blink = 0 : nicojk_url = ""
        multi_init()
        Assert.Equal(0, testmode)
        Assert.Equal(-10, past_comment)
        Assert.Equal(1, icon_blink)
        Assert.Equal("http://127.0.0.1:40080", nicojk_url)
    End Sub

    <Fact>
    Public Sub StreamServiceGivesItsCommentChannel()
        multi_init()
        ch_sid_load()
        ' An unknown service id gives "" rather than a channel.
        Assert.Equal("jk4", TSID2jk(1040, "日本テレビ"))
        Assert.Equal("jk9", TSID2jk(23608, "TOKYO MX"))
        Assert.Equal("", TSID2jk(9999, "日本テレビ"))
    End Sub

    <Fact>
    Public Sub SharedServiceIdsNeedTheBroadcastersName()
        multi_init()
        ch_sid_load()
        ' Service 291 maps to jk1 only when the broadcaster name matches as well; the same id
        ' under another name gives "".
        Assert.Equal("jk1", TSID2jk(291, "ＮＨＫ総合１・東京"))
        Assert.Equal("", TSID2jk(291, "ＮＨＫ総合１・大阪"))
        Assert.Equal("jk8", TSID2jk(298, "フジテレビ"))
        Assert.Equal("", TSID2jk(298, "ＴＢＳ１"))
    End Sub

    <Fact>
    Public Sub ReadIniSkipsCommentsAndQuotesAndTakesTheFirstValue()
        testmode = 0 : icon_blink = 0 : nicojk_url = ""
        ' Worked case: lines starting with ";" or "#" are skipped; "testmode=2 # was 1" gives 2;
        ' the quoted "3" before "=4" gives 3; ";y" is cut from the URL. That leaves three settings
        ' that count.
        Assert.Equal(3, ReadIni("; testmode=9", "testmode=2 # was 1", "icon_blink=""3""=4", "unknown=1",
                                "nicojk_url=http://127.0.0.1:1/x;y", "# icon_blink=5"))
        Assert.Equal(2, testmode)
        Assert.Equal(3, icon_blink)
        Assert.Equal("http://127.0.0.1:1/x", nicojk_url)
    End Sub

    <Theory>
    <InlineData("edcb_flag13_ng={4,5}")>
    <InlineData("EDCB_flag13_NG=(4, 5)")>
    <InlineData("edcb_flag13_ng=""4,5""")>
    Public Sub Flag13ListFormsGiveTheSameList(ByVal line As String)
        ' Cleared so that the assert proves read_ini set the list: braces, parentheses with spaces
        ' and an uppercase key, and quotes all give {4, 5}.
        edcb_flag13_ng = Nothing
        Assert.Equal(1, ReadIni(line))
        Assert.Equal(New Integer() {4, 5}, edcb_flag13_ng)
    End Sub

    <Fact>
    Public Sub PastCommentStaysNegativeWhateverItsSign()
        ReadIni("past_comment=-5")
        ' set_parameter keeps past_comment negative, so both -5 and 5 end up as -5.
        set_parameter()
        Assert.Equal(-5, past_comment)
        ReadIni("past_comment=5")
        set_parameter()
        Assert.Equal(-5, past_comment)
    End Sub

    <Fact>
    Public Sub SetParameterGivesFlag13ItsDefault()
        ' With no edcb_flag13_ng line in the ini, set_parameter fills in {5}.
        edcb_flag13_ng = Nothing
        ReadIni("testmode=0")
        set_parameter()
        Assert.Equal(New Integer() {5}, edcb_flag13_ng)
    End Sub
End Class
