' Turns queued chat comments into live WebVTT subtitles for HLS streams numbered 0 to 8, whose
' playlists sit under m3u8filepath. NicoComment_Callback parses incoming chat lines into a
' stream's queue in vtt(num). check_HLS_stream then polls every stream's video playlist, writes a
' master playlist that adds a subtitle group, appends segment entries to the subtitle playlist,
' and places due comments into rows. It ages rows by one second per call and opens segments only
' on exact multiples of vtt_interval, so it has to run about once a second. The vtt array is the
' state both routines share, and the delete routines remove the generated files for one stream or
' for all.
Option Strict Off
Option Explicit On

Module モジュール_VTT

    ''' <summary>
    ''' One parsed chat comment: utime is its date attribute, colorstr the color word found in its
    ''' mail attribute (empty if none), and txt the text between the chat tags.
    ''' </summary>
    Structure nicocommentstructure
        Dim utime As Integer
        Dim colorstr As String
        Dim txt As String
    End Structure

    ''' <summary>
    ''' Per-stream subtitle state, indexed by stream number in vtt. row_lines(j) holds the seconds
    ''' row j stays on screen and row_text(j) its text; nico_comments is the queue of parsed
    ''' comments still waiting to be shown, with nico_comments_count kept equal to its length.
    ''' </summary>
    Structure vttstructure
        ''' <summary>
        ''' 1 once the master playlist has been written for a live stream; 0 makes the next poll
        ''' rebuild the playlists from scratch.
        ''' </summary>
        Dim started As Integer
        Dim m3u8_modifydate As Date
        ''' <summary>
        ''' Index of the next subtitleSegment file; the segment currently being appended to is
        ''' vtt_next - 1.
        ''' </summary>
        Dim vtt_next As Integer
        Dim movie_start_utime As Integer
        Dim row_lines() As Integer
        Dim row_text() As String
        ''' <summary>
        ''' Seconds added to each comment's utime before it is compared with the playback clock.
        ''' </summary>
        Dim comment_delay As Integer

        Dim last_utime As Integer
        Dim nico_comments_count As Integer
        Dim nico_comments() As nicocommentstructure

        ''' <summary>
        ''' When non-empty, NicoComment_Callback discards its input and queues this text as a
        ''' comment instead.
        ''' </summary>
        Dim warning_message As String
        Dim nsid As Integer
        Dim sid As Integer
        Dim jk As String
        Dim jk_num As Integer
        Dim uid As String
        Dim firsttime As Integer
    End Structure


    ''' <summary>
    ''' Non-zero prefixes each shown comment with its own clock time.
    ''' </summary>
    Public TimeTest As Integer = 0
    ''' <summary>
    ''' Seconds a row stays visible after it was last written, counted down by one on each
    ''' check_HLS_stream call.
    ''' </summary>
    Public howlongtime As Integer = 6
    Public maxlines As Integer = 3
    ''' <summary>
    ''' Longest comment accepted, and also the width limit when two comments share a row.
    ''' </summary>
    Public maxcharlength As Integer = 28
    Public between_space As Integer = 3

    Public m3u8filepath As String = "D:\TvRemoteViewer\html\stream\"
    Public vtt_interval As Integer = 5
    ''' <summary>
    ''' Field initializers run only once, so these two keep their values derived from the defaults.
    ''' That is 14 here and 8 below, because 7.5 rounds to even. They stay so even if maxcharlength
    ''' or vtt_interval change later.
    ''' </summary>
    Public comment_write_row_limit As Integer = Int(maxcharlength / 2)
    Public stream_end_seconds As Integer = vtt_interval * 1.5
    ''' <summary>
    ''' Colon-delimited list, so a color must match a whole entry: "red" matches :red: but is not
    ''' found inside :red2:.
    ''' </summary>
    Public nico_colors_str As String = ":white:red:pink:orange:yellow:green:cyan:blue:purple:black:white2:niconicowhite:red2:truered:pink2:orange2:passionorange:yellow2:madyellow:green2:elementalgreen:cyan2:blue2:marineblue:purple2:nobleviolet:black2:"

    ''' <summary>
    ''' 1 lets a new comment be appended to a row that is still visible, when it fits.
    ''' </summary>
    Public allow_double As Integer = 1

    ''' <summary>
    ''' These output settings are left out when their value is "無指定", "---" or empty.
    ''' </summary>
    Public m3u8_language As String = "jpn"
    Public vtt_line As String = "0%"
    Public vtt_align As String = "end"
    Public vtt_position As String = "100%"
    Public vtt_lang As String = "ja"

    ''' <summary>
    ''' Written verbatim as the DEFAULT attribute of the subtitle media entry.
    ''' </summary>
    Public subtitle_on_at_start As String = "YES"

    ''' <summary>
    ''' Slots 0 to 30 exist, but check_HLS_stream and delete_vttstreamALL only use 0 to 8.
    ''' </summary>
    Public vtt(30) As vttstructure
    ''' <summary>
    ''' Parses a block of chat lines for stream num and appends the valid ones to that stream's
    ''' queue. Nothing is shown here; check_HLS_stream decides when each comment appears.
    ''' </summary>
    Sub NicoComment_Callback(ByVal num As Integer, ByVal comment_str As String)
        Dim i As Integer, u As Integer = 0
        Dim lines() As String
        Dim mails() As String
        Dim newnicocomments() As nicocommentstructure
        Dim newrecord As Integer
        Dim mailstr As String, dstr As String
        Dim colorstr As String, datestr As String

        ' While a warning is set, the incoming text is replaced by one synthetic chat line
        ' carrying the warning and the current time. The warning then goes through the same
        ' parsing and display path as real comments.
        If vtt(num).warning_message.Length > 0 Then
            u = time2unix(Now) - 32400
            comment_str = "<chat thread=""" & _
            """ no=""" & _
            """ vpos=""" & _
            """ date=""" & u & _
            """ mail=""" & _
            """ user_id=""NicojHLS"" anonymity=""1"">" & vtt(num).warning_message & "</chat>"
        End If

        If 1 = 1 Then
            lines = Split(comment_str, vbCrLf)
            newnicocomments = Nothing
            newrecord = 0
            ' Only lines containing a chat tag are used, and mail, text and date are all looked up
            ' from the tag's position onward.
            For i = 0 To lines.Length - 1
                u = lines(i).IndexOf("<chat ")
                If u >= 0 Then
                    mailstr = Instr_pickup(lines(i), "mail=""", """", u, Integer.MaxValue)
                    mails = mail_kaiseki(mailstr)
                    colorstr = mails(0)

                    dstr = Instr_pickup(lines(i), ">", "<", u, Integer.MaxValue)
                    datestr = Instr_pickup(lines(i), "date=""", """", u, Integer.MaxValue)
                    ' A comment is kept only if its text has 1 to maxcharlength characters and its
                    ' date is positive. For example, a 29-character comment or one without a date
                    ' is dropped.
                    If dstr.Length > 0 And dstr.Length <= maxcharlength And Val(datestr) > 0 Then

                        ' Grows the temporary array by one entry per accepted line, preserving the
                        ' earlier entries.
                        ReDim Preserve newnicocomments(newrecord)
                        newnicocomments(newrecord).colorstr = mails(0)
                        newnicocomments(newrecord).txt = dstr

                        newnicocomments(newrecord).utime = CInt(datestr)

                        newrecord = newrecord + 1
                    End If
                End If
            Next

            ' Appends the batch after any comments still queued, keeping arrival order. For
            ' example, 4 queued plus 3 new puts the new ones at indexes 4 to 6 and sets the count
            ' to 7.
            If newrecord > 0 Then
                If vtt(num).nico_comments Is Nothing Then
                    u = 0
                Else
                    u = vtt(num).nico_comments.Length
                End If
                ReDim Preserve vtt(num).nico_comments(u + newrecord - 1)
                For i = 0 To newrecord - 1
                    vtt(num).nico_comments(u + i) = newnicocomments(i)
                Next
                vtt(num).nico_comments_count = vtt(num).nico_comments.Length
            End If
        End If
    End Sub


    ''' <summary>
    ''' Polls streams 0 to 8 and, for each live one, extends its subtitle playlist and current
    ''' WebVTT segment with the comments now due.
    ''' </summary>
    Sub check_HLS_stream()
        Dim j As Integer = 0
        Dim n As Integer = 0

        Dim m3u8str2 As String = ""
        Dim num As Integer = 0
        Dim vttstr As String = ""
        Dim vttstr2 As String = ""
        Dim vttindexfilename As String = ""
        Dim vttfilename As String = ""

        num = 0
        Do
            ' mystreamN.m3u8 is the video playlist being watched; mystream_sN.m3u8 is the master
            ' playlist written here, which points at both it and the subtitle playlist.
            Dim m3u8filename As String = m3u8filepath & "mystream" & num & ".m3u8"
            Dim m3u8filename2 As String = m3u8filepath & "mystream_s" & num & ".m3u8"
            vttindexfilename = m3u8filepath & "vtt\" & num.ToString & "\subPlaylist" & num & ".m3u8"
            vttfilename = ""
            m3u8str2 = ""
            vttstr = ""
            vttstr2 = ""

            If file_exist(m3u8filename) = 1 Then
                Dim fileDate0 As Date = System.IO.File.GetLastWriteTime(m3u8filename)
                Dim m3u8str2Changed As Integer = 0
                Dim vttstrChanged As Integer = 0
                Dim vttstr2Changed As Integer = 0
                ' Both times have the same 32400 subtracted, so their difference is the age of the
                ' video playlist in seconds.
                Dim now_utime As Integer = time2unix(Now) - 32400
                Dim movietime_utime As Integer = time2unix(fileDate0) - 32400

                ' The stream counts as live while its playlist was written within
                ' stream_end_seconds. With the default of 8, a playlist untouched for 9 seconds
                ' goes to the stale branch.
                If now_utime - movietime_utime <= stream_end_seconds Then
                    If vtt(num).m3u8_modifydate = "1970/01/01 09:00:00" Or vtt(num).started = 0 Then
                        Dim live_str As String = WI_GET_LIVE_STREAM()
                        Dim live_line() As String = Split(live_str, vbCrLf)
                        Dim live_field() As String

                        ' Finds this stream in the comma-separated live list. Only rows with at
                        ' least 11 fields whose second field equals num are used; the service id
                        ' is taken from field 4, and jk is derived from it and field 9.
                        For n = 0 To live_line.Length - 1
                            live_field = live_line(n).Split(",")
                            If live_field.Length >= 11 Then
                                If live_field(1) = num Then
                                    vtt(num).sid = Val(Trim(live_field(4)))
                                    vtt(num).jk = TSID2jk(vtt(num).sid, live_field(9))
                                    vtt(num).jk_num = Val(vtt(num).jk.Replace("jk", ""))
                                    vtt(num).uid = live_field(4)
                                    Exit For
                                End If
                            End If
                        Next
                        ' Only this stream is skipped; higher stream numbers are still checked.
                        If vtt(num).jk_num <= 0 Then
                            ' Continue Do still reaches the Loop While test, so this stream stays
                            ' unstarted and is retried on the next call.
                            num += 1
                            Continue Do
                        End If

                        vtt(num).started = 1
                        vtt(num).firsttime = 0
                        vtt(num).warning_message = ""
                        ' The playback clock starts now, so the first pass has movietime_sec 0 and
                        ' always opens segment 0.
                        vtt(num).movie_start_utime = now_utime
                        Dim language_str As String = ""
                        If m3u8_language <> "無指定" And m3u8_language <> "---" And m3u8_language.Length > 0 Then
                            language_str = ",LANGUAGE=""" & m3u8_language & """"
                        End If
                        m3u8str2 = m3u8str2 & "#EXTM3U" & vbCrLf
                        ' The subtitle group points at vtt/N/subPlaylistN.m3u8 relative to the
                        ' master playlist, and the variant line points back at the video playlist.
                        m3u8str2 = m3u8str2 & "#EXT-X-MEDIA:TYPE=SUBTITLES,GROUP-ID=""subs"",NAME=""comment""" & language_str & ",DEFAULT=" & subtitle_on_at_start & ",FORCED=NO,URI=""vtt/" & num.ToString & "/subPlaylist" & num & ".m3u8""" & vbCrLf

                        m3u8str2 = m3u8str2 & "#EXT-X-STREAM-INF:PROGRAM-ID=1,BANDWIDTH=150000,SUBTITLES=""subs""" & vbCrLf
                        m3u8str2 = m3u8str2 & "mystream" & num & ".m3u8" & vbCrLf

                        m3u8str2Changed = 1
                        ' Segment numbering restarts, and the subtitle playlist is rebuilt from
                        ' its header with media sequence 0.
                        vtt(num).vtt_next = 0

                        vttstr = vttstr & "#EXTM3U" & vbCrLf
                        vttstr = vttstr & "#EXT-X-TARGETDURATION:" & vtt_interval & vbCrLf
                        vttstr = vttstr & "#EXT-X-VERSION:3" & vbCrLf
                        vttstr = vttstr & "#EXT-X-MEDIA-SEQUENCE:0" & vbCrLf

                        vttstrChanged = 1
                    Else
                        '続き
                        vttstr = file2str(vttindexfilename, "UTF-8")
                    End If

                    If vtt(num).started = 1 Then

                        Dim movietime_sec As Integer = now_utime - vtt(num).movie_start_utime
                        ' A new segment starts only when the elapsed seconds are an exact multiple
                        ' of vtt_interval. With 5, second 10 opens segment 2, and seconds 11 to 14
                        ' reopen segment 2 to append to it. A call that misses a boundary second
                        ' keeps appending to the older segment.
                        If movietime_sec Mod vtt_interval = 0 Then
                            vttstr = vttstr & "#EXTINF:" & vtt_interval & vbCrLf
                            vttstr = vttstr & "subtitleSegment" & num & "-" & vtt(num).vtt_next & ".vtt" & vbCrLf
                            vttstrChanged = 1
                            vttfilename = m3u8filepath & "vtt\" & num.ToString & "\subtitleSegment" & num & "-" & vtt(num).vtt_next & ".vtt"
                            vttstr2 = vttstr2 & "WEBVTT" & vbCrLf
                            ' Every segment maps local time zero to MPEG-TS 0, so cue times are
                            ' seconds since movie_start_utime.
                            vttstr2 = vttstr2 & "X-TIMESTAMP-MAP=MPEGTS:0, LOCAL:00:00:00.000" & vbCrLf
                            vttstr2 = vttstr2 & vbCrLf
                            vttstr2Changed = 1
                            vtt(num).vtt_next += 1
                        Else
                            ' Rereads the segment opened last so that the new cue is appended to
                            ' it.
                            vttfilename = m3u8filepath & "vtt\" & num.ToString & "\subtitleSegment" & num & "-" & (vtt(num).vtt_next - 1) & ".vtt"
                            vttstr2 = file2str(vttfilename, "UTF-8")
                        End If

                        Dim last_utime As Integer = 0
                        Dim i As Integer
                        ' Ages every row by one second before new comments are placed, so a row
                        ' written in this call shows for howlongtime calls.
                        row_time_progress(num, 1)
                        If vtt(num).nico_comments_count > 0 Then
                            For i = 0 To vtt(num).nico_comments_count - 1
                                ' A comment is due once its utime plus comment_delay, measured
                                ' from movie_start_utime, is not later than the current elapsed
                                ' second. Later comments wait in the queue.
                                Dim nico_utime As Integer = vtt(num).nico_comments(i).utime + vtt(num).comment_delay
                                Dim nico_playtime_sec As Integer = nico_utime - vtt(num).movie_start_utime
                                If nico_playtime_sec <= movietime_sec Then
                                    ' Set before placement is tried, so it is also set for a
                                    ' comment that then finds no row. The cleanup below drops
                                    ' queued comments up to this time.
                                    last_utime = vtt(num).nico_comments(i).utime
                                    Dim flag As Integer = 0
                                    Dim row_write_count As Integer = 0

                                    ' First tries to join a visible row, where the combined length
                                    ' including the separator must stay below maxcharlength. For
                                    ' example, 10 + 3 + 14 = 27 fits in 28, while 11 + 3 + 14 = 28
                                    ' does not.
                                    If allow_double = 1 Then
                                        For j = 0 To maxlines - 1
                                            If vtt(num).row_lines(j) > 0 Then
                                                If vtt(num).row_text(j).Length + between_space + vtt(num).nico_comments(i).txt.Length < maxcharlength Then
                                                    Dim dot_space As String = ""
                                                    If between_space > 0 Then
                                                        Dim z As Integer
                                                        For z = 0 To between_space - 1
                                                            ' The separator is between_space full-width spaces.
                                                            dot_space = dot_space & "　"
                                                        Next
                                                    End If

                                                    ' With start or left alignment the new comment goes
                                                    ' after the existing text; otherwise it is put in
                                                    ' front of it.
                                                    If vtt_align = "start" Or vtt_align = "left" Then
                                                        vtt(num).row_text(j) = vtt(num).row_text(j) & dot_space & vtt(num).nico_comments(i).txt
                                                    Else
                                                        vtt(num).row_text(j) = vtt(num).nico_comments(i).txt & dot_space & vtt(num).row_text(j)
                                                    End If
                                                    ' Joining resets the row's timer, so the older text
                                                    ' in that row also stays howlongtime longer.
                                                    vtt(num).row_lines(j) = howlongtime
                                                    flag = 1
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If

                                    If flag = 0 Then
                                        ' Otherwise the first row whose timer has run out is
                                        ' overwritten.
                                        For j = 0 To maxlines - 1
                                            If vtt(num).row_lines(j) <= 0 And row_write_count <= comment_write_row_limit Then
                                                If TimeTest = 0 Then
                                                    vtt(num).row_text(j) = vtt(num).nico_comments(i).txt
                                                Else
                                                    ' Adds the same 32400 used elsewhere before
                                                    ' converting the utime to a clock time.
                                                    vtt(num).row_text(j) = unix2time(vtt(num).nico_comments(i).utime + 32400).ToLongTimeString & "　" & vtt(num).nico_comments(i).txt
                                                End If
                                                vtt(num).row_lines(j) = howlongtime
                                                flag = 1
                                                row_write_count += 1
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' No row was free, so the remaining queued comments are not
                                    ' placed in this second.
                                    If flag = 0 Then
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' row_max is the highest row that is visible and has text, and rows above
                        ' it are not written. A row whose text was never set throws on Length,
                        ' which ends the scan.
                        Dim row_max As Integer = -1
                        For j = 0 To maxlines - 1
                            Try
                                If vtt(num).row_lines(j) > 0 And vtt(num).row_text(j).Length > 0 Then
                                    row_max = j
                                End If
                            Catch ex As Exception
                                Exit For
                            End Try
                        Next
                        If row_max >= 0 Then
                            ' Each cue lasts one second. For example, 65 elapsed seconds gives
                            ' "00:01:05.000 --> 00:01:06.000".
                            vttstr2 = vttstr2 & soutai_utime_to_jifunbyou(movietime_sec) & " --> " & soutai_utime_to_jifunbyou(movietime_sec + 1)
                            ' With the defaults the timing line reads "00:01:05.000 -->
                            ' 00:01:06.000 line:0% align:end position:100%".
                            If vtt_line <> "無指定" And vtt_line <> "---" And vtt_line.Length > 0 Then
                                vttstr2 = vttstr2 & " line:" & vtt_line
                            End If
                            If vtt_align <> "無指定" And vtt_align <> "---" And vtt_align.Length > 0 Then
                                vttstr2 = vttstr2 & " align:" & vtt_align
                            End If
                            If vtt_position <> "無指定" And vtt_position <> "---" And vtt_position.Length > 0 Then
                                vttstr2 = vttstr2 & " position:" & vtt_position
                            End If

                            vttstr2 = vttstr2 & vbCrLf
                            Dim lang_str As String = ""
                            Dim lang_str_end As String = ""
                            ' When vtt_lang is set, each row is wrapped in lang tags, for example
                            ' "<lang ja>text</lang>".
                            If vtt_lang <> "無指定" And vtt_lang <> "---" And vtt_lang.Length > 0 Then
                                lang_str = "<lang " & vtt_lang & ">"
                                lang_str_end = "</lang>"
                            End If

                            If vtt_line = "0%" Or vtt_line = "無指定" Or vtt_line = "---" Then
                                For j = 0 To row_max
                                    If vtt(num).row_lines(j) > 0 Then
                                        vttstr2 = vttstr2 & lang_str & vtt(num).row_text(j) & lang_str_end & vbCrLf
                                    Else
                                        vttstr2 = vttstr2 & lang_str & "　" & lang_str_end & vbCrLf
                                    End If
                                Next
                            Else
                                '100にして逆順に入れたい
                                For j = row_max To 0 Step -1
                                    If vtt(num).row_lines(j) > 0 Then
                                        vttstr2 = vttstr2 & lang_str & vtt(num).row_text(j) & lang_str_end & vbCrLf
                                    Else
                                        vttstr2 = vttstr2 & lang_str & "　" & lang_str_end & vbCrLf
                                    End If
                                Next
                            End If
                            ' A blank line ends the cue, as WebVTT requires.
                            vttstr2 = vttstr2 & vbCrLf

                            vttstr2Changed = 1
                        End If

                        ' Walks backward so that removals don't shift indexes not yet visited. If
                        ' nothing was shown, last_utime is 0, and since only positive dates are
                        ' queued, nothing is removed.
                        For j = vtt(num).nico_comments_count - 1 To 0 Step -1
                            If vtt(num).nico_comments(j).utime <= last_utime Then
                                resuArrayRemove(vtt(num).nico_comments, j)
                            End If
                        Next
                        ' The count is taken from the array length, or set to 0 when the array is
                        ' Nothing.
                        If vtt(num).nico_comments Is Nothing Then
                            vtt(num).nico_comments_count = 0
                        Else
                            vtt(num).nico_comments_count = vtt(num).nico_comments.Length
                        End If

                        Try
                            ' Creates vtt\N\ before any file in it is written; errors from
                            ' creating the folder are ignored.
                            If System.IO.Directory.Exists(m3u8filepath & "vtt\" & num.ToString & "\") = False Then
                                'まだ作成されていない場合、フォルダを作成する
                                System.IO.Directory.CreateDirectory(m3u8filepath & "vtt\" & num.ToString & "\")
                            End If
                        Catch e As Exception
                        End Try

                        ' Files are written only when this call changed them. Writing the master
                        ' playlist also stores the video playlist's timestamp in m3u8_modifydate.
                        If m3u8str2Changed = 1 Then
                            vtt(num).m3u8_modifydate = fileDate0
                            str2file(m3u8filename2, m3u8str2, "UTF-8")
                            log1write(m3u8filename2 & "を新規作成しました")
                        End If
                        If vttstrChanged = 1 Then
                            str2file(vttindexfilename, vttstr, "UTF-8")
                            log1write(vttindexfilename & "を更新しました")
                        End If
                        If vttstr2Changed = 1 Then
                            str2file(vttfilename, vttstr2, "UTF-8")
                            log1write(vttfilename & "を更新しました")
                        End If

                    End If
                Else
                    ' For a stale playlist with firsttime set, the stream is looked up in the live
                    ' list. If it is absent, the stream gets a warning and is reset, so the next
                    ' fresh playlist starts it again.
                    If vtt(num).firsttime = 1 Then

                        Dim live_str As String = WI_GET_LIVE_STREAM()
                        Dim live_line() As String = Split(live_str, vbCrLf)
                        Dim stream_ok As Integer = 0
                        Dim live_field() As String

                        For n = 0 To live_line.Length - 1
                            live_field = live_line(n).Split(",")
                            If live_field.Length >= 11 Then
                                If live_field(1) = num Then
                                    stream_ok = 1
                                    Exit For
                                End If
                            End If
                        Next

                        If stream_ok = 0 Then
                            vtt(num).warning_message = "【コメントサーバーに接続していません.】"
                            vtt(num).started = 0
                        End If

                    End If
                End If

            Else
                ' With no video playlist, the stream is marked not started, and its later comments
                ' are replaced by the warning.
                vtt(num).warning_message = "【コメントサーバーに接続していません】"
                vtt(num).started = 0
            End If
            num += 1
        Loop While num <= 8
    End Sub

    ''' <summary>
    ''' Removes the master playlist and subtitle files of one stream, and does nothing when testmode
    ''' is non-zero.
    ''' </summary>
    Sub delete_vttstreamnum(ByVal num As Integer)
        If testmode <> 0 Then Exit Sub
        Try
            Dim s1 As String
            For Each s1 In System.IO.Directory.GetFiles(m3u8filepath)
                ' The trailing dot or hyphen in the match keeps stream 1 from matching the files
                ' of streams 10 and up.
                If s1.IndexOf("mystream_s" & num.ToString & ".") >= 0 Then
                    ' Retries while deletefile returns 0, sleeping 100 ms between tries. loopc
                    ' counts from 20 down to -1, which gives up to 22 tries and about 2.1 seconds.
                    Dim loopc As Integer = 20
                    While deletefile(s1) = 0 And loopc >= 0
                        System.Threading.Thread.Sleep(100)
                        loopc -= 1
                    End While
                End If
            Next

            Dim s2 As String = m3u8filepath & "vtt\" & num.ToString & "\"
            ' GetFiles throws when the folder is absent, and the outer handler logs that.
            For Each s1 In System.IO.Directory.GetFiles(s2)
                If s1.IndexOf("subtitleSegment" & num.ToString & "-") >= 0 Or s1.IndexOf("subPlaylist" & num.ToString & ".") >= 0 Then
                    Dim loopc As Integer = 20
                    While deletefile(s1) = 0 And loopc >= 0
                        System.Threading.Thread.Sleep(100)
                        loopc -= 1
                    End While
                End If
            Next

        Catch ex As Exception
            log1write("%NUM%=" & num.ToString & " の字幕関連ファイル削除に失敗しました。" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same cleanup for every master playlist and for the subtitle folders of streams 0 to
    ''' 8.
    ''' </summary>
    Sub delete_vttstreamALL()
        If testmode <> 0 Then Exit Sub
        Try
            Dim s1 As String
            For Each s1 In System.IO.Directory.GetFiles(m3u8filepath)
                If s1.IndexOf("mystream_s") >= 0 Then
                    Dim loopc As Integer = 20
                    While deletefile(s1) = 0 And loopc >= 0
                        System.Threading.Thread.Sleep(100)
                        loopc -= 1
                    End While
                End If
            Next

            Dim num As Integer
            For num = 0 To 8
                Dim s2 As String = m3u8filepath & "vtt\" & num.ToString & "\"
                ' A Try per folder lets a missing folder be skipped without stopping the rest.
                Try
                    For Each s1 In System.IO.Directory.GetFiles(s2)
                        If s1.IndexOf("subtitleSegment") >= 0 Or s1.IndexOf("subPlaylist") >= 0 Then
                            Dim loopc As Integer = 20
                            While deletefile(s1) = 0 And loopc >= 0
                                System.Threading.Thread.Sleep(100)
                                loopc -= 1
                            End While
                        End If
                    Next

                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
            log1write("字幕関連ファイル削除に失敗しました。" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Formats elapsed seconds as HH:MM:SS.000. For example, 3725 gives "01:02:05.000".
    ''' </summary>
    Private Function soutai_utime_to_jifunbyou(ByVal utime_s As Integer) As String
        Dim ans As String = ""

        ' Int floors the division, and hours are not wrapped at 24, so 90000 gives "25:00:00.000".
        Dim h As Integer = Int(utime_s / 3600)
        Dim n As Integer = Int((utime_s - h * 60 * 60) / 60)
        Dim s As Integer = utime_s Mod 60

        ans = h.ToString.PadLeft(2, "0") & ":" & n.ToString.PadLeft(2, "0") & ":" & s.ToString.PadLeft(2, "0")
        ans = ans & ".000"

        Return ans
    End Function

    ''' <summary>
    ''' Reads a space-separated mail attribute into a three-item array. Item 0 is the last color
    ''' word found in nico_colors_str, item 1 the last of ue, shita, big or small, and item 2 is
    ''' always empty. An empty string gives three empty items, since "::" is not in the color list.
    ''' </summary>
    Private Function mail_kaiseki(ByVal mailstr As String)
        Dim n As Integer
        Dim u(2) As String
        Dim s As String = "", s2 As String = "", s3 As String = ""

        u(0) = "" : u(1) = "" : u(2) = ""

        Dim arr() As String = mailstr.Split(" ")

        For n = 0 To arr.Length - 1
            If arr(n) = "ue" Then
                s2 = arr(n)
            ElseIf arr(n) = "shita" Then
                s2 = arr(n)
            ElseIf arr(n) = "big" Then
                s2 = arr(n)
            ElseIf arr(n) = "small" Then
                s2 = arr(n)
            ElseIf nico_colors_str.IndexOf(":" & arr(n) & ":") >= 0 Then
                s = arr(n)
            End If
        Next
        u(0) = s

        u(1) = s2
        u(2) = s3
        Return u
    End Function


    ''' <summary>
    ''' Subtracts sec from every row's remaining time and clamps it at 0, so expired rows read as
    ''' free (&lt;= 0) in check_HLS_stream.
    ''' </summary>
    Private Sub row_time_progress(ByVal i As Integer, ByVal sec As Integer)
        Dim j As Integer
        For j = 0 To vtt(i).row_lines.Length - 1
            vtt(i).row_lines(j) = vtt(i).row_lines(j) - sec
            If vtt(i).row_lines(j) < 0 Then vtt(i).row_lines(j) = 0
        Next
    End Sub

End Module
