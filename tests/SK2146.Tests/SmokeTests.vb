Public Class SmokeTests
    <Fact>
    Public Sub Runs()
        Assert.Equal("ｱ", Text.Encoding.GetEncoding("Shift_JIS").GetString(New Byte() {&HB1}))
    End Sub
End Class
