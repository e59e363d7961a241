''' <summary>
''' Resolves a name to an Outlook recipient on a background thread. StartResolve runs OL_Resolve on
''' that thread. OL_Resolve first tries OutlookConnect if the shared gobjNameSpace is Nothing, then
''' creates and resolves the recipient. Receipient_Resolved is raised only when resolution succeeds,
''' and handlers run on the worker thread. Every failure is swallowed, so an unresolved name raises
''' nothing.
''' </summary>
Public Class clsOutlookGetRecipient
    Public ResolveThread As System.Threading.Thread
    Public Event Receipient_Resolved(ByVal OL_Recipient As Object)
    Private Sub OL_Resolve(ByVal strName As String)
        Dim objRecipient As Object
        Try
            Try
                If gobjNameSpace Is Nothing Then
                    Call OutlookConnect(False, enumOLIntegration.ALL)
                End If
            Catch
            End Try
            If Not gobjNameSpace Is Nothing Then
                objRecipient = gobjNameSpace.CreateRecipient(strName)
                objRecipient.Resolve()
                If objRecipient.resolved = True Then RaiseEvent Receipient_Resolved(objRecipient)
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Each call starts a new thread and replaces ResolveThread; the name reaches the thread
    ''' as an argument.
    ''' </summary>
    Public Sub StartResolve(ByVal strName As String)
        Try
            ResolveThread = New System.Threading.Thread(Sub() OL_Resolve(strName))
            ResolveThread.Start()
        Catch

        End Try
    End Sub
End Class 'clsOutlookGetRecipient
