Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System.Environment
Imports Microsoft.Win32

Imports System.Security.Principal
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Reflection

Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.Mail
Imports Microsoft.Win32.RegistryKey
Imports SolvoLio.clsTSAPI
Imports System.DirectoryServices

Public Module modProfile
	''' <summary>
	''' Values of a profile's DataType as the checks below use them: 1 can only be active while a
	''' call is to be deflected, 2 gives an information text, 3 a call to a target at the start or
	''' end minute, and 4 a diversion target.
	''' </summary>
	Public Const PROFDATA_DEFLECT As Integer = 1
	Public Const PROFDATA_INFO As Integer = 2
	Public Const PROFDATA_DIAL As Integer = 3
	Public Const PROFDATA_FORWARD As Integer = 4

	''' <summary>
	''' Filled by read_profile_big from CALLPROFILEBIG.TXT; it is replaced by a new instance only
	''' when that file is found.
	''' </summary>
	Public BigProfile As New clsStrucProfile
	''' <summary>
	''' Result of the ProfileBaseForm dialog that profile_createnewfromoutlook opens: gProfileBaseOK
	''' tells whether the dialog was confirmed, and gProfileBase is the profile that is then
	''' completed with the appointment's data.
	''' </summary>
	Public gProfileBase As clsStrucProfile
	Public gProfileBaseOK As Boolean
	Public ProfileDataReceived As Boolean = False
    Public WithEvents timer_ProfileCheck As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Eleven thread slots, indexes 0 to 10.
    ''' </summary>
    Public thread_Deflection(10) As Thread
    Public threadDeflectCount As Integer
    Public threadDeflectPars As New strucDeflect

    ''' <summary>
    ''' profile_check sets this to gDevice; its isIPconnected and isWorkstationLocked flags decide
    ''' the LoggedOff conditions there.
    ''' </summary>
    Public itmDevice As clsStrucDevice
    Public found As Boolean
    Private newProfile As clsStrucProfile

    Public CallID_ACDRelinkpos As Long
	Public strProfile(100, 1000) As String
	Public Structure strucCallParam
        Dim Device As String 'The device connected to the switch which recived a new call (RINGING)
        Dim Caller As String        ' Caller of the call
		Dim Called As String        ' the called address
	End Structure

    ''' <summary>
    ''' Values of one deflection: the device, the target number, the call id and the TSAPI stream
    ''' object for the call.
    ''' </summary>
    Public Structure strucDeflect
        Dim strDevice As String
        Dim strTarget As String
        Dim strCallID As String
        Dim oTSAPI As clsTSAPI
    End Structure

    Public Structure strucRoutingTable
        Dim Base As String
        Dim Target As String
    End Structure

	Public Structure strucRoutingLogData
		Dim strDevice As String
		Dim strComputer As String
		Dim strCustomerID As String
		Dim strTarget As String
		Dim strCaller As String
	End Structure

	Public profilemodifystate As String

    ''' <summary>
    ''' Field indexes of a profile. 0 to 13 follow the order of the fields after the leading type 0
    ''' on a CALLPROFILE.TXT header line, exactly as read_profile_single reads them into strWord(0)
    ''' to strWord(13): Name is field 0, InternExtern field 13.
    ''' </summary>
    Public Const PROF_NAME As Integer = 0
    Public Const PROF_ACTIVE As Integer = 1
    Public Const PROF_DEVICE As Integer = 2
    Public Const PROF_TIMEALWAYS As Integer = 3
    Public Const PROF_STARTTIME As Integer = 4
    Public Const PROF_ENDTIME As Integer = 5
    Public Const PROF_DATEALWAYS As Integer = 6
    Public Const PROF_STARTDATE As Integer = 7
    Public Const PROF_ENDDATE As Integer = 8
    Public Const PROF_WEEKDAY As Integer = 9
    Public Const PROF_TYPE As Integer = 10
    Public Const PROF_ALIGN As Integer = 11
    Public Const PROF_DEFAULTTARGET As Integer = 12
    Public Const PROF_INTERNEXTERN As Integer = 13
    Public Const PROF_LASTCHECK As Integer = 19
    Public Const PROF_DATATYPE As Integer = 20
    Public Const PROF_DATA As Integer = 21

	''' <summary>
	''' Writes colProfiles to CALLPROFILE.TXT in appPathData and returns 0, or 1 when building the
	''' text, opening, writing or closing the file failed. Each profile becomes one header line and
	''' its data lines, so read_profile_single can rebuild it. Values are joined with plain commas,
	''' so a comma inside a value would shift every later field on reading;
	''' profile_CreateOutlookProfileName and CallerInfoStringCreate take commas out of the texts
	''' they produce.
	''' </summary>
	Public Function write_profile_single() As Integer
		Dim stream_file As System.IO.StreamWriter
		Dim strCustomer As String = ""
		Dim strFile As String = ""
		Dim strParam(3) As String
		Dim strLine As String
		' b_First keeps the file from starting with an empty line: only headers after the first
		' one get a line break in front.
		Dim b_First As Boolean = True
        Dim itmProfile As clsStrucProfile = Nothing
        Dim itmData As Object
		Dim zn As Integer
		Dim i As Integer
		Dim b_DataSet As Boolean = False
		write_profile_single = 0
		Try
			strCustomer = "CALLPROFILE.TXT"
			' Collection indexes are 1-based, hence the loop from 1 to Count.
			zn = colProfiles.Count
			For i = 1 To zn
				Try
					itmProfile = CType(colProfiles.Item(i), clsStrucProfile)
				Catch
				End Try
				If itmProfile IsNot Nothing Then
                    ' Header line: the leading 0 marks the profile line type, then 16 fields from
                    ' Name to CallerInfo in the order read_profile_single reads them back. GUID,
                    ' LastState, LastCheck and WindowsLocked are not written and start fresh on
                    ' every read.
                    strLine = "0," & itmProfile.Name & "," & itmProfile.Active & "," & itmProfile.Device & "," & itmProfile.TimeAlways & "," & itmProfile.StartTime & "," & itmProfile.EndTime & "," & itmProfile.DateAlways & "," & itmProfile.StartDate & "," & itmProfile.EndDate & "," & itmProfile.WeekDay & "," & itmProfile.Type & "," & itmProfile.Align & "," & itmProfile.DefaultTarget & "," & itmProfile.InternExtern & "," & itmProfile.LoggedOff & "," & itmProfile.CallerInfo
					If b_First Then
						strFile = strFile & strLine
						b_First = False
					Else
						strFile = strFile & vbNewLine & strLine
					End If
                    b_DataSet = False
                    For Each itmData In itmProfile.DataList
                        ' Blank entries are left out. DataType is repeated on every data line
                        ' because read_profile_single takes the type from each line, not from the
                        ' header.
                        If Len(Trim(CStr(itmData))) > 0 Then
                            strLine = itmProfile.DataType & "," & CStr(itmData)
                            strFile = strFile & vbNewLine & strLine
                            b_DataSet = True
                        End If
                    Next
                    ' A profile with no data still writes 'DataType,' so its type survives a save
                    ' and load; reading that line adds one empty string to DataList.
                    If Not b_DataSet Then
						strLine = itmProfile.DataType & ","
						strFile = strFile & vbNewLine & strLine
					End If
				End If
			Next
		Catch
			write_profile_single = 1
		End Try
		
		' Save to file
		Try
			' False overwrites the whole file, so an empty colProfiles leaves an empty file.
			' Encoding.Unicode writes UTF-16 with a byte order mark, which the plain StreamReader
			' used by read_profile_single and send_profile_single detects by default.
			stream_file = New System.IO.StreamWriter(appPathData & strCustomer, False, System.Text.Encoding.Unicode)
		Catch
			write_profile_single = 1
		End Try
		
		' When the writer could not be created, stream_file is Nothing, this Write throws and the
		' Catch logs the failure with the file name.
		Try
			stream_file.Write(strFile)
		Catch ex As Exception
			Try
				write_profile_single = 1
				log_add("FILE", "Could not write to " & strCustomer & ": " & ex.Message)
			Catch
			End Try
		End Try
		
		Try
			stream_file.Close()
		Catch
			write_profile_single = 1
			
		End Try
	End Function
	
	''' <summary>
	''' Sends CALLPROFILE.TXT line by line to the BS server over oTCPConnection.SocketClient. The
	''' data is framed by a PROFILEBEGIN and a PROFILEEND message, each carrying strResponseKey, a
	''' transaction id, the own device and the TSAPI server name (servernamevar), and every message
	''' ends with CR. Comment lines starting with ';' or 'REM' and blank lines are not sent. Nothing
	''' is sent when the file does not exist.
	''' </summary>
	Public Sub send_profile_single()
		Dim itmProfile As New clsStrucProfile
		Dim zn As Integer
		Dim strFile As String
		Dim strCustomer As String = ""
		Dim stream_file As System.IO.StreamReader
        Dim col As New Collection
		Dim strRecord As String
		Dim bufferFileData(0) As String
		Dim idx As Integer = 0
		Dim strLine As String = ""
		Dim strHeader As String
        Dim strFiledata() As String
        Dim al_data As New ArrayList
        Dim b_First As Boolean = False
        Dim al_buffer As New ArrayList
        strCustomer = "CALLPROFILE.TXT"
		
		If Not clsGeneral.IsFile(strCustomer, appPathData) Then Exit Sub
		Try
			stream_file = New System.IO.StreamReader(appPathData & strCustomer)
            idx = 0
            strLine = ""
			' The same GUID goes into the BEGIN message, every data message and the END message of
			' this upload, so all of them belong to one transaction.
			Dim g As System.Guid = Guid.NewGuid()
			Dim strTransactionID As String = g.ToString
            ' strHeader first holds the BEGIN line; for coding 2 it is then reused as the fixed
            ' prefix that each PROFILEDATA2 batch starts with.
            strHeader = "PROFILEBEGIN," & strResponseKey & "," & strTransactionID & "," & gDevice.Device & "," & SettingsBS.servernamevar & vbCr
            oTCPConnection.SocketClient.Send(strHeader)
            ' Coding2Client '2': each batch of up to 30 lines is one PROFILEDATA2 message with the
            ' lines joined by '[|]'. Otherwise each line becomes its own PROFILEDATA message and
            ' up to 30 of them go out together in one Send. Example: 65 data lines give batches of
            ' 30, 30 and 5.
            If oTCPConnection.SocketClient.Coding2Client = "2" Then
                strHeader = "PROFILEDATA2," & strResponseKey & "," & strTransactionID & "," & gDevice.Device & "," & SettingsBS.servernamevar & ","
                Do
                    Try
                        strLine = stream_file.ReadLine
                        ' At end of file ReadLine returns Nothing; Len(Trim(Nothing)) is 0, so
                        ' that last pass is treated like a blank line and adds nothing before the
                        ' loop ends.
                        If Left(strLine, 1) = ";" Or UCase(Left(strLine, 3)) = "REM" Or Len(Trim(strLine)) = 0 Then
                            'ignore comment line
                        Else
                            al_data.Add(strLine)
                            If al_data.Count >= 30 Then
                                strFile = Join(al_data.ToArray, "[|]")
                                oTCPConnection.SocketClient.Send(strHeader & strFile & vbCr)
                                strFile = ""
                                al_data.Clear()
                            End If

                        End If
                    Catch
                    End Try
                Loop Until strLine Is Nothing
                ' Sends the remainder of fewer than 30 lines that the loop left in al_data.
                If al_data.Count > 0 Then
                    strFile = Join(al_data.ToArray, "[|]")
                    oTCPConnection.SocketClient.Send(strHeader & strFile & vbCr)
                    strFile = ""
                    al_data.Clear()
                End If
            Else
                Do
                    Try
                        strLine = stream_file.ReadLine
                        If Left(strLine, 1) = ";" Or UCase(Left(strLine, 3)) = "REM" Or Len(Trim(strLine)) = 0 Then
                            'ignore comment line
                        Else
                            ' Without coding 2 every line carries the full header itself, so each
                            ' PROFILEDATA message can be read alone.
                            al_data.Add("PROFILEDATA," & strResponseKey & "," & strTransactionID & "," & gDevice.Device & "," & SettingsBS.servernamevar & "," & strLine & vbCr)
                            If al_data.Count >= 30 Then
                                strFile = Join(al_data.ToArray, "")
                                oTCPConnection.SocketClient.Send(strFile)
                                strFile = ""
                                al_data.Clear()
                            End If
                        End If
                    Catch
                    End Try
                Loop Until strLine Is Nothing
                If al_data.Count > 0 Then
                    strFile = Join(al_data.ToArray, "")
                    oTCPConnection.SocketClient.Send(strFile)
                    strFile = ""
                    al_data.Clear()
                End If

            End If

            ' The END message closes the transaction with the same key, transaction id, device and
            ' server as the BEGIN message.
            oTCPConnection.SocketClient.Send("PROFILEEND," & strResponseKey & "," & strTransactionID & "," & gDevice.Device & "," & SettingsBS.servernamevar & vbCr)
            stream_file.Close()
        Catch
            log_add("PROFILE", "Could not send the profile file to the server")
            If stream_file IsNot Nothing Then stream_file.Close()
        End Try
		
	End Sub
	
	''' <summary>
	''' Builds the profile name for a calendar appointment: 'MSOutlook ', the subject, a blank and
	''' the appointment id in upper case, with all commas removed. Example: subject 'Team, call' and
	''' id 'ab12' give 'MSOutlook Team call AB12'. profile_createnewfromoutlook finds an existing
	''' profile by searching the names for the upper-case id.
	''' </summary>
	Public Function profile_CreateOutlookProfileName(ByVal strSubject As String, ByVal Appoitment_ID As String) As String
		profile_CreateOutlookProfileName = ""
		Try
			profile_CreateOutlookProfileName = "MSOutlook " & strSubject & " " & Appoitment_ID.ToUpper
			profile_CreateOutlookProfileName = profile_CreateOutlookProfileName.Replace(",", "")
		Catch
		End Try
	End Function
	
	''' <summary>
	''' Reloads colProfiles from CALLPROFILE.TXT. A line whose number before the first comma is 0
	''' starts a new profile and carries its fields. Lines with 1 to 4 set the current profile's
	''' DataType and add one DataList entry. Lines with other numbers, and lines without a type
	''' before the first comma, are skipped. Each profile read gets a new GUID and LastState 'END'.
	''' When the file is missing, nothing happens and the old list stays.
	''' </summary>
	Public Sub read_profile_single()
		Dim itmProfile As New clsStrucProfile
		Dim col As New Collection
		Dim al_data As New ArrayList()
		Dim zn As Integer
		Dim strCustomer As String = ""
		Dim stream_file As System.IO.StreamReader
		Dim strRecord As String
		Dim bufferFileData(0) As String
		Dim idx As Integer = 0
		Dim strLine As String = ""
		Dim b_First As Boolean = False
		Dim strWord() As String
		Dim comma As Integer

		strCustomer = "CALLPROFILE.TXT"
		If Not clsGeneral.IsFile(strCustomer, appPathData) Then Exit Sub
		' clear current columns
		Try
			' Removing from the last index down keeps the remaining 1-based Collection indexes
			' valid while the loop runs.
			zn = colProfiles.Count
			While zn > 0
				colProfiles.Remove(zn)
				zn = zn - 1
			End While
			' read file
			stream_file = New System.IO.StreamReader(appPathData & strCustomer)
            idx = 0
            strLine = ""
            Dim typeProfile As Double
            Do Until strLine Is Nothing
                strLine = stream_file.ReadLine
                If strLine Is Nothing Then
                    Exit Do
                End If
                strLine = Trim(strLine)
                If Left(strLine, 1) = ";" Or UCase(Left(strLine, 3)) = "REM" Or Len(Trim(strLine)) = 0 Then
                    'ignore comment line
                Else
                    ' check syntax of line
                    comma = InStr(strLine, ",")
                    ' comma > 1 means there is at least one character before the comma to read as
                    ' the line type.
                    If comma > 1 Then
                        ' Val reads the leading number of that prefix; a prefix that is not a
                        ' number gives 0, so such a line is also read as a header.
                        typeProfile = Val(Left(strLine, comma - 1))
                        If typeProfile = 0 Then
                            ' this is a new profile (not datagroup of pofile ) so we add the data of the last profile to the profile collection
                            If Not itmProfile.Device Is Nothing Then
                                colProfiles.Add(itmProfile)
                            End If
                            itmProfile = New clsStrucProfile
                            ' A new GUID on every read; it is not part of the file.
                            itmProfile.GUID = Guid.NewGuid().ToString
                            strWord = Split(Mid(strLine, comma + 1), ",")
                            ' A header with fewer fields stops at the first missing index, keeping
                            ' the fields set up to that point; LastState is then not set either.
                            Try
                                ' Line for DataType 0
                                itmProfile.Name = strWord(0)
                                itmProfile.Active = strWord(1)
                                itmProfile.Device = strWord(2)
                                itmProfile.TimeAlways = strWord(3)
                                itmProfile.StartTime = strWord(4)
                                itmProfile.EndTime = strWord(5)
                                itmProfile.DateAlways = strWord(6)
                                itmProfile.StartDate = strWord(7)
                                itmProfile.EndDate = strWord(8)
                                itmProfile.WeekDay = strWord(9)
                                itmProfile.Type = strWord(10)
                                itmProfile.Align = strWord(11)
                                itmProfile.DefaultTarget = strWord(12)
                                itmProfile.InternExtern = strWord(13)
                                itmProfile.LoggedOff = strWord(14)
                                itmProfile.CallerInfo = strWord(15)
                                ' With LastState 'END' at load, a type 2 or 4 profile reports no
                                ' END until it has started once, because the LastState filter in
                                ' the checks turns END after END into no state.
                                itmProfile.LastState = "END"
                            Catch
                            End Try
                        Else
                            ' For data lines the type is kept as text, for example '4'. The rest
                            ' of the line after the first comma, commas included, becomes a single
                            ' DataList entry.
                            If typeProfile = 1 Then
                                ' line for DataType 1
                                itmProfile.DataType = Left(strLine, comma - 1)
                                ' next line is the diversion string
                                itmProfile.DataList.Add(Mid(strLine, comma + 1))
                            Else
                                If typeProfile = 2 Then
                                    ' line for DataType 2
                                    itmProfile.DataType = Left(strLine, comma - 1)
                                    ' next line is Infotext
                                    itmProfile.DataList.Add(Mid(strLine, comma + 1))
                                Else
                                    If typeProfile = 3 Then
                                        ' line for DataType 3
                                        itmProfile.DataType = Left(strLine, comma - 1)
                                        ' next line is PopupText
                                        itmProfile.DataList.Add(Mid(strLine, comma + 1))
                                    Else
                                        If typeProfile = 4 Then
                                            ' line for DataType 4
                                            itmProfile.DataType = Left(strLine, comma - 1)
                                            ' next line is PopupText
                                            itmProfile.DataList.Add(Mid(strLine, comma + 1))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
			' finished; add to colection
			colProfiles.Add(itmProfile)
			stream_file.Close()
		Catch ex As Exception
			Try
				log_add("FILE", "Reading Profile " & strCustomer & " failed.")
			Catch
			End Try
		End Try
	End Sub
	
	''' <summary>
	''' Loads CALLPROFILEBIG.TXT into a fresh BigProfile. Lines starting with 'DEVICE:',
	''' 'DEFAULTTARGET:', 'TYPE:' or 'ALIGN:' (in any letter case) set those fields, upper-cased and
	''' trimmed. Every other line that is not a comment or blank becomes a DataList entry.
	''' </summary>
	Public Sub read_profile_big()
		Dim strLine As String
		Dim stream_file As StreamReader
		Dim strCustomer As String
		Dim BufferFileData() As String
		Try
            strCustomer = "CALLPROFILEBIG.TXT"
            If Not clsGeneral.IsFile(strCustomer, "") Then Exit Sub
            ' BigProfile is only replaced after the existence check, so without the file the
            ' previous BigProfile stays.
            BigProfile = Nothing
            BigProfile = New clsStrucProfile
		Catch
			Exit Sub
		End Try
		
		' Defaults for a file without TYPE: or ALIGN: lines.
		BigProfile.Type = "0"
		BigProfile.Align = "0"
		
		Try
			stream_file = New StreamReader(appPathData & strCustomer)
            strLine = ""
            Do Until strLine Is Nothing
                strLine = stream_file.ReadLine
                If strLine Is Nothing Then
                    Exit Do
                End If
                strLine = Trim(strLine)
                If Left(strLine, 1) = ";" Or UCase(Left(strLine, 3)) = "REM" Or Len(Trim(strLine)) = 0 Then
                    'ignore comment line
                Else
                    If UCase(Left(strLine, 7)) = "DEVICE:" Then
                        BigProfile.Device = UCase(Mid(strLine, 8)).Trim
                    Else
                        If UCase(Left(strLine, 14)) = "DEFAULTTARGET:" Then
                            BigProfile.DefaultTarget = UCase(Mid(strLine, 15)).Trim
                        Else
                            If UCase(Left(strLine, 5)) = "TYPE:" Then
                                BigProfile.Type = UCase(Mid(strLine, 6)).Trim
                            Else
                                If UCase(Left(strLine, 6)) = "ALIGN:" Then
                                    BigProfile.Align = UCase(Mid(strLine, 7)).Trim
                                Else
                                    BigProfile.DataList.Add(strLine)
                                End If
                            End If
                        End If
                    End If
                End If
            Loop

            stream_file.Close()
        Catch ex As Exception
            Try
                log_add("FILE", "Reading Profile Big " & strCustomer & " failed.")
            Catch
            End Try
        End Try
	End Sub
    ''' <summary>
    ''' Timer check over colProfiles that only sets the profile status button
    ''' MainWindow.StatusProfile. The first enabled profile found active while the BS server is
    ''' connected checks the button and ends the pass; when none is, the button is unchecked. Type 1
    ''' is active inside its time, date and weekday window. Types 2 and 4 work out a START or END
    ''' state, and type 3 reacts at the exact start or end minute or on a screen-lock change. On the
    ''' way the profiles passed get LastState, LastCheck and WindowsLocked updated.
    ''' </summary>
    Public Sub profile_check()
        ' check all profiles and set the BS status button accordingly

        Dim itmProfile As clsStrucProfile = Nothing
        Dim zn As Integer
        Dim i As Integer
        Dim ProfileActive As Boolean
        Dim typeProfile As Double
        Dim NewState As String
        Dim strCurrentState As String
        Dim ButtonIn As strucButtonTag
        Dim strTime As String
        Dim intTime As Short
        Dim strDummy As String = ""
        intTime = 0
        Dim profilecolcount As Integer = 1
        ' check if profile is active

        Try
            itmDevice = gDevice
            ' The Tag must hold a strucButtonTag because it is cast back to that type when the
            ' button is set below.
            If MainWindow.StatusProfile.Tag Is Nothing Then MainWindow.StatusProfile.Tag = New strucButtonTag

            zn = colProfiles.Count
            For i = 1 To zn
                Try
                    itmProfile = CType(colProfiles.Item(i), clsStrucProfile)
                Catch
                End Try
                If Not itmProfile Is Nothing Then
                    ProfileActive = True
                    NewState = ""

                    ' Only profiles with Active '1' are evaluated; the others are passed over
                    ' without touching the button.
                    If itmProfile.Active = "1" Then
                        ' This profile is enabled, check if in the proper time range at the moment

                        ' first test for DataType 1
                        typeProfile = Val(itmProfile.DataType)
                        If typeProfile = 1 Then
                            ' LoggedOff chooses the device condition under which the profile
                            ' applies: 0 or empty at any time, 1 while the phone is not
                            ' IP-connected, 2 while it is, 3 while the workstation is locked, 4
                            ' while it is not.
                            If Val(itmProfile.LoggedOff) <= 0 Or (itmProfile.LoggedOff = "1" AndAlso Not itmDevice.isIPconnected) _
                                Or (itmProfile.LoggedOff = "2" AndAlso itmDevice.isIPconnected) _
                                Or (itmProfile.LoggedOff = "3" AndAlso itmDevice.isWorkstationLocked) _
                                Or (itmProfile.LoggedOff = "4" AndAlso Not itmDevice.isWorkstationLocked) Then
                                ' Times are 'HHmm' strings turned into TimeSerial values, for
                                ' example '0830' becomes 08:30:00. The end minute counts as inside
                                ' because the test is <=. An end of '0000' with a later start
                                ' means from the start until 23:59:59.
                                If itmProfile.TimeAlways = "1" Then
                                    ' time is always valid, don´t check time
                                ElseIf itmProfile.StartTime <> "0000" And itmProfile.EndTime = "0000" Then
                                    ' From start until 23:59
                                    If TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                        And TimeOfDay <= TimeSerial(CShort("23"), CShort("59"), CShort("59")) Then
                                        ' nothing to do - profile can be valid
                                    ElseIf TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                        And TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                        ' nothing to do - profile can be valid
                                    Else
                                        ProfileActive = False
                                    End If
                                Else
                                    ' Comparing 'HHmm' strings orders them like times. A start
                                    ' after the end spans midnight: with start '2200' and end
                                    ' '0600' the profile is active at 23:00 and at 05:00, but not
                                    ' at 12:00.
                                    If itmProfile.StartTime > itmProfile.EndTime Then
                                        ' From start till 23:59 and 00:00 till end
                                        If TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                        Or TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                            ' nothing to do - profile can be valid
                                        Else
                                            ProfileActive = False
                                        End If
                                    Else
                                        ' From Start till end
                                        If TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                        And TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                            ' nothing to do - profile can be valid
                                        Else
                                            ProfileActive = False
                                        End If
                                    End If
                                End If
                                ' Dates are 'yyyyMMdd' strings split into year, month and day for
                                ' DateSerial; both ends of the range are inclusive.
                                If itmProfile.DateAlways = "1" Then
                                ElseIf Today >= DateSerial(CInt(Left(itmProfile.StartDate, 4)), CInt(Mid(itmProfile.StartDate, 5, 2)), CInt(Right(itmProfile.StartDate, 2))) _
                                    And Today <= DateSerial(CInt(Left(itmProfile.EndDate, 4)), CInt(Mid(itmProfile.EndDate, 5, 2)), CInt(Right(itmProfile.EndDate, 2))) Then
                                Else
                                    ProfileActive = False
                                End If

                                ' Weekday with Sunday as day 1, minus 2, numbers Monday 0 up to
                                ' Saturday 5 and gives -1 for Sunday, which becomes 6. The profile
                                ' applies when that digit occurs in its WeekDay string, so '01234'
                                ' means Monday to Friday.
                                strTime = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                If strTime = -1 Then
                                    strTime = 6
                                End If
                                If InStr(itmProfile.WeekDay, strTime) = 0 Then
                                    ProfileActive = False
                                End If
                            Else
                                ProfileActive = False
                            End If
                            ' CShort(True) is -1 and CShort(False) is 0, so intTime = -1 means
                            ' this type 1 profile is active now.
                            intTime = CShort(ProfileActive)
                        ElseIf typeProfile = 4 OrElse typeProfile = 2 Then
                            ' DataType 2 and 4

                            If itmProfile.LoggedOff = "1" Then
                                ' For types 2 and 4 the connection itself is tested: under rule 1
                                ' an existing SocketClient on oTCPConnection gives END and a
                                ' missing one START, and rule 2 below is the reverse. Rules 3 and
                                ' 4 use the workstation lock.
                                If Not oTCPConnection.SocketClient Is Nothing Then
                                    NewState = "END"
                                Else
                                    NewState = "START"
                                End If
                            End If

                            If itmProfile.LoggedOff = "2" Then
                                If oTCPConnection.SocketClient Is Nothing Then
                                    NewState = "END"
                                Else
                                    NewState = "START"
                                End If
                            End If

                            If itmProfile.LoggedOff = "3" Then
                                If itmDevice.isWorkstationLocked = False Then
                                    NewState = "END"
                                Else
                                    NewState = "START"
                                End If
                            End If

                            If itmProfile.LoggedOff = "4" Then
                                If itmDevice.isWorkstationLocked = True Then
                                    NewState = "END"
                                Else
                                    NewState = "START"
                                End If
                            End If

                            ' A state already set to END by the LoggedOff rule skips the time
                            ' rules, intTime and the LastState update below.
                            If NewState <> "END" Then

                                If itmProfile.TimeAlways = "1" Then
                                    NewState = "START"
                                Else
                                    ' With the end later than the start, the window runs from the
                                    ' start up to, but not including, the end: at the end minute
                                    ' the state is already END. Otherwise it spans midnight: start
                                    ' '2200' and end '0600' give START at 23:00 and 05:00, END at
                                    ' 12:00, and START at exactly 06:00, because only times after
                                    ' the end are compared with the start.
                                    If itmProfile.EndTime > itmProfile.StartTime Then
                                        If Format(TimeOfDay(), "HHmm") >= itmProfile.StartTime Then
                                            If Format(TimeOfDay(), "HHmm") >= itmProfile.EndTime Then
                                                NewState = "END"
                                            Else
                                                NewState = "START"
                                            End If
                                        Else
                                            NewState = "END"
                                        End If
                                    Else
                                        If Format(TimeOfDay(), "HHmm") > itmProfile.EndTime Then
                                            If Format(TimeOfDay(), "HHmm") >= itmProfile.StartTime Then
                                                NewState = "START"
                                            Else
                                                NewState = "END"
                                            End If
                                        Else
                                            NewState = "START"
                                        End If
                                    End If

                                    ' The date range only matters for a START: outside StartDate
                                    ' to EndDate, both 'yyyyMMdd' strings compared as text and
                                    ' inclusive, the state turns into END.
                                    If itmProfile.DateAlways = "1" Then
                                    Else
                                        If NewState = "START" Then
                                            If Format(Today(), "yyyyMMdd") <= itmProfile.EndDate And _
                                                Format(Today(), "yyyyMMdd") >= itmProfile.StartDate Then
                                                NewState = "START"
                                            Else
                                                NewState = "END"
                                            End If
                                        End If
                                    End If

                                    If itmProfile.DateAlways = "1" And itmProfile.TimeAlways = "1" Then
                                        NewState = "START"
                                    End If

                                    ' TimeAlways '2' with equal start and end times leaves no
                                    ' state, so the profile neither starts nor ends.
                                    If itmProfile.TimeAlways = "2" And itmProfile.StartTime = itmProfile.EndTime Then

                                        NewState = ""
                                    End If

                                    strTime = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                    If strTime = -1 Then
                                        strTime = 6
                                    End If
                                    ' A weekday missing from WeekDay gives END, even after the
                                    ' date test above set START.
                                    If InStr(itmProfile.WeekDay, strTime) = 0 Then
                                        NewState = "END"
                                    End If
                                    ' Only the minute digits are kept: a check at 14:05 stores
                                    ' "05". profile_check_device compares against this to
                                    ' evaluate a profile at most once per minute.
                                    itmProfile.LastCheck = Right(Format(TimeOfDay(), "HHmm"), 2)
                                End If

                                ' intTime is set before the repeat filter below, so any START or
                                ' END reached here checks the status button.
                                If Len(NewState) > 0 Then
                                    intTime = -1
                                End If
                                ' Repeat filter: an END after START or after no state is kept; an
                                ' END after END becomes no state. Any other state is stored as the
                                ' new LastState.
                                If NewState = "END" Then
                                    strCurrentState = itmProfile.LastState
                                    If strCurrentState = "" OrElse strCurrentState = "START" Then
                                        NewState = "END"
                                    ElseIf strCurrentState = "END" Then
                                        NewState = ""
                                    End If
                                    itmProfile.LastState = "END"
                                Else
                                    itmProfile.LastState = NewState
                                End If
                            End If
                        ElseIf typeProfile = 3 Then
                            ' Type 3 only reacts at exact minutes: START when the current 'HHmm'
                            ' equals StartTime, END when it equals EndTime. It uses the same
                            ' LoggedOff conditions as type 1.
                            If Val(itmProfile.LoggedOff) <= 0 Or (itmProfile.LoggedOff = "1" AndAlso Not itmDevice.isIPconnected) _
                                Or (itmProfile.LoggedOff = "2" AndAlso itmDevice.isIPconnected) _
                                Or (itmProfile.LoggedOff = "3" AndAlso itmDevice.isWorkstationLocked) _
                                Or (itmProfile.LoggedOff = "4" AndAlso Not itmDevice.isWorkstationLocked) Then
                                If Format(TimeOfDay(), "HHmm") = itmProfile.StartTime Then
                                    NewState = "START"
                                End If
                                If Format(TimeOfDay(), "HHmm") = itmProfile.EndTime Then
                                    NewState = "END"
                                End If
                                ' Without DateAlways '1', a START is kept only on StartDate itself
                                ' and an END only on EndDate itself; with DateAlways '1' the
                                ' weekday list decides instead.
                                If itmProfile.DateAlways <> "1" Then
                                    Select Case NewState
                                        Case "START"
                                            If Format(Today(), "yyyyMMdd") <> itmProfile.StartDate Then
                                                NewState = ""
                                            End If
                                        Case "END"
                                            If Format(Today(), "yyyyMMdd") <> itmProfile.EndDate Then
                                                NewState = ""
                                            End If
                                    End Select
                                Else
                                    strTime = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                    If strTime = -1 Then
                                        strTime = 6
                                    End If
                                    If InStr(itmProfile.WeekDay, strTime) = 0 Then
                                        NewState = ""
                                    End If
                                End If
                                ' Equal start and end times never give a state for type 3.
                                If itmProfile.StartTime = itmProfile.EndTime Then
                                    NewState = ""
                                End If
                                itmProfile.LastCheck = Right(Format(TimeOfDay(), "HHmm"), 2)
                                If Len(NewState) > 0 Then
                                    intTime = -1
                                End If
                            Else
                                NewState = ""
                                intTime = 0
                            End If
                            ' For a lock-bound profile that is valid at all times and dates, a
                            ' change of the workstation lock since the last check triggers it.
                            ' WindowsLocked '0' and now locked gives START; '1' and now unlocked
                            ' gives END, with intTime 0, so that END does not check the button.
                            If itmProfile.LoggedOff = "3" Then
                                If itmProfile.DateAlways = "1" And itmProfile.TimeAlways = "1" Then
                                    strTime = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                    If strTime = -1 Then
                                        strTime = 6
                                    End If
                                    If InStr(itmProfile.WeekDay, strTime) > 0 Then
                                        If itmProfile.WindowsLocked = "0" And itmDevice.isWorkstationLocked = True Then
                                            NewState = "START"
                                            intTime = -1
                                        End If
                                        If itmProfile.WindowsLocked = "1" And itmDevice.isWorkstationLocked = False Then
                                            NewState = "END"
                                            intTime = 0
                                        End If
                                    End If
                                End If
                            End If
                            ' Stores the current lock state so the next check can see whether it
                            ' changed.
                            Try
                                If itmDevice.isWorkstationLocked Then
                                    itmProfile.WindowsLocked = "1"
                                Else
                                    itmProfile.WindowsLocked = "0"
                                End If
                            Catch
                                itmProfile.WindowsLocked = "0"
                            End Try
                        End If

                        ' The first hit while the BS server is connected checks the button and
                        ' returns, so later profiles are not evaluated in this pass.
                        If intTime = -1 And ConnectInfo.BSServerconnected Then
                            ' immediately change the status buttons
                            ButtonIn = CType(MainWindow.StatusProfile.Tag, strucButtonTag)
                            ButtonIn.Checked2 = True
                            MainWindow.StatusProfile.Checked = True
                            MainWindow.StatusProfile.Invalidate()
                            Exit Sub

                        End If
                    End If
                    profilecolcount = profilecolcount + 1
                End If
            Next
            ' Reached only when no profile hit: the button is unchecked.
            Try
                ButtonIn = CType(MainWindow.StatusProfile.Tag, strucButtonTag)
                ButtonIn.Checked2 = False
                MainWindow.StatusProfile.Checked = False
                MainWindow.StatusProfile.Invalidate()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Try
                log_add("INTERN", "Exception in profile_check " + ex.Message + " " + ex.StackTrace)
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Evaluates the profiles of one device, found by getDevice for routingdevice and
    ''' CallData.strComputer, using that device's own colProfiles rather than the global list, and
    ''' writes the resulting action of each profile to the trace log. calldeflectnow = 1 marks a
    ''' ringing call: only then can type 1 profiles be active, and types 2 and 3 are not evaluated.
    ''' checkonly set to True, which is -1 as a Short, lets types 2, 3 and 4 be evaluated again
    ''' within a minute already checked.
    ''' </summary>
    Public Sub profile_check_device(ByVal CallData As clsTSAPI.strucCallData, ByVal routingdevice As String, ByVal calldeflectnow As Integer, Optional ByRef checkonly As Short = False, Optional ByRef skipbox As Short = False)
        ' check all profiles of one device specified in routingdevice

        Dim itmProfile As clsStrucProfile = Nothing
        Dim zn As Integer
        Dim i As Integer
        Dim ProfileActive As Boolean
        Dim result As Integer
        Dim typeProfile As Double
        Dim strProfileAction As String
        Dim strCurrentState As String
        Dim oDevice As clsStrucDevice = Nothing
        Dim strInfoText As String
        strInfoText = ""
        Dim i3 As Integer
        Dim intTime As Short
        Dim infoFormat As Short
        Dim i2 As Short
        Dim strDummy As String
        ' check if profile is active
        Dim profilecolcount As Integer = 1
        Dim strDiversion As String = ""
        Try
            oDevice = getDevice(routingdevice, CallData.strComputer)
        Catch ex As Exception
            Try
                log_add("FILE", "profile_check: Could not get oDevice for device: " & routingdevice & "/" & CallData.strComputer & " Exception:" & ex.Message & " " & ex.StackTrace)
                oDevice = Nothing
            Catch
            End Try
        End Try
        ' No device, or a buddy (BLF) device, means there are no profiles to check.
        If oDevice Is Nothing Then Exit Sub
        If oDevice.isBLF Then Exit Sub 'no profile for blf objects
        Dim col As Collection = oDevice.colProfiles
        Try
            zn = col.Count
            For i = 1 To zn
                Try
                    itmProfile = CType(col.Item(i), clsStrucProfile)
                Catch
                End Try
                If Not itmProfile Is Nothing Then
                    ProfileActive = True
                    strProfileAction = ""

                    If itmProfile.Active = "1" Then
                        ' This profile is enabled, check if in the proper time range at the moment

                        ' first test for DataType 1
                        typeProfile = Val(itmProfile.DataType)
                        If typeProfile = 1 Then
                            If Val(itmProfile.LoggedOff) <= 0 Or (itmProfile.LoggedOff = "1" AndAlso Not oDevice.isIPconnected) _
                                Or (itmProfile.LoggedOff = "2" AndAlso oDevice.isIPconnected) _
                                Or (itmProfile.LoggedOff = "3" AndAlso oDevice.isWorkstationLocked) _
                                Or (itmProfile.LoggedOff = "4" AndAlso Not oDevice.isWorkstationLocked) Then
                                ' Type 1 uses the same LoggedOff, time, date and weekday rules as
                                ' profile_getCallerInfo, but only for a ringing call.
                                If calldeflectnow = 1 Then
                                    If itmProfile.TimeAlways = "1" Then
                                        ' time is always valid, don´t check time
                                    ElseIf itmProfile.StartTime <> "0000" And itmProfile.EndTime = "0000" Then
                                        ' From start until 23:59
                                        If TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                            And TimeOfDay <= TimeSerial(CShort("23"), CShort("59"), CShort("59")) Then
                                            ' nothing to do - profile can be valid
                                        ElseIf TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                            And TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                            ' nothing to do - profile can be valid
                                        Else
                                            ProfileActive = False
                                        End If
                                    Else
                                        ' From Start till end; a start after the end runs over midnight
                                        If itmProfile.StartTime > itmProfile.EndTime And (TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                        Or TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00"))) Then
                                            ' nothing to do - profile can be valid
                                        ElseIf TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                        And TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                            ' nothing to do - profile can be valid
                                        Else
                                            ProfileActive = False
                                        End If
                                    End If
                                    If itmProfile.DateAlways = "1" Then
                                    ElseIf Today >= DateSerial(CInt(Left(itmProfile.StartDate, 4)), CInt(Mid(itmProfile.StartDate, 5, 2)), CInt(Right(itmProfile.StartDate, 2))) _
                                        And Today <= DateSerial(CInt(Left(itmProfile.EndDate, 4)), CInt(Mid(itmProfile.EndDate, 5, 2)), CInt(Right(itmProfile.EndDate, 2))) Then
                                    Else
                                        ProfileActive = False
                                    End If

                                    strDummy = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                    If strDummy = -1 Then
                                        strDummy = 6
                                    End If
                                    If InStr(itmProfile.WeekDay, strDummy) = 0 Then
                                        ProfileActive = False
                                    End If
                                Else
                                    ' Not execute deflect now, because not a call in ringing state
                                    ProfileActive = False
                                End If
                            Else
                                ProfileActive = False
                            End If
                            intTime = CShort(ProfileActive)
                        ElseIf typeProfile = 4 OrElse typeProfile = 2 Then
                            ' DataType 2 and 4
                            If (itmProfile.LastCheck <> Right(Format(TimeOfDay(), "HHmm"), 2) Or checkonly = True) AndAlso (typeProfile <> 2 OrElse calldeflectnow <> 1) Then
                                ' LastCheck holds the minute digits of the last evaluation. A type
                                ' 2 or 4 profile is evaluated again only in another minute unless
                                ' checkonly is set, and a type 2 profile never for a ringing call.
                                If itmProfile.LoggedOff = "1" Then
                                    If oDevice.isIPconnected = True Then
                                        strProfileAction = "END"
                                    Else
                                        strProfileAction = "START"
                                    End If
                                End If
                                If itmProfile.LoggedOff = "2" Then
                                    If oDevice.isIPconnected = False Then
                                        strProfileAction = "END"
                                    Else
                                        strProfileAction = "START"
                                    End If
                                End If
                                If itmProfile.LoggedOff = "3" Then
                                    If oDevice.isWorkstationLocked = False Then
                                        strProfileAction = "END"
                                    Else
                                        strProfileAction = "START"
                                    End If
                                End If
                                If itmProfile.LoggedOff = "4" Then
                                    If oDevice.isWorkstationLocked = True Then
                                        strProfileAction = "END"
                                    Else
                                        strProfileAction = "START"
                                    End If
                                End If

                                ' Unlike profile_check, the date and weekday tests below also run
                                ' when TimeAlways is '1', and an END from the LoggedOff rule still
                                ' goes through intTime and the repeat filter.
                                If strProfileAction <> "END" Then

                                    If itmProfile.TimeAlways = "1" Then
                                        strProfileAction = "START"
                                    Else
                                        ' Same window as in profile_check: from start up to the
                                        ' end when the end is later, otherwise across midnight.
                                        ' For example, start '0900' and end '1700' give START at
                                        ' 16:59 and END at 17:00.
                                        If itmProfile.EndTime > itmProfile.StartTime Then
                                            If Format(TimeOfDay(), "HHmm") >= itmProfile.StartTime Then
                                                If Format(TimeOfDay(), "HHmm") >= itmProfile.EndTime Then
                                                    strProfileAction = "END"
                                                Else
                                                    strProfileAction = "START"
                                                End If
                                            Else
                                                strProfileAction = "END"
                                            End If
                                        Else
                                            If Format(TimeOfDay(), "HHmm") > itmProfile.EndTime Then
                                                If Format(TimeOfDay(), "HHmm") >= itmProfile.StartTime Then
                                                    strProfileAction = "START"
                                                Else
                                                    strProfileAction = "END"
                                                End If
                                            Else
                                                strProfileAction = "START"
                                            End If
                                        End If
                                    End If

                                    If itmProfile.DateAlways = "1" Then
                                    Else
                                        If strProfileAction = "START" Then
                                            If Format(Today(), "yyyyMMdd") <= itmProfile.EndDate And _
                                                Format(Today(), "yyyyMMdd") >= itmProfile.StartDate Then
                                                strProfileAction = "START"
                                            Else
                                                strProfileAction = "END"
                                            End If
                                        End If
                                    End If

                                    If itmProfile.DateAlways = "1" And itmProfile.TimeAlways = "1" Then
                                        strProfileAction = "START"
                                    End If

                                    If itmProfile.TimeAlways = "2" And itmProfile.StartTime = itmProfile.EndTime Then

                                        strProfileAction = ""
                                    End If

                                    strDummy = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                    If strDummy = -1 Then
                                        strDummy = 6
                                    End If
                                    If InStr(itmProfile.WeekDay, strDummy) = 0 Then
                                        strProfileAction = "END"
                                    End If
                                    itmProfile.LastCheck = Right(Format(TimeOfDay(), "HHmm"), 2)

                                End If

                                If Len(strProfileAction) > 0 Then
                                    intTime = -1
                                End If
                                ' An END is reported once after a START or after no state; a
                                ' second END in a row gives no action, and any other result is
                                ' stored as LastState.
                                If strProfileAction = "END" Then
                                    strCurrentState = itmProfile.LastState
                                    If strCurrentState = "" OrElse strCurrentState = "START" Then
                                        strProfileAction = "END"
                                    ElseIf strCurrentState = "END" Then
                                        strProfileAction = ""
                                    End If
                                    itmProfile.LastState = "END"
                                Else
                                    itmProfile.LastState = strProfileAction
                                End If
                            End If
                        ElseIf typeProfile = 3 Then
                            ' Type 3 is evaluated at most once per minute unless checkonly is set,
                            ' and never for a ringing call.
                            If (itmProfile.LastCheck <> Right(Format(TimeOfDay(), "HHmm"), 2) Or checkonly = True) AndAlso calldeflectnow <> 1 Then
                                If Val(itmProfile.LoggedOff) <= 0 Or (itmProfile.LoggedOff = "1" AndAlso Not oDevice.isIPconnected) _
                                    Or (itmProfile.LoggedOff = "2" AndAlso oDevice.isIPconnected) _
                                    Or (itmProfile.LoggedOff = "3" AndAlso oDevice.isWorkstationLocked) _
                                    Or (itmProfile.LoggedOff = "4" AndAlso Not oDevice.isWorkstationLocked) Then
                                    If Format(TimeOfDay(), "HHmm") = itmProfile.StartTime Then
                                        ' shall always the moment that the profile start
                                        strProfileAction = "START"
                                    End If
                                    If Format(TimeOfDay(), "HHmm") = itmProfile.EndTime Then
                                        strProfileAction = "END"
                                    End If
                                    If itmProfile.DateAlways <> "1" Then
                                        Select Case strProfileAction
                                            Case "START"
                                                If Format(Today(), "yyyyMMdd") <> itmProfile.StartDate Then
                                                    strProfileAction = ""
                                                End If
                                            Case "END"
                                                If Format(Today(), "yyyyMMdd") <> itmProfile.EndDate Then
                                                    strProfileAction = ""
                                                End If
                                        End Select
                                    Else
                                        strDummy = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                        If strDummy = -1 Then
                                            strDummy = 6
                                        End If
                                        If InStr(itmProfile.WeekDay, strDummy) = 0 Then
                                            strProfileAction = ""
                                        End If
                                    End If
                                    If itmProfile.StartTime = itmProfile.EndTime Then
                                        strProfileAction = ""
                                    End If
                                    itmProfile.LastCheck = Right(Format(TimeOfDay(), "HHmm"), 2)
                                    If Len(strProfileAction) > 0 Then
                                        intTime = -1
                                    End If
                                Else
                                    strProfileAction = ""
                                    intTime = 0
                                End If
                            End If
                            ' The lock-change trigger runs even when the minute guard above
                            ' skipped the time rules.
                            If itmProfile.LoggedOff = "3" Then
                                If itmProfile.DateAlways = "1" And itmProfile.TimeAlways = "1" Then
                                    strDummy = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                                    If strDummy = -1 Then
                                        strDummy = 6
                                    End If
                                    If InStr(itmProfile.WeekDay, strDummy) > 0 Then
                                        If itmProfile.WindowsLocked = "0" And oDevice.isWorkstationLocked = True Then
                                            strProfileAction = "START"
                                            intTime = -1
                                        End If
                                        If itmProfile.WindowsLocked = "1" And oDevice.isWorkstationLocked = False Then
                                            strProfileAction = "END"
                                            intTime = 0
                                        End If
                                    End If
                                End If
                            End If
                            ' Stores the current lock state so the next evaluation can detect a
                            ' change.
                            If oDevice.isWorkstationLocked Then
                                itmProfile.WindowsLocked = "1"
                            Else
                                itmProfile.WindowsLocked = "0"
                            End If
                        End If

                        If typeProfile = 1 Then
                            If ProfileActive Then
                            End If
                        ElseIf typeProfile = 4 Then
                            ' Type 4: START takes the first DataList entry as the diversion
                            ' target. END takes the device's default forward address, or an empty
                            ' target when none is set. A non-empty action is logged with that
                            ' target.
                            i3 = 0
                            Select Case strProfileAction
                                Case "START"
                                    strDiversion = CStr(itmProfile.DataList(0))
                                    result = -1
                                Case "END"
                                    result = 0
                                    strDiversion = ""
                                    If Len(oDevice.Settings.strForwardAddressDefault) > 0 Then
                                        strDiversion = oDevice.Settings.strForwardAddressDefault
                                    End If
                            End Select

                            If Len(strProfileAction) > 0 Then
                                log_add("TSAPI", "Profile " & itmProfile.Name & ":" & itmProfile.Device & "/" & CallData.strComputer & " Diversion=" & strDiversion)
                            End If
                        ElseIf typeProfile = 3 Then
                            ' check how many target numbers are given
                            If calldeflectnow <> 1 Then
                                If Len(strProfileAction) > 0 Then
                                    Dim strVariable() As String
                                    ' DataList(0) holds 'startTarget/endTarget': the part before
                                    ' '/' is the number for START, the part after it the number
                                    ' for END. For example, '201/305' gives 201 at the start
                                    ' minute and 305 at the end minute. An empty part is logged as
                                    ' not executed.
                                    strVariable = Split(CStr(itmProfile.DataList(0)), "/")
                                    Select Case strProfileAction
                                        Case "START"
                                            If UBound(strVariable) >= 0 Then
                                                If Len(strVariable(0)) > 0 Then
                                                    log_add("TSAPI", "Profile " & itmProfile.Name & ":" & itmProfile.Device & "/" & CallData.strComputer & " MakeCall=" & strVariable(0))
                                                Else
                                                    log_add("TSAPI", "Profile " & itmProfile.Name & ":" & itmProfile.Device & "/" & CallData.strComputer & " MakeCall not executed because target was empty")
                                                End If
                                            End If
                                        Case "END"
                                            If UBound(strVariable) >= 1 Then
                                                If Len(strVariable(1)) > 0 Then
                                                Else
                                                    log_add("TSAPI", "Profile " & itmProfile.Name & ":" & itmProfile.Device & "/" & CallData.strComputer & " MakeCall not executed because target was empty")
                                                End If
                                            End If
                                        Case Else
                                            ' No START or END this minute.
                                            log_add("TSAPI", "Profile " & itmProfile.Name & ":" & itmProfile.Device & "/" & CallData.strComputer & " MakeCall=no, because timereason is empty")
                                    End Select
                                End If
                            End If
                        ElseIf typeProfile = 2 Then
                            ' Type 2: i2 is the pretext number. 0 shows the profile's own text; 1
                            ' to 7 mean one of the device's seven fixed info texts, matched with
                            ' DataList(0) ignoring case and blanks; 8 stands for END or an empty
                            ' text. Example: DataList(0) equal to strFixedInfo(2) gives i2 3 and
                            ' the format from strFixedInfoFormat(2).
                            If calldeflectnow <> 1 Then
                                Select Case strProfileAction
                                    Case "START"
                                        i2 = 0
                                    Case "END"
                                        i2 = 8
                                End Select
                                infoFormat = 0
                                ' An empty profile text gives 8, the same as an END.
                                If Len(Trim(CStr(itmProfile.DataList(0)))) = 0 Then
                                    i2 = 8
                                Else
                                    For i3 = 0 To 6
                                        If Trim(UCase(oDevice.Settings.strFixedInfo(i3))) = Trim(UCase(itmProfile.DataList(0))) Then
                                            infoFormat = CShort(Val(oDevice.Settings.strFixedInfoFormat(i3)))
                                            i2 = CShort(i3 + 1)
                                            Exit For
                                        End If
                                    Next
                                End If
                                Select Case strProfileAction
                                    Case "END"
                                        i2 = 8
                                End Select
                                ' i2 stays 0 only for a START whose text matches none of the seven
                                ' fixed texts.
                                If i2 = 0 Then
                                    ' show the defined text
                                    strInfoText = CStr(itmProfile.DataList(0))
                                Else
                                    ' A fixed info text shows a value from the profile's end:
                                    ' format 0 is 'MMdd' and format 2 is 'ddMM', both taken from
                                    ' the 'yyyyMMdd' EndDate, and format 1 is the 'HHmm' EndTime.
                                    Select Case infoFormat
                                        Case 0 ' Day / months
                                            strInfoText = Right(itmProfile.EndDate, 4)
                                        Case 1 ' Timetext
                                            strInfoText = itmProfile.EndTime
                                        Case 2 ' Date
                                            strInfoText = Right(itmProfile.EndDate, 2) & Mid(itmProfile.EndDate, 5, 2)
                                    End Select
                                End If

                                If Len(strProfileAction) > 0 Then
                                    log_add("TSAPI", "Profile " & itmProfile.Name & ":" & itmProfile.Device & "/" & CallData.strComputer & " Infotext=" & strInfoText & " pretext=" & CStr(i2))

                                End If
                            End If
                        End If
                    End If
                    profilecolcount = profilecolcount + 1
                End If
            Next
        Catch ex As Exception
            Try
                log_add("INTERN", "Exception in profile_check " + ex.Message + " " + ex.StackTrace)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns the caller-info string unchanged unless none of its four switches is on: when field
    ''' 0 (show info), 6 (call me on), 8 (SMS to) and 10 (e-mail to) are all other than '1', the
    ''' result is an empty string. A string with fewer than 11 '|' fields fails on the index and
    ''' also gives an empty string. An empty input is returned as it is.
    ''' </summary>
    Public Function CallerInfo_CheckContent(ByVal callerinfo As String) As String
		' if all values disabled make a empty string
		Dim data() As String
		Try
			CallerInfo_CheckContent = callerinfo
			
			If Len(callerinfo) > 0 Then
				data = Split(callerinfo, "|")
				If data(0) <> "1" And data(6) <> "1" And data(8) <> "1" And data(10) <> "1" Then
					CallerInfo_CheckContent = ""
				End If
			End If
		Catch
			CallerInfo_CheckContent = ""
		End Try
	End Function
	

    ''' <summary>
    ''' Adds a profile for a calendar appointment to the Preferences profile list. Nothing happens
    ''' while the profile editor ProfileBaseWindow is shown, and the appointment must have an id. If
    ''' a listed profile name already contains that id, the entry is selected instead of adding a
    ''' second one. Otherwise the user fills a new profile in ProfileBaseForm, and the appointment's
    ''' name, dates, times and weekdays are written into it. The new profile is added to the list
    ''' view only, not written to a file here.
    ''' </summary>
    Public Sub profile_createnewfromoutlook(ByVal strName As String, ByVal strStartDate As String, ByVal strEndDate As String, ByVal strStartTime As String, ByVal strEndTime As String, ByVal strDateType As String, ByVal strID As String, ByVal strIsRecurring As String, ByVal strDayOfWeek As String, ByVal strNoEndDate As String)
        Dim itmProfile As New clsStrucProfile()
        Dim itm As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem()
        Dim itmList As System.Windows.Forms.ListViewItem
        Dim itmListProfile As clsStrucProfile
        Dim FoundProfileName As Integer
        ' Profile ist nicht vorhanden also anlegen

        Try
            If Not ProfileBaseWindow Is Nothing Then
                If ProfileBaseWindow.Visible Then
                    Exit Sub
                End If
            End If
        Catch
        End Try

        Try
            strName = Trim(strName)

            If strID = "" Then
                MsgBox("MSOutlook Appointment does not have an Appointment-ID. Restart MSOutlook.")
                Exit Sub
            End If
                ' 1. Pruefen ob Outlook-Profil nicht schon vorhanden ist
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' The Preferences window must be open and on its PROFILE page, because the
                ' duplicate search and the new entry both use its profile list.
                OpenPropertiesWindow()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                PropertiesWindow.SelectNodeWithTag("PROFILE")
                For Each itmList In PropertiesWindow.Profile_lviewProfiles.Items
                    itmListProfile = CType(itmList.Tag, clsStrucProfile)
                    Try
                        If Not itmListProfile Is Nothing Then
                            ' Both names are upper-cased, matching the upper-case id that
                            ' profile_CreateOutlookProfileName puts into the profile names.
                            If InStr(itmListProfile.Name.ToUpper, strID.ToUpper) > 0 Then
                                FoundProfileName = -1
                                Try
                                    itmList.Selected = True
                                    Application.DoEvents()
                                    ' The selection is set a second time after DoEvents has
                                    ' processed the pending window messages.
                                    itmList.Selected = True
                                Catch
                                End Try
                                Exit For
                            End If
                        End If
                    Catch
                    End Try
                Next
                If FoundProfileName = -1 Then
                    Exit Sub
                End If

                ' Profil ist noch nicht da - also anlegen

                Try
                    ' Any earlier editor form is disposed first; an error here, for example when
                    ' there is none, is ignored.
                    ProfileBaseWindow.Dispose()
                Catch ex As Exception
                End Try

                ProfileBaseWindow = New ProfileBaseForm()
                ProfileBaseWindow.TopMost = True
                ProfileBaseWindow.Owner = PropertiesWindow
                ProfileBaseWindow.StartPosition = FormStartPosition.CenterParent
                ' ShowDialog blocks until the editor closes; gProfileBaseOK and gProfileBase carry
                ' its result, and a cancelled editor ends the routine.
                ProfileBaseWindow.ShowDialog()
                ProfileBaseWindow = Nothing

                If Not gProfileBaseOK Then
                    Exit Sub
                End If
                itmProfile = gProfileBase

            ' Daten hinzufügen
            itmProfile.Name = profile_CreateOutlookProfileName(strName, strID)
            ' The name goes into a comma-separated CALLPROFILE.TXT field, so commas are replaced
            ' by blanks.
            itmProfile.Name = itmProfile.Name.Replace(",", " ")
            ' strDateType '0' is a single full-day event: TimeAlways '2' and DateAlways '2', with
            ' the given end date.
            If strDateType = "0" Then
                ' full days, single day event
                itmProfile.TimeAlways = "2"
                itmProfile.DateAlways = "2"
                itmProfile.EndDate = strEndDate
            End If
            ' strDateType '1' is a multi-day full-day event: the end date is moved back one day,
            ' so an end given as the day after the event becomes its last day. DateSerial turns
            ' day 0 into the last day of the previous month, and the result is padded back to
            ' 'yyyyMMdd'.
            If strDateType = "1" Then
                ' full days, multiple day event
                itmProfile.TimeAlways = "1"
                itmProfile.DateAlways = "2"
                ' end date minus one day 
                Dim dt As DateTime = DateSerial(CInt(Val(Left(strEndDate, 4))), CInt(Val(Mid(strEndDate, 5, 2))), CInt(Val(Right(strEndDate, 2))) - 1)
                itmProfile.EndDate = dt.Year.ToString.PadLeft(4, "0"c) & dt.Month.ToString.PadLeft(2, "0"c) & dt.Day.ToString.PadLeft(2, "0"c)
            End If
            ' Recurring appointments use the weekday list instead of a date range (DateAlways '1')
            ' and are bound to their start and end times (TimeAlways '2'), overriding the settings
            ' made above.
            If strIsRecurring = "1" Then
                itmProfile.DateAlways = "1"
                itmProfile.TimeAlways = "2"
                itmProfile.EndDate = strEndDate

            End If
            
            itmProfile.StartDate = strStartDate
            itmProfile.StartTime = strStartTime
            itmProfile.EndTime = strEndTime
            itmProfile.WeekDay = strDayOfWeek
            itmProfile.InternExtern = "2"

            ' In Listviw einfügen
            itm.Text = itmProfile.Name
            ' The item's check box shows Active '1', and the profile object is kept in Tag, where
            ' the duplicate search above reads it.
            If itmProfile.Active = "1" Then
                itm.Checked = True
            Else
                itm.Checked = False
            End If
            itm.Tag = itmProfile
            PropertiesWindow.Profile_lviewProfiles.Items.Add(itm)
            itm.Selected = True

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Caller-info string of a device. It takes the CallerInfo of the first profile that fits now,
    ''' provided one of its switches is on, and otherwise the device's own strCallerInfo. Field 3 is
    ''' then set to '1' or '0' from the IP-connected state. When neither gives a string, a 12-field
    ''' string with all switches off is built instead. A Nothing device gives an empty string.
    ''' </summary>
    Public Function getCallerInfo(ByVal itmDevice As clsStrucDevice) As String
        Dim s() As String
        Dim strCode As String = ""
        Dim strDummy() As String
        strDummy = New String(11) {}
        getCallerInfo = ""
        If itmDevice Is Nothing Then Exit Function
        strCode = profile_getCallerInfo(itmDevice)
        strCode = CallerInfo_CheckContent(strCode)
        If Len(strCode) = 0 Then
            strCode = itmDevice.Settings.strCallerInfo
        End If
        Try
            If Len(strCode) > 0 Then
                ' A string with fewer than four fields fails on s(3); strCode is then returned as
                ' it was before the Split.
                s = Split(strCode, "|")
                If itmDevice.isIPconnected Then
                    s(3) = "1"
                Else
                    s(3) = "0"
                End If
                strCode = Join(s, "|")
            Else
                strDummy(0) = "0" 'ToUseInfo
                strDummy(1) = ""  'Infotext
                strDummy(2) = "0" 'ToUsePopUpInfo
                strDummy(3) = "0" 'ToUsePresentationInfo
                strDummy(4) = "" 'POPUP Info                                    4
                strDummy(5) = "" ' Dummy for BSinfobutton                       5
                strDummy(6) = "0" 'useCallMeonTo                                6
                strDummy(7) = "" 'MakeCallMeonTo                                7
                strDummy(8) = "0" 'useSMSto                                     8
                strDummy(9) = "" 'ToUseSMSTo                                    9
                strDummy(10) = "0" 'useEmailTo                                  10
                strDummy(11) = "" 'ToUsemailTo
                If itmDevice.isIPconnected Then
                    strDummy(3) = "1" 'UsedPresentationInfo
                Else
                    strDummy(3) = "0" 'UsedPresentationInfo
                End If
                strCode = Join(strDummy, "|")
            End If
        Catch
        End Try
        getCallerInfo = strCode
    End Function
    ''' <summary>
    ''' CallerInfo of the first enabled profile of the device whose LoggedOff rule, time window,
    ''' date range and weekday all fit now, whatever its DataType. Returns an empty string when none
    ''' fits or the device is Nothing.
    ''' </summary>
    Public Function profile_getCallerInfo(ByVal itmDevice As clsStrucDevice) As String
        Dim itmProfile As clsStrucProfile = Nothing
        Dim col As Collection
        Dim zn As Integer
        Dim i As Integer
        Dim ProfileActive As Boolean
        Dim strTime As String
        profile_getCallerInfo = ""
        If itmDevice Is Nothing Then Exit Function
        col = itmDevice.colProfiles
        Try
            zn = col.Count
            For i = 1 To zn
                Try
                    itmProfile = CType(col.Item(i), clsStrucProfile)
                Catch
                End Try
                If Not itmProfile Is Nothing Then
                    ProfileActive = True
                    If itmProfile.Active = "1" Then

                        ' Zeitprüfung

                        If Val(itmProfile.LoggedOff) <= 0 Or (itmProfile.LoggedOff = "1" AndAlso Not itmDevice.isIPconnected) _
                            Or (itmProfile.LoggedOff = "2" AndAlso itmDevice.isIPconnected) _
                            Or (itmProfile.LoggedOff = "3" AndAlso itmDevice.isWorkstationLocked) _
                            Or (itmProfile.LoggedOff = "4" AndAlso Not itmDevice.isWorkstationLocked) Then
                            If itmProfile.TimeAlways = "1" Then
                                ' time is always valid, don´t check time
                            ElseIf itmProfile.StartTime <> "0000" And itmProfile.EndTime = "0000" Then
                                ' From start until 23:59
                                If TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                    And TimeOfDay <= TimeSerial(CShort("23"), CShort("59"), CShort("59")) Then
                                    ' nothing to do - profile can be valid
                                ElseIf TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                    And TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                    ' nothing to do - profile can be valid
                                Else
                                    ProfileActive = False
                                End If
                            Else
                                ' From Start till end; a start after the end runs over midnight
                                If itmProfile.StartTime > itmProfile.EndTime And (TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                Or TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00"))) Then
                                    ' nothing to do - profile can be valid
                                ElseIf TimeOfDay >= TimeSerial(CShort(Left(itmProfile.StartTime, 2)), CShort(Right(itmProfile.StartTime, 2)), CShort("00")) _
                                And TimeOfDay <= TimeSerial(CShort(Left(itmProfile.EndTime, 2)), CShort(Right(itmProfile.EndTime, 2)), CShort("00")) Then
                                    ' nothing to do - profile can be valid
                                Else
                                    ProfileActive = False
                                End If
                            End If
                            If itmProfile.DateAlways = "1" Then
                            ElseIf Today >= DateSerial(CInt(Left(itmProfile.StartDate, 4)), CInt(Mid(itmProfile.StartDate, 5, 2)), CInt(Right(itmProfile.StartDate, 2))) _
                                And Today <= DateSerial(CInt(Left(itmProfile.EndDate, 4)), CInt(Mid(itmProfile.EndDate, 5, 2)), CInt(Right(itmProfile.EndDate, 2))) Then
                            Else
                                ProfileActive = False
                            End If

                            strTime = Trim(Str(Weekday(Now, FirstDayOfWeek.Sunday) - 2))
                            If strTime = -1 Then
                                strTime = 6
                            End If
                            If InStr(itmProfile.WeekDay, strTime) = 0 Then
                                ProfileActive = False
                            End If
                        Else
                            ProfileActive = False
                        End If

                        If ProfileActive = True Then
                            profile_getCallerInfo = itmProfile.CallerInfo
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Try
                log_add("FILE", "Exception in profile_getCallerInfo " + ex.Message + " " + ex.StackTrace)
            Catch
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Loads a caller-info string into the controls of the Preferences profile page or of the main
    ''' window's info panel, depending on which form is passed. '¦¦' is turned back into commas and
    ''' '~~' into line breaks, the reverse of CallerInfoStringCreate. Fields 3 to 5 are not shown on
    ''' either form.
    ''' </summary>
    Public Sub CallerInfoControlSet(ByVal strSerial As String, ByVal frm As System.Windows.Forms.Form)
        ' With On Error Resume Next, a string with too few fields skips each failing assignment,
        ' so the later controls keep their old values instead of the routine stopping.
        On Error Resume Next
        Dim s() As String
        If frm Is PropertiesWindow Then
            With PropertiesWindow
                s = Split(strSerial, "|")
                .Profile_chkShowInfo.Checked = Val(s(0)) <> 0
                .Profile_txtInfoBS.Text = s(1).Replace("¦¦", ",")
                .Profile_txtInfoBS.Text = .Profile_txtInfoBS.Text.Replace("~~", vbCrLf)
                .Profile_chkPopUp.Checked = Val(s(2)) <> 0
                .Profile_chkCallMeOn.Checked = Val(s(6)) <> 0
                .Profile_txtCallMeOn.Text = s(7)
                .Profile_chkSMSTo.Checked = Val(s(8)) <> 0
                .Profile_txtSMSTo.Text = s(9)
                .Profile_chkEmailTo.Checked = Val(s(10)) <> 0
                .Profile_txtEmailTo.Text = s(11)
            End With
        End If
        If frm Is MainWindow Then
            With MainWindow
                s = Split(strSerial, "|")
                .InfoBS_chkShowInfo.Checked = Val(s(0)) <> 0
                .InfoBS_txtInfoBS.Text = s(1).Replace("¦¦", ",")
                .InfoBS_txtInfoBS.Text = .InfoBS_txtInfoBS.Text.Replace("~~", vbCrLf)
                .InfoBS_chkPopUp.Checked = Val(s(2)) <> 0
                .InfoBS_chkCallMeOn.Checked = Val(s(6)) <> 0
                .InfoBS_txtCallMeOn.Text = s(7)
                .InfoBS_chkSMSTo.Checked = Val(s(8)) <> 0
                .InfoBS_txtSMSTo.Text = s(9)
                .InfoBS_chkEmailTo.Checked = Val(s(10)) <> 0
                .InfoBS_txtEmailTo.Text = s(11)

                ' The link labels mirror the text boxes filled just above.
                .InfoBS_llblInfoBS.Text = .InfoBS_txtInfoBS.Text
                .InfoBS_llblCallMeOn.Text = .InfoBS_txtCallMeOn.Text
                .InfoBS_llblSMSTo.Text = .InfoBS_txtSMSTo.Text
                .InfoBS_llblEmailTo.Text = .InfoBS_txtEmailTo.Text
            End With
        End If
    End Sub
    ''' <summary>
    ''' Builds the 12-field caller-info string from the controls of the form passed. Flags become
    ''' '1' or '0'. The info text gets its commas as '¦¦' and its line breaks as '~~'. The target
    ''' numbers and address have their commas removed and are trimmed. Example: info shown with text
    ''' 'Back at 2' and only SMS to '123' gives '1|Back at 2|0||0||0||1|123|0|'. A form that is
    ''' neither window gives an empty string.
    ''' </summary>
    Public Function CallerInfoStringCreate(ByVal frm As System.Windows.Forms.Form) As String
        CallerInfoStringCreate = ""
        If frm Is PropertiesWindow Then
            With PropertiesWindow
                If .Profile_chkShowInfo.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .Profile_txtInfoBS.Text.Replace(",", "¦¦").Replace(vbCrLf, "~~")
                If .Profile_chkPopUp.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                ' Fields 3 and 5 are written empty and field 4 as '0', so the fields after them
                ' keep the positions that CallerInfo_CheckContent, getCallerInfo and
                ' CallerInfoControlSet read.
                CallerInfoStringCreate = CallerInfoStringCreate & "|"
                CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                CallerInfoStringCreate = CallerInfoStringCreate & "|"
                If .Profile_chkCallMeOn.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .Profile_txtCallMeOn.Text.Replace(",", "").Trim
                If .Profile_chkSMSTo.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .Profile_txtSMSTo.Text.Replace(",", "").Trim
                If .Profile_chkEmailTo.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .Profile_txtEmailTo.Text.Replace(",", "").Trim
            End With
        End If
        If frm Is MainWindow Then
            With MainWindow
                If .InfoBS_chkShowInfo.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .InfoBS_txtInfoBS.Text.Replace(",", "¦¦").Replace(vbCrLf, "~~")
                If .InfoBS_chkPopUp.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|"
                CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                CallerInfoStringCreate = CallerInfoStringCreate & "|"
                If .InfoBS_chkCallMeOn.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .InfoBS_txtCallMeOn.Text.Replace(",", "").Trim
                If .InfoBS_chkSMSTo.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .InfoBS_txtSMSTo.Text.Replace(",", "").Trim
                If .InfoBS_chkEmailTo.Checked Then
                    CallerInfoStringCreate = CallerInfoStringCreate & "|1"
                Else
                    CallerInfoStringCreate = CallerInfoStringCreate & "|0"
                End If
                CallerInfoStringCreate = CallerInfoStringCreate & "|" & .InfoBS_txtEmailTo.Text.Replace(",", "").Trim
            End With
        End If
    End Function

    ''' <summary>
    ''' Each tick re-evaluates colProfiles through profile_check; any exception is swallowed so the
    ''' timer keeps running.
    ''' </summary>
    Private Sub timer_ProfileCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer_ProfileCheck.Tick
        Try
            profile_check()
        Catch
        End Try
    End Sub

End Module
