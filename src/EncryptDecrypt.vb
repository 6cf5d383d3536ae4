Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions


''' <summary>
''' Encrypts and decrypts strings with DES, fitting the key text into the 8-byte key and IV through
''' adjustLength; plain text is UTF-8 and ciphertext is Base64.
''' </summary>
Public Class EncryptDecrypt
    ''' <summary>
    ''' 文字列を暗号化する
    ''' </summary>
    ''' <param name="str">暗号化する文字列</param>
    ''' <param name="key">暗号優先度/任意の文字列/</param>
    ''' <param name="bolLisence">ラインセンス用</param>
    ''' <returns>暗号化された文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function EncryptString(ByVal str As String, ByVal key As String, Optional ByVal bolLisence As Boolean = False) As String

        'Unicodeバイト列に変換
        Dim byteStr As Byte() = Encoding.UTF8.GetBytes(str)
        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New DESCryptoServiceProvider()
        '共有キーと初期化ベクタを決定
        '鍵は8バイト= 64ビットであるが最下位ビットはパリティに利用されるため実質は 56x8 ビット）を指定
        '共有キーを作成
        Dim byteKey As Byte() = Encoding.UTF8.GetBytes(key)
        ' Key and IV are both built from the same key bytes, so DecryptString needs only the same
        ' key string to reproduce them.
        des.Key = adjustLength(byteKey, des.Key.Length)
        des.IV = adjustLength(byteKey, des.IV.Length)
        '暗号化する
        Dim ct As ICryptoTransform = des.CreateEncryptor()
        Dim ms As New MemoryStream()
        Dim cs As New CryptoStream(ms, ct, CryptoStreamMode.Write)
        cs.Write(byteStr, 0, byteStr.Length)
        ' FlushFinalBlock pads and writes the last block; it must run before ms.ToArray, or the
        ' tail would be missing.
        cs.FlushFinalBlock()
        Dim encrypted As Byte() = ms.ToArray()


        cs.Close()
        ms.Close()

        ' The licence form is upper-cased and then loses every +, / and =, so it cannot be decoded
        ' again; it can only be compared with another output made the same way.
        If bolLisence = True Then

            '暗号文字列の変更
            Dim reg As New Regex("[a-z+/=]")
            'ラインセンスに使用する場合 文字列を変換
            Return reg.Replace(Convert.ToBase64String(encrypted).ToUpper, "")
        Else
            '暗号化されたバイト列を、Base64でエンコードして返す
            Return Convert.ToBase64String(encrypted)
        End If


    End Function

    ''' <summary>
    ''' 暗号化された文字列を復号化する
    ''' </summary>
    ''' <param name="str">暗号化された文字列（Base64でエンコードされている）</param>
    ''' <param name="key">EncryptActionと同じキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DecryptString(ByVal str As String, ByVal key As String) As String
        ' Nothing also equals String.Empty in a VB comparison, so it takes this path too.
        If str = String.Empty Then
            Return String.Empty
        End If

        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New DESCryptoServiceProvider()
        '共有キーと初期化ベクタを決定
        '鍵は8バイト= 64ビットであるが最下位ビットはパリティに利用されるため実質は 56x8 ビット）を指定
        '共有キーを作成
        Dim byteKey As Byte() = Encoding.UTF8.GetBytes(key)
        des.Key = adjustLength(byteKey, des.Key.Length)
        des.IV = adjustLength(byteKey, des.IV.Length)
        'Base64で暗号化された文字列をバイト配列に戻す
        Dim encrypted As Byte() = Convert.FromBase64String(str)
        '復号化する
        Dim ct As ICryptoTransform = des.CreateDecryptor()
        Dim ms As New MemoryStream(encrypted)
        Dim cs As New CryptoStream(ms, ct, CryptoStreamMode.Read)
        Dim sr As New StreamReader(cs, Encoding.UTF8)
        Dim decrypted As String = sr.ReadToEnd()


        sr.Close()
        cs.Close()
        ms.Close()
        Return decrypted
    End Function

    ''' <summary>
    ''' Fits key bytes to the given length. Shorter input is zero-padded, so k0 k1 k2 becomes k0 k1
    ''' k2 0 0 0 0 0. Longer input wraps and XORs, so a 10-byte key gives result(0) = k0 Xor k8 and
    ''' result(1) = k1 Xor k9.
    ''' </summary>
    Private Shared Function adjustLength(ByVal src As Byte(), ByVal length As Integer) As Byte()
        Dim result As Byte() = New Byte(length - 1) {}
        Dim i As Integer
        Dim j As Integer

        If src.Length <= length Then

            For i = 0 To src.Length - 1
                result(i) = src(i)
            Next
        Else
            j = 0
            For i = 0 To src.Length - 1
                result(j) = result(j) Xor src(i)
                j += 1

                '必要な場合、キーのバイト配列の先頭に戻る
                '設定したバイト数より多い場合はXORを繰り返す
                If j >= result.Length Then
                    j = 0
                End If
            Next
        End If

        Return result
    End Function

End Class
