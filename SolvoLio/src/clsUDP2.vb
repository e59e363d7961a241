' Sends text or bytes over UDP to a host given by name, and reads incoming datagrams on a
' background thread that raises DataArrival for each one and Sock_Error for failures. Sends and
' reads share the one UdpClient field. A send starts the reader thread only when none is already
' running. UDP_Listen swaps in a client bound to a chosen port. CloseSock aborts both threads and
' drops the client, so later sends end in Sock_Error until UDP_Listen makes a new one. A few MD5
' helpers sit alongside and don't touch the socket.
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Net

Public Class clsUDP2


    ''' <summary>
    ''' Not bound at construction; the first Send binds it to a port the system picks, and that is
    ''' the port replies come back to for the reader thread.
    ''' </summary>
    Dim UDP_Client As Sockets.UdpClient = New Sockets.UdpClient()
    Dim UDP_Server_Port As Integer
    Dim thdUdpClient As System.Threading.Thread
    Dim thdUdp As System.Threading.Thread

    Public Event DataArrival(ByVal Data As String, ByVal IPAddr As IPAddress)
    Public Event Sock_Error(ByVal Description As String)
    Public Sub UDP_Send(ByVal Host As String, ByVal Port As Integer, ByVal Data As String)
        Try

            Dim fHostData As System.Net.IPHostEntry = Nothing
            Dim fRemoteEndPoint As System.Net.IPEndPoint = Nothing


            Try
                ' A failed lookup is swallowed and fHostData stays Nothing; the loop below then
                ' throws, and that exception is swallowed too.
                fHostData = Dns.GetHostEntry(Host)
            Catch
            End Try
            Try
                'Establiz
                Dim i As Integer
                For i = 0 To UBound(fHostData.AddressList)
                    If fHostData.AddressList(i).AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                        fRemoteEndPoint = New System.Net.IPEndPoint(fHostData.AddressList(i), Port)
                        Exit For
                    End If
                Next i
                ' With no IPv4 address the method returns quietly, raising no error and starting
                ' no reader.
                If fRemoteEndPoint Is Nothing Then Exit Sub
            Catch
            End Try
            ' UTF-8 here pairs with the UTF-8 decoding in GetUDPData.
            Dim SendBytes() As Byte = Encoding.UTF8.GetBytes(Data)

            UDP_Client.Send(SendBytes, SendBytes.Length, fRemoteEndPoint)
            ' The receive thread is started on the first send, so replies to this client's port are
            ' read. A running thread is left alone; one that has ended (after "CloseMe") is replaced,
            ' because a thread can't be started again.
            If Not thdUdpClient Is Nothing Then
                Select Case (thdUdpClient.ThreadState)
                    Case (System.Threading.ThreadState.Background), (System.Threading.ThreadState.Running)
                    Case (System.Threading.ThreadState.WaitSleepJoin), 0
                    Case Else
                        thdUdpClient = New Thread(AddressOf GetUDPData)
                        thdUdpClient.Start()
                End Select
            Else
                thdUdpClient = New Thread(AddressOf GetUDPData)
                thdUdpClient.Start()
            End If
        Catch ex As Exception
            RaiseEvent Sock_Error(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Sample of overriding UDP_Send for sending binary
    ''' </summary>
    Public Sub UDP_Send(ByVal Host As String, ByVal Port As Integer, ByVal Data() As Byte)


        Dim fHostData As System.Net.IPHostEntry = Nothing
        Dim fRemoteEndPoint As System.Net.IPEndPoint = Nothing


        Try
            fHostData = Dns.GetHostEntry(Host)
        Catch
        End Try
        Try
            'Establiz
            Dim i As Integer
            For i = 0 To UBound(fHostData.AddressList)
                If fHostData.AddressList(i).AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                    fRemoteEndPoint = New System.Net.IPEndPoint(fHostData.AddressList(i), 2611)
                    Exit For
                End If
            Next i
            If fRemoteEndPoint Is Nothing Then Exit Sub
        Catch
        End Try
        Try

            Dim SendBytes() As Byte = Data

            UDP_Client.Send(SendBytes, SendBytes.Length, fRemoteEndPoint)
            If Not thdUdpClient Is Nothing Then
                Select Case (thdUdpClient.ThreadState)
                    Case (System.Threading.ThreadState.Background), (System.Threading.ThreadState.Running)
                    Case (System.Threading.ThreadState.WaitSleepJoin), 0
                    Case Else
                        thdUdpClient = New Thread(AddressOf GetUDPData)
                        thdUdpClient.Start()
                End Select
            Else
                thdUdpClient = New Thread(AddressOf GetUDPData)
                thdUdpClient.Start()
            End If
        Catch ex As Exception
            RaiseEvent Sock_Error(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' GetUDPData reads this field on every pass, so a reader already started by a send also moves
    ''' to the new client after its current Receive returns.
    ''' </summary>
    Public Function UDP_Listen(ByVal Port As Integer) As Boolean

        Try
            UDP_Client = New Sockets.UdpClient(Port, Net.Sockets.AddressFamily.InterNetwork)
            thdUdp = New Thread(AddressOf GetUDPData)
            thdUdp.Start()
        Catch e As Exception
            RaiseEvent Sock_Error(e.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Runs on a worker thread, so DataArrival and Sock_Error handlers run there too, not on the
    ''' caller's thread.
    ''' </summary>
    Private Sub GetUDPData()

        Dim Data() As Byte
        Dim ep As New IPEndPoint(IPAddress.Any, 0)
        Dim sTMP As String = ""

        While True
            Try
                ' Blocks until a datagram arrives, then fills ep with the sender's address and
                ' port.
                Data = UDP_Client.Receive(ep)
                sTMP = Encoding.UTF8.GetString(Data)
                RaiseEvent DataArrival(sTMP, ep.Address)
                ' DataArrival is still raised for "CloseMe" before this loop ends.
                If sTMP = "CloseMe" Then Exit Sub
                Thread.Sleep(0)
            Catch e As Exception
                ' A failure is reported and the loop goes straight to the next Receive.
                RaiseEvent Sock_Error(e.ToString)

            End Try
        End While

    End Sub

    ''' <summary>
    ''' Each step has its own Try, so one failure doesn't stop the steps after it.
    ''' </summary>
    Public Sub CloseSock()

        Try
            If Not (thdUdpClient Is Nothing) Then thdUdpClient.Abort()

        Catch
        End Try
        Try
            If Not (thdUdp Is Nothing) Then thdUdp.Abort()

        Catch
        End Try
        Try

        Catch ex As Exception

        End Try

        Try
            If Not (UDP_Client Is Nothing) Then UDP_Client.Close()
        Catch ex As Exception

        End Try
        Try

            UDP_Client = Nothing

        Catch
        End Try


    End Sub
    Private Function isIPAddress(ByVal IPorHost As String) As Boolean


        Try

            Dim StrArr() As String = Split(IPorHost.Trim, ".")
            If UBound(StrArr) <> 3 Then Return False
            Dim i, NumOfZeroZero As Integer
            For i = 0 To UBound(StrArr)
                If Val(StrArr(i)) = 0 Then
                    NumOfZeroZero += 1

                End If
                If Val(StrArr(i)) > 255 Then Return False
            Next i
            If NumOfZeroZero >= 4 Then Return False
            Return True
        Catch

        End Try

    End Function

    Public Function GenerateHash(ByVal SourceText As String) As String
        Dim Ue As New UnicodeEncoding()
        ' UnicodeEncoding gives UTF-16 little-endian bytes, so the result differs from a hash of
        ' the same text in UTF-8.
        Dim ByteSourceText As Byte() = Ue.GetBytes(SourceText)
        Dim Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim ByteHash As Byte() = Md5.ComputeHash(ByteSourceText)
        ' The 16-byte MD5 hash becomes a 24-character Base64 string.
        Return Convert.ToBase64String(ByteHash)
    End Function

    Public Function ComputeMD5(ByVal str As String) As String
        ' ISO-8859-1 maps each byte to exactly one character and back again.
        Return ComputeMD5(str, System.Text.Encoding.GetEncoding("iso-8859-1"))
    End Function

    Public Function ComputeMD5(ByVal str As String, ByVal encoding As System.Text.Encoding) As String
        Dim bytes As Byte() = encoding.GetBytes(str)
        Dim hash As Byte() = New System.Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(bytes)
        ' The hash bytes are decoded as text rather than hex. With ISO-8859-1 this gives a
        ' 16-character string, one character per hash byte.
        Return encoding.GetString(hash)
    End Function

End Class
