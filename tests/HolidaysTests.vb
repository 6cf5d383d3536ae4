''' <summary>
''' Reads the holiday table by index: entry 0 is 元日 on 1/1, and entry 1 is 成人の日 with HappyMonday set
''' to 1.
''' </summary>
Public Class HolidaysTests

    <Fact>
    Public Sub Item_GivesHolidaysByIndex()
        Assert.Equal(1, Holidays.Item(0).Month)
        Assert.Equal(1, Holidays.Item(0).Day)
        Assert.Equal("元日", Holidays.Item(0).HolidayName)
        Assert.Equal("成人の日", Holidays.Item(1).HolidayName)
        Assert.Equal(1, Holidays.Item(1).HappyMonday)
    End Sub

End Class
