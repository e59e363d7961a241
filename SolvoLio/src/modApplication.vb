Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' Application state shared by all parts of the program: the settings, the main objects and
''' form instances, the connection objects, and the routines that several classes call
''' (trace line, phone commands, number preparation, settings files).
''' </summary>
Module modApplication

#Region "Settings and paths"

    Public SettingsBS As New clsStructINISettings
    ''' <summary>Protocol in use, a value of enumProtocol (set by the Preferences OK button).</summary>
    Public protocolvar As Integer
    ''' <summary>Program folder, with a trailing separator.</summary>
    Public appPath As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Folder of the user's data files (SolvoLio.ini, SolvoLio_Boot.ini, logs, phone books), with a
    ''' trailing separator. The switches /LOCAL, /FORCED and /FORCED2 set it to appPath (Splash).
    ''' </summary>
    Public appPathData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SolvoLio") & Path.DirectorySeparatorChar
    Public appPathDataBS80 As String = ""
    Public ApplicationName As String = "SolvoLio"
    Public MyVendor As String = "SolvoLio"
    Public Brand As enumBrand
    Public MyIcon As System.Drawing.Icon = My.Resources.SolvoLio.SOLVOLIO
    Public WinDir As String = Environment.GetEnvironmentVariable("windir")
    Public LicensedCompany As String = ""
    Public firsttimerun As Boolean
    Public grestart As Boolean
    Public grestartnoquestion As Boolean
    Public gStartupInProgress As Boolean = True
    Public ShutdownInProgress As Boolean
    Public ConnectionInitializeInProgress As Boolean
    Public wasalreadyconnected As Boolean
    Public strINIcontent As String = ""
    Public gstrAllFemaleNames As String = ""
    Public PasswordStatus As Integer

#End Region

#Region "Main objects and connections"

    Public MainWindow As MainForm
    Public Books As AllPhoneBooks
    Public Buddies As AllBuddies
    Public Communications As AllCommunications
    Public gDevice As clsStrucDevice
    Public goTSAPI As clsTSAPI
    ''' <summary>All open TSAPI streams (1-based).</summary>
    Public TSAPIs As New Collection
    Public goTAPI As clsTAPI
    Public goTAPIModem As clsTAPIModem
    Public goSIP As clsSIP2
    Public goTones As clsTones
    Public WebServer As clsWebServer
    Public oTCPConnection As clsTCPConnection
    Public ConnectInfo As strucConnectInfo
    Public strResponseKey As String = ""
    Public strBSServerReceivedName As String = ""
    Public BSInvokeID As Integer
    Public BSServerNotAllowed As Boolean
    Public settingsreadfinished As Boolean
    Public WaitForBSInvokeID As Integer
    Public WaitForBSInvokeIDOK As Boolean
    Public gSuppressTSPIEscape As Boolean
    Public isTAPICallInProgress As Boolean
    Public donotring As Boolean
    Public gDTMFstring As String = ""
    Public colSMS As New Collection
    Public colTSAPIRetrialTable As New Collection
    Public Comm_TAPI_Correlation As New Collection
    Public Comm_TSAPI_Correlation As New Collection
    Public AlertingAvailableCounter As Integer
    Public garrTSAPIServerList() As Object

    ''' <summary>Device whose snapshot answer carries the call id for a pickup (Tag).</summary>
    Public Class clsPickUpDevice
        Public Device As String = ""
        Public Server As String = ""
        Public Tag As Object = Nothing
    End Class
    Public PickUpDevice As New clsPickUpDevice

    ''' <summary>Features the RA server reported as supported (FEATURE answer).</summary>
    Public Class clsFeatureDataSupportedByServer
        Public Diversion As Boolean
        Public Profile As Boolean
    End Class
    Public gFeatureDataSupportedByServer As New clsFeatureDataSupportedByServer

    ''' <summary>Automatic connect (SettingsBS.webdialervar), started by Start_AutoStartConnection: every 4 s, every 20 s after a disconnect.</summary>
    Public WithEvents AutoStart_Timer As New System.Windows.Forms.Timer
    Public RingPlay_Timer As New System.Windows.Forms.Timer
    Public BSServerKeepAlive_Timer As New System.Windows.Forms.Timer
    Public VoiceRecording_Timer As New System.Windows.Forms.Timer

#End Region

    ''' <summary>
    ''' Polls while the program is not connected: each tick tries to connect
    ''' (InitializeCommunications CONNECT); once connected the timer stops. A disconnect starts it
    ''' again (MainForm.InitializeCommunications).
    ''' </summary>
    Private Sub AutoStart_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoStart_Timer.Tick
        Try
            If ShutdownInProgress Or ConnectionInitializeInProgress Then Exit Sub
            If Not ConnectInfo.AllConnected Then
                log_add("INTERN", "Automatic connect")
                MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT)
            End If
            If ConnectInfo.AllConnected Then AutoStart_Timer.Stop()
        Catch ex As Exception
            log_add("INTERN", "Automatic connect: " & ex.Message)
        End Try
    End Sub

#Region "Forms"

    Public BuddyWindow As BuddyForm
    Public InfoWindow As InfoForm
    Public DiversionWindow As DiversionForm
    Public LoginWindow As LoginForm1
    Public LoginWindowProxy As LoginFormProxy
    Public CalendarWindow As CalendarForm
    Public TraceWindow As TraceForm
    Public VideoWindow As VideoForm
    Public PropertiesWindow As PropertiesForm
    Public PropertiesFieldsAddWindow As PropertiesFieldsAddForm
    Public PropertiesTonesWindow As PropertiesTonesForm
    Public ProfileBaseWindow As ProfileBaseForm
    Public Window2 As Form2
    Public BuddyRemoveWindow As BuddyRemoveForm
    Public BuddyPropertyWindow As BuddyPropertyForm
    Public VolumeControlWindow As VolumeControlForm
    Public ConnectionInfoWindow As ConnectionInfoForm
    Public UpdateWindow As UpdateForm
    Public TrialTimeWindow As TrialTimeForm
    Public KeyboardWindow As KeyboardForm
    Public PhonebookConsistencyWindow As PhonebookConsistencyForm
    Public PopupAlertingCallWindow As PopupAlertingCallForm
    Public gMediaPlayProcess As System.Diagnostics.Process
    ''' <summary>DDE helper object (BackStage_DDEHelper.clsDDEHelperClass), created by Start_DDE.</summary>
    Public oDDEHelper As Object

#End Region

#Region "Phone books, buddies, profiles"

    Public gBuddy As AllBuddies.strucBuddy
    Public gInfoPhoneData As AllPhoneBooks.strucPhonebookData
    Public gForwardPhoneData As AllPhoneBooks.strucPhonebookData
    Public gForwardTargetPhoneData As AllPhoneBooks.strucPhonebookData
    Public gOLPhonebookWork As AllPhoneBooks.strucPhonebook
    Public gUserData As UserDataDisplay
    Public colPhonebooksToBeInitialize As New Collection
    ''' <summary>Buddy groups: one TreeNode per group, its child nodes carry the buddies (Tag).</summary>
    Public gcolBuddyGroups As New Collection
    Public colProfiles As New Collection
    Public PhonebookSelectMode As Boolean
    Public gStopSynchronization As Boolean
    Public ToolStripComeFrom As String = ""
    Public PinvarTemp As String = ""
    ''' <summary>ACD group slots: index = group number, value = the queue's number.</summary>
    Public garrACDgroups(31) As String
    ''' <summary>ACD group log-on info per group number ("group/device/device...").</summary>
    Public garrACDgroupLogOn(31) As String
    Public NotifyIconMainIcon(2) As System.Drawing.Icon
    Public NotifyIconMainState As Integer = -1
    ''' <summary>Texts of the new-communication combo: Telephony, eMail, SMS, InstantMessage.</summary>
    Public PhoneNewComboSelections() As String = {"Telephony", "eMail", "SMS", "InstantMessage"}

#End Region

#Region "Trace"

    ''' <summary>
    ''' Adds a line "TYPE: text" to the trace window (the last TraceScrollLines lines are kept) and,
    ''' with SettingsBS.TraceOn, with date and time to SolvoLioLog.txt in appPathData. Calls from
    ''' other threads are passed to the trace window's thread.
    ''' </summary>
    Public Sub log_add(ByVal strType As String, ByVal strErrorText As String)
        Dim strLine As String
        Dim strTimedLine As String
        Try
            If Not TraceWindow Is Nothing Then
                If TraceWindow.InvokeRequired Then
                    TraceWindow.BeginInvoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New Object() {strType, strErrorText})
                    Exit Sub
                End If
            End If

            strLine = strType & ": " & strErrorText
            strTimedLine = Format(Now, "yyyy-MM-dd HH:mm:ss.fff") & "  " & strLine

            If Not TraceWindow Is Nothing Then
                Try
                    ' "Show Times" (TraceTimes) puts the time in front of the screen line.
                    TraceWindow.lstTrace.Items.Add(IIf(SettingsBS.TraceTimes, strTimedLine, strLine))
                    If SettingsBS.TraceScrollLines > 0 Then
                        Do While TraceWindow.lstTrace.Items.Count > SettingsBS.TraceScrollLines
                            TraceWindow.lstTrace.Items.RemoveAt(0)
                        Loop
                    End If
                    If TraceWindow.Visible Then TraceWindow.ScrollBottom()
                Catch
                End Try
            End If

            If SettingsBS.TraceOn Then
                If TraceWindow Is Nothing Then
                    File.AppendAllText(appPathData & "SolvoLioLog.txt", strTimedLine & vbCrLf)
                Else
                    If TraceWindow.oStreamWriter Is Nothing Then
                        TraceWindow.oStreamWriter = New StreamWriter(appPathData & "SolvoLioLog.txt", True)
                        TraceWindow.oStreamWriter.AutoFlush = True
                    End If
                    TraceWindow.oStreamWriter.WriteLine(strTimedLine)
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Phone commands"

    ''' <summary>
    ''' Hands a call command (DIAL, ANSWER, CLEAR, TRANSFER, PICKUP, DTMF, HOLD, DEFLECT ...) to the
    ''' dispatcher of the protocol in use (protocolvar): SIP, ACCESSSIP, SIPV6 -> goSIP.SIPcommand;
    ''' TAPI (the TAPI modem check box), TAPIMODEM -> goTAPIModem.TAPIMODEMcommand; CTI_TAPI and the
    ''' protocols without TSAPI H323, H323V6 (Windows TAPI 3) -> goTAPI.TAPIcommand; all others
    ''' (TSAPI and its H323/SIP/TAPI variants, JTAPI, NFON, ...) -> goTSAPI.TSAPIcommand.
    ''' The connected, alerting and held communications are taken from Communications.
    ''' ParamObject is the number (DIAL, DEFLECT) or the communication to pick up (PICKUP);
    ''' ParamObject2 the phone-book data of the number; CommandParameter the DTMF digits for SIP.
    ''' </summary>
    Public Sub Phone_Command(ByVal command As String, ByVal CurComm As AllCommunications.clsCommunication, Optional ByVal ParamObject As Object = "", Optional ByVal ParamObject2 As Object = Nothing, Optional ByVal CommandParameter As clsCommandParameter = Nothing)
        Dim ActiveComm As AllCommunications.clsCommunication = Nothing
        Dim AlertComm As AllCommunications.clsCommunication = Nothing
        Dim HoldComm As AllCommunications.clsCommunication = Nothing
        Dim LastHoldComm As AllCommunications.clsCommunication = Nothing

        Try
            If Not Communications Is Nothing Then
                For Each Comm As AllCommunications.clsCommunication In Communications.colCommunications
                    Select Case Comm.CallData.ConnectionState
                        Case AllCommunications.enumConnectionState.Connected
                            If ActiveComm Is Nothing Then ActiveComm = Comm
                        Case AllCommunications.enumConnectionState.Alerting
                            If AlertComm Is Nothing Then AlertComm = Comm
                        Case AllCommunications.enumConnectionState.Hold
                            If HoldComm Is Nothing Then HoldComm = Comm
                            LastHoldComm = Comm
                    End Select
                Next
            End If
        Catch
        End Try

        Try
            Select Case protocolvar
                Case enumProtocol.SIP, enumProtocol.ACCESSSIP, enumProtocol.SIPV6
                    goSIP.SIPcommand(command, CurComm, ActiveComm, AlertComm, HoldComm, LastHoldComm, ParamObject, CommandParameter)
                Case enumProtocol.TAPI, enumProtocol.TAPIMODEM
                    goTAPIModem.TAPIMODEMcommand(command, CurComm, ActiveComm, AlertComm, HoldComm, LastHoldComm, ParamObject)
                Case enumProtocol.CTI_TAPI, enumProtocol.H323, enumProtocol.H323V6
                    goTAPI.TAPIcommand(command, CurComm, ActiveComm, AlertComm, HoldComm, LastHoldComm, ParamObject)
                Case Else
                    goTSAPI.TSAPIcommand(command, CurComm, ActiveComm, AlertComm, HoldComm, LastHoldComm, ParamObject, ParamObject2)
            End Select
        Catch ex As Exception
            log_add("INTERN", "Phone_Command " & command & " failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a communication to the number of a phone-book entry: a ringing call is deflected, any
    ''' other call gets a consultation call to the number (the user then completes the transfer).
    ''' </summary>
    Public Sub Phone_DeflectOrTransferToPhoneData(ByVal Comm As AllCommunications.clsCommunication, ByVal PhoneData As AllPhoneBooks.strucPhonebookData)
        Dim strNumber As String
        Try
            strNumber = prepare_number("", PhoneData)
            If Comm Is Nothing Then Exit Sub
            If Comm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                Phone_Command("DEFLECT", Comm, strNumber, PhoneData, Nothing)
            Else
                Phone_Command("DIAL", Comm, strNumber, PhoneData, Nothing)
            End If
        Catch ex As Exception
            log_add("INTERN", "Phone_DeflectOrTransferToPhoneData: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Numbers"

    ''' <summary>Own country code without "+" or international prefix, e.g. "49".</summary>
    Private Function OwnCountryCode() As String
        Dim cc As String = SettingsBS.strCountryCode.Trim
        If cc.StartsWith("+") Then cc = cc.Substring(1)
        If SettingsBS.strPredigitsInternational.Length > 0 AndAlso cc.StartsWith(SettingsBS.strPredigitsInternational) Then cc = cc.Substring(SettingsBS.strPredigitsInternational.Length)
        Return cc
    End Function

    ''' <summary>Removes blanks and the separators - / \ ( ) . ; "(0)" in "+49 (0)89" is dropped whole.</summary>
    Private Function CleanNumber(ByVal strNumber As String) As String
        strNumber = strNumber.Trim.Replace("(0)", "")
        For Each s As String In New String() {" ", "-", "/", "\", "(", ")", "."}
            strNumber = strNumber.Replace(s, "")
        Next
        Return strNumber
    End Function

    ''' <summary>"+cc..." becomes national (own country code) or international prefix + rest.</summary>
    Private Function InternationalToDialable(ByVal strNumber As String) As String
        Dim strRest As String
        If Not strNumber.StartsWith("+") Then Return strNumber
        strRest = strNumber.Substring(1)
        If OwnCountryCode.Length > 0 AndAlso strRest.StartsWith(OwnCountryCode) Then
            Return SettingsBS.strPredigitsNational & strRest.Substring(OwnCountryCode.Length)
        End If
        Return SettingsBS.strPredigitsInternational & strRest
    End Function

    ''' <summary>
    ''' Dialable number from a typed or phone-book number (PhoneData.Number when strNumber is empty):
    ''' separators removed, "+" form turned into national/international form, and the line access
    ''' code (strLineAccess) put in front of external numbers. Numbers of at most
    ''' intMaxDigitInternalNumber digits and entries with attribute Intern are internal. SIP
    ''' addresses (with "@") and IP addresses (H.323) are returned trimmed.
    ''' </summary>
    Public Function prepare_number(ByVal strNumber As String, Optional ByVal PhoneData As AllPhoneBooks.strucPhonebookData = Nothing) As String
        Try
            If (strNumber Is Nothing OrElse strNumber.Trim.Length = 0) AndAlso Not PhoneData Is Nothing Then strNumber = PhoneData.Number
            If strNumber Is Nothing Then Return ""
            If strNumber.Contains("@") OrElse clsGeneral.getAddresstype(strNumber) = clsGeneral.enumAddressType.IPAddress Then Return strNumber.Trim

            strNumber = InternationalToDialable(CleanNumber(strNumber))
            If strNumber.Length = 0 Then Return strNumber

            If Not PhoneData Is Nothing Then
                If PhoneData.Attribute = AllPhoneBooks.enumAttribute.Intern Then Return strNumber
            End If
            If strNumber.Length <= SettingsBS.intMaxDigitInternalNumber Then Return strNumber

            Return SettingsBS.strLineAccess & strNumber
        Catch
        End Try
        Return strNumber
    End Function

    ''' <summary>
    ''' Removes the line access code (strLineAccess) from the front of an external number (longer
    ''' than intMaxDigitInternalNumber). A number starting with strKeepPrefix (e.g. "%") is returned
    ''' unchanged; boolTrim trims blanks first.
    ''' </summary>
    Public Function prepare_cutaccesscode(ByVal strNumber As String, ByVal boolTrim As Boolean, ByVal strKeepPrefix As String) As String
        Try
            If strNumber Is Nothing Then Return ""
            If boolTrim Then strNumber = strNumber.Trim
            If strKeepPrefix.Length > 0 AndAlso strNumber.StartsWith(strKeepPrefix) Then Return strNumber
            If SettingsBS.strLineAccess.Length > 0 AndAlso strNumber.StartsWith(SettingsBS.strLineAccess) AndAlso strNumber.Length > SettingsBS.intMaxDigitInternalNumber Then
                Return strNumber.Substring(SettingsBS.strLineAccess.Length)
            End If
        Catch
        End Try
        Return strNumber
    End Function

    ''' <summary>
    ''' Normalises a received number (caller, sender) to the form the phone books use: separators
    ''' removed; boolCutAccessCode removes the line access code of an external number;
    ''' boolFullNumber marks a number in full international form without prefix (e.g. "4930123"),
    ''' which is turned into national/international form. A "%" prefix marks a name: unchanged.
    ''' </summary>
    Public Function prepare_number_incoming(ByVal strNumber As String, ByVal boolCutAccessCode As Boolean, ByVal boolFullNumber As Boolean) As String
        Try
            If strNumber Is Nothing Then Return ""
            If strNumber.StartsWith("%") Then Return strNumber
            strNumber = CleanNumber(strNumber)
            If boolCutAccessCode Then strNumber = prepare_cutaccesscode(strNumber, False, "")
            If boolFullNumber AndAlso strNumber.Length > SettingsBS.intMaxDigitInternalNumber Then
                If Not strNumber.StartsWith("+") AndAlso Not strNumber.StartsWith("0") Then strNumber = "+" & strNumber
            End If
            strNumber = InternationalToDialable(strNumber)
        Catch
        End Try
        Return strNumber
    End Function

    ''' <summary>
    ''' Number found on a web page of the country with code strCountryCode (e.g. "+43"): a national
    ''' number of another country gets that country code ("01234" -> "+431234"); own-country and
    ''' international numbers stay as they are (prepare_number follows).
    ''' </summary>
    Public Function prepare_number_WebBook(ByVal strNumber As String, ByVal strCountryCode As String) As String
        Dim cc As String
        Try
            strNumber = CleanNumber(strNumber)
            cc = strCountryCode.Trim.Replace("+", "")
            If cc.Length = 0 OrElse cc = OwnCountryCode() Then Return strNumber
            If strNumber.StartsWith("+") OrElse strNumber.StartsWith(SettingsBS.strPredigitsInternational) Then Return strNumber
            If strNumber.StartsWith("0") Then strNumber = strNumber.Substring(1)
            Return "+" & cc & strNumber
        Catch
        End Try
        Return strNumber
    End Function

    Private gLocator As SolvoLioLocatorService

    ''' <summary>The one SolvoLioLocatorService that holds the country list (CC_TLD.TXT) for the program.</summary>
    Private Function Locator() As SolvoLioLocatorService
        If gLocator Is Nothing Then
            gLocator = New SolvoLioLocatorService
            gLocator.appPathData = appPathData
        End If
        Return gLocator
    End Function

    ''' <summary>Country list of CC_TLD.TXT (SolvoLioLocatorService.clsNumberPlan items).</summary>
    Public ReadOnly Property garrListAreaCodeDomains() As ArrayList
        Get
            Return Locator().garrListAreaCodeDomains
        End Get
    End Property

    ''' <summary>Loads the country list of CC_TLD.TXT (once).</summary>
    Public Sub read_CountryCodesAndTopLevelDomains()
        Locator().read_CountryCodesAndTopLevelDomains()
    End Sub

    ''' <summary>Fills a combo with the countries of CC_TLD.TXT as "Name +code" (e.g. "Germany +49").</summary>
    Public Sub FillCountryCode(ByVal cbo As ComboBox)
        Try
            read_CountryCodesAndTopLevelDomains()
            cbo.Items.Clear()
            For Each NumberPlan As SolvoLioLocatorService.clsNumberPlan In garrListAreaCodeDomains
                cbo.Items.Add(NumberPlan.Name & " " & NumberPlan.CountryCode)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>Country code (CC_TLD.TXT, SolvoLioLocatorService) of the top-level domain of a URL.</summary>
    Public Function getCountryCodeFromDomain(ByVal strURL As String) As String
        Dim strHost As String
        Try
            strHost = New Uri(strURL).Host
            Return Locator().getCountryCodeFromDomain(strHost.Substring(strHost.LastIndexOf(".") + 1).ToUpper)
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reverse look-up of a number in the web directories: SolvoLioLocatorService.GetContact with
    ''' quoted comma-separated result ("name","phone","address","domain","country code", the fields
    ''' unchanged), one clsContact per line.
    ''' </summary>
    Public Function GetContactMain(ByVal strNumber As String, ByVal strCountryCode As String) As ArrayList
        Dim arrContacts As New ArrayList
        Try
            For Each strLine As String In Locator().GetContact(strNumber, 2, strCountryCode, Nothing).Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim arrFields() As String = strLine.Substring(1, strLine.Length - 2).Split(New String() {""","""}, StringSplitOptions.None)
                If arrFields.Length >= 5 Then
                    Dim Contact As New clsNavigate.clsContact
                    Contact.NameTotal = arrFields(0)
                    Contact.Phone = arrFields(1)
                    Contact.AddressTotal = arrFields(2)
                    Contact.Domain = arrFields(3)
                    Contact.CountryCode = arrFields(4)
                    arrContacts.Add(Contact)
                End If
            Next
        Catch ex As Exception
            log_add("INTERN", "GetContactMain: " & ex.Message)
        End Try
        Return arrContacts
    End Function

    ''' <summary>"WOMAN" when a word of the name is in the female first-name list, else "MAN".</summary>
    Public Function GetManWomanImageKey(ByVal strName As String) As String
        Try
            For Each strWord As String In strName.Replace(",", " ").Split(" "c)
                If strWord.Trim.Length > 0 AndAlso gstrAllFemaleNames.Contains("," & strWord.Trim.ToUpper & ",") Then Return "WOMAN"
            Next
        Catch
        End Try
        Return "MAN"
    End Function

#End Region

#Region "Settings files"

    Private Function INIPath(ByVal strFile As String) As String
        If Path.IsPathRooted(strFile) Then Return strFile
        Return appPathData & strFile
    End Function

    Private Function INIKey(ByVal fi As Reflection.FieldInfo) As String
        If fi.Name = "WIBUvar" Then Return "WIBU"
        Return fi.Name
    End Function

    Private Function INIValueToString(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        If TypeOf value Is Boolean Then Return IIf(CBool(value), "yes", "no")
        If TypeOf value Is [Enum] Then Return CStr(CInt(value))
        Return CStr(value).Replace(vbCr, "").Replace(vbLf, "")
    End Function

    Private Function INIStringToValue(ByVal strValue As String, ByVal t As Type) As Object
        If t Is GetType(Boolean) Then
            Select Case strValue.Trim.ToLower
                Case "yes", "true", "1", "-1" : Return True
                Case Else : Return False
            End Select
        End If
        If t.IsEnum Then Return [Enum].ToObject(t, CInt(Val(strValue)))
        If t Is GetType(String) Then Return strValue
        Return Convert.ChangeType(strValue, t, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Lines "key=value" for every public field of the settings (arrays as key(i)).</summary>
    Private Function INILines(ByVal Settings As clsStructINISettings) As ArrayList
        Dim arrLines As New ArrayList
        For Each fi As Reflection.FieldInfo In GetType(clsStructINISettings).GetFields()
            Dim value As Object = fi.GetValue(Settings)
            If TypeOf value Is Array Then
                Dim arr As Array = CType(value, Array)
                For i As Integer = 0 To arr.Length - 1
                    arrLines.Add(INIKey(fi) & "(" & i & ")=" & INIValueToString(arr.GetValue(i)))
                Next
            ElseIf TypeOf value Is ArrayList Then
                Dim arrList As ArrayList = CType(value, ArrayList)
                For i As Integer = 0 To arrList.Count - 1
                    arrLines.Add(INIKey(fi) & "(" & i & ")=" & INIValueToString(arrList(i)))
                Next
            Else
                arrLines.Add(INIKey(fi) & "=" & INIValueToString(value))
            End If
        Next
        Return arrLines
    End Function

    ''' <summary>Sets the field named by key ("WIBU" = WIBUvar, "name(i)" = array element) from value.</summary>
    Private Sub INISetValue(ByVal Settings As clsStructINISettings, ByVal strKey As String, ByVal strValue As String)
        Dim intIndex As Integer = -1
        Dim fi As Reflection.FieldInfo
        Try
            If strKey.EndsWith(")") AndAlso strKey.Contains("(") Then
                intIndex = CInt(Val(strKey.Substring(strKey.IndexOf("(") + 1)))
                strKey = strKey.Substring(0, strKey.IndexOf("("))
            End If
            If strKey.ToUpper = "WIBU" Then strKey = "WIBUvar"
            fi = GetType(clsStructINISettings).GetField(strKey, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            If fi Is Nothing Then Exit Sub
            If intIndex >= 0 Then
                If fi.FieldType.IsArray Then
                    Dim arr As Array = CType(fi.GetValue(Settings), Array)
                    If intIndex < arr.Length Then arr.SetValue(INIStringToValue(strValue, fi.FieldType.GetElementType), intIndex)
                ElseIf fi.FieldType Is GetType(ArrayList) Then
                    Dim arrList As ArrayList = CType(fi.GetValue(Settings), ArrayList)
                    If intIndex = 0 Then arrList.Clear()
                    arrList.Add(strValue)
                End If
            Else
                fi.SetValue(Settings, INIStringToValue(strValue, fi.FieldType))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets a field of a phone-book definition from a "_Key=value" line of Create_INIString (the key
    ''' is the field name; SourceType, AccessTable and ODBCTable are DataSource, AccessTableName and
    ''' ODBCTableName). FieldPhone ("name||attribute,...") also fills arrFieldPhoneList.
    ''' </summary>
    Private Sub INISetPhonebookValue(ByVal Book As AllPhoneBooks.strucPhonebook, ByVal strKey As String, ByVal strValue As String)
        Dim fi As Reflection.FieldInfo
        Try
            Select Case strKey
                Case "SourceType" : strKey = "DataSource"
                Case "AccessTable" : strKey = "AccessTableName"
                Case "ODBCTable" : strKey = "ODBCTableName"
            End Select
            fi = GetType(AllPhoneBooks.strucPhonebook).GetField(strKey, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            If fi Is Nothing Then Exit Sub
            fi.SetValue(Book, INIStringToValue(strValue, fi.FieldType))
            If fi.Name = "FieldPhone" Then
                Book.arrFieldPhoneList.Clear()
                For Each strField As String In strValue.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim FieldPhoneData As New AllPhoneBooks.clsFieldPhoneData
                    Dim arrParts() As String = Split(strField, "||")
                    FieldPhoneData.FieldName = arrParts(0)
                    If UBound(arrParts) > 0 Then FieldPhoneData.Attribute = CType(CInt(Val(arrParts(1))), AllPhoneBooks.enumAttribute)
                    Book.arrFieldPhoneList.Add(FieldPhoneData)
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads a settings file (key=value lines; bare names are in appPathData) into SettingsBS.
    ''' boolDefaults starts from a fresh clsStructINISettings; boolIncorporate marks the optional
    ''' SolvoLio_incorporate.ini (its keys override, its books and buddy groups are added, a missing
    ''' file is normal). Also reads the protocol (key protocolvar), the phone-book definitions
    ''' ("Phonebook=" blocks of Create_INIString, queued in colPhonebooksToBeInitialize while no book
    ''' is loaded yet) and the buddy groups ("BuddyGroup=" lines, each followed by "_Buddy=" lines,
    ''' into gcolBuddyGroups).
    ''' </summary>
    Public Sub read_ini_BS(ByVal strFile As String, ByVal boolDefaults As Boolean, ByVal boolIncorporate As Boolean)
        Dim strLine As String
        Dim strKey As String
        Dim strValue As String
        Dim GroupNode As TreeNode = Nothing
        Dim Book As AllPhoneBooks.strucPhonebook = Nothing
        Dim boolBuddiesRead As Boolean = boolIncorporate
        Dim boolBooksRead As Boolean = boolIncorporate
        Try
            If Not File.Exists(INIPath(strFile)) Then
                If Not boolIncorporate Then log_add("FILE", "Settings file not found: " & INIPath(strFile))
                Exit Sub
            End If
            If boolDefaults Then SettingsBS = New clsStructINISettings
            Using sr As New StreamReader(INIPath(strFile), System.Text.Encoding.Default, True)
                Do
                    strLine = sr.ReadLine
                    If strLine Is Nothing Then Exit Do
                    If strLine.IndexOf("=") > 0 AndAlso Not strLine.StartsWith(";") Then
                        strKey = strLine.Substring(0, strLine.IndexOf("=")).Trim
                        strValue = strLine.Substring(strLine.IndexOf("=") + 1)
                        Select Case strKey
                            Case "protocolvar"
                                protocolvar = CInt(Val(strValue))
                            Case "Phonebook"
                                GroupNode = Nothing
                                Book = Nothing
                                ' Only before the books are loaded (Start_LoadAllPhonebooks adds the queued ones).
                                If Books Is Nothing OrElse Books.colPhonebooks.Count = 0 Then
                                    If Not boolBooksRead Then colPhonebooksToBeInitialize.Clear()
                                    boolBooksRead = True
                                    Book = New AllPhoneBooks.strucPhonebook
                                    Book.Name = strValue
                                    colPhonebooksToBeInitialize.Add(Book)
                                End If
                            Case "BuddyGroup"
                                If Not boolBuddiesRead Then gcolBuddyGroups.Clear()
                                boolBuddiesRead = True
                                GroupNode = New TreeNode(strValue)
                                GroupNode.ImageKey = "GROUP"
                                GroupNode.SelectedImageKey = GroupNode.ImageKey
                                GroupNode.Tag = New AllBuddies.strucBuddy
                                CType(GroupNode.Tag, AllBuddies.strucBuddy).BuddyName = strValue
                                gcolBuddyGroups.Add(GroupNode)
                                Book = Nothing
                            Case "_Buddy"
                                If Not GroupNode Is Nothing AndAlso Not Buddies Is Nothing Then
                                    Dim Buddy As AllBuddies.strucBuddy = Buddies.CreateBuddyfromString(strValue)
                                    If Not Buddy Is Nothing Then
                                        Dim BuddyNode As New TreeNode(Buddy.BuddyName.Replace(vbCrLf, " "))
                                        BuddyNode.Tag = Buddy
                                        BuddyNode.ImageKey = GetManWomanImageKey(Buddy.BuddyName)
                                        BuddyNode.SelectedImageKey = BuddyNode.ImageKey
                                        GroupNode.Nodes.Add(BuddyNode)
                                    End If
                                End If
                            Case Else
                                If strKey.StartsWith("_") Then
                                    If Not Book Is Nothing Then INISetPhonebookValue(Book, strKey.Substring(1), strValue)
                                Else
                                    INISetValue(SettingsBS, strKey, strValue)
                                End If
                        End Select
                    End If
                Loop
            End Using
            log_add("FILE", "Settings read from " & INIPath(strFile))
        Catch ex As Exception
            log_add("FILE", "Error reading " & strFile & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes SettingsBS, the protocol, the phone-book configuration (Books.Create_INIString) and the
    ''' buddy groups (AllBuddies.CreateStringfromBuddy per buddy) to SolvoLio.ini in appPathData
    ''' (UTF-16, as the RA server copy is stored).
    ''' Every caller passes False; no caller shows what True would mean.
    ''' </summary>
    Public Sub write_ini(ByVal boolParam As Boolean)
        Dim arrLines As ArrayList
        Try
            arrLines = INILines(SettingsBS)
            arrLines.Add("protocolvar=" & protocolvar)
            Try
                If Not Books Is Nothing Then arrLines.Add(Books.Create_INIString())
            Catch
            End Try
            Try
                If Not Buddies Is Nothing Then
                    ' The buddy list shown (BuddyTreeView) once it holds the groups, else the groups read.
                    Dim colGroups As IEnumerable = gcolBuddyGroups
                    If Not MainWindow Is Nothing AndAlso MainWindow.BuddyTreeView.Nodes.Count > 0 Then colGroups = MainWindow.BuddyTreeView.Nodes
                    For Each GroupNode As TreeNode In colGroups
                        arrLines.Add("BuddyGroup=" & GroupNode.Text)
                        For Each BuddyNode As TreeNode In GroupNode.Nodes
                            arrLines.Add("_Buddy=" & Buddies.CreateStringfromBuddy(BuddyNode.Tag))
                        Next
                    Next
                End If
            Catch
            End Try
            Directory.CreateDirectory(appPathData)
            File.WriteAllText(appPathData & "SolvoLio.ini", String.Join(vbCrLf, CType(arrLines.ToArray(GetType(String)), String())) & vbCrLf, System.Text.Encoding.Unicode)
        Catch ex As Exception
            log_add("FILE", "Error writing SolvoLio.ini: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Reads the connection start values (device, BS server, TSAPI server, logon password).</summary>
    Public Sub read_ini_boot_BS(ByVal strFile As String)
        Dim strLine As String
        Try
            If Not File.Exists(INIPath(strFile)) Then Exit Sub
            Using sr As New StreamReader(INIPath(strFile), System.Text.Encoding.Default, True)
                Do
                    strLine = sr.ReadLine
                    If strLine Is Nothing Then Exit Do
                    If strLine.IndexOf("=") > 0 Then
                        INISetValue(SettingsBS, strLine.Substring(0, strLine.IndexOf("=")).Trim, strLine.Substring(strLine.IndexOf("=") + 1))
                    End If
                Loop
            End Using
        Catch ex As Exception
            log_add("FILE", "Error reading " & strFile & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>Writes device, BS server, TSAPI server and logon password of Settings to SolvoLio_Boot.ini.</summary>
    Public Sub write_ini_boot(ByVal Settings As clsStructINISettings)
        Try
            Directory.CreateDirectory(appPathData)
            File.WriteAllText(appPathData & "SolvoLio_Boot.ini",
                              "devicevar=" & Settings.devicevar & vbCrLf &
                              "BSServerNamevar=" & Settings.BSServerNamevar & vbCrLf &
                              "servernamevar=" & Settings.servernamevar & vbCrLf &
                              "LogonPassword=" & Settings.LogonPassword & vbCrLf, System.Text.Encoding.Unicode)
        Catch ex As Exception
            log_add("FILE", "Error writing SolvoLio_Boot.ini: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Switches one feature flag in SettingsBS.Feature on or off.</summary>
    Public Sub setFeatureGlobal(ByVal Feature As EnumFeature, ByVal boolOn As Boolean)
        If boolOn Then
            SettingsBS.Feature = SettingsBS.Feature Or Feature
        Else
            SettingsBS.Feature = SettingsBS.Feature And Not Feature
        End If
    End Sub

#End Region

#Region "Windows and GUI helpers"

    ''' <summary>Creates the Preferences window when needed and shows it.</summary>
    Public Sub OpenPropertiesWindow()
        Try
            If PropertiesWindow Is Nothing OrElse PropertiesWindow.IsDisposed Then PropertiesWindow = New PropertiesForm
            PropertiesWindow.Show()
            PropertiesWindow.WindowState = FormWindowState.Normal
            PropertiesWindow.BringToFront()
        Catch ex As Exception
            log_add("INTERN", "OpenPropertiesWindow: " & ex.Message)
        End Try
    End Sub

    ''' <summary>True while the logon window exists and is shown.</summary>
    Public Function isLoginWindow() As Boolean
        Try
            If Not LoginWindow Is Nothing AndAlso Not LoginWindow.IsDisposed Then Return LoginWindow.Visible
        Catch
        End Try
        Return False
    End Function

    ''' <summary>Path of a rectangle with rounded corners of the given radius.</summary>
    Public Function roundOffRectangle(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim gp As New GraphicsPath
        Dim d As Integer = Math.Max(1, radius * 2)
        If radius <= 0 Then
            gp.AddRectangle(rect)
            Return gp
        End If
        gp.AddArc(rect.X, rect.Y, d, d, 180, 90)
        gp.AddArc(rect.Right - d, rect.Y, d, d, 270, 90)
        gp.AddArc(rect.Right - d, rect.Bottom - d, d, d, 0, 90)
        gp.AddArc(rect.X, rect.Bottom - d, d, d, 90, 90)
        gp.CloseFigure()
        Return gp
    End Function

    ''' <summary>Windows setting "show window contents while dragging" (always on off Windows).</summary>
    Public Function GetRegistry_DragFullWindows() As Boolean
        Try
            Return CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Desktop", "DragFullWindows", "1")) = "1"
        Catch
        End Try
        Return True
    End Function

    ''' <summary>Starts a new instance of the program and ends this one.</summary>
    Public Sub RestartApplication()
        Try
            log_add("INTERN", "Restart of the application")
            Process.Start(Application.ExecutablePath, Microsoft.VisualBasic.Command)
        Catch ex As Exception
            log_add("INTERN", "RestartApplication: " & ex.Message)
        End Try
        End
    End Sub

    ''' <summary>Tells the user that the connection to the BS server was lost.</summary>
    Public Sub ShutDownMessagebox()
        Try
            log_add("TCP", "Connection to the BS server lost")
            MsgBox(arrRes(SettingsBS.resvar, 57).Replace("xx1", SettingsBS.BSServerNamevar).Replace("xx2", ""), MsgBoxStyle.Exclamation, ApplicationName)
        Catch
        End Try
    End Sub

    ''' <summary>Asks for the superuser password unless it was given already; True when allowed.</summary>
    Public Function PasswordCheckUser(ByVal PhoneData As AllPhoneBooks.strucPhonebookData) As Boolean
        Dim f As PasswordForm
        Try
            If PasswordStatus = PasswordForm.enumPWTyp.SUPERUSER Then Return True
            f = New PasswordForm
            f.PWTyp = PasswordForm.enumPWTyp.SUPERUSER
            f.ShowDialog()
            If f.Password_OK = True Then
                PasswordStatus = f.PWTyp
                Return True
            End If
            MsgBox(arrRes(SettingsBS.resvar, 689))
        Catch
        End Try
        Return False
    End Function

    ''' <summary>Saves the instant-message history; "XXX" clears it.</summary>
    Public Sub write_instantmessage(ByVal strMessage As String)
        Try
            If strMessage = "XXX" Then
                If File.Exists(appPathData & "INSTANTMESSAGE.TXT") Then File.Delete(appPathData & "INSTANTMESSAGE.TXT")
            Else
                File.AppendAllText(appPathData & "INSTANTMESSAGE.TXT", strMessage & vbCrLf, System.Text.Encoding.Unicode)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Devices, TSAPI streams, ACD"

    ''' <summary>The TSAPI stream of a server (TSAPIs, else goTSAPI when it serves that server).</summary>
    Public Function getTSAPIfromServer(ByVal strServer As String) As clsTSAPI
        Try
            For Each objTSAPI As clsTSAPI In TSAPIs
                If UCase(objTSAPI.ServerName) = UCase(strServer) Then Return objTSAPI
            Next
            If Not goTSAPI Is Nothing AndAlso UCase(goTSAPI.ServerName) = UCase(strServer) Then Return goTSAPI
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>The device object of device/server (the own device gDevice; a buddy device that the server's
    ''' TSAPI stream monitors gets one of its own, isBLF, kept in BLFDevices), else Nothing.</summary>
    Public Function getDevice(ByVal strDevice As String, ByVal strServer As String) As clsStrucDevice
        Try
            If Not gDevice Is Nothing AndAlso gDevice.Device = strDevice Then
                If strServer = "" OrElse gDevice.TSAPIComputer = "" OrElse UCase(gDevice.TSAPIComputer) = UCase(strServer) Then Return gDevice
            End If
            Dim objTSAPI As clsTSAPI = getTSAPIfromServer(strServer)
            If objTSAPI Is Nothing OrElse Not objTSAPI.isMonitored(strDevice) Then Return Nothing
            Dim strKey As String = strDevice & "$$" & UCase(strServer)
            If Not BLFDevices.Contains(strKey) Then BLFDevices.Add(New clsStrucDevice With {.Device = strDevice, .TSAPIComputer = strServer, .isBLF = True}, strKey)
            Return BLFDevices(strKey)
        Catch
        End Try
        Return Nothing
    End Function
    Private BLFDevices As New Collection

    ''' <summary>Entry of DeviceList (UDP answer of the servers) whose user name is strUser.</summary>
    Public Function GetDeviceFromUsername(ByVal strUser As String) As modUDP.clsstrucDeviceList
        Try
            For Each objDevice As modUDP.clsstrucDeviceList In DeviceList
                If UCase(objDevice.Username) = UCase(strUser) Then Return objDevice
            Next
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>The computer name when all devices of DeviceList are on one server, else "".</summary>
    Public Function GetTSAPIServerIfOnlyOneNode() As String
        Dim strServer As String = ""
        Try
            For Each objDevice As modUDP.clsstrucDeviceList In DeviceList
                If strServer = "" Then
                    strServer = objDevice.Computer
                ElseIf UCase(strServer) <> UCase(objDevice.Computer) Then
                    Return ""
                End If
            Next
        Catch
        End Try
        Return strServer
    End Function

    ''' <summary>Starts monitoring and a snapshot of every buddy device (thread start routine).</summary>
    Public Sub Buddy_StartMonitorAndSnapshot_All()
        Dim objTSAPI As clsTSAPI
        Try
            ' The buddies' start-up items through the BS server (monitor, snapshot, diversion, info).
            If ConnectInfo.BSServerconnected Then oTCPConnection.Start_Monitor_Buddies()
            For Each GroupNode As TreeNode In MainWindow.BuddyTreeView.Nodes
                For Each BuddyNode As TreeNode In GroupNode.Nodes
                    Try
                        Dim Buddy As AllBuddies.strucBuddy = BuddyNode.Tag
                        objTSAPI = getTSAPIfromServer(Buddy.PhonebookData.Server)
                        If objTSAPI Is Nothing Then objTSAPI = goTSAPI
                        If Not objTSAPI Is Nothing Then
                            objTSAPI.MonitorDevice(Buddy.PhonebookData.Number, True)
                            objTSAPI.SnapshotDevice(Buddy.PhonebookData.Number)
                        End If
                    Catch
                    End Try
                Next
            Next
        Catch ex As Exception
            log_add("TSAPI", "Buddy_StartMonitorAndSnapshot_All: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Asks the user for the ACD PIN.</summary>
    Public Function ACDenterPIN(ByVal strDefault As String, ByVal strPrompt As String) As String
        Try
            Return InputBox(strPrompt, ApplicationName, strDefault).Trim
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>The ACD group numbers that have a queue assigned, comma separated; Chr(1) for none.</summary>
    Public Function ACDgetGroupString() As String
        Dim arrGroups As New ArrayList
        For i As Integer = 0 To UBound(garrACDgroups)
            If Not garrACDgroups(i) Is Nothing AndAlso garrACDgroups(i).Trim.Length > 0 Then arrGroups.Add(CStr(i))
        Next
        If arrGroups.Count = 0 Then Return Chr(1)
        Return String.Join(",", CType(arrGroups.ToArray(GetType(String)), String()))
    End Function

    ''' <summary>ACD group number of a queue number, -1 when none.</summary>
    Public Function ACDgetGroupFromNumber(ByVal strNumber As String) As Integer
        For i As Integer = 0 To UBound(garrACDgroups)
            If garrACDgroups(i) = strNumber Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Records a failed TSAPI stream (server, last ACS handle) in colTSAPIRetrialTable, so the next
    ''' OpenStream of that server can abort the old stream first.</summary>
    Public Sub TSAPI_retrial(ByVal strServer As String, ByVal intHandle As Integer)
        Dim objEntry As clsTSAPIRetrialTable = Nothing
        Try
            For Each objItem As clsTSAPIRetrialTable In colTSAPIRetrialTable
                If UCase(objItem.strComputer) = UCase(strServer) Then objEntry = objItem
            Next
            If objEntry Is Nothing Then
                objEntry = New clsTSAPIRetrialTable
                objEntry.strComputer = strServer
                colTSAPIRetrialTable.Add(objEntry)
            End If
            objEntry.intLastACDHandle = intHandle
            objEntry.intTSAPIRetrialCounter += 1
            objEntry.dblLastTSAPIRetrialTime = DateAndTime.Timer
        Catch
        End Try
    End Sub

    ''' <summary>Device field of MDE private data: the device padded with Chr(0) to 12 characters.</summary>
    Public Function makeMDEDeviceID(ByVal strDevice As String) As String
        strDevice = Trim(strDevice)
        If strDevice.Length >= 12 Then Return strDevice.Substring(0, 12)
        Return strDevice & New String(vbNullChar, 12 - strDevice.Length)
    End Function

#End Region

#Region "Call buttons"

    ''' <summary>Enable state of the call buttons, computed by ButtonEnabledCheck and shown by ButtonEnabledWrite.</summary>
    Private Class clsButtonEnabled
        Public Up As Boolean
        Public Down As Boolean
        Public Hold As Boolean
        Public Transfer As Boolean
        Public Conference As Boolean
        Public Deflect As Boolean
        Public DTMF As Boolean
        Public Pickup As Boolean
        Public Callback As Boolean
        Public Campon As Boolean
        Public Intrusion As Boolean
        Public Recording As Boolean
    End Class
    Private gButtonEnabled As New clsButtonEnabled

    ''' <summary>
    ''' Works out which call buttons fit the state of a communication: none or a new one: dial and
    ''' pickup; alerting: answer, clear, deflect; ringback: clear, callback, camp-on, intrusion;
    ''' connected: dial (consultation), clear, hold, DTMF, recording, and transfer/conference when
    ''' another call is held; held: dial, clear, retrieve.
    ''' </summary>
    Public Sub ButtonEnabledCheck(ByVal Comm As AllCommunications.clsCommunication)
        Dim b As New clsButtonEnabled
        Dim boolOtherHeld As Boolean = False
        Try
            b.Up = True
            b.Pickup = True
            If Not Comm Is Nothing AndAlso Not Comm.CallData Is Nothing Then
                Try
                    For Each c As AllCommunications.clsCommunication In Communications.colCommunications
                        If Not c Is Comm AndAlso c.CallData.ConnectionState = AllCommunications.enumConnectionState.Hold Then boolOtherHeld = True
                    Next
                Catch
                End Try
                Select Case Comm.CallData.ConnectionState
                    Case AllCommunications.enumConnectionState.Alerting
                        b.Down = True
                        b.Deflect = True
                        b.Pickup = False
                    Case AllCommunications.enumConnectionState.RingBack, AllCommunications.enumConnectionState.Initiate
                        b.Up = False
                        b.Pickup = False
                        b.Down = True
                        b.Callback = True
                        b.Campon = True
                        b.Intrusion = True
                    Case AllCommunications.enumConnectionState.Connected
                        b.Pickup = False
                        b.Down = True
                        b.Hold = True
                        b.DTMF = True
                        b.Recording = True
                        b.Transfer = boolOtherHeld
                        b.Conference = boolOtherHeld
                    Case AllCommunications.enumConnectionState.Hold
                        b.Pickup = False
                        b.Down = True
                        b.Hold = True
                End Select
            End If
        Catch
        End Try
        gButtonEnabled = b
    End Sub

    ''' <summary>Shows the state of ButtonEnabledCheck on the tool-strip buttons and the call menu items.</summary>
    Public Sub ButtonEnabledWrite(ByVal Comm As AllCommunications.clsCommunication)
        Dim b As clsButtonEnabled = gButtonEnabled
        Try
            With MainWindow
                .PhoneControlToolStrip_Up.Enabled = b.Up : .Comm_Strip1Up.Enabled = b.Up
                .PhoneControlToolStrip_Down.Enabled = b.Down : .Comm_Strip1Down.Enabled = b.Down
                .PhoneControlToolStrip_Hold.Enabled = b.Hold : .Comm_Strip1Hold.Enabled = b.Hold
                .PhoneControlToolStrip_Transfer.Enabled = b.Transfer : .Comm_Strip1Transfer.Enabled = b.Transfer
                .PhoneControlToolStrip_Conference.Enabled = b.Conference : .Comm_Strip1Conference.Enabled = b.Conference
                .PhoneControlToolStrip_Deflect.Enabled = b.Deflect : .Comm_Strip1Deflect.Enabled = b.Deflect
                .PhoneControlToolStrip_DTMF.Enabled = b.DTMF : .Comm_Strip1DTMF.Enabled = b.DTMF
                .PhoneControlToolStrip_Pickup.Enabled = b.Pickup : .Comm_Strip1Pickup.Enabled = b.Pickup
                .PhoneControlToolStrip_Callback.Enabled = b.Callback : .Comm_Strip1Callback.Enabled = b.Callback
                .PhoneControlToolStrip_Campon.Enabled = b.Campon : .Comm_Strip1Campon.Enabled = b.Campon
                .PhoneControlToolStrip_Intrusion.Enabled = b.Intrusion : .Comm_Strip1Intrusion.Enabled = b.Intrusion
                .PhoneControlToolStrip_Recording.Enabled = b.Recording : .Comm_Strip1Recording.Enabled = b.Recording
                ' The function buttons show as checked in View > Functions (toolbarviewvar); a message shows its send buttons instead of Dial.
                .PhoneControlToolStrip_MSUDial.Visible = .Toolbar_Strip1MSUDial.Checked : .PhoneControlToolStrip_MSUAnswer.Visible = .Toolbar_Strip1MSUAnswer.Checked
                .PhoneControlToolStrip_MSUTransfer.Visible = .Toolbar_Strip1MSUTransfer.Checked : .PhoneControlToolStrip_Hold.Visible = .Toolbar_Strip1Hold.Checked
                .PhoneControlToolStrip_Deflect.Visible = .Toolbar_Strip1Deflect.Checked : .PhoneControlToolStrip_DTMF.Visible = .Toolbar_Strip1DTMF.Checked
                .PhoneControlToolStrip_Conference.Visible = .Toolbar_Strip1Conference.Checked : .PhoneControlToolStrip_Pickup.Visible = .Toolbar_Strip1Pickup.Checked
                .PhoneControlToolStrip_Callback.Visible = .Toolbar_Strip1Callback.Checked : .PhoneControlToolStrip_Campon.Visible = .Toolbar_Strip1Campon.Checked
                .PhoneControlToolStrip_Intrusion.Visible = .Toolbar_Strip1Intrusion.Checked : .PhoneControlToolStrip_Recording.Visible = .Toolbar_Strip1Recording.Checked
                .PhoneControlToolStrip_Mailbox.Visible = .Toolbar_Strip1Mailbox.Checked
                Dim t As AllCommunications.enumCommTyp = AllCommunications.enumCommTyp.Phone_CTI
                If Not Comm Is Nothing Then t = Comm.CommTyp
                .PhoneControlToolStrip_SendSMS.Visible = t = AllCommunications.enumCommTyp.SMS
                .PhoneControlToolStrip_SendUM.Visible = t = AllCommunications.enumCommTyp.UMMessage
                .PhoneControlToolStrip_SendIM.Visible = t = AllCommunications.enumCommTyp.InstantMessage
                .PhoneControlToolStrip_DeleteIM.Visible = t = AllCommunications.enumCommTyp.InstantMessage
                .PhoneControlToolStrip_Up.Visible = t <> AllCommunications.enumCommTyp.SMS And t <> AllCommunications.enumCommTyp.UMMessage And t <> AllCommunications.enumCommTyp.InstantMessage
                ' Mono doesn't lay the strip out again when an item's Visible changes.
                .CommToolStrip1.PerformLayout()
            End With
        Catch
        End Try
    End Sub

    ''' <summary>ACD buttons (Ready, Clerical, Pause): shown with View_ACDVisible, Clerical and Pause usable while the device
    ''' is logged on; checked (button and Tag, which their Click reads) as the agent state: Ready logged on, Pause not ready,
    ''' Clerical work not ready.</summary>
    Public Sub ButtonEnabledCheckACD(ByVal Device As clsStrucDevice)
        Dim boolLoggedOn As Boolean
        Try
            boolLoggedOn = Device.ACDData.State <> AllCommunications.enumACDState.Undefined And Device.ACDData.State <> AllCommunications.enumACDState.LoggedOff
            With MainWindow
                .PhoneControlToolStrip_Ready.Visible = SettingsBS.ACDvisiblevar
                .PhoneControlToolStrip_Clerical.Visible = SettingsBS.ACDvisiblevar
                .PhoneControlToolStrip_Pause.Visible = SettingsBS.ACDvisiblevar
                .PhoneControlToolStrip_Clerical.Enabled = boolLoggedOn
                .PhoneControlToolStrip_Pause.Enabled = boolLoggedOn
                .PhoneControlToolStrip_Ready.Checked = boolLoggedOn
                .PhoneControlToolStrip_Pause.Checked = Device.ACDData.State = AllCommunications.enumACDState.NotReady
                .PhoneControlToolStrip_Clerical.Checked = Device.ACDData.State = AllCommunications.enumACDState.WorkNotReady
                For Each b As ToolStripButton In New ToolStripButton() {.PhoneControlToolStrip_Ready, .PhoneControlToolStrip_Pause, .PhoneControlToolStrip_Clerical}
                    b.Tag = New strucButtonTag With {.Checked = b.Checked}
                Next
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Applies what depends on the PBX and the view settings: the entries of the new-communication
    ''' combo (PhoneNewComboSelections) and the ACD buttons (not on a BCM/TAPI-modem PBX).
    ''' </summary>
    Public Sub SetPBXspecificParameters(ByVal strPBX As String)
        Try
            With MainWindow
                Dim strText As String = .PhoneNewCombo.Text
                .PhoneNewCombo.Items.Clear()
                .PhoneNewCombo.Items.Add(New ComboBoxIconItem(PhoneNewComboSelections(0), GUIEnumNewCommunicationSelection.newPhone))
                .PhoneNewCombo.Items.Add(New ComboBoxIconItem(PhoneNewComboSelections(1), GUIEnumNewCommunicationSelection.newBusinessPhone))
                .PhoneNewCombo.Items.Add(New ComboBoxIconItem(PhoneNewComboSelections(2), GUIEnumNewCommunicationSelection.newSMS))
                .PhoneNewCombo.Items.Add(New ComboBoxIconItem(PhoneNewComboSelections(3), GUIEnumNewCommunicationSelection.newFax))
                If strText.Length > 0 Then .PhoneNewCombo.Text = strText
                ButtonEnabledCheckACD(gDevice)
                .PhoneControlToolStrip_Ready.Visible = SettingsBS.ACDvisiblevar And UCase(strPBX) <> "BCM"
                .PhoneControlToolStrip_Clerical.Visible = .PhoneControlToolStrip_Ready.Visible
                .PhoneControlToolStrip_Pause.Visible = .PhoneControlToolStrip_Ready.Visible
            End With
        Catch
        End Try
    End Sub

    ''' <summary>The tool-strip call buttons get the texts of their call menu items as tool tips.</summary>
    Public Sub ToolTipForMainFunctionButtons()
        Try
            With MainWindow
                .PhoneControlToolStrip_Up.ToolTipText = .Comm_Strip1Up.Text.Replace("&", "")
                .PhoneControlToolStrip_Down.ToolTipText = .Comm_Strip1Down.Text.Replace("&", "")
                .PhoneControlToolStrip_Hold.ToolTipText = .Comm_Strip1Hold.Text.Replace("&", "")
                .PhoneControlToolStrip_Transfer.ToolTipText = .Comm_Strip1Transfer.Text.Replace("&", "")
                .PhoneControlToolStrip_Conference.ToolTipText = .Comm_Strip1Conference.Text.Replace("&", "")
                .PhoneControlToolStrip_Deflect.ToolTipText = .Comm_Strip1Deflect.Text.Replace("&", "")
                .PhoneControlToolStrip_DTMF.ToolTipText = .Comm_Strip1DTMF.Text.Replace("&", "")
                .PhoneControlToolStrip_Pickup.ToolTipText = .Comm_Strip1Pickup.Text.Replace("&", "")
                .PhoneControlToolStrip_Callback.ToolTipText = .Comm_Strip1Callback.Text.Replace("&", "")
                .PhoneControlToolStrip_Campon.ToolTipText = .Comm_Strip1Campon.Text.Replace("&", "")
                .PhoneControlToolStrip_Intrusion.ToolTipText = .Comm_Strip1Intrusion.Text.Replace("&", "")
                .PhoneControlToolStrip_Recording.ToolTipText = .Comm_Strip1Recording.Text.Replace("&", "")
                .PhoneControlToolStrip_Mailbox.ToolTipText = .Comm_Strip1Mailbox.Text.Replace("&", "")
            End With
        Catch
        End Try
    End Sub

#End Region

#Region "TSAPI start"

    ''' <summary>Opens (or reopens) the TSAPI stream of a server; the stream object is kept in TSAPIs.</summary>
    Public Function start_TSAPISingle(ByVal strServer As String) As clsTSAPI
        Dim objTSAPI As clsTSAPI = Nothing
        Try
            objTSAPI = getTSAPIfromServer(strServer)
            If objTSAPI Is Nothing Then
                objTSAPI = New clsTSAPI
                TSAPIs.Add(objTSAPI)
            End If
            objTSAPI.OpenStream(strServer)
        Catch ex As Exception
            log_add("TSAPI", "start_TSAPISingle " & strServer & ": " & ex.Message)
        End Try
        Return objTSAPI
    End Function

    ''' <summary>Monitors the own device and starts monitor and snapshot of all buddy devices.</summary>
    Public Sub start_MonitorAll_TSAPI()
        Try
            If Not goTSAPI Is Nothing AndAlso Not gDevice Is Nothing Then goTSAPI.MonitorDevice(gDevice.Device, False)
        Catch ex As Exception
            log_add("TSAPI", "start_MonitorAll_TSAPI: " & ex.Message)
        End Try
        Buddy_StartMonitorAndSnapshot_All()
    End Sub

#End Region

#Region "Voice recording and video mirror"

    ''' <summary>
    ''' Call recording on/off (SettingsBS.VoiceRecOnOff): boolSet sets it to boolOn, otherwise it is
    ''' toggled. The menu item and the tool-strip button show the state; switching on sends the
    ''' start-recording request of the TSAPI stream (clsTSAPI.VoiceRecording).
    ''' </summary>
    Public Sub VoiceRecord_Press(ByVal boolSet As Boolean, ByVal boolOn As Boolean)
        Try
            If boolSet Then
                SettingsBS.VoiceRecOnOff = boolOn
            Else
                SettingsBS.VoiceRecOnOff = Not SettingsBS.VoiceRecOnOff
            End If
            MainWindow.Comm_Strip1Recording.Checked = SettingsBS.VoiceRecOnOff
            If SettingsBS.VoiceRecOnOff Then
                MainWindow.PhoneControlToolStrip_Recording.ForeColor = GUIColorChecked
                If Not goTSAPI Is Nothing Then goTSAPI.VoiceRecording()
            Else
                MainWindow.PhoneControlToolStrip_Recording.ForeColor = GUIColorText1
            End If
            log_add("INTERN", "Voice recording " & IIf(SettingsBS.VoiceRecOnOff, "on", "off"))
        Catch ex As Exception
            log_add("INTERN", "VoiceRecord_Press: " & ex.Message)
        End Try
    End Sub

    ''' <summary>MainForm.Recording_Delegate form of VoiceRecord_Press: "1"/"0" for set and for on.</summary>
    Public Sub VoiceRecord_Press_forDelegate(ByVal strsetValue As String, ByVal strRecordState As String)
        VoiceRecord_Press(strsetValue = "1", strRecordState = "1")
    End Sub

    ''' <summary>Shows the self view (mirror) frame of the video window; the video stack renders into it.</summary>
    Public Sub VideoMirrorStart()
        VideoMirrorShow(True)
    End Sub

    ''' <summary>Hides the self view (mirror) frame of the video window.</summary>
    Public Sub VideoMirrorStop()
        VideoMirrorShow(False)
    End Sub

    Private Sub VideoMirrorShow(ByVal boolShow As Boolean)
        Try
            If VideoWindow Is Nothing OrElse VideoWindow.IsDisposed Then Exit Sub
            VideoWindow.CMShowMirror.Checked = boolShow
            VideoWindow.custSend.Visible = boolShow
            VideoWindow.lblSend.Visible = boolShow
            VideoWindow.lblSIPSend.Visible = boolShow
            VideoWindow.SetOptimalSize()
        Catch
        End Try
    End Sub

#End Region

#Region "Area codes"

    ''' <summary>
    ''' Loads the area codes of the own country (CC_TLD.TXT entry of SettingsBS.strCountryCode, file
    ''' PPL_Areacodes_[TLD].txt in appPathData) into SolvoLioLocatorService, for the countries it knows.
    ''' </summary>
    Public Sub read_areacode()
        Dim eCountry As SolvoLioLocatorService.enumCountry
        Try
            read_CountryCodesAndTopLevelDomains()
            For Each NumberPlan As SolvoLioLocatorService.clsNumberPlan In garrListAreaCodeDomains
                If NumberPlan.CountryCode.Replace("+", "") = OwnCountryCode() Then
                    If [Enum].TryParse(NumberPlan.TopLevelDomain.ToUpper, eCountry) Then
                        If Locator().garrListAreaCode(eCountry) Is Nothing Then Locator().garrListAreaCode(eCountry) = New ArrayList
                        Locator().read_areacode("PPL_Areacodes_" & NumberPlan.TopLevelDomain.ToUpper & ".txt", eCountry)
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            log_add("FILE", "read_areacode: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Buddy field"

    ''' <summary>
    ''' Icons and photo of one buddy cell: the call-state icon is shown when buddies use icons
    ''' (blfuseiconvar), the ACD check box when the buddy has an ACD group, and the photo
    ''' (PicturePathName) as the cell's foreground picture when BuddyPhotoBehaviour is 1 or 2
    ''' (0 hides it, 3 and 4 show it only while the mouse is over the cell).
    ''' </summary>
    Public Sub Buddy_SetIconsAndPictureVisibilitySingle(ByVal Buddy As AllBuddies.strucBuddy)
        Dim BuddyPanel As CustomPanelControl.CustomPanel
        Dim BuddyImage As System.Drawing.Image = Nothing
        Try
            If Buddy Is Nothing OrElse Buddy.CellListIndex < 0 Then Exit Sub
            MainWindow.CellPicCallState(Buddy.CellListIndex).Visible = SettingsBS.blfuseiconvar
            MainWindow.CellCheckACD(Buddy.CellListIndex).Visible = (Buddy.ACDgroup.Trim.Length > 0)
            BuddyPanel = CType(MainWindow.CellPanelList(Buddy.CellListIndex), CustomPanelControl.CustomPanel)
            Select Case SettingsBS.BuddyPhotoBehaviour
                Case 1, 2
                    If Buddy.PhonebookData.PicturePathName.Length > 0 Then
                        Try
                            BuddyImage = clsGeneral.LoadImage(Buddy.PhonebookData.PicturePathName)
                        Catch
                        End Try
                    End If
                    BuddyPanel.ForeGroundImage = BuddyImage
                Case Else
                    BuddyPanel.ForeGroundImage = Nothing
            End Select
            BuddyPanel.Invalidate()
        Catch
        End Try
    End Sub

    ''' <summary>Buddy_SetIconsAndPictureVisibilitySingle for every buddy of the buddy list that has a cell.</summary>
    Public Sub Buddy_SetIconsAndPictureVisibilityAll()
        Try
            For Each GroupNode As TreeNode In MainWindow.BuddyTreeView.Nodes
                For Each BuddyNode As TreeNode In GroupNode.Nodes
                    If TypeOf BuddyNode.Tag Is AllBuddies.strucBuddy Then Buddy_SetIconsAndPictureVisibilitySingle(CType(BuddyNode.Tag, AllBuddies.strucBuddy))
                Next
            Next
        Catch
        End Try
    End Sub

#End Region

End Module
