Imports System.Net.Sockets
Imports System.Net
Imports System.Text

Public Class Tcp


    ''' <summary>
    ''' TCP送信を行う
    ''' </summary>
    ''' <param name="strHost">ホスト情報</param>
    ''' <param name="intPort">ポート情報</param>
    ''' <param name="strSendData">送信データ</param>
    ''' <param name="strTcpKey">暗号化キー</param>
    ''' <returns>True：OK False：NG</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function SendSockets(ByVal strHost As String, ByVal intPort As Integer, ByVal strSendData As String, ByVal strTcpKey As String) As Boolean
        Dim strReData As String = String.Empty
        Return SendSockets(strHost, intPort, strSendData, strReData, strTcpKey, False)

    End Function

    ''' <summary>
    ''' TCP送信を行う（受信完了待ちタイムアウト：10秒 設定メソッド）
    ''' </summary>
    ''' <param name="strHost">ホスト情報</param>
    ''' <param name="intPort">ポート情報</param>
    ''' <param name="strSendData">送信データ</param>
    ''' <param name="strTcpKey">暗号化キー</param>
    ''' <param name="bolReciveWait">受信完了待ちフラグ</param>
    ''' <returns>True：OK False：NG</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function SendSockets(ByVal strHost As String, ByVal intPort As Integer, ByVal strSendData As String, ByRef strReciveData As String, ByVal strTcpKey As String, ByVal bolReciveWait As Boolean) As Boolean
        ' The default wait for a reply is 10 seconds.
        Return SendSockets(strHost, intPort, strSendData, strReciveData, strTcpKey, bolReciveWait, 10)
    End Function


    ''' <summary>
    ''' TCP送信を行う
    ''' </summary>
    ''' <param name="strHost">ホスト情報</param>
    ''' <param name="intPort">ポート情報</param>
    ''' <param name="strSendData">送信データ</param>
    ''' <param name="strTcpKey">暗号化キー</param>
    ''' <param name="bolReciveWait">受信完了待ちフラグ</param>
    ''' <returns>True：OK False：NG</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function SendSockets(ByVal strHost As String, ByVal intPort As Integer, ByVal strSendData As String, ByRef strReciveData As String, ByVal strTcpKey As String, ByVal bolReciveWait As Boolean, ByVal intReciveWaitTimeOut As Integer) As Boolean
        ' True means the data was written and, when waiting, a reply arrived. Every exception is
        ' swallowed and reported as False.
        Dim bolRetValue As Boolean = True
        Dim objIpAddress As IPAddress = Nothing
        Dim objTcpClient As TcpClient = Nothing
        Dim tcpStream As NetworkStream = Nothing
        Dim bytBuf() As Byte                                       'I/O用バッファ
        Dim intCnt As Integer
        strReciveData = String.Empty

        Try

            '指定されたホストアドレスには繋がるかどうか
            objTcpClient = New TcpClient()
            ' A literal IP address connects directly; anything else is resolved as a host name.
            If IPAddress.TryParse(strHost, objIpAddress) Then
                objTcpClient.Connect(objIpAddress, intPort)
            Else
                objTcpClient.Connect(strHost, intPort)
            End If

            '書き込み用のストリームオブジェクトを取得-----------------------------------------
            tcpStream = objTcpClient.GetStream()
            '--------------------------------------------------------------------------------

            If strTcpKey <> String.Empty Then
                'タブ区切りの文字列をデータ通信のための暗号化処理
                strSendData = EncryptDecrypt.EncryptString(strSendData, strTcpKey, False)
            End If

            '送信データのバイト数を取得-------------------------------------------------------
            bytBuf = Encoding.GetEncoding(StringTable.z(-363915654)).GetBytes(strSendData)
            '--------------------------------------------------------------------------------

            '指定したバッファの要素にストリームにデータをシーケンスで書き込む----------------
            ' Raw bytes are sent with no length prefix or terminator. The receiver must find the
            ' end of the message another way. Both sides must use the same strTcpKey, and an empty
            ' key sends plain text.
            tcpStream.Write(bytBuf, 0, bytBuf.GetLength(0))
            '-------------------------------------------------------------------------------


            '本番時は 受信できるデータがあれば 読み込む
            '受信を待つ（最大intReciveWaitTimeOut秒）
            If bolReciveWait Then
                ' Polls every 500 ms for 0 to timeout*2, so a 10-second timeout gives 21 polls,
                ' about 10.5 seconds at most.
                For intCnt = 0 To intReciveWaitTimeOut * 2
                    If objTcpClient.Available > 0 Then
                        Exit For
                    Else
                        Threading.Thread.Sleep(500)
                    End If
                Next
                ' Only bytes already buffered at this moment are read. Later segments of a reply
                ' are not waited for.
                If objTcpClient.Available > 0 Then
                    '受信できるデータがあれば 読み込む
                    '受信されたデータのバイト数を取得 --------------------------------------------
                    ReDim bytBuf(objTcpClient.Available - 1)
                    '読み込み ----------------------------------------------------------------
                    tcpStream.Read(bytBuf, 0, bytBuf.GetLength(0))
                    strReciveData = Encoding.GetEncoding(StringTable.z(-363915654)).GetString(bytBuf)
                    If strTcpKey <> String.Empty Then
                        strReciveData = EncryptDecrypt.DecryptString(strReciveData, strTcpKey)
                    End If

                Else
                    ' No reply within the wait returns False even though the data was sent.
                    bolRetValue = False
                End If

            End If

        Catch

            bolRetValue = False
        Finally
            If tcpStream IsNot Nothing Then tcpStream.Close()
            tcpStream = Nothing
            ' The stream is closed first, then the client, connected or not.
            If objTcpClient IsNot Nothing Then objTcpClient.Close()
            objTcpClient = Nothing

        End Try
        Return bolRetValue
    End Function

End Class
