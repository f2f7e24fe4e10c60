Public Class ConvertTests
    <Fact>
    Public Sub AbapPrimitivesRoundTrip()
        Assert.True(SELConvert.ToBoolean("X"))
        Assert.False(SELConvert.ToBoolean(" "))
        Assert.Equal("X", SELConvert.ToAbap(True))
    End Sub
End Class
