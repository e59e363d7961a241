''' <summary>
''' Wraps HTTP calls for the program and reports results only through events. Post sends a
''' form-encoded body. GetRequest opens a long-lived GET whose body ReadResponse streams on a
''' background thread, and StopRequest tears all of that down. The request, response, reader and
''' thread are shared fields, so a new call replaces what an earlier one left. ReadResponse raises
''' its events on the reader thread, not on the caller's thread.
''' </summary>
Public Module modWeb
Public XMLSum As String = ""
    Public Class clsWebRequest
        Public request As System.Net.HttpWebRequest
        Public response As System.Net.HttpWebResponse = Nothing
        Public reader As System.IO.StreamReader
        Public ReadResponseThread As Threading.Thread
        Event Data_Received(ByVal strData As String)
        Event Data_Error(ByVal strMessage As String)
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Each step has its own Try, so a missing or already closed object does not stop the later
        ''' clean-up steps.
        ''' </summary>
        Public Sub StopRequest()
            Try
                request.Abort()
            Catch
            End Try
            Try
                response.Close()
            Catch
            End Try
            Try
                ReadResponseThread.Abort()
            Catch
            End Try
            Try
                reader.Close()
            Catch
            End Try
            Try
                reader.Dispose()
            Catch
            End Try
            Finalize()
        End Sub
        Public Sub Post(ByVal url As String, Optional ByVal data As String = "")
            Dim requestStream As System.IO.Stream = Nothing
            Try
                Try
                    ' Aborts any earlier request held in the field; on the first call the field is
                    ' Nothing and the error is swallowed.
                    request.Abort()
                Catch
                End Try
                request = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)

                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                Dim formData As New Text.StringBuilder

                formData.Append(data)

                Dim buffer As Byte() = Text.Encoding.UTF8.GetBytes(data.ToString)
                ' The length is the UTF-8 byte count, not the character count: "a=ü" is 3
                ' characters but 4 bytes.
                request.ContentLength = buffer.Length
                Try
                    requestStream = request.GetRequestStream()
                    requestStream.Write(buffer, 0, buffer.Length)
                Finally
                    ' Closing in Finally releases the stream even when Write throws; that
                    ' exception still reaches the outer Catch and becomes Data_Error.
                    If requestStream IsNot Nothing Then
                        requestStream.Close()
                    End If
                End Try
            Catch ex As Exception
                RaiseEvent Data_Error("HTTP-request failed: " & ex.Message)
            End Try
        End Sub

        Public Sub GetRequest(ByVal url As String)

            Try

                request = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)

                ' The timeout is in milliseconds, so this allows 20 days and keeps a connection
                ' the server holds open.
                request.Timeout = 1728000000
                request.KeepAlive = True

                Try
                    ' Stops a reader thread left by an earlier GetRequest before the new thread
                    ' starts using the shared fields.
                    ReadResponseThread.Abort()
                Catch
                End Try
                ReadResponseThread = New Threading.Thread(AddressOf ReadResponse)
                ReadResponseThread.Start()
            Catch
            Finally
            End Try

        End Sub
        Public Sub ReadResponse_orig()
            Dim TestChar(4096) As Char
            ' Polls every 100 ms and fetches and reads the whole body each round; errors are
            ' swallowed and the loop never ends.
            While (1 = 1)
                Dim data As String = ""
                System.Threading.Thread.Sleep(100)
                Try
                    response = request.GetResponse
                    reader = New System.IO.StreamReader(response.GetResponseStream())
                    data = reader.ReadToEnd()
                    If data.Length > 0 Then
                        RaiseEvent Data_Received(data)
                    End If
                Catch
                End Try
            End While
        End Sub
        Public Sub ReadResponse()
            Dim TestChar(4095) As Char

            Try
                response = request.GetResponse
                reader = New System.IO.StreamReader(response.GetResponseStream())

                While (1 = 1)
                    Try
                        Dim data As String = ""
                        ' The buffer holds 4096 chars (index 0 to 4095), and only the first
                        ' ReadBytes are passed on: 100 chars read yield a 100-char string.
                        Array.Clear(TestChar, 0, TestChar.Length)

                        System.Threading.Thread.Sleep(200)
                        Dim ReadBytes As Integer = reader.Read(TestChar, 0, 4096)
                        data = New String(TestChar)
                        If ReadBytes > 0 Then
                            RaiseEvent Data_Received(data.Substring(0, ReadBytes))
                        Else
                            ' 0: the server closed the response, which is reported as its end below.
                            Exit While
                        End If
                    Catch ex As Exception
                        Try
                            RaiseEvent Data_Error("HTTP-request failed: " & ex.Message)
                        Catch

                        End Try
                        ' Leaving here skips the "ReadResponse ended" event, so a read error
                        ' reports only its own message.
                        Exit Sub
                    End Try
                End While
            Catch
            End Try
            Try
                ' Reached when the stream ends, or when GetResponse fails before the loop starts.
                RaiseEvent Data_Error("HTTP-request failed: ReadResponse ended")
            Catch

            End Try
        End Sub
    End Class
End Module
