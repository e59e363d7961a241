''' <summary>
''' Test form whose buttons exercise other parts of the program. Button11 builds a fresh
''' UserDataDisplay, sets its MoreData text, assigns it to MainWindow.DisplayUserData and
''' invalidates it to ask for a repaint. Button18 turns a fixed hex string into text and drops
''' everything up to just past the first null. It stores the rest in strData, resets curPos, then
''' runs WMLAnalyse on this form's TreeView1 followed by WMLGetCallInfo. Closing the form closes the
''' UDP_WSPReceive socket if one exists.
''' </summary>
Public Class Form2
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click


        Dim CF As New UserDataDisplay
        CF.MoreData.Text = "jjjj"

        MainWindow.DisplayUserData = CF

        MainWindow.DisplayUserData.Invalidate()
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        'Test WAP Parser

        Dim WMLData As String = clsGeneral.hex2String("79 06 1c 03 94 81ea 8e 2f 2f 31 39 32 2e 31 36 38 2e 32 30 30 2e34 31 2f 35 36 2f 55 33 00 01 04 6a 00 " _
           & "7f e7 5503 61 00 01 f3 3e 01 eb 4a 03 23 62 00 01 be 2103 6c 6e 00 4d 03 30 00 01 01 01 01 e7 55 03 6200 01 e0 08 " _
           & "01 03 c2 a0 00 01 e0 08 01 03 46 5245 45 00 " _
           & "01 e0 08 01 03 54 65 73 74 32 00 01 e008 01 03 33 37 00 01 e0 08 01 dc 4a 03 23 62 0001 03 c2 a0 00 01 dc 4a " _
           & "03 23 62 00 01 03 c2 a000 01 62 03 43 41 4c 4c 5f 42 41 43 4b 00 eb 4a03 2f 2f 31 39 32 2e 31 36 38 2e 32 " _
           & "30 30 2e 33 38 2f 35 36 2f 55 33 00 01 a1 21 03 61 63 00 4d03 63 62 00 01 a1 21 03 63 31 00 4d 03 32 30 6465 00 " _
           & "01 01 01 dc 4a 03 23 62 00 01 03 c2 a0 0001 01 01 01")

        Dim strHexData As String
        Dim CallInfotmation As New ArrayList

        Try
            Dim test As Integer = InStr(WMLData, Chr(0))
            ' Nothing is parsed unless the first null falls within the first 99 characters.
            If test > 0 And test < 100 Then

                ' Skips the null and the four characters after it: a null at position 10 (1-based)
                ' gives test 15 and a substring starting at index 14.
                test = test + 5
                strData = WMLData.Substring(test - 1)
                strHexData = clsGeneral.string2hex(strData)

                Window2.TreeView1.Nodes.Clear()

                ' strData and curPos are not locals, and both are set before WMLAnalyse is called.
                curPos = 0

                WMLAnalyse(Me.TreeView1)

                CallInfotmation = WMLGetCallInfo(Me.TreeView1)


                For Each curCallInfo As modWAP.clsWAPCallInfo In CallInfotmation


                Next

            End If

        Catch
        End Try

    End Sub

    Private Sub Form2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If UDP_WSPReceive IsNot Nothing Then
                UDP_WSPReceive.CloseSock()

            End If
        Catch

        End Try
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
