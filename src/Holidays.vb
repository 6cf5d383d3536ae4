''' <summary>
''' Exposes a fixed shared table of Holiday entries by zero-based index; an index outside the table
''' throws IndexOutOfRangeException.
''' </summary>
Public Class Holidays
    Private Shared oHolidays() As Holiday = { _
        New Holiday(1, 1, 0, "元日"), _
        New Holiday(1, 2, 1, "成人の日"), _
        New Holiday(2, 11, 0, "建国記念の日"), _
        New Holiday(2, 11, 0, "建国記念の日2") _
    }

    Public Shared ReadOnly Property Item(ByVal intIndex As Integer) As Holiday
        Get

            Return oHolidays(intIndex)
        End Get
    End Property
End Class
