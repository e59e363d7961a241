' Adds device-monitoring and call-control bookkeeping to clsTSAPI. monitor_retrial puts a device
' on the retrial collection and clears its registration flag. add_ID records invoke IDs with their
' device and command in a collection trimmed once it holds more than 2000 entries. The private
' handler unpacks fixed-width message records from a private-data string, may request text
' streaming, and forwards each record as a comma-separated EVVMSYSUPD event through TestCallback.
' getnewconnectionstart finds where connection data begins in an event buffer, and
' SystemStatusCheck gates command acceptance on SysStatus.
Imports System.Web
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Public Class clsTSAPI


    Public Sub monitor_retrial(ByVal strDevice As String)
        Dim f As Integer
        Dim t As New clsMonRetrialTable
        Dim device As clsStrucDevice

        Try
            ' f stays 0 unless an entry matches both the device and this server, in which case it
            ' becomes -1 and nothing new is added; errors during the scan are swallowed.
            f = 0
            For Each t In colMonRetrialTable
                If t.strDevice = strDevice And t.strComputer = ServerName Then
                    f = -1
                    Exit For
                End If
            Next
        Catch
        End Try

        Try
            If f = 0 Then
                t = New clsMonRetrialTable
                t.intMonitorRetrialCounter = SettingsBS.intMonitorRetryCounter
                t.strDevice = strDevice
                t.strComputer = ServerName
                ' The key is the device name alone, so adding the same device for a second server
                ' fails on the duplicate key, the empty Catch hides it, and no log line is
                ' written.
                colMonRetrialTable.Add(t, strDevice)
                log_add("TSAPI", "Device " & t.strDevice & "/" & t.strComputer & " set to Monitor retrial list.")
            End If
        Catch
        End Try
        Try
            ' This runs whether or not an entry was added, so every call marks the device
            ' unregistered; a failed lookup is ignored.
            device = getDevice(strDevice, ServerName)
            device.isUMRegistered = False
        Catch
        End Try
    End Sub

    Public Sub add_ID(ByVal ID As String, ByVal device As String, ByVal strCommandName As String, Optional ByVal strRegisteredDevice As String = "")
        Dim oInvokeIDTable As New clsInvokeIDTable
        Try
            oInvokeIDTable.strDevice = device
            oInvokeIDTable.strInvokeID = ID
            oInvokeIDTable.strCommand = strCommandName
            oInvokeIDTable.strRegisteredDevice = strRegisteredDevice
            ' The invoke ID is the collection key, so a repeated ID makes Add fail and is only
            ' logged.
            colInvokeIDTable.Add(oInvokeIDTable, ID)
        Catch ex As Exception
            Try
                log_add("TSAPI", "Exception in add_ID: " & ex.Message & "   " & ex.StackTrace)
            Catch
            End Try
        End Try
        Try
            ' At most one item, the first in the collection, is removed per call, so once the
            ' table passes 2000 entries each successful add is offset by one removal.
            If colInvokeIDTable.Count > 2000 Then
                colInvokeIDTable.Remove(1)
            End If
        Catch
        End Try
    End Sub

    Private Sub event_Process_EricMessageDataRecord(ByVal reccount As Long, ByVal receiveprivate As String)
        Dim crID As Long
        Dim connid1 As Long
        Dim lngInvokeID As Long
        Dim strUMID As String
        Dim calling As String
        Dim strCalled As String
        Dim backupcon As Long
        Dim newDeviceName As String
        Dim strCallerName As String
        Dim LIDLength As Long
        Dim i As Long
        Dim oCallData As AllCommunications.clsCallData
        Dim oCommunication As AllCommunications.clsCommunication
        Dim strMess As String
        Dim oUM As clsUMTextReq
        Dim strDateTime As String
        Dim intMessType As Integer
        Dim strMessType As String

        calling = ""
        ' A short or malformed record does not stop the loop; failing statements are skipped and
        ' variables keep their earlier values.
        On Error Resume Next
        ' Each record is 78 characters long, so record i's fields are shifted by 78*i; for i = 1
        ' the device name is read from position 92 for 12 characters.
        LIDLength = 78
        For i = 0 To reccount - 1
            ' The message name comes from the first 8 characters of the whole string, so it is the
            ' same for every record.
            strMess = clsGeneral.Mytrim(Left(receiveprivate, 8))
            newDeviceName = clsGeneral.Mytrim(Mid(receiveprivate, 14 + LIDLength * i, 12))
            crID = Asc(Mid(receiveprivate, 26 + LIDLength * i, 1))
            ' Two-character fields are reversed with Mirror before being turned into a number.
            connid1 = clsGeneral.string2dec(clsGeneral.Mirror(Mid(receiveprivate, 27 + LIDLength * i, 2)))
            lngInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid(receiveprivate, 29 + LIDLength * i, 2)))
            backupcon = Asc(Mid(receiveprivate, 31 + LIDLength * i, 1))
            ' With backupcon 2 only the low six bits of crID are kept, e.g. 70 And 63 = 6.
            If backupcon = 2 Then
                crID = crID And 63
            End If
            intMessType = Asc(Mid(receiveprivate, 32 + LIDLength * i, 1))
            ' Four character codes are each formatted as two digits and joined, e.g. codes 3, 14,
            ' 9, 5 give "03140905".
            strDateTime = Format(Asc(Mid(receiveprivate, 33 + LIDLength * i, 1)), "00") & _
                    Format(Asc(Mid(receiveprivate, 33 + 1 + LIDLength * i, 1)), "00") & _
                    Format(Asc(Mid(receiveprivate, 33 + 2 + LIDLength * i, 1)), "00") & _
                    Format(Asc(Mid(receiveprivate, 33 + 3 + LIDLength * i, 1)), "00")


            strCallerName = clsGeneral.Mytrim(Mid(receiveprivate, 37 + LIDLength * i, 21))
            ' evaluate special chars
            strCallerName = clsGeneral.AdaptCharacter(strCallerName, 1)
            strCallerName = StrConv(strCallerName, VbStrConv.ProperCase)
            strCallerName = strCallerName.Replace(",", ";")
            strCalled = clsGeneral.Mytrim(Mid(receiveprivate, 58 + LIDLength * i, 21))
            ' A non-empty called field replaces the device name used as sender and in the event.
            If Len(strCalled) > 0 Then
                newDeviceName = strCalled
            End If
            ' Only records with backupcon 4 and a property of NEW, SENTBACK or FORWARDED start a
            ' streaming request; its InvokeID is stored with the record's crID/connid1/lngInvokeID
            ' triple.
            If backupcon = 4 Then
                strMessType = getMessProperty(intMessType)
                Select Case strMessType
                    Case "NEW", "SENTBACK", "FORWARDED"
                        InvokeID = UM_SessionStreaming(strMess, crID & "/" & connid1, 6, 3, "")
                        oUM = New clsUMTextReq
                        oUM.strUMID = crID & "/" & connid1 & "/" & lngInvokeID
                        oUM.intInvokeID = InvokeID
                        oUM.strDeviceSender = newDeviceName
                        oUM.strName = strCallerName
                        oUM.strDateTime = strDateTime
                        oUM.intMessProperty = intMessType
                        colUMTextReqTable.Add(oUM)
                End Select
            End If

            ' Fields are comma-joined; commas in the caller name were already turned into
            ' semicolons so the field count stays fixed, and calling is always empty here.
            strUMID = "EVVMSYSUPD," & strMess & "," & newDeviceName & "," & intMessType & ",0," & calling & ",0," & crID & "/" & connid1 & "/" & lngInvokeID & "," & strCallerName & "," & newDeviceName & "," & strDateTime & "," & backupcon
            oCommunication = New AllCommunications.clsCommunication
            oCallData = New AllCommunications.clsCallData
            oCallData.MessageType = "EVVMSYSUPD"
            oCallData.MessageString = strUMID
            oCallData.SolicitedEvent = False
            oCommunication.Device = gDevice.Device
            oCommunication.CallData = oCallData
            oCommunication.TabIndex = 999999
            Call TestCallback(dwACSHandle, oCommunication, gDevice)
        Next
    End Sub

    Private Function getnewconnectionstart(ByVal start As Long, ByVal primeventbuf As String) As Long
        Dim pos As Long
        getnewconnectionstart = 0
        Try
            ' Position 21 is chosen when the ten characters there hold data (a snapshot's list).
            If clsGeneral.StringContainsDifferent(vbNullChar, Mid(primeventbuf, 21, CLEARCONNECTIONCONFEVENT)) Then getnewconnectionstart = 21
        Catch
        End Try
        Try
            ' Otherwise the first non-null character from start up to the second-to-last character
            ' is used, and 0 remains if none is found.
            If getnewconnectionstart <> 21 Then
                getnewconnectionstart = 0
                For pos = start To Len(primeventbuf) - 1
                    If Mid(primeventbuf, pos, 1) <> vbNullChar Then
                        getnewconnectionstart = pos
                        Exit For
                    End If
                Next
            End If
            ' Results of 1310 or 1311 are pulled back to 1309.
            If getnewconnectionstart > 1309 And getnewconnectionstart < 1312 Then
                getnewconnectionstart = 1309
            End If
        Catch
        End Try
    End Function

    Public Function SystemStatusCheck() As Boolean
        Try
            Select Case SysStatus
                Case enumSysStatus.SS_DISABLED
                    log_add("TSAPI", "WARNING: Cannot accept csta-commands due to SysStatus=SS_DISABLED")
                    Return False
                Case Else
                    Return True
            End Select
        Catch
            ' If reading SysStatus fails, commands are still accepted.
            Return True
        End Try
    End Function
End Class
