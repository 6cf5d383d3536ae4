Imports System.Globalization
Imports System.Windows.Forms

Public Class FunctionsTests

    <Fact>
    Public Sub SetCulture_SetsJapaneseWithGregorianCalendar()
        ' The culture is saved and restored in Finally, so the change cannot leak into other tests
        ' in the same process.
        Dim objOld As CultureInfo = Application.CurrentCulture
        Try
            Functions.setCulture()
            Assert.Equal("ja-JP", Application.CurrentCulture.Name)
            ' ja-JP can also use the Japanese era calendar, so the test checks that Gregorian is
            ' the one chosen.
            Assert.IsType(Of GregorianCalendar)(Application.CurrentCulture.DateTimeFormat.Calendar)
        Finally
            Application.CurrentCulture = objOld
        End Try
    End Sub

    <Fact>
    Public Sub SendKeys_TypesIntoFocusedTextBox()
        Using objForm As New Form()
            Dim objText As New TextBox()
            Dim datLimit As Date = Now.AddSeconds(5)
            objForm.StartPosition = FormStartPosition.Manual
            ' The form fills the primary screen and is shown so that the text box gets real
            ' keyboard focus, which needs an interactive desktop.
            objForm.Bounds = Screen.PrimaryScreen.Bounds
            objForm.Controls.Add(objText)
            objForm.Show()
            objText.Focus()
            Application.DoEvents()

            ' Keys.D1 is the top-row 1 key, so the expected text is "ab1".
            Functions.SendKeys(Keys.A)
            Functions.SendKeys(Keys.B)
            Functions.SendKeys(Keys.D1)
            ' Sent keys reach the text box only as messages are pumped, so the loop waits for them
            ' for up to five seconds.
            Do While objText.Text <> "ab1" AndAlso Now < datLimit
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.Equal("ab1", objText.Text)
        End Using
    End Sub

End Class
