Imports System.Net.Sockets
Imports System.Threading

Public Class clsWebServer

    Dim tcpListener As TcpListener
    Dim httpSession As HTTPSession
    Dim serverThread As System.Threading.Thread

    ''' <summary>
    ''' Listens on SettingsBS.WebServerPort of this machine's loopback address alone, as its requests
    ''' dial, send and record without any log-on; HTTPSession.ProcessThread serves the connections
    ''' on a background thread until Kill.
    ''' </summary>
    Public Sub Main()
        Try
            tcpListener = New TcpListener(Net.IPAddress.Loopback, SettingsBS.WebServerPort)
            tcpListener.Start()
            httpSession = New HTTPSession(tcpListener)
            serverThread = New Thread(AddressOf httpSession.ProcessThread)
            serverThread.IsBackground = True
            serverThread.Start()
        Catch ex As Exception
            log_add("WebServer", "Exception in clsWebServer.Main: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each step has its own Try so that a missing thread or listener does not stop the rest.
    ''' Stopping the listener makes a pending AcceptSocket throw.
    ''' </summary>
    Public Sub Kill()

        Try
            httpSession = Nothing
        Catch
        End Try
        Try
            serverThread.Abort()
        Catch
        End Try
        Try
            httpSession = Nothing

        Catch
        End Try
        Try

            tcpListener.Stop()
            tcpListener = Nothing
        Catch
        End Try


    End Sub


End Class

Public Class HTTPSession
    Private tcpListener As TcpListener
    Private clientSocket As Socket


    Public Sub New(ByVal tcpListener As TcpListener)
        Me.tcpListener = tcpListener
    End Sub

    ''' <summary>
    ''' Accepts connections until the thread is aborted. Each socket goes to a new clsWebClient, and
    ''' a failure only closes that socket.
    ''' </summary>
    Public Sub ProcessThread()
        While True
            Try
                ' Only a socket accepted in this pass is closed on a failure; an earlier one
                ' belongs to its clsWebClient.
                clientSocket = Nothing
                clientSocket = tcpListener.AcceptSocket
                Dim wbClient As New clsWebClient
                wbClient.clientSocket = clientSocket
                wbClient.StartProcess()

            Catch ex As Exception
                ' Kill aborts this thread while AcceptSocket waits, when no socket is accepted.
                If Not clientSocket Is Nothing AndAlso clientSocket.Connected Then clientSocket.Close()
            End Try

        End While
    End Sub

End Class
