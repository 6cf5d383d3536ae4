''' <summary>
''' EraIndex takes either an era number or an era name, and both give the same index. That index is
''' then used to read the era's start date, end date and English abbreviation, and an unknown name
''' gives -1.
''' </summary>
Public Class JapaneseCalendarTests

    <Fact>
    Public Sub EraIndex_NumberAndNameIndexTheSameEra()
        Dim objCal As New JapaneseCalendar()
        Dim intIdx As Integer = objCal.EraIndex(4)
        Assert.Equal(intIdx, objCal.EraIndex("平成"))
        Assert.Equal(New Date(1989, 1, 8), objCal.EraStartDate(intIdx))
        Assert.Equal(New Date(2019, 4, 30), objCal.EraEndDate(intIdx))
        Assert.Equal("H", objCal.abbreviatedEnglishEraNames(intIdx))
        Assert.Equal(-1, objCal.EraIndex("西暦"))
    End Sub

End Class
