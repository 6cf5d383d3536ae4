Imports System.Net
Imports System.Net.Sockets

Public Class WOLTests

    <Fact>
    Public Sub Send_DeliversMagicPacketForEachMacForm()
        ' A magic packet is six &HFF bytes followed by the MAC repeated sixteen times, 102 bytes
        ' in all.
        Dim bytMac() As Byte = {&H1, &H23, &H45, &H67, &H89, &HAB}
        Dim bytExpected As New List(Of Byte)(New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF})
        For intCnt As Integer = 1 To 16
            bytExpected.AddRange(bytMac)
        Next

        ' Binding to port 0 lets the system pick a free port, and the 5000 ms receive timeout
        ' keeps the test from hanging if nothing arrives.
        Using objListener As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim intPort As Integer = CType(objListener.Client.LocalEndPoint, IPEndPoint).Port
            Dim objFrom As IPEndPoint = Nothing
            objListener.Client.ReceiveTimeout = 5000

            ' The host is given as an IPAddress, a host name and a text address, and the MAC is
            ' written with dashes, with lowercase colons and with no separator; all three must
            ' produce the same packet.
            WOL.Send(IPAddress.Loopback, "01-23-45-67-89-AB", intPort)
            Assert.Equal(bytExpected.ToArray(), objListener.Receive(objFrom))
            WOL.Send("localhost", "01:23:45:67:89:ab", intPort)
            Assert.Equal(bytExpected.ToArray(), objListener.Receive(objFrom))
            WOL.Send("127.0.0.1", "0123456789AB", intPort)
            Assert.Equal(bytExpected.ToArray(), objListener.Receive(objFrom))
        End Using
    End Sub

End Class
