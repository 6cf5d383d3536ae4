Imports System.Globalization
Imports System.Windows.Forms

Public Class FunctionsTests

    <Fact>
    Public Sub SetCulture_SetsJapaneseWithGregorianCalendar()
        Dim objOld As CultureInfo = Application.CurrentCulture
        Try
            Functions.setCulture()
            Assert.Equal("ja-JP", Application.CurrentCulture.Name)
            Assert.IsType(Of GregorianCalendar)(Application.CurrentCulture.DateTimeFormat.Calendar)
        Finally
            Application.CurrentCulture = objOld
        End Try
    End Sub

End Class
