' Wraps UdpClient to send strings (UTF-8) or raw bytes to the first IPv4 address of a resolved
' host, and to receive datagrams on a listening port. Each send and each UDP_Listen starts a
' thread running GetUDPData. That thread picks the socket to read from through the shared
' ReceiveUDP field, then raises DataArrival and DataArrivalBytes for each datagram. The loop ends
' on the text "CloseMe" or on the first error. CloseSock aborts the threads, closes both sockets
' and drops them.
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text

Public Class clsUDP

    ''' <summary>
    ''' Created unbound; the first Send binds it to an ephemeral local port, and replies sent back
    ''' to that port are what a receive thread reads when no listener exists.
    ''' </summary>
    Dim UDP_Client As New UdpClient
    Dim UDP_Server_Port As Integer
    Dim thdUdpClient As Thread
    Dim thdUdp As Thread
    Dim UDP_Server As UdpClient = Nothing
    Dim ReceiveUDP As UdpClient = Nothing
    Public Event DataArrival(ByVal Data As String, ByVal IPAddr As IPAddress)
    Public Event DataArrivalBytes(ByVal Bytes() As Byte, ByVal IPAddr As IPAddress)
    Public Event Sock_Error(ByVal Description As String)

    ''' <summary>
    ''' Sends Data to a UDP endpoint
    ''' </summary>
    ''' <param name="Host">Ipv4 Address of target computer</param>
    ''' <param name="Port">Port on target computer</param>
    ''' <param name="Data">Data to send</param>
    ''' <remarks></remarks>
    Public Sub UDP_Send(ByVal Host As String, ByVal Port As Integer, ByVal Data As String)
        Try
            Dim device As IPHostEntry = Nothing
            Dim ip As IPEndPoint = Nothing
            Try 'sometimes the resolve sticks
                device = Dns.GetHostEntry(Host)
            Catch : End Try

            Try
                For il As Integer = 0 To UBound(device.AddressList)
                    If device.AddressList(il).AddressFamily = AddressFamily.InterNetwork Then
                        ip = New IPEndPoint(device.AddressList(il), Port)
                        Exit For
                    End If
                Next
                If ip Is Nothing Then Exit Sub
            Catch : End Try

            Dim dat As Byte() = System.Text.Encoding.UTF8.GetBytes(Data)
            UDP_Client.Send(dat, dat.Length, ip)
            ' A new receive thread is started after every send, and thdUdpClient keeps only the
            ' most recent one, which is the only one CloseSock aborts.
            thdUdpClient = New Thread(AddressOf GetUDPData)
            thdUdpClient.Start()
        Catch ex As Exception
            RaiseEvent Sock_Error(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sends Data to a UDP endpoint
    ''' </summary>
    ''' <param name="Host">Ipv4 Address of target computer</param>
    ''' <param name="Port">Port on target computer</param>
    ''' <param name="Data">Data to send</param>
    ''' <remarks></remarks>
    Public Sub UDP_Send(ByVal Host As String, ByVal Port As Integer, ByVal Data As Byte())
        Dim device As IPHostEntry = Nothing
        Dim ip As IPEndPoint = Nothing
        Try 'sometimes the resolve sticks
            device = Dns.GetHostEntry(Host)
        Catch : End Try

        Try
            For il As Integer = 0 To UBound(device.AddressList)
                If device.AddressList(il).AddressFamily = AddressFamily.InterNetwork Then
                    ip = New IPEndPoint(device.AddressList(il), Port)
                    Exit For
                End If
            Next
            If ip Is Nothing Then Exit Sub
        Catch : End Try

        Try
            ' Sends the caller's array unchanged, with no encoding step, so the byte count is
            ' exactly Data.Length.
            Dim dat As Byte() = Data
            UDP_Client.Send(dat, dat.Length, ip)
            thdUdpClient = New Thread(AddressOf GetUDPData)
            thdUdpClient.Start()
        Catch ex As Exception
            RaiseEvent Sock_Error(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Listen for UDP connections on a specific port
    ''' </summary>
    ''' <param name="Port">Port to listen on</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UDP_Listen(ByVal Port As Integer) As Boolean
        Try
            UDP_Server_Port = Port
            ' Binds the listening socket to Port for IPv4. If the port is already taken, the
            ' constructor throws, which is reported through Sock_Error and a False result.
            UDP_Server = New UdpClient(Port, AddressFamily.InterNetwork)
            thdUdp = New Thread(AddressOf GetUDPData)
            thdUdp.Start()
        Catch ex As Exception
            RaiseEvent Sock_Error(ex.ToString)
            Return False
        End Try
        Return True
    End Function

    Private Sub GetUDPData()
        Try
            If Not UDP_Client Is Nothing Then
                UDP_Client.EnableBroadcast = True
                ReceiveUDP = UDP_Client
            End If

            ' Checked after UDP_Client, so once UDP_Listen has run, every receive thread,
            ' including those started by later sends, reads from UDP_Server.
            If Not UDP_Server Is Nothing Then
                UDP_Server.EnableBroadcast = True
                ReceiveUDP = UDP_Server
            End If

            While True
                Try
                    Dim remoteIpEndPoint As New IPEndPoint(IPAddress.Any, 0)
                    ' Blocks until a datagram arrives and fills remoteIpEndPoint with the sender's
                    ' address.
                    Dim tmp As Byte() = ReceiveUDP.Receive(remoteIpEndPoint)
                    Dim Data = System.Text.Encoding.UTF8.GetString(tmp)
                    ' Both events fire for every datagram. The text form is UTF-8 decoded, while
                    ' DataArrivalBytes gets the exact bytes received.
                    RaiseEvent DataArrival(Data, remoteIpEndPoint.Address)
                    RaiseEvent DataArrivalBytes(tmp, remoteIpEndPoint.Address)
                    ' The "CloseMe" datagram is still delivered to both event handlers before the
                    ' loop exits.
                    If Data = "CloseMe" Then Exit While
                    Thread.Sleep(0)
                Catch ex As Exception
                    RaiseEvent Sock_Error(ex.ToString)
                    Exit While
                End Try
            End While
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a thread or socket that is still Nothing does not stop the
    ''' remaining cleanup. Afterwards UDP_Client is Nothing, so later UDP_Send calls end in
    ''' Sock_Error.
    ''' </summary>
    Public Sub CloseSock()
        Try
            thdUdpClient.Abort()
        Catch ex As Exception
        End Try

        Try
            thdUdp.Abort()
        Catch ex As Exception
        End Try

        Try
            UDP_Server.Close()
        Catch ex As Exception
        End Try

        Try
            UDP_Client.Close()
        Catch
        End Try

        Try
            UDP_Server = Nothing
            UDP_Client = Nothing
        Catch
        End Try

    End Sub

End Class
