' Holds the shared UDP endpoints and a device list that is built from UDP replies, plus lookup and
' combo-box helpers that read that list. The UDP1 handler splits each message on commas and acts
' on the first field. Server-up notices restart the application. A server lookup reply is resolved
' to a host name and passed to the login or Properties window. A DEVICELIST reply appends parsed
' records to DeviceList and then asks a window to refill its server list. DeviceList and
' BSServerList are never created in this module, so they must be assigned before the handlers or
' helpers run.
Imports System.Net
Imports System.Text
Imports System.Net.Sockets
Module modUDP

    Public WithEvents UDP1 As clsUDP
    Public WithEvents UDPSIPProxy As clsUDP
    Public WithEvents UDP_WSPSend As clsUDP
    Public WithEvents UDP_WSPReceive As clsUDP
    Public DeviceList As ArrayList
    Public BSServerList As ArrayList
    ''' <summary>
    ''' Reset to an empty string before each call to GetTSAPIServerIfOnlyOneNode after a device list
    ''' arrives, so it stays empty if that call throws.
    ''' </summary>
    Public DeviceListOnlyOneComputer As String

    Public objLogAdd_Delegate As MainForm.Log_Add_Delegate
    Public objDataReceivedFromWAP_Delegate As MainForm.DataReceivedFromWAP_Delegate

    Public Class clsstrucDeviceList
        Public Device As String = ""
        Public Computer As String = ""
        Public Node As String = ""
        Public PBX As String = ""
        Public Username As String = ""
    End Class


    ''' <summary>
    ''' Returns the Node of the first device whose Computer matches strServer, ignoring case. It
    ''' returns an empty string when nothing matches, when an exception is swallowed (for example if
    ''' DeviceList is Nothing), or when strServer is the configured server name.
    ''' </summary>
    Public Function GetNode(ByVal strServer As String) As String
        Try
            For Each objDevice As clsstrucDeviceList In DeviceList
                If UCase(objDevice.Computer) = UCase(strServer) Then
                    ' This tests strServer itself, not the device, so the configured server
                    ' returns an empty string only when it also appears in the list.
                    If strServer.ToUpper = modApplication.SettingsBS.servernamevar.ToUpper Then
                        Return ""
                    Else
                        Return objDevice.Node
                    End If
                End If
            Next
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Clears the combo and then adds the Device name of every entry on the given computer,
    ''' ignoring case. Repeated entries appear twice.
    ''' </summary>
    Public Sub AddDevicesToCombo(ByRef cbo As System.Windows.Forms.ComboBox, ByVal strServer As String)
        cbo.Items.Clear()
        For Each objDevice As clsstrucDeviceList In DeviceList
            Try
                If UCase(objDevice.Computer) = UCase(strServer) Then
                    cbo.Items.Add(objDevice.Device)
                End If
            Catch
            End Try
        Next


    End Sub

    Public Function DoesDevicesExistInServer(ByVal strDevice As String, ByVal strServer As String) As Boolean
        Try
            ' An empty list counts as a match. If DeviceList is Nothing, this throw and the loop's
            ' throw are both swallowed, so the function returns False.
            If DeviceList.Count = 0 Then
                'No devices retreived maybe an error we will allow the user to continue
                Return True
            End If
        Catch
        End Try

        Try
            For Each objDevice As clsstrucDeviceList In DeviceList
                Try
                    If UCase(objDevice.Computer) = UCase(strServer) AndAlso UCase(objDevice.Device) = UCase(strDevice) Then
                        Return True
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Adds each distinct Computer whose PBX equals strPBX, or from every entry when strPBX is
    ''' "ALL". The PBX and duplicate checks are case-sensitive. The combo is not cleared first, so
    ''' items already in it also block duplicates.
    ''' </summary>
    Public Sub AddTSAPIServersToCombo(ByRef cbo As System.Windows.Forms.ComboBox, Optional ByVal strPBX As String = "ALL")
        Dim blnFound As Boolean
        Dim intItem As Integer
        Dim blnServerAlreadyAdded As Boolean

        If strPBX = "ALL" Then
            blnFound = True
        End If

        For Each objDevice As clsstrucDeviceList In DeviceList
            Try
                If strPBX = "ALL" Then
                    blnFound = True
                ElseIf objDevice.PBX = strPBX Then
                    blnFound = True
                Else
                    blnFound = False
                End If

                If blnFound = True Then
                    ' When the combo is empty, a non-blank computer is added directly. Otherwise
                    ' the existing items are scanned for an exact text match before appending.
                    If objDevice.Computer.Length > 0 And cbo.Items.Count = 0 Then
                        cbo.Items.Add(objDevice.Computer)
                    Else
                        For intItem = 0 To cbo.Items.Count - 1
                            blnServerAlreadyAdded = False
                            Try
                                If cbo.Items(intItem).ToString = objDevice.Computer Then
                                    blnServerAlreadyAdded = True
                                    Exit For
                                End If
                            Catch
                            End Try
                        Next
                        If blnServerAlreadyAdded = False Then
                            cbo.Items.Add(objDevice.Computer)
                        End If
                    End If
                End If
            Catch
            End Try
        Next
        Try
            ' Selects the first item only when the combo shows no text. With no items, the
            ' assignment throws and the error is swallowed.
            If cbo.Text.Length = 0 Then
                cbo.SelectedIndex = 0
            End If
        Catch
        End Try

    End Sub


    Private Sub UDP1_DataArrival(ByVal Data As String, ByVal IPAddr As System.Net.IPAddress) Handles UDP1.DataArrival
        Dim tmpUDPReply() As String
        Dim tmpString() As String
        Dim objDevice As clsstrucDeviceList
        Dim strNodename As String
        Dim IPHostEntry As New IPHostEntry
        Dim intCounter As Integer
        Dim tmpArgs() As Object
        'lets process it
        Try
            ' The first field is the command and the remaining fields are its arguments.
            tmpUDPReply = Split(Data, ",")
            Try

                modApplication.log_add("UPD", "Reveived UDP: " & Data)
            Catch

            End Try
            ' Restarts the application, and End then stops this process so nothing after it runs.
            If tmpUDPReply(0) = "BSSERVERISUP" Or tmpUDPReply(0) = "RASERVERISUP" Then
                modApplication.RestartApplication()
                End
            End If

            If tmpUDPReply(0) = "LOOKUPRASERVER" Then
                ' Reverse DNS on the sender's address. A failure is caught by the outer Try, so
                ' nothing is added or shown.
                IPHostEntry = System.Net.Dns.GetHostEntry(IPAddr)
                strNodename = IPHostEntry.HostName
                tmpArgs = {strNodename}
                ' Appended on every reply with no duplicate check.
                BSServerList.Add(tmpArgs(0))
                ' The Detect button of the logon window or, without it, of the Properties dialog.
                If isLoginWindow() Then
                    Call LoginWindow.Invoke(LoginWindow.objBSServerDetection_Delegate, tmpArgs(0))
                ElseIf Not PropertiesWindow Is Nothing Then
                    Call PropertiesWindow.Invoke(PropertiesWindow.objBSServerDetection_Delegate, tmpArgs(0))
                End If
            End If

            If tmpUDPReply(0) = "DEVICELIST" Then
                ' Each field is a Device/Computer/Node[/PBX[/Username]] record. For example,
                ' "101/pc%047x/n1" gives Device "101", Computer "PC/X" and Node "n1", with PBX and
                ' Username left empty. A record with fewer than three parts throws before Add and
                ' is skipped on its own.
                For intCounter = 1 To UBound(tmpUDPReply)
                    Try
                        tmpString = Split(tmpUDPReply(intCounter), "/")
                        If tmpString(0) <> "ALLOWED" Then
                            Try
                                objDevice = New clsstrucDeviceList
                                objDevice.Device = tmpString(0)
                                objDevice.Computer = UCase(tmpString(1)).Replace("%047", "/")
                                objDevice.Node = tmpString(2)
                                If UBound(tmpString) >= 3 Then
                                    objDevice.PBX = tmpString(3)
                                End If
                                If UBound(tmpString) >= 4 Then
                                    objDevice.Username = tmpString(4)
                                End If
                                ' The list is never cleared here, so repeated DEVICELIST messages
                                ' accumulate entries.
                                DeviceList.Add(objDevice)
                            Catch
                            End Try
                        End If
                    Catch
                    End Try
                Next
                Try
                    DeviceListOnlyOneComputer = ""
                    DeviceListOnlyOneComputer = GetTSAPIServerIfOnlyOneNode()

                Catch
                End Try


                ' Invoke runs the refill on the window's UI thread. The Properties window is used
                ' only when the login window is not open.
                If Not isLoginWindow() Then
                    If Not PropertiesWindow Is Nothing Then Call PropertiesWindow.Invoke(PropertiesWindow.objFillTSAPI_Delegate)
                Else
                    Call LoginWindow.Invoke(LoginWindow.objFillTSAPI_Delegate)
                End If

            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Text arrivals on these two endpoints are ignored.
    ''' </summary>
    Private Sub UDPSIPProxy_DataArrival(ByVal Data As String, ByVal IPAddr As System.Net.IPAddress) Handles UDPSIPProxy.DataArrival
    End Sub
    Private Sub UDP_WSPReceive_DataArrival(ByVal Data As String, ByVal IPAddr As System.Net.IPAddress) Handles UDP_WSPReceive.DataArrival
    End Sub

    ''' <summary>
    ''' Decodes the bytes as UTF-7 and passes the text as a one-element argument array to the main
    ''' window's delegate on its UI thread.
    ''' </summary>
    Private Sub UDP_WSPReceive_DataArrivalBytes(ByVal Bytes() As Byte, ByVal IPAddr As System.Net.IPAddress) Handles UDP_WSPReceive.DataArrivalBytes
        Dim tmpArgs(0) As Object

        Try
            tmpArgs(0) = System.Text.Encoding.UTF7.GetString(Bytes)
            Call MainWindow.Invoke(objDataReceivedFromWAP_Delegate, tmpArgs)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same handling as the receive endpoint, so both WSP endpoints feed the one delegate.
    ''' </summary>
    Private Sub UDP_WSPSend_DataArrivalBytes(ByVal Bytes() As Byte, ByVal IPAddr As System.Net.IPAddress) Handles UDP_WSPSend.DataArrivalBytes
        Dim tmpArgs(0) As Object

        Try
            tmpArgs(0) = System.Text.Encoding.UTF7.GetString(Bytes)
            Call MainWindow.Invoke(objDataReceivedFromWAP_Delegate, tmpArgs)
        Catch
        End Try
    End Sub

End Module
