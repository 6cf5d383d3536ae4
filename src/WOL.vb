' Sends a Wake-on-LAN magic packet as one UDP datagram. The two Send overloads build the same
' packet with GetMagicPacket and differ only in addressing: one takes an IP address, such as a
' broadcast address, and the other a host name that UdpClient resolves.
Imports System.Net
Imports System.Net.Sockets

' *****************************************************************************
'/// <summary>
'/// Wake on LANクラス
'/// </summary>
' *****************************************************************************
Public Class WOL

	Public Shared Sub Send(ByVal IpBroadcast As IPAddress, ByVal sMac As String, ByVal Port As Integer)
		Dim Client As UdpClient = New UdpClient()
		Try
			Dim bytes As Byte() = GetMagicPacket(sMac)
			Client.Send(bytes, bytes.Length, New IPEndPoint(IpBroadcast, Port))
		Finally
			' Runs even if parsing the MAC or sending fails, so the socket is always released.
			Client.Close()
		End Try
	End Sub

    Public Shared Sub Send(ByVal sHost As String, ByVal sMac As String, ByVal Port As Integer)
        Dim Client As UdpClient = New UdpClient()
        Try
            Dim bytes As Byte() = GetMagicPacket(sMac)
            Client.Send(bytes, bytes.Length, sHost, Port)
        Finally
            Client.Close()
        End Try
    End Sub

	Private Shared Function GetMagicPacket(ByVal sMac As String) As Byte()
		' 102 bytes: 6 bytes of 0xFF followed by the 6-byte MAC repeated 16 times.
		Dim bytes As Byte() = New Byte(101) {}, baMac As Byte() = New Byte(5) {}
		Dim i As Integer, j As Integer
        Dim saMac(5) As String

        '前準備:MACアドレスをそれぞれの要素に16進数の分割してArrayに入れ、バイトのArrayに変換する----:Start
        sMac = sMac.Replace("-", String.Empty)
        ' With dashes and colons removed, either separator style leaves 12 hex digits. Fewer than
        ' 12 make Substring throw, and any after the twelfth are ignored.
        sMac = sMac.Replace(":", String.Empty)
        saMac(0) = sMac.Substring(0, 2)
        saMac(1) = sMac.Substring(2, 2)
        saMac(2) = sMac.Substring(4, 2)
        saMac(3) = sMac.Substring(6, 2)
        saMac(4) = sMac.Substring(8, 2)
        saMac(5) = sMac.Substring(10, 2)

        For i = 0 To 5
            baMac(i) = CByte(Long.Parse(saMac(i), System.Globalization.NumberStyles.HexNumber))
        Next
        'バイトのArrayに変換する：ここまで
        '前準備:MACアドレスをそれぞれの要素に16進数の分割してArrayに入れる：ここまで=

        'Magic Packetを作り出す：Start======================================================================
        'FFのBytesを作る
        For i = 0 To 5
            bytes(i) = &HFF
        Next

        '貰ったMACアドレスの配列を16回繰り返してByteに入れる
        For i = 1 To 16
            For j = 0 To 5
                ' Copy i starts at byte i × 6, so copy 1 follows the 0xFF header at byte 6 and
                ' copy 16 ends at byte 101.
                bytes(i * 6 + j) = baMac(j)
            Next
        Next
        'Magic Packetを作り出す：ここまで======================
        Return bytes

    End Function

End Class
