''' <summary>
''' Tests how comments reach vtt(0).nico_comments, either through a local CommentServerStub or
''' handed straight to NicoComment_Callback. NewSlot resets the shared ns and vtt arrays and marks
''' slot 3 as taken, so each test calls it first, directly or through NewServer. NewServer also
''' posts the given comments in advance and points nicojk_url at the stub. The network tests start
''' Get_NicoJ_entry and then wait in PumpUntil, whose DoEvents runs the work posted to the WinForms
''' context that NewSlot installs.
''' </summary>
Public Class CommentTests
    Private Shared Function Texts() As String()
        ' nico_comments stays Nothing until a batch is accepted, so an empty array is returned
        ' instead and the PumpUntil predicates can test Length without a null check.
        If vtt(0).nico_comments Is Nothing Then Return New String() {}
        Return vtt(0).nico_comments.Select(Function(c) c.txt).ToArray()
    End Function

    ''' <summary>Slot 3 taken for stream 0, as Timer1_Tick takes it, and the form's thread context.</summary>
    Private Sub NewSlot()
        ' The ReDim throws away whatever earlier tests left in these shared arrays, so one test's
        ' comments and slots never leak into the next.
        ReDim ns(ns_volume), vtt(30)
        vtt(0).warning_message = ""
        ' CallbackDropsEmptyLongAndUndatedComments depends on this limit: a 28-character comment
        ' is kept and a 29-character one is dropped.
        maxcharlength = 28
        ns(3).on1 = 1
        ' PumpUntil only calls Application.DoEvents, so callbacks posted to this context run only
        ' while a test is pumping.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    ''' <summary>A new slot and a comment server on this machine that already holds the given comments.</summary>
    Private Function NewServer(ByVal ParamArray comments() As String) As CommentServerStub.CommentServer
        Dim port As Integer = FreePort()
        NewServer = New CommentServerStub.CommentServer(port)
        NewServer.Start()
        For Each s As String In comments
            NewServer.Post(s)
        Next
        NewSlot()
        nicojk_url = "http://127.0.0.1:" & port
    End Function

    <Fact>
    Public Sub PastCommentsThenNewOnesReachTheStream()
        Dim cs As CommentServerStub.CommentServer = NewServer("jk4 一", "jk4 二", "jk4 red 三", "jk1 別")
        ' With -2 the test expects only the last two past jk4 comments, 二 and 三; 一 is older and 別
        ' belongs to jk1.
        past_comment = -2
        ' The last two arguments are the slot that NewSlot marked as taken and stream 0, whose vtt
        ' entry the asserts read.
        Get_NicoJ_entry("jk4", "jk4", 400000, 2140000000, "", "", 3, 0)
        Assert.True(PumpUntil(Function() Texts().Length = 2))
        cs.Post("jk4 四")
        Assert.True(PumpUntil(Function() Texts().Length = 3))
        Assert.Equal(New String() {"二", "三", "四"}, Texts())
        ' Index 1 is 三, posted with red, so this checks that the colour word travels with its
        ' comment.
        Assert.Equal("red", vtt(0).nico_comments(1).colorstr)
        ns(3).ns.Close()
        cs.Stop()
    End Sub

    <Fact>
    Public Sub EndedConnectionFreesTheSlot()
        Dim cs As CommentServerStub.CommentServer = NewServer()
        Get_NicoJ_entry("jk4", "jk4", 400000, 2140000000, "", "", 3, 0)
        ' The connection object appears asynchronously and must exist before it can be closed.
        Assert.True(PumpUntil(Function() ns(3).ns IsNot Nothing))
        ns(3).ns.Close()
        ' on1 going back to 0 means the slot was released once the connection ended.
        Assert.True(PumpUntil(Function() ns(3).on1 = 0))
        cs.Stop()

        ' Takes the slot again with the server stopped, so the connection attempt fails; the slot
        ' must still be freed and the end message logged for stream 0.
        ns(3).on1 = 1                                               'no comment server
        logtext1 = ""
        Get_NicoJ_entry("jk4", "jk4", 400000, 2140000000, "", "", 3, 0)
        Assert.True(PumpUntil(Function() ns(3).on1 = 0))
        Assert.True(PumpUntil(Function() logtext1.Contains("num=0 jk4のコメント取得が終了しました")))
    End Sub

    <Fact>
    Public Sub CallbackDropsEmptyLongAndUndatedComments()
        NewSlot()
        ' With maxcharlength 28: the empty comment, the 29-character one and the one whose date is
        ' empty are all dropped, and only the 28-character one is kept; the thread line adds
        ' nothing.
        NicoComment_Callback(0, Join({Chat(""), Chat(StrDup(29, "長")), Chat("日付なし", , ""), Chat(StrDup(28, "丁")), "<thread />"}, vbCrLf))
        Assert.Equal(New String() {StrDup(28, "丁")}, Texts())
        Assert.Equal(1, vtt(0).nico_comments_count)
    End Sub

    <Fact>
    Public Sub MailGivesItsLastColourWord()
        NewSlot()
        ' In "shita red big blue2" the last colour word, blue2, wins; "184 ue" holds none and so
        ' gives "".
        NicoComment_Callback(0, Chat("a", "shita red big blue2") & vbCrLf & Chat("b", "184 ue"))
        Assert.Equal("blue2", vtt(0).nico_comments(0).colorstr)
        Assert.Equal("", vtt(0).nico_comments(1).colorstr)
    End Sub

    <Fact>
    Public Sub PendingWarningReplacesTheBatch()
        NewSlot()
        ' A warning that is set when a batch arrives stands in for the whole batch: both x and y
        ' give way to it.
        vtt(0).warning_message = "【コメントサーバーに接続していません】"
        NicoComment_Callback(0, Chat("x") & vbCrLf & Chat("y"))
        Assert.Equal(New String() {"【コメントサーバーに接続していません】"}, Texts())
    End Sub
End Class
