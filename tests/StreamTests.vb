Public Class StreamTests
    Private folder As String

    Private Function ReadFile(ByVal name As String) As String
        Dim p As String = Path.Combine(folder, name)
        Return If(File.Exists(p), File.ReadAllText(p), "")
    End Function

    ''' <summary>
    ''' Stream 0 live in a new folder, set up as check_HLS_stream leaves it, elapsed seconds after its
    ''' start, with the form's default subtitle settings and no delay.
    ''' </summary>
    Private Sub LiveStream(ByVal elapsed As Integer)
        folder = TempFolder()
        m3u8filepath = folder & "\"
        ' Stands in for the server's playlist for stream 0; its content is only a header line.
        File.WriteAllText(Path.Combine(folder, "mystream0.m3u8"), "#EXTM3U")
        maxlines = 3 : maxcharlength = 28 : between_space = 3 : howlongtime = 6 : vtt_interval = 5
        comment_write_row_limit = 14 : allow_double = 1 : TimeTest = 0 : stream_end_seconds = 10
        vtt_line = "0%" : vtt_align = "end" : vtt_position = "100%" : vtt_lang = "ja"
        ReDim vtt(30)
        ' These must be sized after maxlines is set, and after ReDim vtt(30), which leaves every
        ' element's arrays as Nothing.
        ReDim vtt(0).row_lines(maxlines), vtt(0).row_text(maxlines)
        vtt(0).started = 1
        vtt(0).m3u8_modifydate = Now
        vtt(0).vtt_next = 1
        vtt(0).warning_message = ""
        ' Waiting until the millisecond is 700 or less leaves at least 300 ms before the clock's
        ' second rolls over, so the elapsed seconds used by the expected cue times stay fixed.
        While Now.Millisecond > 700                                'keep the elapsed seconds in one second
            Threading.Thread.Sleep(20)
        End While
        ' Uses the same shift as Chat, so comment dates and the stream start share one scale;
        ' elapsed 1 gives cues starting at 00:00:01.000.
        vtt(0).movie_start_utime = time2unix(Now) - 32400 - elapsed
    End Sub

    ''' <summary>Form1 shown beside both stand-ins, with stream 0 of service 1040 started.</summary>
    Private Function StartStream(ByRef tv As TvServerStub.TvServer, ByRef cs As CommentServerStub.CommentServer, ByVal ParamArray status() As String) As Form1
        folder = TempFolder()
        ' Fresh shared arrays before the form starts, so no slot or stream state from an earlier
        ' test remains.
        ReDim ns(ns_volume), vtt(30)
        Dim port As Integer = FreePort()
        cs = New CommentServerStub.CommentServer(port)
        cs.Start()
        ' Posted before the stream starts, so it can only reach the stream as a past comment
        ' fetched on connect.
        cs.Post("jk4 red 前のコメント")
        StartStream = ShowForm(folder, tv, status)
        nicojk_url = "http://127.0.0.1:" & port
        ' Service 1040 with this name maps to jk4, which is why the comments are posted to jk4.
        tv.Command("start 0 1040 日本テレビ")
    End Function

    <Fact>
    Public Sub LiveStreamGetsSubtitlesWithItsComments()
        Dim tv As TvServerStub.TvServer = Nothing, cs As CommentServerStub.CommentServer = Nothing
        Dim f As Form1 = StartStream(tv, cs, "TextBoxCdelay=0")
        Assert.True(PumpUntil(Function() ReadFile("vtt/0/subtitleSegment0-0.vtt").Contains("前のコメント")))
        ' The master playlist mystream_s0.m3u8 pairs the video playlist with the subtitle playlist
        ' under vtt/0.
        Assert.Contains("URI=""vtt/0/subPlaylist0.m3u8""", ReadFile("mystream_s0.m3u8"))
        Assert.Contains("mystream0.m3u8", ReadFile("mystream_s0.m3u8"))
        Assert.Contains("subtitleSegment0-0.vtt", ReadFile("vtt/0/subPlaylist0.m3u8"))
        Assert.Contains("jk4", f.Label1.Text)
        Assert.Contains("jk4", f.NotifyIcon1.Text)
        Assert.Contains("num=0 jk4のコメント取得を開始しました", logtext1)
        ' The jk1 comment is posted before the jk4 one, so once テスト shows up, its absence shows
        ' that it was filtered by channel.
        cs.Post("jk1 ほかのチャンネル")
        cs.Post("jk4 テスト")
        ' Reads every segment in the folder, since a later comment may land in any segment number.
        Dim segments As Func(Of String) = Function() String.Concat(Directory.GetFiles(Path.Combine(folder, "vtt", "0")).Select(Function(p) File.ReadAllText(p)))
        Assert.True(PumpUntil(Function() segments().Contains("テスト")))
        Assert.DoesNotContain("ほかの", segments())
        Dim closing As DateTime = DateTime.Now
        f.Close()
        Assert.True((DateTime.Now - closing).TotalSeconds < 5)     'the connection ends without the full wait
        ' vtt(0).nsid is the slot the stream took; the test expects the slot to be freed once the
        ' form closes.
        Assert.Equal(0, ns(vtt(0).nsid).on1)
        tv.Stop()
        cs.Stop()
    End Sub

    <Fact>
    Public Sub StoppedStreamIsCleanedUp()
        Dim tv As TvServerStub.TvServer = Nothing, cs As CommentServerStub.CommentServer = Nothing
        ' "stop 0" makes the stub stop rewriting mystream0.m3u8; with the idle setting of 2, the
        ' test expects the master playlist to go, the slot to be freed and vtt/0 to be emptied.
        Dim f As Form1 = StartStream(tv, cs, "TextBoxCm3u8idle=2")
        Assert.True(PumpUntil(Function() ReadFile("mystream_s0.m3u8").Length > 0 AndAlso ns(vtt(0).nsid).ns IsNot Nothing))
        ' Read before stopping, so the wait below checks this slot even if vtt(0) changes during
        ' cleanup.
        Dim nsid As Integer = vtt(0).nsid
        tv.Command("stop 0")
        Assert.True(PumpUntil(Function() ReadFile("mystream_s0.m3u8").Length = 0 AndAlso ns(nsid).on1 = 0))
        Assert.Empty(Directory.GetFiles(Path.Combine(folder, "vtt", "0")))
        Assert.Contains("num=0 jk4のコメント取得を終了しました", logtext1)
        f.Close()
        tv.Stop()
        cs.Stop()
    End Sub

    <Fact>
    Public Sub OtherStreamsGoOnBesideAnUnknownOrSlotlessOne()
        Dim tv As TvServerStub.TvServer = Nothing, cs As CommentServerStub.CommentServer = Nothing
        Dim f As Form1 = StartStream(tv, cs, "TextBoxCdelay=0", "TextBoxCm3u8idle=2")
        ' Restarts stream 0 under a service with no channel, while streams 1 and 2 must still
        ' work.
        tv.Command("start 0 9999 不明")                            'a service with no comment channel
        tv.Command("start 1 1040 日本テレビ")
        Assert.True(PumpUntil(Function() ReadFile("vtt/1/subtitleSegment1-0.vtt").Contains("前のコメント")))
        tv.Command("start 2 1040 日本テレビ")                      'the same service gets no slot of its own
        Assert.True(PumpUntil(Function() vtt(2).firsttime = 1))
        tv.Command("stop 2")
        Assert.True(PumpUntil(Function() logtext1.Contains("num=2 jk4のコメント取得を終了しました")))
        ' Stream 2 shared stream 1's service, and stopping it logged its end, yet stream 1's slot
        ' stays on.
        Assert.Equal(1, ns(vtt(1).nsid).on1)
        f.Close()
        tv.Stop()
        cs.Stop()
    End Sub

    <Fact>
    Public Sub CommentsJoinARowWhileTheyFitElseOpenANewOne()
        LiveStream(1)
        vtt_align = "start"
        ' Worked case: 15 あ + 3 spaces + 9 い = 27 ≤ 28 share a row; adding 3 + 10 う would pass 28,
        ' so う opens row 2, and all three are consumed.
        NicoComment_Callback(0, Chat(StrDup(15, "あ")) & vbCrLf & Chat(StrDup(9, "い")) & vbCrLf & Chat(StrDup(10, "う")))
        check_HLS_stream()
        Assert.Equal("00:00:01.000 --> 00:00:02.000 line:0% align:start position:100%" & vbCrLf &
                     "<lang ja>" & StrDup(15, "あ") & "　　　" & StrDup(9, "い") & "</lang>" & vbCrLf &
                     "<lang ja>" & StrDup(10, "う") & "</lang>" & vbCrLf & vbCrLf, ReadFile("vtt/0/subtitleSegment0-0.vtt"))
        Assert.Equal(0, vtt(0).nico_comments_count)
    End Sub

    <Fact>
    Public Sub ExpiredRowKeepsItsPlaceBlank()
        LiveStream(1)
        NicoComment_Callback(0, Chat(StrDup(15, "あ")))
        check_HLS_stream()
        NicoComment_Callback(0, Chat(StrDup(15, "い")))
        For k As Integer = 1 To howlongtime                         'row 0 runs out, row 1 has a second left
            check_HLS_stream()
        Next
        ' Row 0 has expired but is written as a full-width space rather than dropped, so い keeps
        ' its place on the second line.
        Assert.EndsWith("position:100%" & vbCrLf & "<lang ja>　</lang>" & vbCrLf & "<lang ja>" & StrDup(15, "い") & "</lang>" & vbCrLf & vbCrLf, ReadFile("vtt/0/subtitleSegment0-0.vtt"))
    End Sub

    <Fact>
    Public Sub DelayedCommentWaitsItsSeconds()
        LiveStream(1)
        vtt(0).comment_delay = 3
        ' Dated now with a delay of 3, so the first check must not show it, and it stays counted
        ' as pending.
        NicoComment_Callback(0, Chat("遅延", , time2unix(Now) - 32400))
        check_HLS_stream()
        Assert.DoesNotContain("遅延", ReadFile("vtt/0/subtitleSegment0-0.vtt"))
        Assert.Equal(1, vtt(0).nico_comments_count)
        ' Moving both times back three seconds stands for time passing: the cue starts at elapsed
        ' 1 + 3 = 4 seconds.
        vtt(0).movie_start_utime -= 3                              'three seconds later
        vtt(0).nico_comments(0).utime -= 3
        check_HLS_stream()
        Assert.Contains("00:00:04.000 --> 00:00:05.000", ReadFile("vtt/0/subtitleSegment0-0.vtt"))
        Assert.Contains("遅延", ReadFile("vtt/0/subtitleSegment0-0.vtt"))
    End Sub

    <Fact>
    Public Sub NewSegmentOpensOnlyOnTheInterval()
        ' Elapsed 4 is under the 5-second vtt_interval, so segment 1 must not open yet; one more
        ' second opens it and adds a 5-second entry to the playlist.
        LiveStream(4)
        check_HLS_stream()
        Assert.Equal(1, vtt(0).vtt_next)
        Assert.False(File.Exists(Path.Combine(folder, "vtt/0/subtitleSegment0-1.vtt")))
        vtt(0).movie_start_utime -= 1
        check_HLS_stream()
        Assert.Equal(2, vtt(0).vtt_next)
        Assert.StartsWith("WEBVTT" & vbCrLf & "X-TIMESTAMP-MAP=MPEGTS:0, LOCAL:00:00:00.000" & vbCrLf, ReadFile("vtt/0/subtitleSegment0-1.vtt"))
        Assert.EndsWith("#EXTINF:5" & vbCrLf & "subtitleSegment0-1.vtt" & vbCrLf, ReadFile("vtt/0/subPlaylist0.m3u8"))
    End Sub

    <Fact>
    Public Sub UnsetCueSettingsAreLeftOut()
        LiveStream(1)
        ' These values mean unset: the cue line carries no settings and the text gets no lang tag.
        vtt_line = "無指定" : vtt_align = "---" : vtt_position = "無指定" : vtt_lang = "無指定"
        NicoComment_Callback(0, Chat("設定なし"))
        check_HLS_stream()
        Assert.Equal("00:00:01.000 --> 00:00:02.000" & vbCrLf & "設定なし" & vbCrLf & vbCrLf, ReadFile("vtt/0/subtitleSegment0-0.vtt"))
    End Sub

    <Fact>
    Public Sub TimeTestPrefixesTheCommentsTime()
        LiveStream(1)
        TimeTest = 1
        Dim c As String = Chat("時刻", , time2unix(Now) - 32400 - 30)
        NicoComment_Callback(0, c)
        ' Adds the shift back to the stored utime to rebuild the local time that TimeTest is
        ' expected to write before a full-width space.
        Dim t As Date = unix2time(vtt(0).nico_comments(0).utime + 32400)
        check_HLS_stream()
        Assert.Contains("<lang ja>" & t.ToLongTimeString & "　時刻</lang>", ReadFile("vtt/0/subtitleSegment0-0.vtt"))
    End Sub
End Class
