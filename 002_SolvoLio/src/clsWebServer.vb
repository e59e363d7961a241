Imports System.Net.Sockets
Imports System.Threading

Public Class clsWebServer

    Dim tcpListener As TcpListener
    Dim httpSession As HTTPSession
    Dim serverThread As System.Threading.Thread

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
                clientSocket = tcpListener.AcceptSocket
                Dim wbClient As New clsWebClient
                wbClient.clientSocket = clientSocket
                wbClient.StartProcess()

            Catch ex As Exception
                If clientSocket.Connected Then clientSocket.Close()
            End Try

        End While
    End Sub

End Class
