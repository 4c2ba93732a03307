' Runs a tray-resident window that loads saved settings, checks the local server, and then polls
' on a timer to start and stop comment retrieval for HLS streams. On Shown, saved values are
' written into the controls, and their change handlers copy them into shared module-level
' settings. After that, the vtt entries are initialised, the m3u8 folder is read from the server
' status, and only then is Timer1 started. Each tick shows the active ns slots, calls
' check_HLS_stream, and claims or releases an ns slot for vtt entries 0 to 8 as their started flag
' changes. Closing closes the active slots, waits for them to clear, and writes the settings back
' to form_status.txt.
Imports System.IO
Imports System.Threading
Public Class Form1
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
    End Sub


    ''' <summary>
    ''' If another process with the same name already runs, this instance closes its form. The
    ''' remaining start-up work is multi_init, ch_sid_load and, in test mode, showing Button1 and
    ''' TextBox2.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then

            Me.Close()
        End If

        multi_init()
        ch_sid_load()
        NotifyIcon1.Text = "NicojHLS"
        ' Any non-zero testmode makes the debug controls usable and visible. They are otherwise
        ' left as the designer set them.
        If testmode > 0 Then
            Button1.Enabled = True
            Button1.Visible = True
            TextBox2.Enabled = True
            TextBox2.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Runs after Load. Settings are applied before the vtt entries read them, and the timer is
    ''' started last.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i1 As Integer = 0

        '(ED)初期. == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == = 
        logtext1 = version_str + vbCrLf
        ' Form1_FormClosing saves settings only when this flag is 1. A form closed before Shown
        ' therefore keeps the previous form_status.txt.
        NicojHLS_ok = 1
        ' This must come before the loop below. Setting the controls' Text fires their TextChanged
        ' handlers, which update maxlines and other globals, and the loop reads TextBoxCdelay and
        ' maxlines.
        F_window_set()

        ' Thirty entries (0 to 29) are reset here, although Timer1_Tick examines only entries 0 to
        ' 8.
        For i1 = 0 To 29
            vtt(i1).started = 0
            vtt(i1).firsttime = 0
            vtt(i1).vtt_next = 0
            vtt(i1).m3u8_modifydate = CDate("1970/01/01 09:00:00")
            vtt(i1).movie_start_utime = 0
            vtt(i1).last_utime = 0
            vtt(i1).comment_delay = Val(TextBoxCdelay.Text)
            ' Sizes both row arrays to indices 0 through maxlines. With maxlines = 5, each array
            ' holds 6 elements, and Preserve keeps any existing contents.
            ReDim Preserve vtt(i1).row_lines(maxlines), vtt(i1).row_text(maxlines)

        Next

        ' Classifies the status text by looking for the error phrases it may contain. Any match
        ' puts focus on the port box and warns both in the log and in a message box.
        S_server_status_str = WI_GET_TVRV_STATUS()
        If S_server_status_str.IndexOf("無効な URI") >= 0 Or
           S_server_status_str.IndexOf("接続できません") > 0 Or
           S_server_status_str.IndexOf("形式を決定できませんでした") > 0 Then
            TextBoxServerIP.Focus()
            log1write("【警告】サーバーと接続できません。サーバーの起動を確認し、サーバーIPを設定して再起動してください")
            MsgBox("サーバーと接続できません。サーバーの起動を確認し、サーバーIPを設定して再起動してください", MsgBoxStyle.OkOnly)
        Else
            log1write("サーバーの起動を確認しました")
            ' The folder is the text Instr_pickup returns between "_fileroot=" and the next line
            ' break, with a backslash appended so "vtt\" can be joined directly.
            m3u8filepath = Instr_pickup(S_server_status_str, "_fileroot=", vbCrLf, 0, Integer.MaxValue) & "\"
            ' Any exception from the folder checks or creation is swallowed, so start-up continues
            ' without the vtt folder.
            Try

                If System.IO.Directory.Exists(m3u8filepath) = True Then
                    log1write("m3u8が作成されるフォルダとして " & m3u8filepath & "が取得されました")
                    If System.IO.Directory.Exists(m3u8filepath & "vtt\") = False Then
                        System.IO.Directory.CreateDirectory(m3u8filepath & "vtt\")

                    End If
                Else
                    log1write("【警告】" & m3u8filepath & "が見つかりません。サーバー側の設定を確認してください")
                End If

            Catch ex As Exception
            End Try
        End If

        ' The timer starts only after the vtt entries and m3u8filepath are set, so the first tick
        ' sees initialised state.
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' The periodic driver. It refreshes the status label and tray tooltip, lets check_HLS_stream
    ''' update stream state, moves vtt entries 0 to 8 through their start and stop steps, and pushes
    ''' new log text to TextBox1.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim i1, i2 As Integer
        Dim s2 As String
        Dim s_n1 As String = ""
        Dim s_toolchiptext As String = ""

        Dim jk_ch As String

        '(ST)タイマー. == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == = 
        If timer1now = 0 Then
            timer1now = 1

            i1 = 0
            s2 = ""
            For i1 = 0 To ns_volume - 1

                ' Only slots with on1 above 0 are listed, so slots marked -1 are not shown as
                ' retrieving.
                If ns(i1).on1 > 0 Then

                    s_n1 = s_n1 & "jk" & ns(i1).jk_number & " "
                    s_toolchiptext = s_toolchiptext & s2 & "[jk" & ns(i1).jk_number & "] " & ns(i1).title
                    s2 = vbCrLf

                End If
            Next
            If s_n1.Length > 0 Then
                Label1.Text = "コメント取得中： " & s_n1
                If icon_blink = 1 Then
                    If Now.Second Mod 2 = 0 Then

                    Else
                    End If
                End If
                icon_status = 1
                ' NotifyIcon.Text throws when the text exceeds its length limit. The fallbacks are
                ' the short "jkN " list if it is 60 characters or fewer, then its first 58
                ' characters plus "..", then a fixed name.
                Try
                    NotifyIcon1.Text = s_toolchiptext

                Catch ex As Exception
                    Try
                        If s_n1.Length <= 60 Then
                            NotifyIcon1.Text = s_n1
                        Else
                            NotifyIcon1.Text = s_n1.Substring(0, 58) & ".."
                        End If
                    Catch ex2 As Exception
                        NotifyIcon1.Text = "NicojHLS .."
                    End Try

                End Try
            ElseIf s_n1.Length = 0 Then
                Label1.Text = "待機中" & s_n1
                If icon_status = 1 Then
                    icon_status = 0

                End If
                NotifyIcon1.Text = "NicojHLS"
            Else
            End If

            check_HLS_stream()
            ' Per-entry state machine on firsttime. 0 with started = 1 claims a slot and becomes
            ' 1; 1 with started not 1 releases the slot and becomes 9. At 9 neither branch acts
            ' again for that entry.
            For i1 = 0 To 8
                If vtt(i1).started = 1 Then
                    If vtt(i1).firsttime = 0 Then
                        vtt(i1).firsttime = 1
                        ' -1 means no slot is held. The release step below checks for it so that
                        ' it never touches another entry's slot.
                        vtt(i1).nsid = -1                              '取得したスロットが無い

                        jk_ch = vtt(i1).jk
                        ' Both sid and jk_num must be positive, or only an error line is logged.
                        ' Either way firsttime is already 1, so the claim is not retried.
                        If vtt(i1).sid > 0 And vtt(i1).jk_num > 0 Then
                            ' The fixed start of 400000 and end of 2140000000 keep get_ns_number's
                            ' stale check (now1 > endt + 600) from firing for this slot while now1
                            ' stays below 2139999400.
                            i2 = get_ns_number(vtt(i1).jk_num, 400000, 2140000000, vtt(i1).sid, vtt(i1).uid, jk_ch)
                            ' Results -2, -3 and -4 are not logged here. Only -1, meaning no free
                            ' slot, gets a message.
                            If i2 >= 0 Then

                                vtt(i1).nsid = i2
                                ' The claimed slot index i2 and the vtt index i1 are passed, so
                                ' the retrieval is tied to both.
                                Get_NicoJ_entry(jk_ch, "jk" & vtt(i1).jk_num, 400000, 2140000000, "", "", i2, i1)

                            ElseIf i2 = -1 Then
                                logtext1 = (Now) & " 空いている録画スロットがありませんでした。" & vbCrLf & logtext1
                            End If
                        Else
                            log1write("エラー sid=" & vtt(i1).sid & " jk=" & vtt(i1).jk_num)
                        End If
                    End If
                Else
                    If vtt(i1).firsttime = 1 Then
                        vtt(i1).firsttime = 9
                        If vtt(i1).nsid >= 0 Then                      '自分のスロットだけを閉じる
                            ' Marks the slot free before closing it, and sets endt back to 400000.
                            ' Close failures are ignored so cleanup always reaches
                            ' delete_vttstreamnum.
                            ns(vtt(i1).nsid).on1 = 0
                            ns(vtt(i1).nsid).endt = 400000
                            Try
                                ns(vtt(i1).nsid).ns.Close()

                            Catch ex As Exception
                            End Try
                        End If
                        log1write("num=" & i1 & " " & vtt(i1).jk & "のコメント取得を終了しました")
                        delete_vttstreamnum(i1)
                    End If
                End If
            Next 'i1

            ' TextBox1 is rewritten only when the log text changed since the last tick, which
            ' avoids redrawing on every tick.
            If logtext1 <> logtext1_temp Then
                ' Log lines are prepended, so newest entries come first. Cutting to the first
                ' 50000 characters drops the oldest text.
                If logtext1.Length > 50000 Then
                    logtext1 = logtext1.Substring(0, 50000)

                End If
                TextBox1.SelectionLength = 0
                TextBox1.Text = logtext1
                TextBox1.Refresh()
                logtext1_temp = logtext1


            End If
            '(ED)タイマー. == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == = 
            timer1now = 0
        End If '終わり if tiomer1now=0 Then

        '(ED)タイマー. == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == = 

    End Sub

    ''' <summary>
    ''' Returns 0 when any ns slot with the same uid has on1 of 1 or -1, otherwise 1. With ns_volume
    ''' = 0 the loop does not run and the result is 1.
    ''' </summary>
    Function check_uid(ByVal uid As String) As Integer
        check_uid = 1
        Dim i1 As Integer
        For i1 = 0 To ns_volume - 1
            If ns(i1).uid = uid And ns(i1).on1 = 1 Then
                check_uid = 0
            End If
            If ns(i1).uid = uid And ns(i1).on1 = -1 Then
                check_uid = 0
            End If
        Next


    End Function

    ''' <summary>
    ''' Raises ns_e for every slot with a matching uid and on1 of 1 or -1. The new endt must exceed
    ''' both the slot's endt and its current ns_e. Example: endt = 1000 and ns_e = 1200 give 1500
    ''' for an input of 1500, but no change for 1100.
    ''' </summary>
    Sub check_endt_long(ByVal uid As String, ByVal endt As Integer)
        Dim i1 As Integer

        For i1 = 0 To ns_volume - 1


            If ns(i1).uid = uid And (ns(i1).on1 = 1 Or ns(i1).on1 = -1) And endt > ns(i1).endt And endt > ns_e(i1) Then
                ns_e(i1) = endt
            End If


        Next


    End Sub
    ''' <summary>
    ''' Applies the same ns_e extension for reserve_list(ri), matching slots by uid, or by sid plus
    ''' title when the uid differs. It returns 1 if any active slot matched by sid and title.
    ''' </summary>
    Function check_endt_long2(ByVal ri As Integer) As Integer
        Dim i1 As Integer
        Dim flag1 As Integer
        Dim uid As String
        Dim endt As Integer
        Dim sid As Integer
        Dim title As String
        flag1 = 0
        uid = reserve_list(ri).uid
        endt = reserve_list(ri).endt
        title = reserve_list(ri).title
        sid = reserve_list(ri).sid

        For i1 = 0 To ns_volume - 1

            If ns(i1).on1 = 1 Or ns(i1).on1 = -1 Then
                ' The uid match is tested first, so a slot with the same uid never sets flag1,
                ' even when its sid and title also match.
                If ns(i1).uid = uid Then
                    If endt > ns(i1).endt And endt > ns_e(i1) Then
                        ns_e(i1) = endt
                    End If
                ElseIf ns(i1).sid = sid And ns(i1).title = title Then
                    If endt > ns(i1).endt And endt > ns_e(i1) Then
                        ns_e(i1) = endt
                    End If
                    flag1 = 1
                End If
            End If

        Next
        check_endt_long2 = flag1
    End Function


    ''' <summary>
    ''' Frees stale slots, then returns a negative code or claims a free slot. The checks run in
    ''' this order: -3 when the uid is already active with on1 = 1; -4 when four or more on1 = 1
    ''' slots share the sid; -2 when the uid has a slot with on1 = -1. Otherwise it returns the
    ''' first slot with on1 = 0, or -1 when there is none.
    ''' </summary>
    Function get_ns_number(ByVal jk_num As Integer, ByVal startt As Integer, ByVal endt As Integer, ByVal sid As Integer, ByVal uid As String, ByVal title As String) As Integer
        Dim i1, nc, alreadynum, now1 As Integer
        Dim flag1 As Integer = 0
        get_ns_number = -1
        ' Subtracts 32400 seconds from time2unix's result. Form1_FormClosing applies the same
        ' offset before comparing with ns startt and endt.
        now1 = time2unix(Now) - 9 * 3600
        For i1 = 0 To ns_volume - 1

            ' A slot is reclaimed once now1 passes its endt by more than 600. With endt = 1000,
            ' now1 = 1601 closes and frees it, while 1600 does not.
            If ns(i1).on1 <> 0 And now1 > ns(i1).endt + 600 Then


                If ns(i1).on1 = 1 Then
                    logtext1 = (Now) & " " & ns(i1).title & " は既に録画終了しているはずです。プロセスを終了します。" & vbCrLf & logtext1
                Else
                    logtext1 = (Now) & " " & ns(i1).title & " は録画失敗しています。プロセスを終了します。" & vbCrLf & logtext1
                End If
                Try
                    ns(i1).ns.Close()

                Catch ex As Exception

                End Try

                ns(i1).on1 = 0
            End If


        Next
        For i1 = 0 To ns_volume - 1
            If uid = ns(i1).uid And ns(i1).on1 = 1 Then
                ' These warnings are written only when now1 mod 60 is 45, which keeps a condition
                ' that persists across ticks from flooding the log.
                If now1 Mod 60 = 45 Then
                    logtext1 = (Now) & " " & ns(i1).title & " と同一のuidを持つ予約が既に録画中です。" & vbCrLf & logtext1
                End If

                get_ns_number = -3

                Return get_ns_number
            End If
        Next

        alreadynum = 0
        nc = Integer.MaxValue

        flag1 = -1
        ' Counts on1 = 1 slots with this sid. flag1 keeps the one with the smallest endt, and its
        ' jk_number goes into the message.
        For i1 = 0 To ns_volume - 1


            If ns(i1).on1 = 1 And ns(i1).sid = sid Then
                If ns(i1).endt < nc Then
                    nc = ns(i1).endt
                    flag1 = i1
                End If
                alreadynum = alreadynum + 1

            End If
        Next
        ' Example: four on1 = 1 slots with sid 1024 and endt values 100, 200, 300 and 400 give
        ' alreadynum = 4 and flag1 = the slot with endt 100, so the result is -4.
        If alreadynum >= 4 And flag1 >= 0 Then
            If now1 Mod 60 = 45 Then
                logtext1 = (Now) & " サービスID:" & sid & " 放送局:jk" & ns(flag1).jk_number & "はすでに4プロセスが録画中です。これ以上のプロセス追加はできません" & vbCrLf & logtext1
            End If

            get_ns_number = -4

            Return get_ns_number
        End If

        For i1 = 0 To ns_volume - 1
            If uid = ns(i1).uid And ns(i1).on1 = -1 Then
                get_ns_number = -2
                Exit For
            End If
        Next
        If get_ns_number = -2 Then
            Return get_ns_number
        End If

        ' The claimed slot gets on1 = 1 and every identifying field before the index is returned.
        ' Later calls then see it as busy.
        For i1 = 0 To ns_volume - 1
            If ns(i1).on1 = 0 Then '空きnsを見つけた
                ns(i1).on1 = 1
                ns(i1).jk_number = jk_num
                ns(i1).startt = startt
                ns(i1).endt = endt
                ns(i1).sid = sid
                ns(i1).uid = uid
                ns(i1).title = title
                get_ns_number = i1
                Exit For

            End If


        Next

        ' In testmode 2, slot rows are prepended, then the Finally block prepends the header
        ' lines. In the newest-first log, the header therefore sits above the rows.
        If testmode = 2 Then
            Try

                For i1 = 0 To ns_volume - 1
                    logtext1 = "ns(" & i1 & ") = " & ns(i1).on1 & " " & ns(i1).jk_number & " " & ns(i1).startt & " " & ns(i1).endt & " " & ns(i1).sid & " " & ns(i1).uid & " " & ns(i1).title.Substring(0, 4) & vbCrLf & logtext1
                Next

            Catch ex As Exception
            Finally

                logtext1 = "----------------------------------------------------------" & vbCrLf & logtext1
                logtext1 = "      on1 jk     start       end   sid   uid title" & vbCrLf & logtext1

                logtext1 = "■nsid = " & get_ns_number & vbCrLf & logtext1

            End Try
        End If


    End Function
    ''' <summary>
    ''' Looks up jkl_on.txt (UTF-8) for the first line whose jk number, sid, start and end all equal
    ''' the arguments. It returns a 3-element string array with the trimmed fifth field in (0) and a
    ''' derived ".txt" name in (1); element (2) is not set.
    ''' </summary>
    Function check_jkl_file(ByVal jk_channel As String, ByVal startt As Integer, ByVal endt As Integer, ByVal sid As Integer) As Object
        Dim s_jkl_result(2) As String
        Dim s_jkl_file() As String
        Dim jkl_line() As String
        s_jkl_result(0) = ""
        s_jkl_result(1) = ""

        s_jkl_file = file2line("jkl_on.txt", "UTF-8")
        Dim i1, jkchannel_num As Integer
        ' "jk12" becomes 12. A channel with no number after removing the lowercase "jk", such as
        ' "JK12", gives 0 and leaves both results empty.
        jkchannel_num = Val(jk_channel.Replace("jk", ""))
        If jkchannel_num > 0 Then
            If s_jkl_file IsNot Nothing Then
                For i1 = 0 To s_jkl_file.Length - 1
                    jkl_line = s_jkl_file(i1).Split(",")
                    If jkl_line IsNot Nothing Then
                        ' Only lines with exactly five comma-separated fields are compared. A name
                        ' containing a comma splits into more fields and is skipped.
                        If jkl_line.Length = 5 Then
                            If jkchannel_num = Val(jkl_line(0)) And sid = Val(jkl_line(1)) And startt = Val(jkl_line(2)) And endt = Val(jkl_line(3)) Then
                                s_jkl_result(0) = Trim(jkl_line(4))

                                Dim k1 As Integer
                                ' The search for the ".txt" name starts at the last "[" in the
                                ' fifth field. The text between ")" and "." is passed through Val,
                                ' so a non-numeric piece becomes "0.txt".
                                k1 = jkl_line(4).LastIndexOf("[")

                                Try
                                    s_jkl_result(1) = Val(Instr_pickup(jkl_line(4), ")", ".", k1, Integer.MaxValue)).ToString & ".txt"
                                Catch ex As Exception
                                    s_jkl_result(1) = ""
                                End Try

                                Exit For
                            End If
                        End If
                    End If
                Next i1
            End If
        End If
        Return s_jkl_result
    End Function

    ''' <summary>
    ''' Any click on the context menu closes the form, which runs Form1_FormClosing.
    ''' </summary>
    Private Sub ContextMenuStrip1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContextMenuStrip1.MouseClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Brings the hidden window back. Setting TopMost on and then off raises it above other windows
    ''' without keeping it pinned there.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick

        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
        Me.TopMost = True
        Me.TopMost = False

    End Sub

    ''' <summary>
    ''' Minimizing hides the window, leaving only the tray icon. NotifyIcon1_MouseDoubleClick
    ''' restores it.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Visible = False
        End If
        Label1.Focus()
    End Sub

    ''' <summary>
    ''' Closes every active slot and waits for them to clear. It then removes vtt streams outside
    ''' test mode and saves settings if Form1_Shown reached its set-up.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i, i1, i2 As Integer
        Dim s_w1 As String

        Try
            i2 = 0
            Dim now1 As Integer
            now1 = time2unix(Now) - 9 * 3600

            For i1 = 0 To ns_volume - 1
                If ns(i1).on1 > 0 And ns(i1).endt > now1 Then
                    i2 = i2 + 1
                End If

            Next
            s_w1 = ""
            For i1 = 0 To ns_volume - 1
                If ns(i1).on1 > 0 And now1 >= ns(i1).startt And now1 < ns(i1).endt Then
                    s_w1 = s_w1 & ns(i1).jk_number & "," & ns(i1).sid & "," & ns(i1).startt & "," & ns(i1).endt & "," & ns(i1).jklfilename & vbCrLf
                End If
            Next
            If s_w1.Length > 0 Then
            End If
            i = 0
            Label1.Text = "終了中.."
            Label1.Refresh()
            logtext1 = Now & "終了作業中です・・" & vbCrLf & logtext1
            TextBox1.Refresh()

            ' Apri_END is set before the slots are closed.
            Apri_END = 1
            For i1 = 0 To ns_volume - 1
                If ns(i1).on1 > 0 Then
                    Try
                        ns(i1).ns.Close()

                    Catch ex As Exception

                    End Try
                End If
            Next

            ' Polls up to 111 times at 100 ms, about 11.1 seconds, and stops early once no slot
            ' has on1 above 0.
            For i1 = 0 To 110
                i = 0
                For i2 = 0 To ns_volume - 1
                    If ns(i2).on1 > 0 Then
                        i = 1
                    End If
                Next

                If i = 0 Then
                    Exit For
                Else
                    Thread.Sleep(100)
                End If

            Next
            NotifyIcon1.Dispose()
        Catch ex As Exception
        End Try
        ' delete_vttstreamALL runs only when testmode is 0, so test runs leave their vtt output in
        ' place.
        If testmode = 0 Then
            delete_vttstreamALL()
        End If
        If NicojHLS_ok = 1 Then
            save_form_status()
        End If
    End Sub

    Private Sub TextBoxServerIP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxServerIP.TextChanged
        M_TVRV_URL = "http://127.0.0.1:" & Trim(TextBoxServerIP.Text) & "/"

    End Sub
    ''' <summary>
    ''' Restores control values from form_status.txt (shift_jis) lines of the form key=value. Each
    ''' assignment triggers that control's change handler, which updates the matching global.
    ''' </summary>
    Sub F_window_set()
        Dim s_form_status() As String
        Dim s_form_status_line() As String
        Dim i1 As Integer
        Dim s_key As String

        Call F_set_ppath4program()

        s_form_status = file2line("form_status.txt", "shift_jis")
        If s_form_status IsNot Nothing Then
            For i1 = 0 To s_form_status.Length - 1
                ' Lines must split into exactly two parts. "TextBoxCdelay=3" sets the box to "3",
                ' while "a=b=c" or a line without "=" is ignored, as are unknown keys.
                s_form_status_line = s_form_status(i1).Split("=")
                If s_form_status_line.Length = 2 Then
                    s_form_status_line(1) = Trim(s_form_status_line(1))
                    s_key = trim8(s_form_status_line(0))
                    If s_key = "TextBoxServerIP" Then
                        TextBoxServerIP.Text = s_form_status_line(1)
                    ElseIf s_key = "TextBoxServerUsername" Then
                        TextBoxServerUsername.Text = s_form_status_line(1)
                    ElseIf s_key = "TextBoxServerPassword" Then
                        TextBoxServerPassword.Text = s_form_status_line(1)

                    ElseIf s_key = "ComboBoxSubON" Then
                        ComboBoxSubON.Text = s_form_status_line(1)
                    ElseIf s_key = "TextBoxCdelay" Then
                        TextBoxCdelay.Text = s_form_status_line(1)
                    ElseIf s_key = "TextBoxChowlogn" Then
                        TextBoxChowlogn.Text = s_form_status_line(1)

                    ElseIf s_key = "ComboBoxCueshita" Then
                        ComboBoxCueshita.Text = s_form_status_line(1)

                    ElseIf s_key = "TextBoxCmaxline" Then
                        TextBoxCmaxline.Text = s_form_status_line(1)

                    ElseIf s_key = "TextBoxC1row" Then
                        TextBoxC1row.Text = s_form_status_line(1)

                    ElseIf s_key = "TextBoxCmaxlength" Then
                        TextBoxCmaxlength.Text = s_form_status_line(1)

                    ElseIf s_key = "TextBoxCspace" Then
                        TextBoxCspace.Text = s_form_status_line(1)

                    ElseIf s_key = "TextBoxCvttsec" Then
                        TextBoxCvttsec.Text = s_form_status_line(1)

                    ElseIf s_key = "TextBoxCm3u8idle" Then
                        TextBoxCm3u8idle.Text = s_form_status_line(1)

                    ElseIf s_key = "ComboBoxAllowDouble" Then
                        ComboBoxAllowDouble.Text = s_form_status_line(1)
                    ElseIf s_key = "ComboBoxAlign" Then
                        ComboBoxAlign.Text = s_form_status_line(1)
                    ElseIf s_key = "ComboBoxPosition" Then
                        ComboBoxPosition.Text = s_form_status_line(1)
                    ElseIf s_key = "ComboBoxVttLang" Then
                        ComboBoxVttLang.Text = s_form_status_line(1)
                    ElseIf s_key = "ComboBoxM3u8Lang" Then
                        ComboBoxM3u8Lang.Text = s_form_status_line(1)
                    End If
                End If
            Next i1

        End If

        '(ED)フォーム最終保存ワーク.読込. == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == == = 
    End Sub
    ''' <summary>
    ''' Writes every setting that F_window_set reads, in the same key=value format and encoding, so
    ''' the next start restores them.
    ''' </summary>
    Private Sub save_form_status()
        Dim text1 As String = ""


        text1 = text1 & "TextBoxServerIP=" & TextBoxServerIP.Text & vbCrLf
        text1 = text1 & "TextBoxServerUsername=" & TextBoxServerUsername.Text & vbCrLf
        text1 = text1 & "TextBoxServerPassword=" & TextBoxServerPassword.Text & vbCrLf


        text1 = text1 & "ComboBoxSubON=" & ComboBoxSubON.Text & vbCrLf
        text1 = text1 & "TextBoxCdelay=" & TextBoxCdelay.Text & vbCrLf
        text1 = text1 & "TextBoxChowlogn=" & TextBoxChowlogn.Text & vbCrLf

        text1 = text1 & "ComboBoxCueshita=" & ComboBoxCueshita.Text & vbCrLf

        text1 = text1 & "TextBoxCmaxline=" & TextBoxCmaxline.Text & vbCrLf

        text1 = text1 & "TextBoxC1row=" & TextBoxC1row.Text & vbCrLf
        text1 = text1 & "TextBoxCmaxlength=" & TextBoxCmaxlength.Text & vbCrLf

        text1 = text1 & "TextBoxCspace=" & TextBoxCspace.Text & vbCrLf

        text1 = text1 & "TextBoxCvttsec=" & TextBoxCvttsec.Text & vbCrLf

        text1 = text1 & "TextBoxCm3u8idle=" & TextBoxCm3u8idle.Text & vbCrLf

        text1 = text1 & "ComboBoxAllowDouble=" & ComboBoxAllowDouble.Text & vbCrLf
        text1 = text1 & "ComboBoxAlign=" & ComboBoxAlign.Text & vbCrLf
        text1 = text1 & "ComboBoxPosition=" & ComboBoxPosition.Text & vbCrLf
        text1 = text1 & "ComboBoxVttLang=" & ComboBoxVttLang.Text & vbCrLf
        text1 = text1 & "ComboBoxM3u8Lang=" & ComboBoxM3u8Lang.Text & vbCrLf

        F_set_ppath4program()

        str2file("form_status.txt", text1, "shift_jis")
    End Sub

    Private Sub TextBoxServerUsername_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxServerUsername.TextChanged
        M_username = TextBoxServerUsername.Text

    End Sub

    Private Sub TextBoxServerPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxServerPassword.TextChanged
        M_password = TextBoxServerPassword.Text
    End Sub
    ''' <summary>
    ''' Shows a folder picker starting at s, or at "C:\" when s is empty. It returns the chosen
    ''' path, or Nothing if the dialog is not confirmed with OK.
    ''' </summary>
    Private Function F_get_folder(ByVal s As String) As Object
        Dim s1 As Object
        s1 = Nothing
        FolderBrowserDialog1.Description = "フォルダを指定してください。"
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        If s.Length = 0 Then
            s = "C:\"
        End If
        FolderBrowserDialog1.SelectedPath = s
        FolderBrowserDialog1.ShowNewFolderButton = True

        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
            s1 = FolderBrowserDialog1.SelectedPath

        End If
        F_get_folder = s1

    End Function

    ''' <summary>
    ''' Applies the delay to every vtt entry, including those the timer does not scan. Val turns
    ''' "2.5" into 2.5 and non-numeric text into 0.
    ''' </summary>
    Private Sub TextBoxCdelay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCdelay.TextChanged
        Dim i1 As Integer
        For i1 = 0 To vtt.Length - 1
            vtt(i1).comment_delay = Val(TextBoxCdelay.Text)
        Next
    End Sub

    ''' <summary>
    ''' Val reads the leading number, so "12abc" becomes 12 and "abc" becomes 0. Zero or negative
    ''' values are rejected with a log warning, and the previous value is kept; the following
    ''' numeric handlers use the same pattern.
    ''' </summary>
    Private Sub TextBoxChowlogn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxChowlogn.TextChanged
        Dim i1 As Integer
        i1 = Val(TextBoxChowlogn.Text)
        If i1 > 0 Then
            howlongtime = i1
        Else
            log1write("【警告】パラメータ：何秒間表示に0秒は指定できません")
        End If

    End Sub

    Private Sub ComboBoxCueshita_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCueshita.SelectedIndexChanged
        vtt_line = Trim(ComboBoxCueshita.Text)
    End Sub

    Private Sub TextBoxCmaxline_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCmaxline.TextChanged
        Dim i1 As Integer
        i1 = Val(TextBoxCmaxline.Text)
        If i1 > 0 Then
            ' The new maxlines takes effect when row arrays are next sized. Form1_Shown sizes them
            ' only during start-up.
            maxlines = i1
        Else
            log1write("【警告】パラメータ：最大列数に0は指定できません")
        End If

    End Sub

    Private Sub TextBoxC1row_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxC1row.TextChanged
        Dim i1 As Integer

        i1 = Val(TextBoxC1row.Text)
        If i1 > 0 Then
            comment_write_row_limit = i1
        Else
            log1write("【警告】パラメータ：最大同時書込列数に0は指定できません")
        End If
    End Sub

    Private Sub TextBoxCmaxlength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCmaxlength.TextChanged
        Dim i1 As Integer

        i1 = Val(TextBoxCmaxlength.Text)
        If i1 > 0 Then
            maxcharlength = i1
        Else

            log1write("【警告】パラメータ：最大文字数に0は指定できません")
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other numeric boxes, this value is not checked, so 0 or negative numbers are
    ''' accepted.
    ''' </summary>
    Private Sub TextBoxCspace_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCspace.TextChanged
        between_space = Val(TextBoxCspace.Text)
    End Sub

    Private Sub TextBoxCvttsec_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCvttsec.TextChanged
        Dim i1 As Integer

        i1 = Val(TextBoxCvttsec.Text)
        If i1 > 0 Then
            vtt_interval = i1
        Else
            log1write("【警告】パラメータ：vtt記録秒数に0は指定できません")

        End If
    End Sub

    Private Sub TextBoxCm3u8idle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCm3u8idle.TextChanged
        Dim i1 As Integer

        i1 = Val(TextBoxCm3u8idle.Text)
        If i1 > 0 Then
            stream_end_seconds = i1
        Else
            log1write("【警告】パラメータ：アイドル監視秒数に0は指定できません")

        End If
    End Sub


    Private Sub ComboBoxSubON_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxSubON.SelectedIndexChanged
        subtitle_on_at_start = Trim(ComboBoxSubON.Text)

    End Sub

    ''' <summary>
    ''' Only the exact text "許可" enables allow_double; any other text, including an empty one,
    ''' disables it.
    ''' </summary>
    Private Sub ComboBoxAllowDouble_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxAllowDouble.SelectedIndexChanged
        If ComboBoxAllowDouble.Text = "許可" Then
            allow_double = 1
        Else
            allow_double = 0
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into TimeTest as 1 or 0.
    ''' </summary>
    Private Sub CheckBoxTimeTest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxTimeTest.CheckedChanged
        If CheckBoxTimeTest.Checked = True Then
            TimeTest = 1
        Else
            TimeTest = 0
        End If
    End Sub

    ''' <summary>
    ''' This and the following combo handlers store the trimmed text in the shared vtt and m3u8
    ''' settings as soon as the selection changes.
    ''' </summary>
    Private Sub ComboBoxAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxAlign.SelectedIndexChanged
        vtt_align = Trim(ComboBoxAlign.Text)

    End Sub

    Private Sub ComboBoxPosition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxPosition.SelectedIndexChanged
        vtt_position = Trim(ComboBoxPosition.Text)

    End Sub

    Private Sub ComboBoxVttLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxVttLang.SelectedIndexChanged
        vtt_lang = Trim(ComboBoxVttLang.Text)

    End Sub

    Private Sub ComboBoxM3u8Lang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxM3u8Lang.SelectedIndexChanged
        m3u8_language = Trim(ComboBoxM3u8Lang.Text)

    End Sub
End Class
