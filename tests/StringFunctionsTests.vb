''' <summary>
''' StartSkyYmd takes three closing days and a yyyyMMdd date and returns the start of that date's
''' closing period, where 99 means month end. With closing days 10, 20 and 25, the 10th of December
''' gives 26 November.
''' </summary>
Public Class StringFunctionsTests

    <Fact>
    Public Sub StartSkyYmd_FirstAndThirdClosingDays()
        ' 第1締日：第3締日が基礎。99（月末）なら年月＋9999、それ以外は前月の基礎の翌日
        Assert.Equal(2024129999, StringFunctions.StartSkyYmd(10, 20, 99, 20241210))
        Assert.Equal(20241126, StringFunctions.StartSkyYmd(10, 20, 25, 20241210))
        ' 基礎の翌日が当月にない日でも、前月の基礎の翌日（3/30の翌日）
        Assert.Equal(20240331, StringFunctions.StartSkyYmd(10, 20, 30, 20240410))
        ' 第3締日99は月末：第2締日が基礎で、翌日から
        Assert.Equal(20241221, StringFunctions.StartSkyYmd(10, 20, 99, 20241231))
        ' どの締日でもない日は基礎0
        Assert.Equal(20241201, StringFunctions.StartSkyYmd(10, 20, 25, 20241215))
    End Sub

End Class
