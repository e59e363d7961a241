Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Module modWIBU

    Public WithEvents WIBUResfresh_Timer As New System.Windows.Forms.Timer

    Public ghandleWIBU As Integer
    Public testWIBU_ID As Integer
    Public Wibukey(0) As Object
    Public wkbsys As WibuKeyDecl.WKBSYSTEM
    Public hwkbsysMain As Integer
    Public hwkbeMain As Integer
    Public ActionCodeCrypt As Integer
    Public FirmCode As Integer
    Public UserCode As Integer

    Sub showWIBUerrMessage(ByVal WIBUerrcode As Integer)
        Dim errText As String = ""
        Try
            Select Case WIBUerrcode
                Case 0
                    'Everything OK
                Case 1
                    'Failed in WIBU-function
                    errText = arrRes(SettingsBS.resvar, 592)
                Case 2
                    'No verification from WIBU-Server
                    errText = arrRes(SettingsBS.resvar, 590)
                Case 3
                    'No verification from WIBU-Server
                    errText = arrRes(SettingsBS.resvar, 591)
                Case 4
                    'WIBU turned off in INI file
                    errText = "WIBU has been switched off in the INI file:   WIBU=no"

            End Select

            ' For code 0 and any unlisted code, errText stays empty. That clears the stored text
            ' and shows no message box.
            ConnectInfo.WIBUErrText = errText
            If errText.Length > 0 Then
                MsgBox(errText)
            End If

        Catch
        End Try

        Exit Sub

    End Sub

    ''' <summary>
    ''' The refresh timer is started only on success. Any nonzero code, including -1, leaves the
    ''' result unlicensed.
    ''' </summary>
    Function WIBU_CheckMain() As strucWIBUResult
        With WIBU_CheckMain
            .Licensed = False
            .WIBUError = 1

            .WIBUError = StartCheckWIBU(ghandleWIBU)

            Select Case .WIBUError
                Case 0
                    ' No error- all is OK

                    WIBUResfresh_Timer.Interval = 1000 * 30
                    WIBUResfresh_Timer.Enabled = True
                    WIBUResfresh_Timer.Start()

                    ' From now on our connection to WIBU will be refreshed every 30 seconds, so we don't need to worry about trial time counting.
                    .Licensed = True
                    ConnectInfo.WIBULicensed = True

                Case Else

                    ' Failure. Either WIBU is not installed at all (for demo users), or the expiration time has run out.
                    ' The next step is simply to check whether the user has a valid trial time.

                    ConnectInfo.WIBULicensed = False

            End Select

        End With

    End Function

    Sub WIBU_OpenTrialTimeWindow(ByVal WIBUResult As strucWIBUResult)

        Try

            If Not WIBUResult.Licensed Then
                Try
                    ' The window is created only once. Later calls while unlicensed leave the
                    ' existing window alone.
                    If TrialTimeWindow Is Nothing Then
                        TrialTimeWindow = New TrialTimeForm

                        TrialTimeWindow.Show()
                    End If
                Catch
                    ' If the trial window cannot be shown, the application is terminated with End.
                    Try
                        MsgBox("License Violation")
                        MainWindow.Cursor = Cursors.Default
                        End
                    Catch

                    End Try
                End Try

            Else
                ' For legal license holders, close the trial time window should they have accidentaly been opened, which could be in case of WIBU-refresh timeouts
                Try
                    If Not TrialTimeWindow Is Nothing Then
                        TrialTimeWindow.Close()
                        TrialTimeWindow.Dispose()
                    End If
                Catch

                End Try
            End If
        Catch
        End Try


        Exit Sub

    End Sub

    Public Function CheckWibuBox(ByRef index As Short) As Boolean
        Static Msg As String = New String(Chr(0), 8)
        Dim RetParm As Integer
        Dim Ret As Integer
        Dim ActionCode As Short
        Dim WKerror As Short
        Dim WkFunction As String
        Dim BufferLen As Integer
        ' A nonzero ActionCodeCrypt is a crypt request still pending from an earlier call. It is
        ' polled first instead of starting a new sequence.
        If ActionCodeCrypt <> 0 Then
            If WkbIsComplete(ActionCodeCrypt, RetParm) = 1 Then
                ActionCodeCrypt = 0
                GoTo DeselectApplication
            Else
                WKerror = WkbGetLastError()
                ' Error 64 is treated as still pending. The call reports True, and the next call
                ' polls again.
                If WKerror <> 64 Then
                    GoTo EndOfText
                End If
                CheckWibuBox = True
                Exit Function
            End If
        End If
        Msg = "12345678"

        '--- Open station 0 (Central computer) --------------------------------
        '    in call mode two.
        '----------------------------------------------------------------------

        If hwkbeMain = 0 Then
            ' Wkb calls here return a negative value when they complete asynchronously.
            ' WaitForAsyncResult then waits for the real result.
            hwkbeMain = WkbOpen2(hwkbsysMain, 256, "*", FirmCode, UserCode, 0)
            If hwkbeMain < 0 Then
                WkFunction = "WkbOpen2"
                If WaitForAsyncResult(hwkbeMain, WkFunction) = 0 Then GoTo EndOfText
            End If
        End If

        If hwkbeMain = 0 Then GoTo EndOfText
        '--- Select a PC application ------------------------------------------
        ' Keys only.
        '
        ' Asynchronous calls(fire & forget):  GoTo call

        RetParm = WkbSelect2(hwkbeMain, 256, 1234, 0)
        If RetParm < 0 Then
            WkFunction = "WkbSelect2"
            If WaitForAsyncResult(RetParm, WkFunction) = 0 Then
                GoTo EndOfText
            End If
        End If
        If RetParm = 0 Then GoTo EndOfText
        '--- Alloc 64 byte memory ( per Key ) ---------------------------------
        ' /////// Attention: Take care that one allocation is filling the entire
        ' ------------------- memory to avoid release failure!!!
        '
        ' Asynchronous calls(fire & forget):  GoTo call

        ActionCode = WkbAllocMem(hwkbsysMain, Len(Msg))
        If ActionCode = 0 Then GoTo EndOfText
        RetParm = WkbWriteMem(ActionCode, Msg, Len(Msg)) ' Operations
        '--- Calculate Signature using the given serial number as variable ----
        ' Keys only.
        '
        ' Asynchronous calls(fire & forget):  GoTo call

        If RetParm = 0 Then GoTo EndOfText
        BufferLen = 0
        RetParm = WkbCrypt2(hwkbeMain, 256, ActionCode, 0, Len(Msg), BufferLen)

        ' A negative result means the crypt runs asynchronously. Its handle is kept in
        ' ActionCodeCrypt so that a later call can resume it.
        If RetParm < 0 Then
            ActionCodeCrypt = RetParm

            'Asynchronous calls with Handshake (use WkbIsComplete to check state)
            If WkbIsComplete(ActionCodeCrypt, RetParm) = 1 Then
                ActionCodeCrypt = 0
                If RetParm = 0 Then GoTo EndOfText
            Else
                WKerror = WkbGetLastError()
                If WKerror <> 64 Then GoTo EndOfText
            End If

            '--- Retrieve signature string from memory block of 64 bytes ----------
            ' /////// Attention: Take care that allocation is not larger than the
            ' ------------------- the Get function will return to avoid overrun
            '
            ' Asynchronous calls(fire & forget):  GoTo call

            RetParm = WkbReadMem(ActionCode, Msg, Len(Msg))
            If RetParm = 0 Then GoTo EndOfText
            CheckWibuBox = True
            Exit Function
        End If

        If RetParm = 0 Then WKerror = WkbGetLastError()
DeselectApplication:
        '--- Deselect the PC application --------------------------------------
        'The end of the application will also automatically deselect from the system.
        'Therefore this function usually has not to be called at the end of the
        'application, but this does not apply to the Dongle.
        '
        ' Asynchronous calls(fire & forget):  GoTo call

        Ret = WkbUnSelect2(hwkbeMain)
        If Ret < 0 Then
            WkFunction = "WkbSelect2"
            If WaitForAsyncResult(Ret, WkFunction) = 0 Then
                GoTo EndOfText
            End If
        End If
        '--- Close Session to station 0(Central) ------------------------------
        ' To do always!
        '
        ' Asynchronous calls(fire & forget):  GoTo call
        If RetParm = 0 Then
        Else
            Return True
        End If
' The session is closed and hwkbeMain is reset to 0, so the next call reopens the station instead
' of reusing a dead handle.
EndOfText:
        If hwkbeMain <> 0 Then
            Ret = WkbClose2(hwkbeMain)
            If Ret < 0 Then
                WkFunction = "WkbClose2"
                Ret = WaitForAsyncResult(Ret, WkFunction)
            End If
            hwkbeMain = 0
        End If
        WKerror = WkbGetLastError()
        ' Str puts a leading space before non-negative numbers, and Mid(..., 2) removes it. For
        ' example, Str(10) is " 10", which becomes "10". For the user code the space is kept as
        ' the separator.
        MsgBox("WIBU-BOX with Firm Code" & Mid(Str(FirmCode), 2) & " and User Code" & Str(UserCode) & " not found (error" & Str(WKerror) & ").", MsgBoxStyle.OkOnly)
        CheckWibuBox = False
    End Function

    ''' <summary>
    ''' On Error Resume Next lets Release run even if Close fails. The handle is always reset to 0.
    ''' The function value is never assigned, so it returns 0.
    ''' </summary>
    Function StopCheckWIBU(ByRef WIBUHandle As Integer) As Short
        On Error Resume Next

        Dim RetParm, ActionCode As Integer
        Dim WKerror As Short
        Dim WkFunction As String
        If WIBUHandle <> 0 Then
            ActionCode = WkbClose2(WIBUHandle)
            If ActionCode < 0 Then
                WkFunction = "WkbClose2"
                RetParm = WaitForAsyncResult(ActionCode, WkFunction)
            End If
        End If
        ' Release is called even when the handle was 0.
        ActionCode = WkbRelease2(WIBUHandle)
        If ActionCode < 0 Then
        End If
        WIBUHandle = 0
    End Function

    Function StartCheckWIBU_COM(ByRef intWIBUHandle As Integer, ByVal itmDevice As clsStrucDevice) As Integer


    End Function

    Structure strucWIBUResult
        Dim Licensed As Boolean
        Dim WIBUError As Integer

    End Structure

    ''' <summary>
    ''' Return codes: 0 means access granted, 1 means WkbAccess2 threw, 2 means last error 102, 3
    ''' means any other access error, 4 means switched off in settings, and -1 means an exception
    ''' before the access result was known. showWIBUerrMessage maps the same codes.
    ''' </summary>
    Function StartCheckWIBU(ByRef intWIBUHandle As Integer) As Short

        Dim Msg As String = New String(Chr(0), 32)
        Dim uuunknown As String = "000000"

        Dim Product As String
        Dim StringAlign As Integer
        Dim ActionCode As Integer
        Dim ActionID As Integer

        Dim WKerror As Short
        Dim WkFunction As String
        Dim WkType As Integer
        Dim i As Integer

        Dim WKACCESS As WibuKeyDecl.WKBACCESS


        Try
            ' If reading the setting throws, the check goes ahead as if it were enabled.
            If Not SettingsBS.WIBUvar Then
                StartCheckWIBU = 4
                Exit Function
            End If
        Catch

        End Try
        Try
            StartCheckWIBU = -1
            ' These are reset on every call. CheckWibuBox and its error message read the same
            ' module-level values.
            FirmCode = 0
            UserCode = 0
            Product = "WIBU License"

            Mid$(Msg, 1) = Chr(&H0)
            Mid$(Msg, 2) = Chr(&H0)
            Mid$(Msg, 3) = Chr(&H0)
            Mid$(Msg, 4) = Chr(&H0)
            Mid$(Msg, 5) = Chr(&H0)
            Mid$(Msg, 6) = Chr(&H0)
            Mid$(Msg, 7) = Chr(&H0)
            Mid$(Msg, 8) = Chr(&H0)
            Mid$(Msg, 9) = Chr(&H0)
            Mid$(Msg, 10) = Chr(&H0)
            Mid$(Msg, 11) = Chr(&H0)
            Mid$(Msg, 12) = Chr(&H0)
            Mid$(Msg, 13) = Chr(&H0)
            Mid$(Msg, 14) = Chr(&H0)
            Mid$(Msg, 15) = Chr(&H0)
            Mid$(Msg, 16) = Chr(&H0)
            Mid$(Msg, 17) = Chr(&H0)
            Mid$(Msg, 18) = Chr(&H0)
            Mid$(Msg, 19) = Chr(&H0)
            Mid$(Msg, 20) = Chr(&H0)
            Mid$(Msg, 21) = Chr(&H0)
            Mid$(Msg, 22) = Chr(&H0)
            Mid$(Msg, 23) = Chr(&H0)
            Mid$(Msg, 24) = Chr(&H0)
            Mid$(Msg, 25) = Chr(&H0)
            Mid$(Msg, 26) = Chr(&H0)
            Mid$(Msg, 27) = Chr(&H0)
            Mid$(Msg, 28) = Chr(&H0)
            Mid$(Msg, 29) = Chr(&H0)
            Mid$(Msg, 30) = Chr(&H0)
            Mid$(Msg, 31) = Chr(&H0)
            Mid$(Msg, 32) = Chr(&H0)

            StringAlign = 1
            'Init structure:

            WKACCESS.flCtrl = 524288 'station 2 in call mode
            WKACCESS.lFirmCode = FirmCode 'Firm Code Of Application
            WKACCESS.lUserCode = UserCode 'User Code Of Application
            WKACCESS.flStdCtrl = 0 'Locking method. Default
            WKACCESS.bVersionLow = Chr(0) 'Minimum version requested
            WKACCESS.bVersionHigh = Chr(0) 'Maximum version requested
            testWIBU_ID = testWIBU_ID + 1
            WKACCESS.idNetUser = -1 'Network user handle. Not needed here
            ' This replaces the earlier value, so the application name is the one put into Plain.
            Product = ApplicationName
            WKACCESS.Plain = New String(Chr(0), 200) 'Zero the "Plain" part of the structure
            WKACCESS.pszAppName = AddStructString(WKACCESS.Plain, StringAlign, Product) + 48
            WKACCESS.pszServerName = 0 'Use environment for network
            WKACCESS.pszWkNetFile = 0 'Use environment for netfile
            WKACCESS.usRefreshTime = 10 'Refresh time default
            'Next is the encryption seed for WkbSelect, WkbProtect and WkbCrypt
            WKACCESS.pbEncryptSeq = AddStructString(WKACCESS.Plain, StringAlign, Msg) + 48
            WkType = 259
            WKACCESS.ulReserved2 = 0
            WKACCESS.ulReserved3 = 0

            intWIBUHandle = 0

            'Apply for Access to an authorization system
            Try
                intWIBUHandle = WkbAccess2(WkType, WKACCESS)
            Catch
                StartCheckWIBU = 1
                Exit Function
            End Try

            ' A handle of 0 is the only failure signal from WkbAccess2. The cause is read from the
            ' last error.
            If intWIBUHandle = 0 Then
                'Error
                WKerror = WkbGetLastError()

                If WKerror = 102 Then
                    StartCheckWIBU = 2
                Else
                    StartCheckWIBU = 3
                End If

            Else
                StartCheckWIBU = 0
            End If


        Catch

        End Try

    End Function

    ''' <summary>
    ''' This loops until the request completes or fails. It returns -1 and replaces RetParm with the
    ''' result on completion. It returns 0 on any error other than 64, which is treated as still
    ''' busy. Callers treat 0 as failure.
    ''' </summary>
    Function WaitForAsyncResult(ByRef RetParm As Integer, ByRef WkFunction As String) As Short
        Dim Ret As Integer
        Dim ActionCode As Integer
        Dim WKerror As Integer
        Do
            Ret = WkbIsComplete(RetParm, ActionCode)
            If Ret <> 0 Then
                RetParm = ActionCode 'return 'RetParm' is valid
                WaitForAsyncResult = -1
                Exit Function
            End If

            WKerror = WkbGetLastError()

            If WKerror <> 64 Then
                WaitForAsyncResult = 0
                Exit Function
            End If
        Loop
    End Function

    Private Sub WIBUResfresh_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WIBUResfresh_Timer.Tick

        ' Refreshing the connection for a current network client (or stand-alone station) to the server, in order to reset the credit time.

        Try
            WkbGetVersion2(ghandleWIBU)
        Catch

        End Try

    End Sub

End Module
