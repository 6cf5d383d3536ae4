''' <summary>
''' Holds one holiday entry: month, day, a HappyMonday value and a name, set by the constructor as
''' public fields.
''' </summary>
Public Class Holiday
    Public Month As Integer
    Public Day As Integer
    Public HappyMonday As Integer
    Public HolidayName As String

    Public Sub New(ByVal Month As Integer, ByVal Day As Integer, ByVal HappyMonday As Integer, ByVal HolidayName As String)
        Me.Month = Month
        Me.Day = Day
        Me.HappyMonday = HappyMonday
        Me.HolidayName = HolidayName
    End Sub
End Class
