Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Jobs that run through the TCP session with the BS server (clsTCPConnection/clsSocketClient, lines
' handled in MainForm.DataReceivedFromServer): instant messages, call diversion, predefined info.
' The BS server stand-in (stubs/BSServer) runs as a process (ProgramOnBSServer, BSServerTests.vb): the
' program logs on to it as device 100 on PBX1 (settings with the server book of Eve Stone 201, Eve as
' buddy); Eve's program is a second session (BSServerLineClient). Needs xvfb-run under Mono.
Public Class ServerJobsTests
    Implements IDisposable

    Private ReadOnly program As New ProgramOnBSServer

    Public Sub New()
        program.Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        program.Dispose()
    End Sub

    ' Instant messages: a message typed for "Eve Stone" goes out as SENDINSTANTMESSAGE to her device and to
    ' the own one; with her program not connected the stand-in reports her as failed; once it is, she receives
    ' the message and the echo clears the send box; her answer is appended to the history under her name and,
    ' the IM view not showing, announced by a balloon (ID -10).
    <Fact>
    Public Sub InstantMessageIsSentAndReceived()
        With MainWindow
            .PhoneRichtTextTo.Text = "Eve Stone"
            .PhoneInstantMessage.RTFMessageSend.Text = "Hello Eve, lunch?"
            .PhoneControlToolStrip_SendIM.PerformClick()
            Assert.True(PumpUntil(Function() .PhoneInstantMessage.RTFMessage.Text.Contains("Failed sending to: Eve Stone")))
            Assert.StartsWith("SENDINSTANTMESSAGE," & strResponseKey & ",100,PBX1,,201$$PBX1||100$$PBX1,", Sent("SENDINSTANTMESSAGE")(0))
            Using eve As New BSServerLineClient(program.Server, "201", "PBX1")
                .PhoneInstantMessage.RTFMessageSend.Text = "Hello Eve, lunch?"
                .PhoneControlToolStrip_SendIM.PerformClick()
                Dim f() As String = eve.WaitFor("INSTANTMESSAGEADD").Split(","c)
                Assert.Equal({"100", "PBX1"}, {f(4), f(5)})
                Dim rtf As String = clsGeneral.prepareFromSend(f(7))
                Assert.Contains("Hello Eve, lunch?", rtf)
                Assert.True(PumpUntil(Function() .PhoneInstantMessage.RTFMessageSend.Text = ""))
                eve.Send("SENDINSTANTMESSAGE,key,201,PBX1,,100$$PBX1||201$$PBX1," & clsGeneral.prepareToSend(rtf.Replace("Hello Eve, lunch?", "Yes, at 12")))
                Assert.True(PumpUntil(Function() .PhoneInstantMessage.RTFMessage.Text.Contains("Yes, at 12")))
            End Using
            Assert.Contains("Eve Stone", .PhoneInstantMessage.RTFMessage.Text)
            Dim balloon As clsBalloonInfo = .NotifyIconMain.Tag
            Assert.Equal(-10, CInt(balloon.ID))
            Assert.Contains("Eve Stone", balloon.UniqueName)
            ' Her entry twice in the book: "Name (A number)", as a pick from the book puts it in the box, still names
            ' her after another recipient.
            Dim found As New AllPhoneBooks.strucPhonebook
            Books._Search("Eve Stone", True, False, AllPhoneBooks.enumAnalysis.NameNumber, found)
            Dim entry As AllPhoneBooks.strucPhonebookData = found.Data(1)
            Books.GetBookByGUID(entry.PhoneBookGUID).AddPhoneData(entry)
            .PhoneRichtTextTo.Text = "202; " & Books.UniqueStringTo(entry)
            .PhoneInstantMessage.RTFMessageSend.Text = "Again"
            .PhoneControlToolStrip_SendIM.PerformClick()
            Assert.True(PumpUntil(Function() Sent("SENDINSTANTMESSAGE").Count = 4)) ' the third is her answer
            Assert.StartsWith("SENDINSTANTMESSAGE," & strResponseKey & ",100,PBX1,,202$$PBX1||201$$PBX1||100$$PBX1,", Sent("SENDINSTANTMESSAGE")(3))
        End With
    End Sub

    ' Call diversion: the status-bar button queries the own device (REQFORWARDQUERY); Apply with "direct"
    ' to 201 runs the five REQFORWARD steps of a BP server (types 3-6 off, then type 0 on with the target),
    ' each confirmed by its invoke ID, then queries again; the stand-in's answer checks the box, fills the
    ' target and marks the status-bar button. Eve's program, which monitors 100, is told; a later session
    ' (a restart) is answered the same. On an MDE server an external target's steps carry the line access code once.
    ' On a BP server a step that sends nothing doesn't stop the run before its closing query.
    <Fact>
    Public Sub DiversionIsSetAndTheAnswerShown()
        Using eve As New BSServerLineClient(program.Server, "201", "PBX1")
            eve.Send("MONITORDEVICE,key,100,PBX1,1")
            eve.WaitFor("CNF_MONITORDEVICE,100,PBX1,1")
            With MainWindow
                .StatusForward.PerformClick()
                Assert.True(PumpUntil(Function() gBuddy.DiversionTypeString = "0000000"))
                Assert.Equal("REQFORWARDQUERY," & strResponseKey & ",100,PBX1", Sent("REQFORWARDQUERY")(0))
                Assert.False(.Diversion_chkDirect.Checked)

                .Diversion_UserData.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "201", .Server = "PBX1"}, True)
                .Diversion_chkDirect.Checked = True
                PerformItemClick(.FeatureDiversionEditButtonApply)
                Assert.True(PumpUntil(Function() Sent("REQFORWARDQUERY").Count = 2, 20))
                Dim steps As List(Of String) = Sent("REQFORWARD")
                Assert.Equal(5, steps.Count)
                For i As Integer = 0 To 3
                    Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+," & (i + 3) & ",0,201$", steps(i))
                Next
                Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+,0,255,201$", steps(4))

                Assert.True(PumpUntil(Function() gBuddy.DiversionSet)) ' the box is already checked by hand: wait for the answer
                Assert.True(.Diversion_chkDirect.Checked)
                Assert.Equal("201", gBuddy.DiversionTarget)
                Assert.True(CType(.StatusForward.Tag, strucButtonTag).Checked2)
            End With
            eve.WaitFor("CNF_REQFORWARDQUERY,100$$PBX1,PBX1,0,x,1000000,201")
        End Using
        Using later As New BSServerLineClient(program.Server, "201", "PBX1")
            later.Send("REQFORWARDQUERY,key,100,PBX1,7")
            Assert.Equal("CNF_REQFORWARDQUERY,100$$PBX1,PBX1,7,x,1000000,201", later.WaitFor("CNF_REQFORWARDQUERY"))
        End Using
        ' Direct again with no target, after that Apply: every kind is sent as off and the diversion is gone.
        With MainWindow
            .Diversion_UserData.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "", .Server = "PBX1"}, True)
            .Diversion_chkDirect.Checked = True
            PerformItemClick(.FeatureDiversionEditButtonApply)
            Assert.True(PumpUntil(Function() Sent("REQFORWARDQUERY").Count = 4, 20)) ' the third is the later session's
            Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+,0,0,$", Sent("REQFORWARD")(9))
            Assert.True(PumpUntil(Function() Not gBuddy.DiversionSet))
            Assert.False(CType(.StatusForward.Tag, strucButtonTag).Checked2)

            ' A mobile target on an MDE server, busy and no answer: each step sends it with the line access code once.
            SettingsBS.strPBX = "MDE"
            SettingsBS.strLineAccess = "0"
            .Diversion_UserData.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "01711234567", .Server = "PBX1",
                .Attribute = AllPhoneBooks.enumAttribute.Mobile}, True)
            .Diversion_chkDirect.Checked = False
            .Diversion_chkBusyExtern.Checked = True
            .Diversion_chkNoAnswerIntern.Checked = True
            PerformItemClick(.FeatureDiversionEditButtonApply)
            Assert.True(PumpUntil(Function() Sent("REQFORWARD").Count = 12, 20))
            Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+,1,255,001711234567$", Sent("REQFORWARD")(10))
            Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+,2,255,001711234567$", Sent("REQFORWARD")(11))
            Assert.True(PumpUntil(Function() Sent("REQFORWARDQUERY").Count = 5, 20))

            ' A BP server, a target marked internal but longer than an internal number: type 0 goes out, the
            ' busy and no-answer steps send nothing, and the query follows.
            SettingsBS.strPBX = ""
            .Diversion_UserData.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "01711234567", .Server = "PBX1",
                .Attribute = AllPhoneBooks.enumAttribute.Intern}, True)
            PerformItemClick(.FeatureDiversionEditButtonApply)
            Assert.True(PumpUntil(Function() Sent("REQFORWARDQUERY").Count = 6, 20))
            Assert.Equal(14, Sent("REQFORWARD").Count)
        End With
    End Sub

    ' Predefined info: the status-bar button opens the info window for the own device; Save with the free
    ' text option sends REQINFO (type 0 and the text), REQCALLERINFO and GETTEXTINFO; the stand-in's
    ' TEXTINFODATA sets the own info. The buddies' start-up items monitor Eve; the info she saves reaches
    ' her buddy cell and its tool tip.
    <Fact>
    Public Sub PredefinedInfoIsSavedAndABuddysInfoShown()
        With MainWindow
            .StatusInfo.PerformClick()
            Assert.True(PumpUntil(Function() Sent("GETTEXTINFO").Count = 1))
            .Info_chkPredef.Checked = True
            .Info_radPredef8.Checked = True
            .Info_FreeMessage.Text = "At lunch"
            PerformItemClick(.FeatureEditButtonSaveClose)
            Assert.True(PumpUntil(Function() Sent("GETTEXTINFO").Count = 2))
            Assert.Matches("^REQINFO," & strResponseKey & ",100,PBX1,\d+,0,At lunch$", Sent("REQINFO")(0))
            Assert.StartsWith("REQCALLERINFO," & strResponseKey & ",100,PBX1,", Sent("REQCALLERINFO")(0))
            Assert.True(PumpUntil(Function() gBuddy.InfoBPText = "At lunch"))
            Assert.True(gBuddy.InfoBPSet)
            Assert.True(.StatusInfo.Checked)

            Dim eve As AllBuddies.strucBuddy = Buddies.GetBuddyByDevice("201", "PBX1")
            Assert.False(eve.InfoSet)
            oTCPConnection.Start_Monitor_Buddies()
            Assert.True(PumpUntil(Function() Sent("GETTEXTINFO").Count = 3))
            Using eveProgram As New BSServerLineClient(program.Server, "201", "PBX1")
                eveProgram.Send("REQINFO,key,201,PBX1,1,0,Back at 2")
                Assert.True(PumpUntil(Function() eve.InfoSet))
            End Using
            Assert.Equal("Back at 2", eve.InfoBPText)
            Assert.Equal("Back at 2", eve.InfoToolTip.GetToolTip(.CellPicInfo.Item(eve.CellListIndex)))
        End With
    End Sub

    Private Function Sent(ByVal command As String) As List(Of String)
        Return program.Server.Received(command & ",").Select(Function(l) l.Substring(l.IndexOf(" > ") + 3)).ToList
    End Function

End Class
