' Stand-in for a network device that IP-Config finds and sets up; no such device exists here.
' It listens on UDP port 60001, answers a scan (an empty datagram) with its settings as the
' coded 58-byte record that Form1.scan_Click reads, and takes a new IP address, mask and gateway
' from the coded 20-byte message that Form1.write_button_Click sends. It answers only the sender.
' Start: mono Device.exe IP MASK GATEWAY MAC NAME FIRMWARE SERIAL
'   e.g. mono Device.exe 10.1.2.3 255.255.255.0 10.1.2.1 00-11-22-33-44-AA Sensor-A "FW 1.2" 123456
Public Class Device
    Dim ipadr(3), subnet(3), gateway(3), mac(5) As Byte
    Dim name, firmware As String
    Dim serial As UInt32
    Dim client As UdpClient

    Public Shared Sub Main(args() As String)
        Dim dev As New Device(args)
        Console.WriteLine("Device " & dev.name & " listening on UDP port 60001 as " & Dotted(dev.ipadr))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Takes its settings and starts listening on a thread of its own
    Public Sub New(args() As String)
        ipadr = IPAddress.Parse(args(0)).GetAddressBytes()
        subnet = IPAddress.Parse(args(1)).GetAddressBytes()
        gateway = IPAddress.Parse(args(2)).GetAddressBytes()
        For i As Integer = 0 To 5
            mac(i) = Convert.ToByte(args(3).Split("-"c, ":"c)(i), 16)
        Next
        name = args(4)
        firmware = args(5)
        serial = UInt32.Parse(args(6))

        client = New UdpClient()
        client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        client.EnableBroadcast = True
        client.Client.Bind(New IPEndPoint(IPAddress.Any, 60001))
        Dim listener As New Thread(AddressOf Listen)
        listener.IsBackground = True
        listener.Start()
    End Sub

    Public Sub Close()
        client.Close()
    End Sub

    Private Sub Listen()
        Dim sender As New IPEndPoint(IPAddress.Any, 0)
        Dim data() As Byte
        Do
            Try
                data = client.Receive(sender)
            Catch ex As ObjectDisposedException
                Exit Do
            Catch ex As SocketException
                Exit Do
            End Try
            If data.Length = 0 Then
                Thread.Sleep(40)            ' the program closes its sending socket before it listens
                Dim record() As Byte = Answer()
                client.Send(record, record.Length, sender)
            ElseIf data.Length = 20 Then
                TakeSetting(data)
            End If
        Loop
    End Sub

    ' IP (4), mask (4), gateway (4), MAC (6), name (16), firmware (16), serial number (4), CRC32 (4), coded
    Private Function Answer() As Byte()
        Dim record(57) As Byte
        ipadr.CopyTo(record, 0)
        subnet.CopyTo(record, 4)
        gateway.CopyTo(record, 8)
        mac.CopyTo(record, 12)
        Text.Encoding.ASCII.GetBytes(Left(name, 16).PadRight(16)).CopyTo(record, 18)
        Text.Encoding.ASCII.GetBytes(Left(firmware, 16).PadRight(16)).CopyTo(record, 34)
        PutUInt32(record, 50, serial)
        PutUInt32(record, 54, CRC32(record, 54))
        Code(record)
        Return record
    End Function

    Private Sub TakeSetting(data() As Byte)
        Code(data)
        If CRC32(data, 20) <> 0 Then
            Console.WriteLine("Setting refused: its CRC32 is wrong")
        ElseIf data(0) <> ipadr(0) Or data(1) <> ipadr(1) Or data(2) <> ipadr(2) Or data(3) <> ipadr(3) Then
            Console.WriteLine("Setting refused: it is for " & Dotted(data) & ", not for " & Dotted(ipadr))
        Else
            Array.Copy(data, 4, ipadr, 0, 4)
            Array.Copy(data, 8, subnet, 0, 4)
            Array.Copy(data, 12, gateway, 0, 4)
            Console.WriteLine("New settings: IP " & Dotted(ipadr) & ", mask " & Dotted(subnet) & ", gateway " & Dotted(gateway))
        End If
    End Sub

    Private Shared Function Dotted(bytes() As Byte) As String
        Return bytes(0) & "." & bytes(1) & "." & bytes(2) & "." & bytes(3)
    End Function

    Private Shared Sub PutUInt32(bytes() As Byte, at As Integer, value As UInt32)
        For i As Integer = 0 To 3
            bytes(at + i) = (value >> (24 - 8 * i)) And &HFF     ' most significant byte first
        Next
    End Sub

    ' XOR with the key &H2A, then 17 more for each byte, wrapping at 256; coding twice undoes it
    Private Shared Sub Code(bytes() As Byte)
        Dim key As Integer = &H2A
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = bytes(i) Xor key
            key = (key + 17) Mod 256
        Next
    End Sub

    ' CRC32 with the polynomial &H4C11DB7, most significant bit first, from &HFFFFFFFF, no final XOR
    Private Shared Function CRC32(bytes() As Byte, len As Integer) As UInt32
        Dim crc As UInt32 = &HFFFFFFFFUI
        For i As Integer = 0 To len - 1
            crc = crc Xor (CUInt(bytes(i)) << 24)
            For j As Integer = 1 To 8
                If (crc And &H80000000UI) <> 0 Then
                    crc = (crc << 1) Xor &H4C11DB7UI
                Else
                    crc <<= 1
                End If
            Next
        Next
        Return crc
    End Function
End Class
