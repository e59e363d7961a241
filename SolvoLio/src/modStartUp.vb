''' <summary>
''' Runs the client's start-up steps. Each Start_ routine reads the shared SettingsBS values and
''' applies them to the main and buddy windows, timers, devices, server requests and helper objects,
''' and most steps catch their own exceptions so one failing step does not stop the rest.
''' Upgrade_BLF and Upgrade_Phonebook turn older stored buddy lists and phonebook files into
''' phonebooks queued in colPhonebooksToBeInitialize, which Start_LoadAllPhonebooks later drains, so
''' they must run before it. Start_OtherParameters calls several other routines and writes the
''' calendar flag into BuddyIconMask, which Start_OutlookCalendarTimer reads. Update_Timer is
''' created here, and its handler rebuilds the update window once a day.
''' </summary>
Module modStartUp

    ''' <summary>
    ''' Public upgrade flag; no routine in this module reads or sets it.
    ''' </summary>
    Public UpgradeMode As Boolean
    ''' <summary>
    ''' Set to True by Start_LoadAsychPhonebooks just before the asynchronous Outlook phonebook load
    ''' starts, and passed to that load.
    ''' </summary>
    Public gStartUp As Boolean = False
    Public UpdateThread As Threading.Thread

    ''' <summary>
    ''' Declared WithEvents so Update_Timer_Tick below can handle its Tick. A Windows Forms timer
    ''' raises Tick on the UI thread, so the handler can create forms directly.
    ''' </summary>
    Public WithEvents Update_Timer As New Windows.Forms.Timer

    ''' <summary>
    ''' Restarts the embedded web server from the current settings. It can be called again after a
    ''' settings change because it first tears down any running instance.
    ''' </summary>
    Sub Start_WebServer()
        Try
            ' Any existing server is killed and released before a new one is built. If the new
            ' settings turn the server off, it stays stopped and WebServer remains Nothing.
            If (WebServer Is Nothing) = False Then
                WebServer.Kill()
                WebServer = Nothing
            End If
        Catch
        End Try
        Try
            ' Needs both the on flag and a port above zero. Main runs on the new instance at once,
            ' and if Main throws, WebServer still refers to that instance.
            If SettingsBS.WebServer And SettingsBS.WebServerPort > 0 Then
                WebServer = New clsWebServer
                WebServer.Main()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Starts the local video mirror when the mirror option is on and the protocol supports it.
    ''' Errors are swallowed.
    ''' </summary>
    Sub Start_VideoMirror()
        Try
            If SettingsBS.VideoShowMirrorvar Then
                ' Plain SIP is not listed, so with the option on only H323, H323V6 and SIPV6 start
                ' the mirror.
                Select Case protocolvar
                    Case enumProtocol.H323, enumProtocol.H323V6, enumProtocol.SIPV6
                        VideoMirrorStart()
                End Select
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server for the journal over the existing TCP connection. Any send failure is
    ''' swallowed, and this routine does not retry.
    ''' </summary>
    Sub Start_JournalServerRequest()
        Try
            ' The empty SIP case sends nothing. Every other protocol sends the request line below.
            Select Case protocolvar
                Case enumProtocol.SIP
                Case Else
                    ' The request is one comma-separated line ending in a carriage return. For
                    ' example, key K1, device 200 and server S1 give "GETJOURNAL,K1,200,S1"
                    ' followed by CR.
                    oTCPConnection.SocketClient.Send("GETJOURNAL," & strResponseKey & "," & _
                                                        SettingsBS.devicevar & "," & _
                                                        SettingsBS.servernamevar & _
                                                        vbCr)
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sends the central phonebook request for every protocol, in the same four-field,
    ''' CR-terminated format as the journal request but with the GETPHONEBOOKLDAP command.
    ''' </summary>
    Sub Start_PhonebookServerRequest_Central()
        Try
            oTCPConnection.SocketClient.Send("GETPHONEBOOKLDAP," & strResponseKey & "," & _
                                                        SettingsBS.devicevar & "," & _
                                                        SettingsBS.servernamevar & _
                                                         vbCr)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reconnects the Jabra headset object held on MainWindow. An empty strError means success, and
    ''' JabraErrorCounter counts failures that happen in a row.
    ''' </summary>
    Sub Start_Jabra()

        Dim strError As String = ""

        Try
            ' The old headset object is always disconnected and dropped first, so calling this
            ' with the feature turned off still tears down a running connection.
            If (MainWindow.Jabra Is Nothing) = False Then
                Try
                    MainWindow.Jabra.Disconnect()
                    MainWindow.Jabra = Nothing
                Catch

                End Try
            End If

            ' This Exit Sub and the one below leave before the logging block, so neither path logs
            ' anything or changes JabraErrorCounter.
            If Not SettingsBS.Jabra Then
                strError = "Jabra was not selected"
                Exit Sub
            End If

            ' Once more than five failures in a row have been counted, later calls stop trying.
            ' Only a successful connect resets the counter to zero.
            If MainWindow.JabraErrorCounter > 5 Then
                Exit Sub
            End If

            MainWindow.Jabra = New JabraForm
            MainWindow.Jabra.ApplicationName = ApplicationName
            MainWindow.Jabra.ApplicationVersion = My.Application.Info.Version
            MainWindow.Jabra.comboBoxDevice.Items.Clear()

            ' H323 and SIP use the SIP audio render terminal, while the V6 variants use the other
            ' terminal setting. Any other protocol leaves ApplicationDevice at its default.
            Select Case protocolvar
                Case enumProtocol.H323, enumProtocol.SIP
                    MainWindow.Jabra.ApplicationDevice = SettingsBS.SIPAudioRenderTerminalvar
                Case enumProtocol.H323V6, enumProtocol.SIPV6
                    MainWindow.Jabra.ApplicationDevice = SettingsBS.AudioRenderTerminalvar
            End Select

            ' Connect returns an error text, and an empty string counts as success. An exception
            ' anywhere in the setup is turned into its message here, so it is logged and counted
            ' like any other failure.
            strError = MainWindow.Jabra.Connect()

        Catch ex As Exception
            strError = ex.Message
        End Try

        Try
            ' A non-empty error increments the failure counter and logs the reason; success clears
            ' the counter.
            If strError.Length > 0 Then
                MainWindow.JabraErrorCounter += 1
                log_add("JABRA", "Jabra Headphones initiation failed: " & strError)
            Else
                MainWindow.JabraErrorCounter = 0
                log_add("JABRA", "Jabra Headphones initiation succeeded")
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Switches the auto-start timer on or off to match webdialervar, with a fixed 4 second
    ''' interval.
    ''' </summary>
    Sub Start_AutoStartConnection()

        Try
            AutoStart_Timer.Interval = 4000

            ' Stop and Enabled = False, or Enabled = True and Start, leave the timer in a matching
            ' state whichever way it was before.
            Select Case SettingsBS.webdialervar
                Case False
                    AutoStart_Timer.Stop()
                    AutoStart_Timer.Enabled = False
                Case True
                    AutoStart_Timer.Enabled = True
                    AutoStart_Timer.Start()
            End Select

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Requests the internal phonebook over the TCP connection; send failures are swallowed.
    ''' </summary>
    Sub Start_PhonebookServerRequest_Intern()

        Try

            ' With BPInternGetAllBooks set, a fifth field "1" is added. For example, the line
            ' becomes "GETPHONEBOOK,K1,200,S1,1" plus CR instead of "GETPHONEBOOK,K1,200,S1" plus
            ' CR.
            If SettingsBS.BPInternGetAllBooks Then
                oTCPConnection.SocketClient.Send("GETPHONEBOOK," & strResponseKey & "," & _
                                                    SettingsBS.devicevar & "," & _
                                                    SettingsBS.servernamevar & "," & "1" & _
                                                    vbCr)
            Else
                oTCPConnection.SocketClient.Send("GETPHONEBOOK," & strResponseKey & "," & _
                                                    SettingsBS.devicevar & "," & _
                                                    SettingsBS.servernamevar & _
                                                    vbCr)
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Marks start-up as active and hands that flag to the asynchronous Outlook phonebook load.
    ''' </summary>
    Sub Start_LoadAsychPhonebooks()

        gStartUp = True

        ' Start Load Phonebook asychron
        Books.AddAllOutlookBooksAsynchStart(gStartUp)

    End Sub

    ''' <summary>
    ''' Builds the phonebook list: first a result book, then every book queued in
    ''' colPhonebooksToBeInitialize (for example, by the Upgrade_ routines), and on a first run a
    ''' personal book.
    ''' </summary>
    Sub Start_LoadAllPhonebooks()

        Dim objPhonebook As New AllPhoneBooks.strucPhonebook

        ' The result book is always added first, named from resource text 1024, and is not read
        ' from any source here.
        objPhonebook.Name = arrRes(SettingsBS.resvar, 1024)
        objPhonebook.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook
        Books.AddBook(objPhonebook)

        Try

            ' One failing book ends the loop through the outer Catch, so books queued after it are
            ' not added.
            For Each objPhonebook In colPhonebooksToBeInitialize

                ' ISIS RDC Result book must be file based.
                '( because of searchbycriteria needs a working_data container and  not yet results)
                If objPhonebook.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook Then
                    ' Queued books marked as result books are stored as file books instead, as the
                    ' comment above explains.
                    objPhonebook.DataSource = AllPhoneBooks.enumDataSource.File
                End If

                Books.AddBook(objPhonebook)

                ' Both branches do the same thing: active books are read by GUID and then shown in
                ' the grid. Inactive books are added but not read.
                Select Case objPhonebook.DataSource
                    Case AllPhoneBooks.enumDataSource.CompanySearch, _
                                                     AllPhoneBooks.enumDataSource.CentralFile, _
                                                     AllPhoneBooks.enumDataSource.File, _
                                                     AllPhoneBooks.enumDataSource.OutlookPrivate, _
                                                     AllPhoneBooks.enumDataSource.GoogleContacts, _
                                                     AllPhoneBooks.enumDataSource.ResultPhonebook
                        If objPhonebook.Active Then
                            Books.ReadBook(objPhonebook.GUID)
                            Books.FillDataGrid(objPhonebook)
                        End If
                    Case Else
                        If objPhonebook.Active Then
                            Books.ReadBook(objPhonebook.GUID)
                            Books.FillDataGrid(objPhonebook)
                        End If
                End Select
            Next

        Catch
        End Try

        ' Create Personal Phonebook in Data Directory
        Try
            ' On a first run only, an empty file book named Personal with file name Personal.csv
            ' is added after the queued books.
            If firsttimerun Then
                objPhonebook = New AllPhoneBooks.strucPhonebook
                objPhonebook.DataSource = AllPhoneBooks.enumDataSource.File
                objPhonebook.FileName = "Personal.csv"
                objPhonebook.Name = "Personal"
                Books.AddBook(objPhonebook)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Loads the female first names list into gstrAllFemaleNames as one upper-case, comma-delimited
    ''' string.
    ''' </summary>
    Sub Start_ReadFemaleNames()

        Dim sr As IO.StreamReader = Nothing
        Dim strFIleName As String
        Dim strData As String
        Dim strFemaleNames As New ArrayList

        ' read FemaleNames --> AllFemaleNames from file
        Try
            strFIleName = appPath & "FemaleNames.txt"
            Try
                ' The True argument lets StreamReader detect the encoding from a byte order mark.
                ' If the file is missing or cannot be opened, the routine exits and
                ' gstrAllFemaleNames keeps its previous value.
                sr = New IO.StreamReader(strFIleName, True)
            Catch
                Exit Sub
            End Try
            strData = ""
            ' Each line is trimmed and upper-cased before it is stored. If reading fails, the
            ' Catch below closes the reader, and the names collected so far are still joined.
            Do While (strData Is Nothing) = False
                strData = sr.ReadLine()
                strData = strData.Trim
                If (strData Is Nothing) = False Then strFemaleNames.Add(strData.ToUpper)
            Loop
            sr.Close()
        Catch
            Try
                sr.Close()
            Catch
            End Try
        End Try

        ' add Female Names to the global array
        Try
            ' Commas are added at both ends so each name is enclosed by commas. For example, lines
            ' "Eva" and "Mia" give ",EVA,MIA,", and a caller can search for ",NAME," without
            ' matching part of a longer name.
            gstrAllFemaleNames = Join(strFemaleNames.ToArray, ",")
            gstrAllFemaleNames = "," & gstrAllFemaleNames & ","
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Starts the 10 second calendar check timer, then starts or cancels the calendar visibility
    ''' worker depending on the third character of BuddyIconMask.
    ''' </summary>
    Sub Start_OutlookCalendarTimer()

        Try
            ' Interval is in milliseconds, so 10000 means one tick every 10 seconds.
            OutlookCalendarCheck_Timer.Interval = 10000
            OutlookCalendarCheck_Timer.Enabled = True
            OutlookCalendarCheck_Timer.Start()
        Catch
        End Try

        Try
            Try
                ' The third mask character is written by Start_OtherParameters from
                ' outlookcalendaractivevar. If the mask is shorter than three characters, Mid
                ' returns an empty string and the Else branch cancels the worker.
                If Mid(SettingsBS.BuddyIconMask, 3, 1) = "1" Then

                    ' If the current worker is still running, the routine leaves it running and
                    ' does not start a second one.
                    If MainWindow.OutlookCalendarVisibilityBackGroundWorker.IsBusy Then Exit Sub

                    ' wait until backgroundworkercomplete wait max 3 sec
                    Try
                        Dim dblStart As Double = DateAndTime.Timer
                        Do While ((DateAndTime.Timer - dblStart) < 3) And MainWindow.OutlookCalendarVisibilityBackGroundWorker.IsBusy = True
                            Threading.Thread.Sleep(10)
                            Application.DoEvents()
                        Loop
                    Catch
                    End Try
                    ' A new BackgroundWorker is created on each start, with cancellation and
                    ' progress reporting enabled so the later CancelAsync call and progress
                    ' reports work on it.
                    MainWindow.OutlookCalendarVisibilityBackGroundWorker = New System.ComponentModel.BackgroundWorker
                    MainWindow.OutlookCalendarVisibilityBackGroundWorker.WorkerSupportsCancellation = True
                    MainWindow.OutlookCalendarVisibilityBackGroundWorker.WorkerReportsProgress = True
                    MainWindow.OutlookCalendarVisibilityBackGroundWorker.RunWorkerAsync()
                Else
                    ' CancelAsync only sets a cancellation request on a worker that supports it;
                    ' the worker's own code has to check that request.
                    MainWindow.OutlookCalendarVisibilityBackGroundWorker.CancelAsync()
                End If
            Catch
            End Try
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Configures up to three global hotkeys from stored key codes. A hotkey whose code is empty is
    ''' left unchanged.
    ''' </summary>
    Sub Start_Hotkeys()

        Try
            If SettingsBS.hotkeycodevar.Length > 0 Then
                MainWindow.Hotkey1.Altkey = False
                MainWindow.Hotkey1.ShiftKey = False
                ' Alt and Shift are always cleared, and any non-zero value in the stored shift
                ' setting turns on the Control modifier. The same rule applies to all three
                ' hotkeys.
                MainWindow.Hotkey1.ControlKey = (SettingsBS.hotkeyshiftvar <> 0)
                MainWindow.Hotkey1.HotKey = clsGeneral.ConvertToKeyValue(SettingsBS.hotkeycodevar)
            End If
            If SettingsBS.hotkeycodeclearvar.Length > 0 Then
                MainWindow.Hotkey2.Altkey = False
                MainWindow.Hotkey2.ShiftKey = False
                MainWindow.Hotkey2.ControlKey = (SettingsBS.hotkeyshiftclearvar <> 0)
                MainWindow.Hotkey2.HotKey = clsGeneral.ConvertToKeyValue(SettingsBS.hotkeycodeclearvar)
            End If
            If SettingsBS.hotkeycodetransfervar.Length > 0 Then
                MainWindow.Hotkey3.Altkey = False
                MainWindow.Hotkey3.ShiftKey = False
                MainWindow.Hotkey3.ControlKey = (SettingsBS.hotkeyshifttransfervar <> 0)
                MainWindow.Hotkey3.HotKey = clsGeneral.ConvertToKeyValue(SettingsBS.hotkeycodetransfervar)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets up the DDE helper and the call protocol registry keys, but only when DDE scripting is
    ''' on or a Web phonebook exists.
    ''' </summary>
    Sub Start_DDE()

        If SettingsBS.ddescriptactivevar Or Books.isBookTypeAvailable(AllPhoneBooks.enumDataSource.Web) Then

            Try
                ' The helper object is created once and reused on later calls.
                If (oDDEHelper Is Nothing) Then oDDEHelper = New BackStage_DDEHelper.clsDDEHelperClass
            Catch
            End Try

            ' Failure to create the helper is logged, but the registry keys below are still
            ' written.
            If (oDDEHelper Is Nothing) Then log_add("DDE", "Cannot initiate DDEHelper.exe")
            SetRegistryKeysForCallTo()
            SetRegistryKeysForWtai()

        End If

    End Sub

    ''' <summary>
    ''' Replaces the four buddy-state icons with user image files and sets the four state colours,
    ''' falling back to built-in icons and fixed default colours.
    ''' </summary>
    Sub Start_BuddyLoadIconsAndColors()

        '--- BLF icons individual
        MainWindow.ImageListGeneral15_Buddy.Images.RemoveByKey("BUTTONGREY")
        ' Each icon key is removed first so Add does not create a duplicate. If the user file at
        ' the given blficon index cannot be loaded, the image with the same key from
        ' ImageListGeneral15 is used. Indexes are 1 grey, 2 red, 3 yellow and 4 red2.
        Try
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONGREY", Image.FromFile(SettingsBS.blficon(1)))
        Catch ex As Exception
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONGREY", MainWindow.ImageListGeneral15.Images("BUTTONGREY"))
        End Try

        MainWindow.ImageListGeneral15_Buddy.Images.RemoveByKey("BUTTONRED")
        Try
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONRED", Image.FromFile(SettingsBS.blficon(2)))
        Catch ex As Exception
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONRED", MainWindow.ImageListGeneral15.Images("BUTTONRED"))
        End Try

        MainWindow.ImageListGeneral15_Buddy.Images.RemoveByKey("BUTTONRED2")
        Try
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONRED2", Image.FromFile(SettingsBS.blficon(4)))
        Catch ex As Exception
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONRED2", MainWindow.ImageListGeneral15.Images("BUTTONRED2"))
        End Try

        MainWindow.ImageListGeneral15_Buddy.Images.RemoveByKey("BUTTONYELLOW")
        Try
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONYELLOW", Image.FromFile(SettingsBS.blficon(3)))
        Catch ex As Exception
            MainWindow.ImageListGeneral15_Buddy.Images.Add("BUTTONYELLOW", MainWindow.ImageListGeneral15.Images("BUTTONYELLOW"))
        End Try

        '--- Color of BLF
        Try
            ' A stored value above zero is converted with ColorFromRGBvalue; zero or less keeps
            ' the default, so 0 always means default here. For example, 255 is converted, while 0
            ' gives IndianRed. Red2 and yellow both default to Gold.
            If SettingsBS.blfcolor(2) > 0 Then
                Buddies.gCOLORRED = clsGeneral.ColorFromRGBvalue(Val(SettingsBS.blfcolor(2)))
            Else
                Buddies.gCOLORRED = Color.IndianRed
            End If
        Catch
        End Try

        Try
            If SettingsBS.blfcolor(4) > 0 Then
                Buddies.gCOLORRED2 = clsGeneral.ColorFromRGBvalue(Val(SettingsBS.blfcolor(4)))
            Else
                Buddies.gCOLORRED2 = Color.Gold
            End If
        Catch
        End Try

        Try
            If SettingsBS.blfcolor(3) > 0 Then
                Buddies.gCOLORYELLOW = clsGeneral.ColorFromRGBvalue(Val(SettingsBS.blfcolor(3)))
            Else
                Buddies.gCOLORYELLOW = Color.Gold
            End If
        Catch
        End Try

        Try
            If SettingsBS.blfcolor(1) > 0 Then
                Buddies.gCOLORGREY = clsGeneral.ColorFromRGBvalue(Val(SettingsBS.blfcolor(1)))
            Else
                Buddies.gCOLORGREY = Color.WhiteSmoke
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Fills empty predefined info slots 0 to 6 with default texts, choosing the texts and format
    ''' digits by the value LanguageDefault returns. Slots that already hold text are left alone.
    ''' </summary>
    Sub Start_InitiatePredefinedInfos()

        Dim intARI2 As Integer = 0

        Try
            ' If LanguageDefault throws, intARI2 stays 0 and every slot uses the Case Else
            ' defaults.
            intARI2 = clsGeneral.LanguageDefault()
        Catch
        End Try

        ' One Try covers all seven slots, so an exception in one slot, for example a missing array
        ' element, leaves the later slots unfilled.
        Try
            ' Each slot stores three parallel values: the text, a format digit, and Complete,
            ' which is the digit, " - " and the text. For example, slot 1 with language 1 gets
            ' resource text 161 with format "2", giving "2 - " and that text.
            If SettingsBS.strFixedInfo(0).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(0) = arrRes(SettingsBS.resvar, 160)
                        SettingsBS.strFixedInfoFormat(0) = "1"
                        SettingsBS.strFixedInfoComplete(0) = "1 - " & arrRes(SettingsBS.resvar, 160)

                    Case 3
                        SettingsBS.strFixedInfo(0) = arrRes(SettingsBS.resvar, 162)
                        SettingsBS.strFixedInfoFormat(0) = "1"
                        SettingsBS.strFixedInfoComplete(0) = "1 - " & arrRes(SettingsBS.resvar, 162)

                    Case Else
                        SettingsBS.strFixedInfo(0) = arrRes(SettingsBS.resvar, 160)
                        SettingsBS.strFixedInfoFormat(0) = "1"
                        SettingsBS.strFixedInfoComplete(0) = "1 - " & arrRes(SettingsBS.resvar, 160)

                End Select
            End If
            ' Language 3 uses a different order of resource texts from the others. Case Else
            ' matches 1, 2, 4 and 5 in texts but uses format "0" instead of "2" in slots 1, 4, 5
            ' and 6.
            If SettingsBS.strFixedInfo(1).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(1) = arrRes(SettingsBS.resvar, 161)
                        SettingsBS.strFixedInfoFormat(1) = "2"
                        SettingsBS.strFixedInfoComplete(1) = "2 - " & arrRes(SettingsBS.resvar, 161)

                    Case 3
                        SettingsBS.strFixedInfo(1) = arrRes(SettingsBS.resvar, 160)
                        SettingsBS.strFixedInfoFormat(1) = "1"
                        SettingsBS.strFixedInfoComplete(1) = "1 - " & arrRes(SettingsBS.resvar, 160)

                    Case Else
                        SettingsBS.strFixedInfo(1) = arrRes(SettingsBS.resvar, 161)
                        SettingsBS.strFixedInfoFormat(1) = "0"
                        SettingsBS.strFixedInfoComplete(1) = "0 - " & arrRes(SettingsBS.resvar, 161)

                End Select
            End If
            If SettingsBS.strFixedInfo(2).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(2) = arrRes(SettingsBS.resvar, 162)
                        SettingsBS.strFixedInfoFormat(2) = "1"
                        SettingsBS.strFixedInfoComplete(2) = "1 - " & arrRes(SettingsBS.resvar, 162)

                    Case 3
                        SettingsBS.strFixedInfo(2) = arrRes(SettingsBS.resvar, 163)
                        SettingsBS.strFixedInfoFormat(2) = "1"
                        SettingsBS.strFixedInfoComplete(2) = "1 - " & arrRes(SettingsBS.resvar, 163)

                    Case Else
                        SettingsBS.strFixedInfo(2) = arrRes(SettingsBS.resvar, 162)
                        SettingsBS.strFixedInfoFormat(2) = "1"
                        SettingsBS.strFixedInfoComplete(2) = "1 - " & arrRes(SettingsBS.resvar, 162)

                End Select
            End If
            If SettingsBS.strFixedInfo(3).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(3) = arrRes(SettingsBS.resvar, 163)
                        SettingsBS.strFixedInfoFormat(3) = "1"
                        SettingsBS.strFixedInfoComplete(3) = "1 - " & arrRes(SettingsBS.resvar, 163)

                    Case 3
                        SettingsBS.strFixedInfo(3) = arrRes(SettingsBS.resvar, 161)
                        SettingsBS.strFixedInfoFormat(3) = "0"
                        SettingsBS.strFixedInfoComplete(3) = "0 - " & arrRes(SettingsBS.resvar, 161)

                    Case Else
                        SettingsBS.strFixedInfo(3) = arrRes(SettingsBS.resvar, 163)
                        SettingsBS.strFixedInfoFormat(3) = "1"
                        SettingsBS.strFixedInfoComplete(3) = "1 - " & arrRes(SettingsBS.resvar, 163)

                End Select
            End If
            If SettingsBS.strFixedInfo(4).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(4) = arrRes(SettingsBS.resvar, 164)
                        SettingsBS.strFixedInfoFormat(4) = "2"
                        SettingsBS.strFixedInfoComplete(4) = "2 - " & arrRes(SettingsBS.resvar, 164)

                    Case 3
                        SettingsBS.strFixedInfo(4) = arrRes(SettingsBS.resvar, 165)
                        SettingsBS.strFixedInfoFormat(4) = "0"
                        SettingsBS.strFixedInfoComplete(4) = "0 - " & arrRes(SettingsBS.resvar, 165)

                    Case Else
                        SettingsBS.strFixedInfo(4) = arrRes(SettingsBS.resvar, 164)
                        SettingsBS.strFixedInfoFormat(4) = "0"
                        SettingsBS.strFixedInfoComplete(4) = "0 - " & arrRes(SettingsBS.resvar, 164)

                End Select
            End If
            If SettingsBS.strFixedInfo(5).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(5) = arrRes(SettingsBS.resvar, 165)
                        SettingsBS.strFixedInfoFormat(5) = "2"
                        SettingsBS.strFixedInfoComplete(5) = "2 - " & arrRes(SettingsBS.resvar, 165)

                    Case 3
                        SettingsBS.strFixedInfo(5) = arrRes(SettingsBS.resvar, 164)
                        SettingsBS.strFixedInfoFormat(5) = "0"
                        SettingsBS.strFixedInfoComplete(5) = "0 - " & arrRes(SettingsBS.resvar, 164)

                    Case Else
                        SettingsBS.strFixedInfo(5) = arrRes(SettingsBS.resvar, 165)
                        SettingsBS.strFixedInfoFormat(5) = "0"
                        SettingsBS.strFixedInfoComplete(5) = "0 - " & arrRes(SettingsBS.resvar, 165)

                End Select
            End If
            ' Slot 6 never gets text, only a format digit, so its Complete value is just the digit
            ' and " - ".
            If SettingsBS.strFixedInfo(6).Length = 0 Then
                Select Case intARI2
                    Case 1, 2, 4, 5
                        SettingsBS.strFixedInfo(6) = ""
                        SettingsBS.strFixedInfoFormat(6) = "2"
                        SettingsBS.strFixedInfoComplete(6) = "2 - "

                    Case 3
                        SettingsBS.strFixedInfo(6) = ""
                        SettingsBS.strFixedInfoFormat(6) = "0"
                        SettingsBS.strFixedInfoComplete(6) = "0 - "

                    Case Else
                        SettingsBS.strFixedInfo(6) = ""
                        SettingsBS.strFixedInfoFormat(6) = "0"
                        SettingsBS.strFixedInfoComplete(6) = "0 - "

                End Select
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies most remaining settings: starts timers, creates tone, TAPI and update objects,
    ''' rewrites stored help and update addresses, sets menu and toolbar check states, then calls
    ''' Start_AutoStartConnection and Start_WebServer and prepares the SMS port settings.
    ''' </summary>
    Sub Start_OtherParameters()

        ' start monitor configurationfile
        Try
            ' The add-in file timer ticks once a second, and the profile check timer below every
            ' 10 seconds.
            MainWindow.AddInFileRead_timer.Interval = 1000
            MainWindow.AddInFileRead_timer.Enabled = True
            MainWindow.AddInFileRead_timer.Start()
        Catch
        End Try

        '*** Start Timer for Profile check (new profile must be read from the network)
        Try
            timer_ProfileCheck.Interval = 10000
            timer_ProfileCheck.Start()
        Catch
        End Try

        'Voice recording
        Try
            ' The recording timer gets a 60 second interval but stays disabled here. Only the menu
            ' check and the toolbar colour follow VoiceRecOnOff.
            VoiceRecording_Timer.Interval = 60000
            VoiceRecording_Timer.Enabled = False
            MainWindow.Comm_Strip1Recording.Checked = SettingsBS.VoiceRecOnOff
            If SettingsBS.VoiceRecOnOff Then
                MainWindow.PhoneControlToolStrip_Recording.ForeColor = GUIColorChecked
            Else
                MainWindow.PhoneControlToolStrip_Recording.ForeColor = GUIColorText1
            End If
        Catch
        End Try

        'Tones will be played with phone device
        Try
            ' A new clsTones is created on every call, and each tone setting string is converted
            ' with ToneData_StringToVariable. If one conversion throws, the tones after it are not
            ' set.
            goTones = New clsTones
            goTones.ToneRingback = goTones.ToneData_StringToVariable(SettingsBS.ToneRingback)
            goTones.ToneBusy = goTones.ToneData_StringToVariable(SettingsBS.ToneBusy)
            goTones.ToneRinging = goTones.ToneData_StringToVariable(SettingsBS.ToneRinging)
        Catch ex As Exception
        End Try

        'TAPI with outside manufactured modems
        Try
            ' TAPI is a bit in the Feature mask, tested with And. The modem object is created only
            ' once.
            If SettingsBS.Feature And EnumFeature.TAPI Then If goTAPIModem Is Nothing Then goTAPIModem = New clsTAPIModem
        Catch
        End Try

        'Make sure H323 settings are setup in the registry for the TSP
        Select Case protocolvar
            ' For H323V6 and SIPV6, the H323 registry values are rewritten only when they differ
            ' from the settings, and a message box appears if writing fails. This block has no
            ' Try, so an exception here reaches the caller and the steps below do not run.
            Case enumProtocol.H323V6, enumProtocol.SIPV6
                If H323WindowsDiffersFromBSSettings() Then
                    If SetRegistryKeysForH323() = False Then
                        MsgBox(arrRes(SettingsBS.resvar, 1186).Replace("xx1", vbNewLine))
                    End If
                End If
        End Select

        '*** Start Update Timer if requested
        Try
            ' 86,400,000 ms is 24 hours. The timer runs even when updates are off, and its tick
            ' handler checks UpdateOn and UpdateMode.
            Update_Timer.Interval = 86400000
            Update_Timer.Enabled = True
            Update_Timer.Start()
            ' With background updates on, any existing update window is disposed and a new
            ' UpdateForm is created now, without waiting for the first daily tick.
            If SettingsBS.UpdateOn Then
                If SettingsBS.UpdateMode = enumUpdateMode.Background Then
                    If (UpdateWindow Is Nothing) = False Then
                        Try
                            UpdateWindow.Dispose()
                        Catch
                        End Try
                    End If
                    UpdateWindow = New UpdateForm
                End If
            End If
        Catch
        End Try

        Try
            MainWindow.NotifyIconMain.Icon = MyIcon
            MainWindow.NotifyIconMain.BalloonTipIcon = ToolTipIcon.Info
            MainWindow.NotifyIconMain.BalloonTipTitle = ApplicationName
            MainWindow.NotifyIconMain.BalloonTipText = ""
        Catch
        End Try

        ' The empty predefined info slots must be filled before load_InfoPredefined runs on the
        ' next line.
        Start_InitiatePredefinedInfos()

        load_InfoPredefined()

        ' Adjust BS 7.0 help to BS 7.1 help
        Try
            ' These address rewrites run in sequence and each maps one exact stored value to the
            ' next form. A value in the oldest form therefore moves through every step to the
            ' newest form in one call, while any other value, such as a custom address, is left
            ' unchanged.
            Select Case SettingsBS.URLHelp
                Case "http://en-ssp.oldportal.example/publish/bp/apps/BackStage/Online/Platinum/Help/Help[LANGUAGE]/index.html"
                    SettingsBS.URLHelp = "http://en-ssp.oldportal.example/publish/bp/apps/BackStage/Online/Platinum/Help/BSPL[LANGUAGE]_html/index.html"
            End Select
            Select Case SettingsBS.URLHelp
                Case "http://en-ssp.oldportal.example/publish/bp/apps/BackStage/Online/Platinum/Help/Help[LANGUAGE]/index.html", _
                     "http://en-ssp.oldportal.example/publish/bp/apps/BackStage/Online/Platinum/Help/BSPL[LANGUAGE]_html/index.html"
                    SettingsBS.URLHelp = "http://www.updateserver.example/apps/BackStage/Online/Platinum/Help/BSPL[LANGUAGE]_html/index.html"
            End Select

        Catch
        End Try

        Try
            ' The update address is rewritten in the same exact-match chain as the help address.
            Select Case SettingsBS.URLUpdate
                Case "http://en-ssp.oldportal.example/publish/bp/apps/BackStage/Online/Platinum/Update/Update.xml"
                    SettingsBS.URLUpdate = "http://www.updateserver.example/apps/BackStage/Online/Platinum/Update/Update.xml"
            End Select

        Catch
        End Try

        ' Adjust BS 7.1 help to BS 11 help
        Try
            ' The second step in the chain; it only matches what the step above produces.
            Select Case SettingsBS.URLHelp
                Case "http://www.updateserver.example/apps/BackStage/Online/Platinum/Help/BSPL[LANGUAGE]_html/index.html"
                    SettingsBS.URLHelp = "http://www.updateserver.example/apps/BackStage/Online/Platinum11/Help/BSPL[LANGUAGE]_html/index.html"
            End Select
            Select Case SettingsBS.URLUpdate
                Case "http://www.updateserver.example/apps/BackStage/Online/Platinum/Update/Update.xml"
                    SettingsBS.URLUpdate = "http://www.updateserver.example/apps/BackStage/Online/Platinum11/Update/Update.xml"
            End Select

        Catch
        End Try

        ' Adjust BS 11 help to SolvoLio help
        Try
            ' The last step in the chain, leading to the current help and update addresses.
            Select Case SettingsBS.URLHelp
                Case "http://www.updateserver.example/apps/BackStage/Online/Platinum11/Help/BSPL[LANGUAGE]_html/index.html"
                    SettingsBS.URLHelp = "http://www.updateserver.example/apps/RemoteAgent/Online/SolvoLio/Help/[LANGUAGE]/index.html"
            End Select
            Select Case SettingsBS.URLUpdate
                Case "http://www.updateserver.example/apps/BackStage/Online/Platinum11/Update/Update.xml"
                    SettingsBS.URLUpdate = "http://www.updateserver.example/apps/RemoteAgent/Online/SolvoLio/Update/Update.xml"
            End Select
        Catch
        End Try

        'Mark Outlook Calendar with ",1"
        Try
            ' This sets the third character of BuddyIconMask that Start_OutlookCalendarTimer
            ' reads. The Mid statement replaces characters in place without changing the length,
            ' so a mask shorter than three characters makes it fail, and the Catch leaves the mask
            ' unchanged.
            If SettingsBS.outlookcalendaractivevar Then
                Mid(SettingsBS.BuddyIconMask, 3, 1) = "1"
            Else
                Mid(SettingsBS.BuddyIconMask, 3, 1) = "0"
            End If
        Catch
        End Try

        Try
            ' The value is padded with "0" to at least three characters before it is read. For
            ' example, "1" becomes "100", which checks only Search_InString. These checks are only
            ' ever set to True, never cleared here.
            SettingsBS.BuddySearchParameter = SettingsBS.BuddySearchParameter.PadRight(3, "0"c)
            If SettingsBS.BuddySearchParameter.Substring(0, 1) = "1" Then
                MainWindow.Search_InString.Checked = True
            End If
            If SettingsBS.BuddySearchParameter.Substring(1, 1) = "1" Then
                MainWindow.Search_MatchCase.Checked = True
            End If
            If SettingsBS.BuddySearchParameter.Substring(2, 1) = "1" Then
                MainWindow.Search_Immediate.Checked = True
            End If
            MainWindow.Search_BestMatch.Checked = SettingsBS.LookupSubstringvar
        Catch
        End Try

        'If Business Profession, read powerdialer account list
        Try
            ' When the power dialer feature bit is set, the account list is read and the panel is
            ' shown at its stored height. Setting MaximumSize to 0,0 removes any size limit so
            ' that height can take effect. Without the feature bit, nothing in this block runs.
            If SettingsBS.Feature And EnumFeature.POWERDIALER Then
                setFeatureGlobal(EnumFeature.POWERDIALER, True)
                read_powerdialer("POWERDIALER.TXT")
                MainWindow.View_IntegratePowerDialer.Checked = SettingsBS.PowerDialer
                If SettingsBS.PowerDialer Then
                    MainWindow.PanelM2.MaximumSize = New System.Drawing.Size(0, 0)
                    MainWindow.PanelM2.Height = SettingsBS.PowerDialerSplitterBar
                Else
                    MainWindow.PanelM2.Height = 0
                End If
                PowerDialerSetButtonsVisibility()
                MainWindow.PowerDialerGridView.Invalidate()
            End If
        Catch
        End Try

        ' Enable or disable journal icons
        Try
            ' The three menu items act as one choice: exactly one is checked for phone, device or
            ' file playback. With noplay, the items keep their current state.
            Select Case SettingsBS.messageplaytypevar
                Case enumPlay.noplay
                Case enumPlay.phoneplay
                    MainWindow.CMS_Journal_VoicePlaySelect1.Checked = True
                    MainWindow.CMS_Journal_VoicePlaySelect2.Checked = False
                    MainWindow.CMS_Journal_VoicePlaySelect3.Checked = False
                Case enumPlay.deviceplay
                    MainWindow.CMS_Journal_VoicePlaySelect1.Checked = False
                    MainWindow.CMS_Journal_VoicePlaySelect2.Checked = True
                    MainWindow.CMS_Journal_VoicePlaySelect3.Checked = False
                Case enumPlay.fileplay
                    MainWindow.CMS_Journal_VoicePlaySelect1.Checked = False
                    MainWindow.CMS_Journal_VoicePlaySelect2.Checked = False
                    MainWindow.CMS_Journal_VoicePlaySelect3.Checked = True
            End Select
        Catch
        End Try

        Try
            ' Reads two flag characters. Substring throws if the string is too short, so a
            ' one-character value sets the first item and then stops in the Catch, and an empty
            ' value changes neither item.
            If SettingsBS.MSUControlSlavevar.Substring(0, 1) = "1" Then
                MainWindow.Comm_Strip1MSUDial.Checked = True
            Else
                MainWindow.Comm_Strip1MSUDial.Checked = False
            End If
            If SettingsBS.MSUControlSlavevar.Substring(1, 1) = "1" Then
                MainWindow.Comm_Strip1MSUAnswer.Checked = True
            Else
                MainWindow.Comm_Strip1MSUAnswer.Checked = False
            End If
        Catch
        End Try

        Try
            ' Each position of toolbarviewvar is one toolbar button's flag, from 2 to 14. Mid
            ' returns an empty string past the end, so a short string leaves the remaining buttons
            ' unchecked. For example, "01100000000001" checks Hold, Conference and Mailbox.
            If Mid(SettingsBS.toolbarviewvar, 14, 1) = "1" Then
                MainWindow.Toolbar_Strip1Mailbox.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 11, 1) = "1" Then
                MainWindow.Toolbar_Strip1MSUDial.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 12, 1) = "1" Then
                MainWindow.Toolbar_Strip1MSUAnswer.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 13, 1) = "1" Then
                MainWindow.Toolbar_Strip1MSUTransfer.Checked = True
            End If

            If Mid(SettingsBS.toolbarviewvar, 2, 1) = "1" Then
                MainWindow.Toolbar_Strip1Hold.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 8, 1) = "1" Then
                MainWindow.Toolbar_Strip1Deflect.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 9, 1) = "1" Then
                MainWindow.Toolbar_Strip1DTMF.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 3, 1) = "1" Then
                MainWindow.Toolbar_Strip1Conference.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 7, 1) = "1" Then
                MainWindow.Toolbar_Strip1Pickup.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 4, 1) = "1" Then
                MainWindow.Toolbar_Strip1Callback.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 5, 1) = "1" Then
                MainWindow.Toolbar_Strip1Campon.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 6, 1) = "1" Then
                MainWindow.Toolbar_Strip1Intrusion.Checked = True
            End If
            If Mid(SettingsBS.toolbarviewvar, 10, 1) = "1" Then
                MainWindow.Toolbar_Strip1Recording.Checked = True
            End If
        Catch
        End Try

        Try
            ' Button enabled states are computed and then written for the currently selected
            ' communication.
            ButtonEnabledCheck(Communications.GetSelected)
            ButtonEnabledWrite(Communications.GetSelected)
        Catch
        End Try

        Start_AutoStartConnection()

        Try
            ' The setting is in seconds, so 5 gives 5000 ms. A value that gives an interval of
            ' zero or less makes the timer reject it, and the Catch leaves the previous interval.
            RingPlay_Timer.Interval = (SettingsBS.RingPeriodvar * 1000)
        Catch ex As Exception
        End Try

        Try
            read_areacode()
        Catch ex As Exception
        End Try

        Start_WebServer()

        Try
            ' If reading the port fails or the port is 0, the port is set to 1; if reading the
            ' parameters fails, they default to "n,8,1". These values are set before the SMS read
            ' timer starts.
            commportvar = SettingsBS.SMSSerialPortvar
        Catch
            commportvar = 1
        End Try
        If commportvar = 0 Then commportvar = 1
        Try
            commparametervar = SettingsBS.commparametervar
        Catch
            commparametervar = "n,8,1"
        End Try

        SMSInitiateReadMessageTimer()


    End Sub

    ''' <summary>
    ''' When device or server is missing, opens the login window, searches for a server, requests
    ''' its device list, and logs on automatically when a device matches the Windows user name.
    ''' </summary>
    Sub Start_EnterDeviceAndComputer()

        Dim objstrucDeviceList As clsstrucDeviceList = Nothing
        Dim strPassword As String

        Try
            ' Runs only if either value is empty; with both set, this routine does nothing.
            If SettingsBS.devicevar.Length = 0 Or SettingsBS.servernamevar.Length = 0 Then
                LoginWindow = New LoginForm1
                LoginWindow.Show()
                LoginWindow.TopMost = True
                ' Clicking the detect button starts the server search. The loop then polls up to 5
                ' seconds in 100 ms steps for BSServerList to fill, and DoEvents keeps the message
                ' loop running meanwhile.
                LoginWindow.Protocol_cmdDetectBSServer.PerformClick()
                Dim dblStart As Double = DateAndTime.Timer
                Do While ((DateAndTime.Timer - dblStart) < 5) And BSServerList.Count = 0
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Loop
                If BSServerList.Count > 0 Then
                    LoginWindow.Protocol_cboTSAPIServer.Items.Clear()
                    DeviceList.Clear()
                    ' The device list request goes by UDP to port 2621 of the first server found,
                    ' and DeviceList is then polled the same way for up to 5 seconds.
                    UDP1.UDP_Send(BSServerList.Item(0), 2621, "GETDEVICELIST")
                    dblStart = DateAndTime.Timer
                    Do While ((DateAndTime.Timer - dblStart) < 5) And DeviceList.Count = 0
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Loop
                End If
                If DeviceList.Count > 0 Then
                    Try
                        ' My.User.Name is the current Windows user. If no matching device is
                        ' found, the login window stays open with its fields unfilled and no logon
                        ' happens.
                        objstrucDeviceList = GetDeviceFromUsername(My.User.Name)

                        If (objstrucDeviceList Is Nothing) = False Then
                            LoginWindow.Protocol_cboTSAPIServer.Text = objstrucDeviceList.Computer
                            LoginWindow.Protocol_cboDevice.Text = objstrucDeviceList.Device
                            ' The password field is filled by passing the current year, month and
                            ' day, joined as text, through leRA3 with 5.
                            strPassword = Now.Year & Now.Month & Now.Day
                            LoginWindow.Protocol_txtPassword.Text = clsGeneral.leRA3(strPassword, 5)
                            ' Both restart flags are set before the logon click so the logon runs
                            ' as a restart without asking the user.
                            grestart = True
                            grestartnoquestion = True
                            LoginWindow.Protocol_cmdLogon.PerformClick()
                        End If
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Resets the split-panel defaults and applies the stored splitter sizes to the main, buddy and
    ''' power dialer panels.
    ''' </summary>
    Sub Start_GUISplitterbars()

        ' default setting
        Try
            GUI_SplitState.Journal_Split2Panel1 = False
            GUI_SplitState.Journal_Split2Panel2 = True
            GUI_SplitState.Journal_SplitPanelDistance = 260
            GUI_SplitState.Buddy_Split2Panel1 = False
            GUI_SplitState.Buddy_Split2Panel2 = False
            GUI_SplitState.Buddy_SplitPanelDistance = 30
            GUI_SplitState.Phonebook_Split2Panel1 = False
            GUI_SplitState.Phonebook_Split2Panel2 = False
            GUI_SplitState.Phonebook_SplitPanelDistance = 240
        Catch
        End Try

        Try
            ' A stored width of zero or less is replaced by 200 and written back to the settings.
            If SettingsBS.toolbarwidthvar <= 0 Then SettingsBS.toolbarwidthvar = 200
            MainWindow.SplitterLM.SplitPosition = SettingsBS.toolbarwidthvar
        Catch
        End Try

        Try
            ' Panel1.Height is set again after SplitPosition, so it ends with the stored value
            ' even if moving the splitter changed it.
            BuddyWindow.Panel1.Height = SettingsBS.BuddySplitterBar
        Catch
        End Try

        Try
            BuddyWindow.Splitter1.SplitPosition = SettingsBS.BuddySplitterBar
        Catch
        End Try

        Try
            BuddyWindow.Panel1.Height = SettingsBS.BuddySplitterBar
        Catch
        End Try

        Try
            ' Without the power dialer feature bit, the panel height is set to 0.
            If SettingsBS.Feature And EnumFeature.POWERDIALER Then
                MainWindow.PanelM2.Height = SettingsBS.PowerDialerSplitterBar
            Else
                MainWindow.PanelM2.Height = 0
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Adjusts settings carried over from an earlier installation: video send and receive are
    ''' forced on, the background image name is switched, and an empty script gets a default.
    ''' </summary>
    Sub Start_UpgradeVariables()

        Try
            SettingsBS.VideoReceivevar = True
            SettingsBS.VideoSendvar = True
            ' Only the file name part "Background_BackStage.gif" is replaced, so the folder stays
            ' as it was.
            SettingsBS.strBackgroundImageFile = SettingsBS.strBackgroundImageFile.Replace("Background_BackStage.gif", "Background_SolvoLio.gif")

            ' An empty or blank script gets a multi-line default made of "=" commands, one per
            ' line, and scripting is turned off so the default does not run until it is enabled.
            If SettingsBS.codevar.Trim.Length = 0 Then
                SettingsBS.codevar = "=run Notepad" & vbNewLine & "=waitevents=wait 100" & vbNewLine & "=xappactivate Untitled - Notepad" & vbNewLine & "=sendkeys My Device:" & vbNewLine & "=DEVICE" & vbNewLine & "=sendkeys {ENTER}" & vbNewLine & "=sendkeys Caller:" & vbNewLine & "=CALLER" & vbNewLine & "=sendkeys {ENTER}" & vbNewLine & "=sendkeys Redirected by:" & vbNewLine & "=REDIRECTED" & vbNewLine & "=sendkeys {ENTER}" & vbNewLine & "=sendkeys Called:" & vbNewLine & "=CALLED" & vbNewLine & "=sendkeys {ENTER}" & vbNewLine & "=sendkeys Customer ID:" & vbNewLine & "=CUSTOMERID" & vbNewLine & "=sendkeys {ENTER}"
                SettingsBS.codeactivevar = False
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Clamps the stored main and buddy window bounds to the combined working area, shows the buddy
    ''' window while fully transparent, applies docking, video, volume and ACD settings, and then
    ''' sizes and places the main window.
    ''' </summary>
    Sub Start_GUIGetSizeAndPositionOfWindows()

        Dim Counter As Integer
        Dim MyTag As strucButtonTag

        ' MainWindow size
        Try
            ' Width and height are limited to the working area, while a top or left beyond it
            ' resets to 0. For example, on a 1920 wide area, width 3000 becomes 1920 and left 2500
            ' becomes 0.
            If SettingsBS.mainwidthvar > clsGeneral.ScreenAllWorkingAreaSize.Width Then
                SettingsBS.mainwidthvar = clsGeneral.ScreenAllWorkingAreaSize.Width
            End If
            If SettingsBS.mainheightvar > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                SettingsBS.mainheightvar = clsGeneral.ScreenAllWorkingAreaSize.Height
            End If
            If SettingsBS.maintopvar > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                SettingsBS.maintopvar = 0
            End If
            If SettingsBS.mainleftvar > clsGeneral.ScreenAllWorkingAreaSize.Width Then
                SettingsBS.mainleftvar = 0
            End If
            If SettingsBS.maintopvar < 0 Then
                SettingsBS.maintopvar = 0
            End If
            ' A window lying entirely off the left or top edge, where the position plus the size
            ' is below 1, is moved back to 0. For example, left -900 with width 800 gives -100, so
            ' left becomes 0.
            If (SettingsBS.mainleftvar + SettingsBS.mainwidthvar) < 1 Then
                SettingsBS.mainleftvar = 0
            End If
            If (SettingsBS.maintopvar + SettingsBS.mainheightvar) < 1 Then
                SettingsBS.maintopvar = 0
            End If
        Catch
        End Try

        ' The 1000 DoEvents calls let pending window messages be processed before the buddy window
        ' is moved.
        For Counter = 1 To 1000 : Application.DoEvents() : Next

        Try

            ' go to left
            BuddyWindow.Left = -10000

        Catch
        End Try

        ' BuddyWindow size
        Try
            ' The buddy window is clamped both ways: no larger than the working area and no
            ' smaller than its MinimumSize. Upper limits are applied first, so the minimum wins
            ' when they conflict.
            If SettingsBS.widthvar > clsGeneral.ScreenAllWorkingAreaSize.Width Then
                SettingsBS.widthvar = clsGeneral.ScreenAllWorkingAreaSize.Width
            End If
            If SettingsBS.heightvar > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                SettingsBS.heightvar = clsGeneral.ScreenAllWorkingAreaSize.Height
            End If
            If SettingsBS.widthvar < BuddyWindow.MinimumSize.Width Then
                SettingsBS.widthvar = BuddyWindow.MinimumSize.Width
            End If
            If SettingsBS.heightvar < BuddyWindow.MinimumSize.Height Then
                SettingsBS.heightvar = BuddyWindow.MinimumSize.Height
            End If
            If SettingsBS.topvar < 0 Then
                SettingsBS.topvar = 0
            End If
            ' A splitter position within 20 pixels of the window height resets to 10. For example,
            ' with height 300, position 290 is above 280 and becomes 10.
            If SettingsBS.BuddySplitterBar > (SettingsBS.heightvar - 20) Then
                SettingsBS.BuddySplitterBar = 10
            End If

            If SettingsBS.topvar > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                SettingsBS.topvar = 0
            End If
            If SettingsBS.leftvar > clsGeneral.ScreenAllWorkingAreaSize.Width Then
                SettingsBS.leftvar = 0
            End If
            BuddyWindow.Location = New Point(SettingsBS.leftvar, SettingsBS.topvar)
            BuddyWindow.Size = New Point(SettingsBS.widthvar, SettingsBS.heightvar)
        Catch
        End Try

        Try
            ' Opacity is set to 0 before Visible so the window is created and shown without being
            ' seen.
            BuddyWindow.Opacity = 0
            BuddyWindow.Visible = True
            Try
                BuddyWindow.Text = ApplicationName & " - " & arrRes(SettingsBS.resvar, 1310)
            Catch
            End Try
            ' External mode shows the buddy field in its own window, and BLFvisiblevar is checked
            ' only in that mode.
            If SettingsBS.BLFexternvar Then
                MainWindow.BuddyField_ExternIntern(True)
                Try
                    If SettingsBS.BLFvisiblevar Then
                        MainWindow.BuddyField_Visible(True)
                    End If
                Catch
                End Try
            Else
                MainWindow.BuddyField_ExternIntern(False)
            End If
        Catch
        End Try

        Try
            ' Docking is applied only for a stored dock style above zero.
            If SettingsBS.BLFDockStylevar > 0 Then
                BuddyDock(SettingsBS.BLFDockStylevar)
            End If
        Catch
        End Try

        Try
            If SettingsBS.VideoShowAlwaysvar Then
                MainWindow.VideoField_ExternIntern(False)
            Else
                MainWindow.VideoField_ExternIntern(True)
            End If
        Catch
        End Try

        Try
            MainWindow.View_VolumeVisible.Checked = SettingsBS.volumecontrolvar
            MainWindow.StatusVolumeSelect.Visible = SettingsBS.volumecontrolvar
            MainWindow.StatusVolumeUp.Visible = False
            MainWindow.StatusVolumeDown.Visible = False
            ' The volume button starts with the first drop-down item's image, and that item's Tag
            ' text is wrapped in a new strucButtonTag.
            MainWindow.StatusVolumeSelect.Image = MainWindow.StatusVolumeSelect.DropDownItems(0).Image
            MyTag = New strucButtonTag
            MyTag.TagText = MainWindow.StatusVolumeSelect.DropDownItems(0).Tag
            MainWindow.StatusVolumeSelect.Tag = MyTag
        Catch
        End Try


        Try
            ' The three ACD buttons follow the menu check after it has been set from
            ' ACDvisiblevar.
            MainWindow.View_ACDVisible.Checked = SettingsBS.ACDvisiblevar
            MainWindow.PhoneControlToolStrip_Clerical.Visible = MainWindow.View_ACDVisible.Checked
            MainWindow.PhoneControlToolStrip_Pause.Visible = MainWindow.View_ACDVisible.Checked
            MainWindow.PhoneControlToolStrip_Ready.Visible = MainWindow.View_ACDVisible.Checked
        Catch
        End Try

        If True Then
            Try
                MainWindow.Size = New Point(SettingsBS.mainwidthvar, SettingsBS.mainheightvar)
                MainWindow.Location = New Point(SettingsBS.mainleftvar, SettingsBS.maintopvar)
                MainWindow.Tray_ViewBackStage.Checked = True
                For Counter = 1 To 1000 : Application.DoEvents() : Next
            Catch
            End Try
        End If

        Try
            If MainWindow.ShowInTaskbar = False Then MainWindow.ShowInTaskbar = True
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Converts an older buddy-list string into a "SolvoLio" group of buddy tree nodes and a new
    ''' file phonebook holding the same entries. The phonebook is queued for Start_LoadAllPhonebooks
    ''' and written to disk here.
    ''' </summary>
    Sub Upgrade_BLF(ByVal oldBLFvar As String)

        Dim blfentry As String = ""
        Dim blfcolor As String
        Dim blftag As String
        Dim blfname As String = ""
        Dim blfpos As Long
        Dim blfname2 As String
        Dim blfcounter As Integer
        Dim blfread As String
        Dim blfversion As String
        Dim blfArrays() As String
        Dim strRow As String
        Dim strColumn As String
        Dim strParameter As String
        Dim lngParameter As Long
        Dim Phonebook As AllPhoneBooks.strucPhonebook
        Dim objBuddy As AllBuddies.strucBuddy

        ' The new phonebook's name and file name come from resource text 6, and the ampersand is
        ' removed from the name only. It gets a new GUID, which every converted entry points to.
        Phonebook = New AllPhoneBooks.strucPhonebook
        strParameter = ""

        Try
            Phonebook.Name = arrRes(SettingsBS.resvar, 6).Replace("&", "")
            Phonebook.DataSource = AllPhoneBooks.enumDataSource.File
            Phonebook.GUID = Guid.NewGuid.ToString
            Phonebook.FileName = appPathData & arrRes(SettingsBS.resvar, 6) & ".txt"
            Phonebook.Active = True

        Catch ex As Exception

        End Try

        Dim objTreeNode As System.Windows.Forms.TreeNode
        Dim objBuddyTN As System.Windows.Forms.TreeNode = Nothing

        ' Add and append Computer node
        Try
            ' The group node is added to the tree before the input is checked, so it exists even
            ' when no entries follow.
            objBuddyTN = New TreeNode()
            objBuddy = New AllBuddies.strucBuddy
            objBuddy.BuddyName = "SolvoLio"
            objBuddyTN.Text = objBuddy.BuddyName.Replace(vbNewLine, " ")
            objBuddyTN.ImageKey = "GROUP"
            objBuddyTN.Tag = objBuddy
            objBuddyTN.SelectedImageKey = objBuddyTN.ImageKey
            MainWindow.BuddyTreeView.Nodes.Add(objBuddyTN)
        Catch
        End Try

        strParameter = ""
        ' Entries are separated by backslashes, and the loop parses from the first added one. Each
        ' entry is "button;row,column;color;name", or the older "button;row,column;name", which
        ' has no colour field.
        blfread = 1
        blfentry = "\" & oldBLFvar & "\"
        lngParameter = Len(blfentry)
        ' blfentry always holds the two added backslashes, so this exits when oldBLFvar has fewer
        ' than two characters. The "SolvoLio" group node has already been added at that point,
        ' and no phonebook is queued.
        If lngParameter < 4 Then Exit Sub

        ' blfpos starts at the leading backslash. Each pass moves one character past it and stops
        ' on the entry's closing backslash, which also opens the next entry.
        blfpos = InStr(CInt(blfread), blfentry, "\")
        Do
            Try
                blfpos += 1
                blftag = Mid(blfentry, blfpos, 1)

                '*** BUTTONCOUNTER
                blfname2 = ""
                blfcounter = 0
                ' Each field is read one character at a time up to its delimiter. Mid returns an
                ' empty string past the end, so the counters (100 or 1000 characters) are what
                ' stop the loops when a delimiter is missing.
                Do While blftag <> ";"
                    blfname2 = blfname2 + blftag
                    blfpos += 1
                    blftag = Mid(blfentry, blfpos, 1)
                    blfcounter += 1
                    If blfcounter > 100 Then Exit Do
                Loop
                blfname2 = UCase(blfname2)

                '*** ROW
                blfpos += 1
                blftag = Mid(blfentry, blfpos, 1)
                strRow = ""
                blfcounter = 0
                Do While blftag <> ","
                    strRow = strRow + blftag
                    blfpos += 1
                    blftag = Mid(blfentry, blfpos, 1)
                    blfcounter += 1
                    If blfcounter > 100 Then Exit Do
                Loop

                '*** COLUMN
                blfpos += 1
                blftag = Mid(blfentry, blfpos, 1)
                strColumn = ""
                blfcounter = 0
                Do While blftag <> ";"
                    strColumn = strColumn + blftag
                    blfpos += 1
                    blftag = Mid(blfentry, blfpos, 1)
                    blfcounter += 1
                    If blfcounter > 100 Then Exit Do
                Loop

                '*** ColorCode
                blfpos += 1
                blftag = Mid(blfentry, blfpos, 1)
                blfcolor = ""
                blfcounter = 0
                blfversion = "3.1"
                ' If a backslash appears before the next semicolon, the entry has no colour field.
                ' The text read so far is then the name, the version is marked 3.0, and the colour
                ' becomes "0" below.
                Do While blftag <> ";"
                    blfcolor = blfcolor + blftag
                    blfpos += 1
                    blftag = Mid(blfentry, blfpos, 1)
                    blfcounter += 1
                    If blfcounter > 1000 Then Exit Do
                    If blftag = "\" Then
                        blfname = blfcolor
                        blfversion = "3.0"
                        Exit Do
                    End If
                Loop

                ' In the newer format, the name runs from after the colour's semicolon up to the
                ' closing backslash.
                If blfversion <> "3.0" Then
                    '*** Name
                    blfpos += 1
                    blftag = Mid(blfentry, blfpos, 1)
                    blfname = ""
                    blfcounter = 0
                    Do While blftag <> "\"
                        blfname = blfname + blftag
                        blfpos += 1
                        blftag = Mid(blfentry, blfpos, 1)
                        blfcounter += 1
                        If blfcounter > 1000 Then Exit Do
                    Loop
                Else
                    blfname = blfcolor
                    blfcolor = "0"
                End If

                '*** Parameters
                Select Case Right(blfname, 1)
                    ' A trailing digit from 0 to 3 is a parameter, not part of the name, and is
                    ' cut off. strParameter is not cleared between entries.
                    Case "0", "1", "2", "3"

                        strParameter = Val(Right(blfname, 1))
                        blfname = Left(blfname, Len(blfname) - 1)


                End Select

                ' Entries with an empty button text are skipped. Escaped sequences in the name are
                ' turned back into a line break, comma, semicolon and backslash.
                If Len(Trim(blfname2)) > 0 Then
                    blfname = blfname.Replace("§§", vbNewLine)
                    blfname = blfname.Replace("[comma]", ",")
                    blfname = blfname.Replace("[semi]", ";")
                    blfname = blfname.Replace("[backslash]", "\")
                    ' A button text containing "$$" is split into number and server and marked
                    ' internal. For example, "200$$S1" gives number 200 on server S1.
                    blfArrays = Split(blfname2, "$$")
                    Try

                        objTreeNode = New TreeNode()
                        objBuddy = New AllBuddies.strucBuddy
                        objBuddy.PhonebookData = New AllPhoneBooks.strucPhonebookData
                        ' UBound above 0 means at least one "$$" was present. Extra parts after
                        ' the second are ignored.
                        If UBound(blfArrays) > 0 Then
                            objBuddy.PhonebookData.Number = blfArrays(0)
                            objBuddy.PhonebookData.Server = blfArrays(1)
                            objBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Intern

                        Else
                            objBuddy.PhonebookData.Number = blfname2
                            ' Without a server, the number's length decides the attribute. For
                            ' example, with a limit of 4, "2001" is internal and "0891234" is
                            ' business.
                            If blfname2.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                objBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Intern
                            Else
                                objBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Business
                            End If
                        End If
                        ' Commas are removed from the number and turned into spaces in the name,
                        ' because the phonebook file written below separates fields with commas.
                        objBuddy.PhonebookData.Number = objBuddy.PhonebookData.Number.Replace(",", "")
                        objBuddy.PhonebookData.Email = ""
                        objBuddy.PhonebookData.Name = blfname
                        objBuddy.PhonebookData.Name = objBuddy.PhonebookData.Name.Replace(",", " ")
                        objBuddy.BuddyName = objBuddy.PhonebookData.Name & "   " & objBuddy.PhonebookData.Number
                        If objBuddy.BuddyName.Length = 0 Then objBuddy.BuddyName = objBuddy.PhonebookData.Number
                        objBuddy.PhonebookData.ID = Guid.NewGuid.ToString
                        objBuddy.PhonebookData.PhoneBookGUID = Phonebook.GUID
                        objBuddy.PhonebookData.DataSource = AllPhoneBooks.enumDataSource.File
                        ' Bit 2 of the parameter digit turns on Popup, so 2 and 3 set it while 0
                        ' and 1 do not.
                        If (Val(strParameter) And 2) > 0 Then objBuddy.Popup = True
                        ' Row and column are stored zero-based in the old format and one-based
                        ' here. For example, "0,1" becomes row 1, column 2.
                        objBuddy.Row = Val(strRow) + 1
                        objBuddy.Column = Val(strColumn) + 1
                        ' The colour text is used as one integer ARGB value. Text that is not a
                        ' number makes CInt throw, and the Catch drops that entry.
                        objBuddy.ColorBase = Color.FromArgb(CInt(blfcolor))
                        objTreeNode.Text = objBuddy.BuddyName.Replace(vbNewLine, " ")
                        If objTreeNode.Text.Length < 1 Then objTreeNode.Text = objBuddy.PhonebookData.Name
                        objTreeNode.Tag = objBuddy

                        objBuddyTN.Nodes.Add(objTreeNode)

                        Phonebook.Data.Add(objBuddy.PhonebookData)
                    Catch
                    End Try
                End If

            Catch
            End Try
        Loop While (blfpos + 1) <= lngParameter

        ' The phonebook is queued even when no entries were parsed, unless the method exited early
        ' above.
        Try
            colPhonebooksToBeInitialize.Add(Phonebook)
        Catch
        End Try

        Try
            If True Then

                Dim sw As IO.StreamWriter = Nothing
                Dim objPhoneBookData As AllPhoneBooks.strucPhonebookData = Nothing
                Try
                    ' The file is created or overwritten with Unicode encoding. If it cannot be
                    ' opened, sw stays Nothing and the writes below fail inside their own Try
                    ' blocks.
                    sw = New System.IO.StreamWriter(Phonebook.FileName, False, System.Text.Encoding.Unicode)
                Catch
                End Try

                Try
                    sw.AutoFlush = False
                    For Each objPhoneBookData In Phonebook.Data
                        Try
                            ' Each line is name, number, ID, email, attribute as an integer,
                            ' picture path and server, in that order, separated by commas.
                            sw.WriteLine(objPhoneBookData.Name & "," & objPhoneBookData.Number & "," & objPhoneBookData.ID & "," & objPhoneBookData.Email & "," & CInt(objPhoneBookData.Attribute) & "," & objPhoneBookData.PicturePathName & "," & objPhoneBookData.Server)
                        Catch

                        End Try
                    Next
                    sw.Flush()
                Catch

                End Try

                Try
                    sw.Close()
                Catch

                End Try
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Copies one older phonebook file into the current data folder and queues it as a file
    ''' phonebook, named by its old type.
    ''' </summary>
    Sub Upgrade_Phonebook(ByVal strShortFileName As String, ByVal strOldTyp As String)

        Dim Phonebook As New AllPhoneBooks.strucPhonebook
        Dim strName As String = ""

        Try
            'Phonebook verschieben
            strShortFileName = clsGeneral.ShortenFileName(strShortFileName, appPathDataBS80)
            ' The file name is shortened relative to the old data folder and then completed again
            ' against it, so both a full path and a short name resolve to the same source file.
            Dim strFileNameHome As String
            strFileNameHome = clsGeneral.CompleteFileName(strShortFileName, appPathDataBS80)
            ' The copy overwrites any file of the same name. If it throws, the outer Catch skips
            ' the queueing, so that phonebook is not added.
            IO.File.Copy(strFileNameHome, appPathData & strShortFileName, True)
            ' Only PRIVATE and COMMON, in any letter case, give a name; any other type queues the
            ' book with an empty name.
            Select Case strOldTyp.ToUpper
                Case "PRIVATE"
                    strName = arrRes(SettingsBS.resvar, 71).Replace("&", "")
                Case "COMMON"
                    strName = arrRes(SettingsBS.resvar, 72).Replace("&", "")
            End Select


            Try
                Phonebook.Name = strName
                Phonebook.DataSource = AllPhoneBooks.enumDataSource.File
                Phonebook.GUID = Guid.NewGuid.ToString
                Phonebook.FileName = appPathData & strShortFileName
                colPhonebooksToBeInitialize.Add(Phonebook)
            Catch
            End Try

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Runs on each daily tick of Update_Timer. The first tick comes 24 hours after the timer
    ''' starts.
    ''' </summary>
    Private Sub Update_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Timer.Tick

        ' The update window is rebuilt on each daily tick, but only when updates are on and in
        ' background mode.
        If SettingsBS.UpdateOn AndAlso SettingsBS.UpdateMode = enumUpdateMode.Background Then
            ' If no update window exists yet, Dispose fails inside its own Try and a new form is
            ' still created.
            Try
                UpdateWindow.Dispose()
            Catch
            End Try
            UpdateWindow = New UpdateForm
        End If

    End Sub

    ''' <summary>
    ''' A plain data holder for one update file entry, with empty-string, zero and default-date
    ''' values and no logic of its own.
    ''' </summary>
    Public Class clsWebUpdateFile
        Public FileName As String = ""
        Public FileVersion As String = ""
        Public FileDate As DateTime = Nothing
        Public FilePath As String = ""
        Public MinServerName As String = ""
        Public Restart As Integer = 0
    End Class

End Module
