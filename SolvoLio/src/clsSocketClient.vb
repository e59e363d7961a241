' Wraps one accepted TcpClient connection: the constructor starts an asynchronous read chain, and
' each completed read passes its bytes to BuildString, which cuts them into
' carriage-return-terminated lines and raises LineReceived for each. A partial line carries over
' between reads in a shared StringBuilder. A zero-byte read or a read error raises Disconnected.
' Send writes text back through the same stream in the encoding that Coding2Client selects, and
' Dispose closes the stream and the client.
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.Web

Public Class clsSocketClient

#Region "Events"
    Public Event Connected(ByVal sender As clsSocketClient)
    Public Event Disconnected(ByVal sender As clsSocketClient)
    Public Event LineReceived(ByVal sender As clsSocketClient, ByVal Data As String)
#End Region

#Region "Fields"
    Public mobjClient As TcpClient
    Public Coding2Client As String
    ''' <summary>
    ''' Receive buffer reused by every read; each read fills at most its first 1024 bytes.
    ''' </summary>
    Private marData(1024) As Byte
    ''' <summary>
    ''' Holds the text after the last carriage return until the next one arrives, which may take
    ''' several reads.
    ''' </summary>
    Private mobjText As New StringBuilder
    Private strData As String
    ''' <summary>
    ''' Fixed for the life of the object and read out through ID.
    ''' </summary>
    Private mgID As Guid = Guid.NewGuid
#End Region

#Region "Methods"
    ''' <summary>
    ''' Each release step has its own Try, so a failure in one does not skip the rest.
    ''' </summary>
    Public Sub Dispose()
        Try
            mobjClient.GetStream.Close()
        Catch
        End Try
        Try
            mobjClient.Close()
        Catch
        End Try
        Try
            mobjClient = Nothing
        Catch
        End Try
        Try
            mobjText = Nothing
        Catch
        End Try
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property ID() As String
        Get
            Return mgID.ToString
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal client As TcpClient)
        MyBase.New()
        mobjClient = client
        RaiseEvent Connected(Me)
        ' Starts the read chain; DoStreamReceive runs when data or an error arrives.
        mobjClient.GetStream.BeginRead(marData, 0, 1024, AddressOf DoStreamReceive, Nothing)
    End Sub
#End Region

#Region "Event Handlers"
    Private Sub DoStreamReceive(ByVal ar As IAsyncResult)
        Dim count As Integer
        Try
            SyncLock mobjClient.GetStream
                count = mobjClient.GetStream.EndRead(ar)
            End SyncLock
            ' EndRead returns 0 when the remote side has closed its end, so this counts as a
            ' disconnect and no further read is started.
            If count < 1 Then
                RaiseEvent Disconnected(Me)
                Exit Sub
            End If
            ' The bytes are consumed before the next BeginRead, because that read refills the same
            ' buffer.
            BuildString(marData, 0, count)
            SyncLock mobjClient.GetStream
                mobjClient.GetStream.BeginRead(marData, 0, 1024, AddressOf DoStreamReceive, Nothing)
            End SyncLock
        Catch ex As Exception
            Try
                RaiseEvent Disconnected(Me)
                log_add("TCP", "Exception in DoStreamReceive: " & ex.Message & "  " & ex.StackTrace)
            Catch
            End Try
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Each byte becomes one character with the same code value. Byte 13 ends a line and is
    ''' dropped, while byte 10 stays in the text: for the bytes "AB", CR, LF, "C", the line "AB" is
    ''' raised and the buffer keeps LF and "C".
    ''' </summary>
    Private Sub BuildString(ByVal Bytes() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim byteIndex As Integer
        Try
            For byteIndex = offset To offset + count - 1

                If Bytes(byteIndex) = 13 Then
                    RaiseEvent LineReceived(Me, mobjText.ToString)
                    mobjText = New StringBuilder
                Else : mobjText.Append(ChrW(Bytes(byteIndex)))
                End If
            Next
        Catch ex As Exception
            Try
                log_add("TCP", "Exception in BuildString: " & ex.Message & "  " & ex.StackTrace)
            Catch
            End Try
            ' Drops the partial line so that text from a failed pass does not run into the next
            ' line.
            mobjText = New StringBuilder
        End Try
    End Sub

    Public Sub Send(ByVal Data As String)
        Try
            Dim permissionTries As Integer = 0
            Dim strm As NetworkStream = Nothing
            ' Up to 21 failed attempts, 200 ms apart, so about 4.2 s before giving up; the
            ' message that isn't sent is logged.
            While (strm Is Nothing)
                Dim excp As Exception = Nothing
                Try : strm = mobjClient.GetStream
                Catch ex As Exception : excp = ex
                End Try
                If strm Is Nothing Then
                    Try
                        permissionTries = permissionTries + 1
                        log_add("TCP", "GetStream failed(attempt " & permissionTries & "): " & excp.Message)
                        Thread.Sleep(200)
                    Catch
                    End Try
                End If
                If permissionTries > 20 Then
                    Exit While
                End If
            End While
            If Not strm Is Nothing Then
                Dim sw As StreamWriter
                ' "0" sends UTF-16, "2" URL-encodes in the system code page, and any other
                ' value sends plain system code page (Mono's is UTF-8: sent without its byte order mark).
                Select Case Coding2Client
                    Case "0"
                        sw = New StreamWriter(strm, Encoding.Unicode)
                    Case "2"
                        sw = New StreamWriter(strm, If(Encoding.Default.CodePage = 65001, New UTF8Encoding(False), Encoding.Default))
                        ' The final carriage return is kept out of the encoding, since UrlEncode
                        ' would turn it into %0d and the line end would be lost.
                        If Data.EndsWith(vbCr) Then
                            Data = HttpUtility.UrlEncode(Data.Substring(0, Data.Length - 1)) & vbCr
                        Else : Data = HttpUtility.UrlEncode(Data)
                        End If
                    Case Else
                        sw = New StreamWriter(strm, If(Encoding.Default.CodePage = 65001, New UTF8Encoding(False), Encoding.Default))
                End Select
                ' The writer is not disposed, since that would also close the network stream;
                ' Flush pushes the buffered text out.
                sw.Write(Data)
                sw.Flush()
            Else
                Try
                    log_add("TCP", "Send failed: no stream")
                Catch
                End Try
            End If
        Catch ex As Exception
            Try
                log_add("TCP", "Send failed: " & ex.Message)
            Catch
            End Try
        End Try
    End Sub

#Region "Event Receivers"
    Private Sub clsSocketClient_LineReceived(ByVal sender As clsSocketClient, ByVal Data As String) Handles Me.LineReceived
    End Sub
#End Region

End Class
