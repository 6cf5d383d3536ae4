Imports System.Text.RegularExpressions

Public Class EncryptDecryptTests

    <Fact>
    Public Sub DecryptString_ReturnsEncryptedText()
        ' 8バイト以下のキーとXORで畳み込む長いキーの両方
        For Each strKey As String In New String() {"key", "とても長い暗号化キー"}
            Dim strWk As String = EncryptDecrypt.EncryptString("日本語 text", strKey)
            Assert.NotEqual("日本語 text", strWk)
            Assert.Equal("日本語 text", EncryptDecrypt.DecryptString(strWk, strKey))
        Next
        ' An empty cipher text decrypts to an empty string rather than throwing.
        Assert.Equal(String.Empty, EncryptDecrypt.DecryptString(String.Empty, "key"))
    End Sub

    <Fact>
    Public Sub EncryptString_LicenceFormIsUpperCaseWithoutSymbols()
        ' With the third argument True, the result holds only capital letters and digits.
        Assert.Matches(New Regex("^[A-Z0-9]+$"), EncryptDecrypt.EncryptString("ABCDE-1234-5678", "base", True))
    End Sub

End Class
