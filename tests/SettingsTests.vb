''' <summary>
''' Checks that settings survive into the next Form1 and that a zero display time is refused. The
''' first test saves by closing the form and reloads with F_window_set; the second reacts to a Text
''' change without showing the form.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub ValuesSetOnTheFormComeBackOnTheNextStart()
        Dim tv As TvServerStub.TvServer = Nothing
        Dim f As Form1 = ShowForm(TempFolder(), tv, "TextBoxCdelay=9")
        Assert.Equal(9, vtt(5).comment_delay)
        f.TextBoxChowlogn.Text = "7"
        f.ComboBoxAlign.Text = "start"
        f.Close()
        tv.Stop()
        ' Both globals are overwritten here, so the asserts below can pass only if F_window_set
        ' reloads the saved values.
        howlongtime = 4
        vtt_align = "end"

        Dim f2 As New Form1
        f2.F_window_set()
        Assert.Equal("7", f2.TextBoxChowlogn.Text)
        Assert.Equal(7, howlongtime)
        Assert.Equal("start", vtt_align)
        f2.Dispose()
    End Sub

    <Fact>
    Public Sub ZeroIsRefusedWithAWarning()
        Dim f As New Form1
        f.TextBoxChowlogn.Text = "5"
        logtext1 = ""
        f.TextBoxChowlogn.Text = "0"
        Assert.Equal(5, howlongtime)
        Assert.Contains("【警告】パラメータ：何秒間表示に0秒は指定できません", logtext1)
        f.Dispose()
    End Sub
End Class
