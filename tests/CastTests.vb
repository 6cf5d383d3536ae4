''' <summary>
''' Checks the Cast conversions, each taking a value and a fallback and returning the fallback for
''' Nothing, DBNull, empty or unconvertible input. Number conversions parse numeric strings.
''' ToString trims surrounding blanks, and ToStringDb also doubles single quotes. ToObject gives the
''' fallback for blank text but passes other values through unchanged. ToDate reads slashed strings
''' and eight-digit integers such as 20241231, while 123 falls back.
''' </summary>
Public Class CastTests

    <Fact>
    Public Sub Numbers_GiveDefaultUnlessNumeric()
        For Each objWk As Object In New Object() {Nothing, DBNull.Value, "", "abc"}
            Assert.Equal(7, Cast.ToInt(objWk, 7))
            Assert.Equal(7D, Cast.ToDecimal(objWk, 7D))
            Assert.Equal(7D, Cast.ToDouble(objWk, 7.0))
        Next
        Assert.Equal(12, Cast.ToInt("12", 0))
        Assert.Equal(1.5D, Cast.ToDecimal("1.5", 0D))
        Assert.Equal(2.25D, Cast.ToDouble("2.25", 0.0))
    End Sub

    <Fact>
    Public Sub Text_TrimsQuotesAndFallsBack()
        Assert.Equal("ab", Cast.ToString(" ab ", "x"))
        Assert.Equal("x", Cast.ToString(DBNull.Value, "x"))
        Assert.Equal("O''Neil", Cast.ToStringDb(" O'Neil ", ""))
        Assert.Equal("d", Cast.ToObject("  ", "d"))
        Assert.Equal(5, Cast.ToObject(5, "d"))
    End Sub

    <Fact>
    Public Sub ToBoolean_FallsBackOnUnconvertible()
        Assert.True(Cast.ToBoolean("True", False))
        Assert.True(Cast.ToBoolean("abc", True))
        Assert.True(Cast.ToBoolean(DBNull.Value, True))
    End Sub

    <Fact>
    Public Sub Dates_ReadSlashedAndEightDigitForms()
        Dim datExpected As New Date(2024, 12, 31)
        Assert.Equal(datExpected, Cast.ToDate("2024/12/31", Date.MinValue))
        Assert.Equal(datExpected, Cast.ToDate(20241231, Date.MinValue))
        Assert.Equal(Date.MinValue, Cast.ToDate("abc", Date.MinValue))
        Assert.Equal(Date.MinValue, Cast.ToDate(123, Date.MinValue))
        Assert.Equal(datExpected, Cast.ToObjectDate("20241231", Nothing))
        Assert.Equal(DBNull.Value, Cast.ToObjectDate("", DBNull.Value))
    End Sub

End Class
