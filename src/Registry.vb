' Wraps writes, reads and deletions of named values under HKEY_LOCAL_MACHINE\SOFTWARE, with each
' caller-supplied path appended after that fixed prefix. Every method opens its key for one
' operation and then closes it, so no key handle is kept between calls. Exceptions from the
' registry API are passed on to the caller.
Imports Microsoft
Public Class Registry

    ''' <summary>
    ''' レジストリ書き込み
    ''' </summary>
    ''' <param name="strCreateSubKey"></param>
    ''' <param name="strName"></param>
    ''' <param name="objValue"></param>
    ''' <param name="valueKind"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetValue(ByVal strCreateSubKey As String, ByVal strName As String, ByVal objValue As Object, _
                               ByVal valueKind As Win32.RegistryValueKind)
        Try
            Dim registrykey As Win32.RegistryKey
            ' CreateSubKey opens the key for writing and creates any missing levels of the path,
            ' so a first write builds the whole product key. Writing under LocalMachine generally
            ' needs administrative rights, and a refusal reaches the caller as an exception.
            registrykey = Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\" & strCreateSubKey)
            If Not registrykey Is Nothing Then
                Try
                    ' If objValue cannot be stored as the requested kind, the API throws an
                    ' ArgumentException.
                    registrykey.SetValue(strName, objValue, valueKind)
                Finally
                    ' Runs even when SetValue throws, so the handle is released before the
                    ' exception propagates.
                    registrykey.Close()
                End Try
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' レジストリの取得
    ''' </summary>
    ''' <param name="strCreateSubKey"></param>
    ''' <param name="strName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetValue(ByVal strCreateSubKey As String, ByVal strName As String) As Object
        Dim obj As Object = Nothing
        Try
            Dim registrykey As Win32.RegistryKey
            ' Reading opens the key read-only, so it needs no write rights; a missing key gives
            ' Nothing for the value.
            registrykey = Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & strCreateSubKey)

            If Not registrykey Is Nothing Then
                obj = registrykey.GetValue(strName)
                registrykey.Close()
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return obj
    End Function

    ''' <summary>
    ''' レジストリ削除
    ''' </summary>
    ''' <param name="strOpenSubKey"></param>
    ''' <param name="strName"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteValue(ByVal strOpenSubKey As String, ByVal strName As String)
        Try
            Dim registrykey As Win32.RegistryKey
            ' The key is opened writable because deletion needs write access. A missing key gives
            ' Nothing, and the call then does nothing.
            registrykey = Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & strOpenSubKey, True)
            If Not registrykey Is Nothing Then
                ' False means a value name that does not exist raises no exception.
                registrykey.DeleteValue(strName, False)
                registrykey.Close()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' レジストリキー削除
    ''' </summary>
    ''' <param name="strOpenSubKey"></param>
    ''' <param name="strSubKey"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteSubKey(ByVal strOpenSubKey As String, ByVal strSubKey As String)
        Try
            Dim registrykey As Win32.RegistryKey
            registrykey = Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & strOpenSubKey, True)
            If Not registrykey Is Nothing Then
                ' With False a missing subkey is ignored, but a subkey that still has child keys
                ' makes DeleteSubKey throw InvalidOperationException.
                registrykey.DeleteSubKey(strSubKey, False)
                registrykey.Close()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
