''' <summary>
''' Checks that countstr counts non-overlapping matches ("baaaaa" holds "aaa" once) and that
''' Instr_pickup_old cuts text between delimiters.
''' </summary>
Public Class LibraryTests
    <Fact>
    Public Sub TextHelpersCountAndCutWholeMatches()
        Assert.Equal(2, countstr("XbX", "X"))
        Assert.Equal(2, countstr("bXX", "X"))
        Assert.Equal(1, countstr("baaaaa", "aaa"))
        Assert.Equal("c", Instr_pickup_old("a<b>c<", ">", "<", 2))
    End Sub
End Class
