'-----------------------------------------------------------------------------------------
' 機能   ： basCommNet4 の呼び出し
'-----------------------------------------------------------------------------------------
Public Class LibraryTests

    <Fact>
    Public Sub UrlDecodeAndSleepInSlices()
        ' '+' becomes a space, the percent-encoded UTF-8 bytes become one character, and the
        ' invalid '%zz' is kept literally.
        Assert.Equal("あ b%zz", basCommNet4.pURLDecode("%E3%81%82+b%zz"))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        basCommNet4.pSleepDoEvents(25)
        Assert.InRange(sw.ElapsedMilliseconds, 30, 1000)
    End Sub

End Class
