' Gathers several MainForm chores: repainting on focus changes, releasing the secondary window and
' tray icon before ending the process, and reporting workstation lock state to the server over the
' TCP socket. It also tracks which tool strip item was last selected through its strucButtonTag,
' samples a pixel from a control by copying its client area with BitBlt, and routes TAPI call
' data. The two selected-item routines share state only through item tags: the setter marks a tag
' LastSelected and the getter scans the four tool strips for the first such tag. Several routines
' swallow exceptions in empty Catch blocks.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 block transfer between two device contexts; getColorFromPoint uses it to copy a
    ''' control's on-screen pixels into a bitmap.
    ''' </summary>
    <System.Runtime.InteropServices.DllImportAttribute("gdi32.DLL", EntryPoint:="BitBlt", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Unicode, SetLastError:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
    Private Shared Function BitBlt(ByVal hdcDest As System.IntPtr, _
     ByVal nXDest As Integer, _
     ByVal nYDest As Integer, _
     ByVal nWidth As Integer, _
     ByVal nHeight As Integer, _
     ByVal hdcSrc As System.IntPtr, _
     ByVal nXSrc As Integer, _
     ByVal nYSrc As Integer, _
     ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Repaints the whole form each time it gains activation, and the Deactivate handler below does
    ''' the same when it loses activation.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Invalidate()
    End Sub

    Private Sub MainForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Invalidate()
    End Sub

    ''' <summary>
    ''' Each disposal sits in its own empty Try, so a failure in one still lets the next run and
    ''' reaches the End statement, which terminates the whole application once this form is
    ''' disposed.
    ''' </summary>
    Private Sub Main_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' clean Resources
            If Not Window2 Is Nothing Then
                Window2.Dispose()
            End If
        Catch
        End Try

        Try
            NotifyIconMain.Dispose()
        Catch
        End Try
        End
    End Sub

    Public Sub WorkStationLockNotify(ByVal Wslocked As Boolean)
        Try
            Dim WorkStationStatus As String
            If Wslocked Then
                WorkStationStatus = "1"
            Else
                WorkStationStatus = "0"
            End If
            ' The line sent is comma separated and ends with a carriage return, e.g. locking sends
            ' WORKSTATIONLOCKED,key,device,server,1. Any socket failure is ignored, so the server
            ' is then simply not told.
            oTCPConnection.SocketClient.Send("WORKSTATIONLOCKED," & strResponseKey & "," & gDevice.Device & "," & SettingsBS.servernamevar & "," & WorkStationStatus & vbCr)
        Catch
        End Try
    End Sub

    Public Sub Form_SetLastSelectedItem(ByVal ThisControl As Object)
        Dim TagInfo As strucButtonTag
        Dim ctlT As Object
        ' The regular and bold fonts take their family and size from the communication split
        ' button, so marked and unmarked items match it in everything but weight.
        Dim ReguFont As New Font(ToolStripSplitButtonCommunicationNew.Font.FontFamily, ToolStripSplitButtonCommunicationNew.Font.Size, FontStyle.Regular)
        Dim SelectedFont As New Font(ToolStripSplitButtonCommunicationNew.Font.FontFamily, ToolStripSplitButtonCommunicationNew.Font.Size, FontStyle.Bold)

        If False Then
            ' All four strips are cleared the same way: an item whose tag says LastSelected loses
            ' the flag, gets the regular font, and has its text trimmed and re-prefixed with
            ' GUIBlankoffset5. Items whose tag lacks that member throw inside the Try and are
            ' skipped.
            For Each ctlT In ToolStripCommunication.Items
                'Remove Selection visibilaty From all other items
                Try
                    If ctlT.Tag.LastSelected = True Then
                        ctlT.Tag.LastSelected = False
                        ctlT.font = ReguFont
                        ctlT.Text = GUIBlankoffset5 & ctlT.Text.Trim
                        ctlT.invalidate()
                    End If
                Catch
                End Try
            Next

            For Each ctlT In ToolStripPhonebook.Items
                'Remove Selection visibilaty From all other items
                Try
                    If ctlT.Tag.LastSelected = True Then
                        ctlT.Tag.LastSelected = False
                        ctlT.font = ReguFont
                        ctlT.Text = GUIBlankoffset5 & ctlT.Text.Trim
                        ctlT.invalidate()
                    End If
                Catch
                End Try
            Next

            For Each ctlT In ToolStripJournal.Items
                'Remove Selection visibilaty From all other items
                Try
                    If ctlT.Tag.LastSelected = True Then
                        ctlT.Tag.LastSelected = False
                        ctlT.font = ReguFont
                        ctlT.Text = GUIBlankoffset5 & ctlT.Text.Trim
                        ctlT.invalidate()
                    End If
                Catch
                End Try
            Next

            For Each ctlT In ToolStripFeature.Items
                'Remove Selection visibilaty From all other items
                Try
                    If ctlT.Tag.LastSelected = True Then
                        ctlT.Tag.LastSelected = False
                        ctlT.font = ReguFont
                        ctlT.Text = GUIBlankoffset5 & ctlT.Text.Trim
                        ctlT.invalidate()
                    End If
                Catch
                End Try
            Next

            ThisControl.Font = New Font(ToolStripSplitButtonCommunicationNew.Font.FontFamily, ToolStripSplitButtonCommunicationNew.Font.Size, FontStyle.Bold)
            'Add Selection visibilaty to this item

            Try
                ' A tag that cannot be read as strucButtonTag, or a missing tag, is replaced by a
                ' new one that is then written back to the control, so the item always ends up
                ' with a tag marked LastSelected and Checked.
                TagInfo = ThisControl.Tag
            Catch
                TagInfo = New strucButtonTag
            End Try
            If TagInfo Is Nothing Then TagInfo = New strucButtonTag
            TagInfo.LastSelected = True
            TagInfo.Checked = True

            ThisControl.Tag = TagInfo
            ThisControl.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Searches the Communication, Phonebook, Journal and Feature strips in that order and returns
    ''' the first item whose tag is marked LastSelected. With no marked item the result stays
    ''' Nothing, and because nothing is caught here, an error reading a tag reaches the caller.
    ''' </summary>
    Public Function Form_GetLastSelectedControl() As Object
        Dim TagInfo As strucButtonTag
        Dim oControl As Object
        For Each oControl In ToolStripCommunication.Items
            TagInfo = oControl.Tag
            If TagInfo.LastSelected Then
                Form_GetLastSelectedControl = oControl
                Exit Function
            End If
        Next

        For Each oControl In ToolStripPhonebook.Items
            TagInfo = oControl.Tag
            If TagInfo.LastSelected Then
                Form_GetLastSelectedControl = oControl
                Exit Function
            End If
        Next

        For Each oControl In ToolStripJournal.Items
            TagInfo = oControl.Tag
            If TagInfo.LastSelected Then
                Form_GetLastSelectedControl = oControl
                Exit Function
            End If
        Next

        For Each oControl In ToolStripFeature.Items
            TagInfo = oControl.Tag
            If TagInfo.LastSelected Then
                Form_GetLastSelectedControl = oControl
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Copies the control's whole client area into a same-sized bitmap through their device
    ''' contexts, then reads pixel (x, y) in client coordinates, e.g. (0, 0) is the client area's
    ''' top-left corner. A point outside the area makes GetPixel throw, the empty Catch absorbs it,
    ''' and the default Color is returned.
    ''' </summary>
    Public Shared Function getColorFromPoint(ByVal x As Integer, _
    ByVal y As Integer, _
    ByVal GraphObject As Object _
    ) As Color
        Dim gfxScreenshot, gfxDrawZone As Graphics
        Dim hDc, hDCDrawZone As System.IntPtr

        Dim b As Object
        gfxScreenshot = GraphObject.CreateGraphics
        b = New Bitmap(GraphObject.ClientRectangle.Width, _
        GraphObject.ClientRectangle.Height, gfxScreenshot)
        gfxDrawZone = Graphics.FromImage(b)
        hDc = gfxScreenshot.GetHdc()
        hDCDrawZone = gfxDrawZone.GetHdc()
        Try
            BitBlt(hDCDrawZone, 0, 0, _
            GraphObject.ClientRectangle.Width, _
            GraphObject.ClientRectangle.Height, _
            hDc, 0, 0, 13369376) 'SCREEN SHOT!
            ' Both HDCs are released before GetPixel, because GDI+ will not use a Graphics object
            ' or its bitmap while that object's HDC is still held.
            gfxScreenshot.ReleaseHdc(hDc)
            gfxDrawZone.ReleaseHdc(hDCDrawZone)
            'READ WHAT'S NOW ON SCREEN.
            getColorFromPoint = b.GetPixel(x, y)
        Catch
        Finally
            ' These disposals run whether or not the copy succeeded; the Graphics objects are
            ' disposed before the bitmap one of them draws on.
            gfxDrawZone.Dispose()
            gfxScreenshot.Dispose()
            b.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' With TSAPI_H323, where a TSAPI view of the same call runs beside it, stamps the caller's
    ''' communication with the time and queues it for line matching (CorrelationTimer). tmpcomm
    ''' holds the same object as CurComm, so the stamp is visible to the caller. With the TAPI 3
    ''' protocols alone (CTI_TAPI, H323, H323V6) it goes on to CallDataAnalyse2, as a TSAPI record does.
    ''' </summary>
    Public Sub CallDataAnalyseTAPI(ByVal dwHandle As Long, ByRef CurComm As AllCommunications.clsCommunication, ByRef oDevice As clsStrucDevice)
        Dim tmpcomm As New AllCommunications.clsCommunication
        Try
            If protocolvar = enumProtocol.TSAPI_H323 Then
                tmpcomm = CurComm
                tmpcomm.CallData.TAPI_CorrelationTime = DateAndTime.Timer

                ' The correlation list is shared, so the append happens under a lock on the list
                ' itself, and any other code reading or changing it must lock the same object.
                SyncLock Comm_TAPI_Correlation
                    Comm_TAPI_Correlation.Add(tmpcomm)
                End SyncLock
            Else
                goTSAPI.CallDataAnalyse2(dwHandle, CurComm, oDevice)
            End If
        Catch ex As Exception
            ' A failure in either branch is shown to the user in a message box and is not passed
            ' on to the caller.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
