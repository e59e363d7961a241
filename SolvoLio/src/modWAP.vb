' Sends the opening WAP request over UDP, decodes binary WML from the shared buffer strData into a
' TreeView, and then reads that tree for call identifiers. InitiateWAP must run first: it
' recreates the UDP send and receive objects and fills the Tags lookup table. WMLAnalyse and
' WMLGetCallInfo both index that table by type and code. WMLAnalyse walks strData from the shared
' cursor curPos, recursing into a new TreeNode for each element code and advancing that same
' cursor, so both must be set before parsing. WMLGetCallInfo then scans the finished tree by
' comparing node names with table entries.
Option Explicit On

Imports SolvoLio.modUDP

Module modWAP
#Region "Class definition"
    ''' <summary>
    ''' Serves both as one entry of the code table and as the payload stored in each TreeNode.Tag;
    ''' table entries leave Value empty, while parsed attribute nodes carry the decoded string in
    ''' Value.
    ''' </summary>
    Public Class clsTagAttribute
        Public Type As enumTagType = enumTagType.UNKNOWN
        Public Name As String = ""
        Public Value As String = ""
    End Class

    ''' <summary>
    ''' The numeric values double as the first index into Tags: 1 selects element codes and 2
    ''' selects attribute codes, while UNKNOWN marks a code with no table entry.
    ''' </summary>
    Public Enum enumTagType
        UNKNOWN = 0
        TAG = 1
        ATTRIBUTE = 2
    End Enum

    ''' <summary>
    ''' Result record built by WMLGetCallInfo, one per distinct call identifier found at a tree
    ''' level.
    ''' </summary>
    Public Class clsWAPCallInfo
        Public CallID As String
    End Class

#End Region

#Region "Class constants"
    ''' <summary>
    ''' Holds the received WML as characters for WMLAnalyse to read; StartWAP declares its own local
    ''' strData, so building a request never touches this buffer.
    ''' </summary>
    Public strData As String = ""
    ''' <summary>
    ''' Read cursor into strData, shared by every recursive WMLAnalyse call; nothing in this module
    ''' resets it, so the caller must point it at the first byte to decode.
    ''' </summary>
    Public curPos As Integer = 0
    ''' <summary>
    ''' Host picked by StartWAP and used there as the UDP destination.
    ''' </summary>
    Public WAPServerUsed As String = ""
    Public WAPconnected As Boolean = False
    ''' <summary>
    ''' Inserted after "/U" in the request path, so the default gives a path ending in "/U3?ac=si".
    ''' </summary>
    Public WAPui As String = "3"
    ''' <summary>
    ''' Indexed as Tags(type, code) with type 1 for elements and 2 for attributes and code 0 to 255;
    ''' rows 0 and 3 are never filled, and any code TagInitiate does not assign stays Nothing.
    ''' </summary>
    Private Tags(3, 255) As clsTagAttribute
#End Region

    ''' <summary>
    ''' start the WAP communication with the WAP server
    ''' </summary>
    Public Sub StartWAP()
        ' start wap application at server
        Dim strData As String = ""
        Dim bytData() As Byte
        Dim strServerFeatures As String = ""
        Try
            ' The SIP registrar is the WAP host unless a separate, non-empty WAP server is
            ' configured.
            WAPServerUsed = SettingsBS.SIPRegistrar
            If SettingsBS.WAPServer.Length > 0 Then
                WAPServerUsed = SettingsBS.WAPServer
            End If
            ' Example: server "host", device variable "dev" and WAPui "3" give
            ' "//host/dev/U3?ac=si".
            strServerFeatures = "//" & WAPServerUsed & "/" & SettingsBS.devicevar & "/U" & WAPui & "?ac=si"
            ' Packet layout: two fixed leading characters, then one length character, then the
            ' path text itself.
            strData &= Chr(249)
            strData &= Chr(&H40)
            ' Only one character holds the length: Chr turns the count into the character with
            ' that code, so a 20-character path is preceded by Chr(20).
            strData &= Chr(strServerFeatures.Length)
            strData &= strServerFeatures
            ' The connection flag is cleared before every new request.
            WAPconnected = False
            bytData = clsGeneral.String2Byte(strData)
            ' UDP_WSPSend is created by InitiateWAP; if that has not run, this call throws and the
            ' failure only reaches the log.
            UDP_WSPSend.UDP_Send(WAPServerUsed, SettingsBS.WAPPortServer, bytData)
        Catch ex As Exception
            ' Failures are logged and swallowed, so the caller gets no sign that nothing was sent.
            log_add("WAP", "Cannot start WAP UDP: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' initate the WAP communicated by setting up a UDP client
    ''' </summary>
    Public Sub InitiateWAP()
        ' open UDP client (WAP)
        Try
            ' With WAP disabled in settings nothing happens: sockets, table and window are left as
            ' they were.
            If SettingsBS.WAP Then
                ' Existing send and receive objects are closed before being replaced, so each call
                ' starts from fresh sockets.
                If Not UDP_WSPReceive Is Nothing Then
                    UDP_WSPReceive.CloseSock()
                End If
                If Not UDP_WSPSend Is Nothing Then
                    UDP_WSPSend.CloseSock()
                End If
                UDP_WSPSend = New clsUDP
                UDP_WSPReceive = New clsUDP
                ' Only the receive object listens, on the configured local port; StartWAP uses the
                ' send object as created here.
                UDP_WSPReceive.UDP_Listen(SettingsBS.WAPPortLocal)
                ' The table must be filled before any parsing, since WMLAnalyse and WMLGetCallInfo
                ' read it by index without checks beyond Nothing.
                TagInitiate()
                ' The window is created once and kept across repeated initialisations.
                If Window2 Is Nothing Then
                    Window2 = New Form2()
                End If
                log_add("WAP", "WAP UDP initiated successfully")
            End If
        Catch ex As Exception
            ' An exception at any step skips the remaining steps; for example, if listening fails
            ' the table is not filled.
            log_add("WAP", "Cannot initate WAP UDP: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Initiates the tag definitions.
    ''' </summary>
    Public Sub TagInitiate()
        ' Each block creates a fresh entry at code i. Row 1 holds element names. Row 2 holds
        ' attribute names, some with a fixed value already included, such as "align='center'".
        Dim i As Integer = 0
        ' Element code 0 is reached from byte &H80, because getTagType keeps only the low six bits
        ' of bytes whose high bit is set.
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "null"
        Tags(1, i).Type = enumTagType.TAG
        ' Element codes run from &H1B to &H3F with &H3A left empty, so a byte mapping to &H3A is
        ' logged as "tag not found".
        i = &H1B
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "pre"
        Tags(1, i).Type = enumTagType.TAG
        i = &H1C
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "a"
        Tags(1, i).Type = enumTagType.TAG
        i = &H1D
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "td"
        Tags(1, i).Type = enumTagType.TAG
        i = &H1E
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "tr"
        Tags(1, i).Type = enumTagType.TAG
        i = &H1F
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "table"
        Tags(1, i).Type = enumTagType.TAG
        i = &H20
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "p"
        Tags(1, i).Type = enumTagType.TAG
        ' WMLGetCallInfo finds this entry as Tags(TAG, 33) to recognise postfield elements.
        i = &H21
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "postfield"
        Tags(1, i).Type = enumTagType.TAG
        i = &H22
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "anchor"
        Tags(1, i).Type = enumTagType.TAG
        i = &H23
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "access"
        Tags(1, i).Type = enumTagType.TAG
        i = &H24
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "b"
        Tags(1, i).Type = enumTagType.TAG
        i = &H25
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "big"
        Tags(1, i).Type = enumTagType.TAG
        i = &H26
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "br"
        Tags(1, i).Type = enumTagType.TAG
        i = &H27
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "card"
        Tags(1, i).Type = enumTagType.TAG
        i = &H28
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "do"
        Tags(1, i).Type = enumTagType.TAG
        i = &H29
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "em"
        Tags(1, i).Type = enumTagType.TAG
        i = &H2A
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "fieldset"
        Tags(1, i).Type = enumTagType.TAG
        i = &H2B
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "go"
        Tags(1, i).Type = enumTagType.TAG
        i = &H2C
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "head"
        Tags(1, i).Type = enumTagType.TAG
        i = &H2D
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "i"
        Tags(1, i).Type = enumTagType.TAG
        i = &H2E
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "img"
        Tags(1, i).Type = enumTagType.TAG
        i = &H2F
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "input"
        Tags(1, i).Type = enumTagType.TAG
        i = &H30
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "meta"
        Tags(1, i).Type = enumTagType.TAG
        i = &H31
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "noop"
        Tags(1, i).Type = enumTagType.TAG
        i = &H32
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "prev"
        Tags(1, i).Type = enumTagType.TAG
        i = &H33
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "onevent"
        Tags(1, i).Type = enumTagType.TAG
        i = &H34
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "optgroup"
        Tags(1, i).Type = enumTagType.TAG
        i = &H35
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "option"
        Tags(1, i).Type = enumTagType.TAG
        i = &H36
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "refresh"
        Tags(1, i).Type = enumTagType.TAG
        i = &H37
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "select"
        Tags(1, i).Type = enumTagType.TAG
        i = &H38
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "small"
        Tags(1, i).Type = enumTagType.TAG
        i = &H39
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "strong"
        Tags(1, i).Type = enumTagType.TAG
        i = &H3B
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "template"
        Tags(1, i).Type = enumTagType.TAG
        i = &H3C
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "timer"
        Tags(1, i).Type = enumTagType.TAG
        i = &H3D
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "u"
        Tags(1, i).Type = enumTagType.TAG
        i = &H3E
        Tags(1, i) = New clsTagAttribute
        Tags(1, i).Name = "setvar"
        Tags(1, i).Type = enumTagType.TAG
        i = &H3F
        Tags(1, i) = New clsTagAttribute
        ' Code &H3F is also what getTagType returns for the byte &H7F.
        Tags(1, i).Name = "wml"
        Tags(1, i).Type = enumTagType.TAG
        ' Attribute code 3 has an empty name: WMLAnalyse treats it as an inline string, so its
        ' nodes show only the decoded text.
        i = &H3
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = ""
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        ' Attribute codes &H4, &HE, &H17, &H2B to &H2D, &H40 to &H44, &H51 and everything above
        ' &H64 stay Nothing and are logged as unknown when met.
        i = &H5
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "accept-charset="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H6
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align='bottom'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H7
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align='center'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H8
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align='left'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H9
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align='middle'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &HA
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align='right'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &HB
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align='top'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &HC
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "alt="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &HD
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "content="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &HF
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "domain="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H10
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "emptyok='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H11
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "emptyok='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H12
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "format="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H13
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "height="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H14
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "hspace="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H15
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "ivalue="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H16
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "iname="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H18
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "label="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H19
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "localsrc="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H1A
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "maxlength="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H1B
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "method='get'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H1C
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "method='post'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H1D
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "mode='nowrap'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H1E
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "mode='wrap'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H1F
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "multiple='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H20
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "multiple='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        ' WMLGetCallInfo reads this entry as Tags(ATTRIBUTE, 33) when checking a postfield's first
        ' child.
        i = &H21
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "name="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H22
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "newcontext='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H23
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "newcontext='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H24
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "onpick="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H25
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "onenterbackward="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H26
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "onenterforward="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H27
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "ontimer="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H28
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "optional='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H29
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "optional='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H2A
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "path="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H2E
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "scheme="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H2F
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "sendreferer='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H30
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "sendreferer='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H31
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "size="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H32
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "src="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H33
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "ordered='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H34
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "ordered='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H35
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "tabindex="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H36
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "title="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H37
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H38
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='accept'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H39
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='delete'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H3A
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='help'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H3B
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='password'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H3C
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='onpick'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H3D
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='onenterbackward'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H3E
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='onenterforward'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H3F
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='ontimer'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H45
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='options'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H46
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='prev'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H47
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='reset'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H48
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='text'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H49
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "type='vnd.'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H4A
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "href="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H4B
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "href='http://'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H4C
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "href='https://'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        ' WMLGetCallInfo reads this entry as Tags(ATTRIBUTE, 77) when taking the call identifier
        ' from a postfield's second child.
        i = &H4D
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "value="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H4E
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "vspace="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H4F
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "width="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H50
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "xml:lang="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H52
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "align="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H53
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "columns="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H54
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "class="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H55
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "id="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H56
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "forua='false'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H57
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "forua='true'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H58
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "src='http://'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H59
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "src='https://'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H5A
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "http-equiv="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H5B
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "http-equiv='Content-Type'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H5C
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "content='application/vnd.wap.wmlc;charset='"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H5D
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "http-equiv='Expires'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H5E
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "accesskey="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H5F
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "enctype="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H60
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "enctype='application/x-www-form-urlencoded'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H61
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "enctype='multipart/form-data'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H62
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "xml:space='preserve'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H63
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "xml:space='default'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        i = &H64
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "cache-control='no-cache'"
        Tags(2, i).Type = enumTagType.ATTRIBUTE
        ' Code &H55 is assigned a second time with the same name, so the slot ends up holding a
        ' new object equal to the first.
        i = &H55
        Tags(2, i) = New clsTagAttribute
        Tags(2, i).Name = "id="
        Tags(2, i).Type = enumTagType.ATTRIBUTE
    End Sub

    ''' <summary>
    ''' simply get all information on calls from the treeview, without any selection
    ''' </summary>
    Public Function WMLGetCallInfo(ByVal NodeOrTreeView As Object) As ArrayList
        ' NodeOrTreeView is late-bound, so either a TreeView or a TreeNode works, as both expose
        ' Nodes.
        Dim bFound As Boolean = False
        Dim n As TreeNode
        Dim n2 As TreeNode
        Dim t As clsTagAttribute
        Dim t2 As clsTagAttribute
        Dim ci As clsWAPCallInfo
        Dim ci2 As clsWAPCallInfo
        Dim ciCol As New ArrayList
        Try
            ' loop all first level nodes
            For Each n In NodeOrTreeView.Nodes
                t = CType(n.Tag, clsTagAttribute)
                ' Only postfield elements are examined directly; names are compared rather than
                ' objects, because parsed nodes hold copies of table entries.
                If Not t Is Nothing AndAlso t.Name = Tags(enumTagType.TAG, 33).Name Then
                    Try
                        t2 = Nothing
                        ' A postfield with no children throws here, and the empty Catch skips that
                        ' element silently.
                        n2 = n.Nodes(0)
                        t2 = CType(n.Nodes(0).Tag, clsTagAttribute)
                        ' call id
                        If Not t2 Is Nothing AndAlso t2.Name = Tags(enumTagType.ATTRIBUTE, 33).Name Then
                            If t2.Value.Length = 2 And t2.Value.StartsWith("c") Then
                                ' The second child must be the "value=" attribute, and its text
                                ' becomes the CallID; children "name=c1" and "value=42" yield
                                ' CallID "42".
                                t2 = CType(n.Nodes(1).Tag, clsTagAttribute)
                                If t2.Name = Tags(enumTagType.ATTRIBUTE, 77).Name Then
                                    ci = New clsWAPCallInfo
                                    ci.CallID = t2.Value
                                    ' A linear search keeps each CallID once within this level's
                                    ' list.
                                    bFound = False
                                    For Each ci2 In ciCol
                                        If ci2.CallID = ci.CallID Then
                                            bFound = True
                                            Exit For
                                        End If
                                    Next
                                    If Not bFound Then ciCol.Add(ci)
                                End If
                            End If
                        End If
                    Catch
                    End Try
                Else
                    ' Any other node with children is searched recursively, so postfields nested
                    ' in cards or forms are found. Children of a postfield are never searched.
                    ' Results from deeper levels are appended as they come, without the duplicate
                    ' check used at this level.
                    If n.Nodes.Count > 0 Then
                        Dim ci3 As New ArrayList
                        ci3 = WMLGetCallInfo(n)
                        If ci3.Count > 0 Then
                            For Each ci4 As clsWAPCallInfo In ci3
                                ciCol.Add(ci4)
                            Next
                        End If
                    End If
                End If
            Next
        Catch
        End Try
        ' On no match the list is empty; if the outer loop throws partway, the identifiers
        ' collected so far are still returned.
        Return ciCol
    End Function

    ''' <summary>
    ''' add nodes to the given treeview, based on incoming WAP data
    ''' </summary>
    ''' <param name="NodeOrTreeView">The treeview to add nodes to</param>
    Public Sub WMLAnalyse(ByVal NodeOrTreeView As Object)
        ' Each call reads from curPos until an end byte &H1 or the buffer end, adding nodes under
        ' NodeOrTreeView. An element code recurses with its new node, so that element's contents
        ' become its children, and the end byte hands control back to the parent level.
        Dim nn As TreeNode
        Dim tag As New clsTagAttribute
        Dim att As New clsTagAttribute
        Dim chr As String
        Dim chrasc As Integer
        Dim tagtype As enumTagType
        Dim tagvalue As Integer
        Dim str2 As String = ""
        Dim i1 As Integer
        Dim blnReadContent As Boolean = False

        Try
            ' The loop stops with one character still unread, so a one-character buffer is never
            ' parsed; it is also the exit when the buffer ends without an end byte.
            While curPos + 1 < strData.Length
                chr = strData.Substring(curPos, 1)
                chrasc = Asc(chr)

                ' An end byte closes the current level: it is consumed and control returns to the
                ' calling level's loop.
                If chrasc = &H1 Then
                    ' end of document
                    curPos += 1
                    Exit While
                End If

                ' tagvalue receives the table index, which for element bytes differs from the byte
                ' itself.
                tagtype = getTagType(chrasc, tagvalue)

                Select Case tagtype
                    Case enumTagType.TAG
                        ' retrieve tag from master list
                        If Tags(enumTagType.TAG, tagvalue) Is Nothing Then
                            tag = Nothing
                        Else
                            ' The node gets a copy, so later changes to node data never alter the
                            ' master table.
                            tag = New clsTagAttribute
                            tag.Name = Tags(enumTagType.TAG, tagvalue).Name
                            tag.Value = Tags(enumTagType.TAG, tagvalue).Value
                            tag.Type = Tags(enumTagType.TAG, tagvalue).Type
                        End If

                        If Not tag Is Nothing Then
                            ' generate new node
                            nn = New TreeNode
                            nn.Tag = New clsTagAttribute
                            nn.Tag = tag
                            nn.Text = tag.Name

                            NodeOrTreeView.Nodes.Add(nn)

                            ' The element byte is consumed before recursing, so the child call
                            ' starts on the first byte inside the element and returns with curPos
                            ' past that element's end byte.
                            curPos += 1 ' next position

                            ' recursively analyse within tag
                            WMLAnalyse(nn)
                        Else
                            ' tag number not documentated?
                            log_add("WAP", "WAP error: tag not found: " & CStr(tagvalue))
                            ' An unlisted element code is skipped without recursing, so whatever
                            ' follows is read at the current level.
                            curPos += 1 ' next position
                        End If
                    Case enumTagType.ATTRIBUTE
                        ' retrieve attribute from master list
                        att = New clsTagAttribute
                        ' An unfilled slot leaves att.Type as UNKNOWN, which sends the code to the
                        ' error log below.
                        If Not Tags(enumTagType.ATTRIBUTE, tagvalue) Is Nothing Then
                            att.Name = Tags(enumTagType.ATTRIBUTE, tagvalue).Name
                            att.Value = Tags(enumTagType.ATTRIBUTE, tagvalue).Value
                            att.Type = Tags(enumTagType.ATTRIBUTE, tagvalue).Type
                        End If
                        ' found documentation
                        If att.Type <> enumTagType.UNKNOWN Then
                            ' look for content?
                            If tagvalue = 3 Then
                                ' Code 3 is itself the inline-string marker, so curPos stays on it
                                ' and the inner loop reads the string at once; any other attribute
                                ' code is consumed first and the following byte decides what comes
                                ' next.
                                blnReadContent = True
                            Else
                                curPos += 1
                                blnReadContent = False
                            End If

                            ' read character
                            chr = strData.Substring(curPos, 1)
                            chrasc = Asc(chr)

                            ' walk through the substream!
                            While True
                                Select Case chrasc
                                    Case &H1
                                        ' end of document
                                        If Not blnReadContent And CoutNodes(NodeOrTreeView, enumTagType.ATTRIBUTE) <= 1 Then
                                            curPos += 1
                                        End If
                                        Exit While
                                    ' Each &H3 starts a string that ends at &H0; several in a row
                                    ' become sibling nodes carrying the same attribute name.
                                    Case &H3
                                        ' value comes next
                                        ' getting a value is more complex then plain characters as there may be parameter place holders

                                        ' save attribute info as nodes in new treenode
                                        If att.Type <> enumTagType.UNKNOWN Then
                                            ' Each string gets a fresh object, so nodes never
                                            ' share one attribute instance.
                                            att = New clsTagAttribute
                                            att.Name = Tags(enumTagType.ATTRIBUTE, tagvalue).Name
                                            att.Value = Tags(enumTagType.ATTRIBUTE, tagvalue).Value
                                            att.Type = Tags(enumTagType.ATTRIBUTE, tagvalue).Type
                                        End If

                                        i1 = 0
                                        str2 = ""
                                        curPos += 1 ' next position

                                        ' actual loop
                                        While True
                                            ' If the buffer ends before a &H0, Substring throws
                                            ' and the outer Catch ends parsing at this level,
                                            ' logging the position.
                                            chr = strData.Substring(curPos + i1, 1)
                                            chrasc = Asc(chr)

                                            If chrasc = &H0 Then Exit While
                                            str2 &= chr
                                            i1 += 1
                                        End While
                                        att.Value = str2

                                        ' Example: with &H3, "c", "1", &H0 at positions 10 to 13,
                                        ' curPos moves to 11, i1 ends at 2, and curPos becomes 14,
                                        ' just past the terminator.
                                        curPos += i1
                                        curPos += 1

                                        ' attach the attribute to the current node (as child node)
                                        nn = New TreeNode
                                        nn.Tag = New clsTagAttribute
                                        nn.Tag = att
                                        ' The node text joins name and value, e.g. "name=" and
                                        ' "c1" give "name=c1"; an inline string (code 3) shows the
                                        ' value alone.
                                        nn.Text = att.Name & att.Value


                                        NodeOrTreeView.Nodes.Add(nn)

                                        If nn.Text.EndsWith("c1") Then
                                        End If

                                        If nn.Text.EndsWith("ac") Then
                                        End If

                                        ' start the loop again
                                        chr = strData.Substring(curPos, 1)
                                        ' The next byte decides whether another string follows,
                                        ' the level ends, or the inner loop stops.
                                        chrasc = Asc(chr)
                                    ' Any other byte stays at curPos for the outer loop, so an
                                    ' attribute not followed by &H3 adds no node.
                                    Case Else
                                        Exit While

                                End Select
                            End While
                        Else
                            ' An unlisted attribute code is logged and skipped one byte at a time.
                            log_add("WAP", "WAP error: attribute not found: " & CStr(tagvalue))
                            curPos += 1
                        End If
                End Select

            End While
        Catch ex As Exception
            ' An error in a nested call is logged there, and the parent level then resumes reading
            ' at the updated curPos.
            log_add("WAP", "WAP: WML parsing error at position " & CStr(curPos) & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' obtain the type of the tag/attribute
    ''' also replace some exceptions in tag values, which match the 64-127 range with alternative values
    ''' </summary>
    ''' <param name="TagValue">the number of the attribute</param>
    ''' <param name="NewTagValue">the new array pointer (just in case it was rewritten)</param>
    Private Function getTagType(ByVal TagValue As Integer, ByRef NewTagValue As Integer) As enumTagType
        ' A byte with the high bit set is an element and keeps only its low six bits as the index,
        ' e.g. &HA0 And &H3F = &H20, which is "p". &H7F is handled separately and mapped to &H3F,
        ' which is "wml". Every other byte, including &H40 to &H7E, is an attribute indexed by its
        ' own value.
        Dim i As Integer
        If TagValue = &H7F Then
            NewTagValue = &H3F
            Return enumTagType.TAG
        End If
        i = TagValue And &H80
        If i = &H80 Then
            NewTagValue = TagValue And &H3F
            Return enumTagType.TAG
        Else
            NewTagValue = TagValue
            Return enumTagType.ATTRIBUTE
        End If
    End Function

    ''' <summary>
    ''' count the number of existing nodes of the given tagtype
    ''' </summary>
    ''' <param name="Node">The node to search in</param>
    ''' <param name="TagType">The type to search for</param>
    ''' <returns>Number of nodes found</returns>
    Private Function CoutNodes(ByVal Node As Object, ByVal TagType As enumTagType)
        ' Counts only direct children of Node whose payload Type matches; grandchildren are not
        ' visited. With no declared return type, the count comes back as Object. A child whose Tag
        ' is Nothing throws on tag.Type, and the swallowed exception returns the count reached so
        ' far.
        Dim c As Integer
        Dim sub_node As TreeNode
        Dim tag As clsTagAttribute

        Try
            For Each sub_node In Node.Nodes
                tag = CType(sub_node.Tag, clsTagAttribute)

                If tag.Type = TagType Then
                    c += 1
                End If
            Next
        Catch
        End Try
        Return c
    End Function
End Module
