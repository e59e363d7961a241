' Declares the phonebook entry record and the attribute and data-source enums that give several
' spellings one stored value, plus the handlers behind the phonebook form's bottom toolbar and
' embedded web browser, and two ComboBox subclasses. Bottom_Select and Bottom_Close return to
' whichever window opened the phonebook, as recorded in gUserData.ComeFrom, and both end by hiding
' ToolStripBottom and clearing PhonebookSelectMode. The browser handlers share the WebBrowserStop
' flag: DocumentCompleted sets it while rewriting the page to link phone numbers, Back and Home
' clear it before navigating, and a one-second timer clears it afterwards. A second timer polls
' the page selection to enable Create Contact, which copies the selection and parses it into a
' strucPhonebookData.
Partial Public Class AllPhoneBooks

    ''' <summary>
    ''' Serializable puts every public field into the serialized form, so renaming, removing or
    ''' retyping one changes what serialization writes and reads.
    ''' </summary>
    <Serializable()> _
    Public Class strucPhonebookData
        Public Name As String = "", UniqueName As String = "", Number As String = "", Server As String = "", Address As String = "", User As String = "", Email As String = ""

        ''' <summary>
        ''' DataSource and Attribute compare by numeric value, so an entry tagged with an alias such
        ''' as CSVFILE equals one tagged File.
        ''' </summary>
        Public DataSource As enumDataSource
        Public PhoneBookGUID As String = ""
        Public isIntern As Boolean
        Public Attribute As enumAttribute
        Public ID As String = ""
        Public URI As String = ""
        Public PicturePathName As String = ""
        ''' <summary>
        ''' Bottom_CreateContact sets this on entries parsed from selected web text before offering
        ''' them to a phonebook.
        ''' </summary>
        Public ForcedSave As Boolean = False
        Public Enum Stature
            FirstGreaterThanSecond
            SecondGreaterThanFirst
            Equal
        End Enum

        ''' <summary>
        ''' Recomputed on every read from ID through Books.IDOnly; nothing is cached, so changing ID
        ''' changes this at once.
        ''' </summary>
        Public ReadOnly Property IDOutlookOnly As String
            Get
                Return Books.IDOnly(ID)
            End Get
        End Property

        Public ReadOnly Property AttributeChar As String
            Get
                ' Selects on the numeric value, so aliases map too: Mobil (3) returns "M" and
                ' Phone (2) returns "B"; Undefined, Fax, Pager, Intern, Queue and every value from
                ' 8 up return an empty string.
                Select Case Attribute
                    Case enumAttribute.Home : Return "H"
                    Case enumAttribute.Business : Return "B"
                    Case enumAttribute.Mobile : Return "M"
                    Case Else : Return ""
                End Select
            End Get
        End Property
    End Class

    Class clsOutlookSynch
        ''' <summary>
        ''' Typed as Object, so any member access on it is late bound and only checked at run time.
        ''' </summary>
        Public Outlookfolder As Object
    End Class

    Public Enum enumAttribute
        Undefined
        Home 'Call
        Business 'Call
        Mobile 'SMS
        Fax 'Not supported
        Intern ' for example BSServer
        Queue 'not supportet
        Upgradeable 'not supportet
        ' Other names the files use. Values 0-7 are stored in the CSV files, so the same kinds
        ' are aliases and the others follow from 8.
        Deactivated
        DELOGIN
        IP_Phone
        Gast
        Hotel
        Mobil_oGW
        Speed_dial_Intern
        BSPersonal
        Agent
        Supervisor
        Attendant
        VoIP
        ''' <summary>
        ''' VoIP ends the counted values at 19; each name from here takes an explicit value, so
        ''' Telephone and InternalNumber both equal Intern (5) and test equal to it.
        ''' </summary>
        InternalNumber = Intern
        ACDnumber = Queue
        Mobil = Mobile
        Pager = Fax 'external like Home, Business and Mobile ("Attribute 1-4", OutlookAddressListBackGroundWorker_DoWork)
        Telephone = Intern ' the devices the BS server monitors (clsStartUpItemViaBSServer; its callers pass Intern)
        Phone = Business
    End Enum

    ''' <summary>
    ''' Because several names share one value, ToString or Enum.GetName on a shared value may return
    ''' any of its names, so code should compare values rather than names.
    ''' </summary>
    Public Enum enumDataSource As Integer
        ResultPhonebook
        File
        OutlookContacts
        OutlookAdressList
        LotusNotesContacts
        Web
        PBX
        LDAP
        SQL
        BSServerBMS
        BSServerCentral
        DavidContacts
        Excel
        Access
        ODBC
        Google
        ' Sources that exist under no name above; new values after 15.
        LocalPhonebooks
        CompanySearch
        Phonebook
        XML
        GoogleMail
        IMAP
        GoogleCalendar
        MSOutlookCalendar
        OUTLOOK_INBOX
        OUTLOOK_TASKS
        OUTLOOK_JOURNAL
        OUTLOOK_SENTITEMS
        OUTLOOK_DRAFTS
        OUTLOOK_UNREADS
        ExchangePST
        ExchangeInternet
        ACD
        MSN
        iPhone
        GoogleTalk
        GoogleLatitude
        LinkedIn
        ''' <summary>
        ''' The counted values run from LocalPhonebooks at 16 to LinkedIn at 37; OUTLOOK_CALENDAR
        ''' takes 23, MSOutlookCalendar's value.
        ''' </summary>
        OUTLOOK_CALENDAR = MSOutlookCalendar
        ' The other names the files use for the 16 sources above (same loaders, cache files and
        ' settings-combo positions; PropertiesForm.Phonebook_SaveOpenPhonebookData, AllPhoneBooks.WriteBook).
        ' VB names ignore case, so SQLSERVER is SQLServer.
        Popup = ResultPhonebook
        CSVFILE = File
        PHONEBOOKCSV = File
        Filename = File
        IniFile = File
        LocalDatabase = File
        LOCAL_XML = File
        GlobalPhonebooks = File
        Custom = File
        Contacts = OutlookContacts
        Outlook = OutlookContacts
        OUTLOOKFOLDERID = OutlookContacts
        OutlookPrivate = OutlookContacts
        MSOutlook = OutlookContacts
        OUTLOOK_CONTACTS = OutlookContacts
        OLContacts = OutlookContacts
        OutlookPersonalContacts = OutlookContacts
        OutlookNative = OutlookContacts
        MAPI = OutlookContacts
        AddressLists = OutlookAdressList
        OutlookContact = OutlookAdressList
        OUTLOOKFOLDERNAME = OutlookAdressList
        OutlookAddressBook = OutlookAdressList
        OutlookExpress = OutlookAdressList
        OLGAL = OutlookAdressList
        OutlookPublicContacts = OutlookAdressList
        OpenLooksContacts = OutlookAdressList
        ExchangeLDAP = OutlookAdressList
        LDAP_AD = OutlookAdressList
        LotusNotesAdressen = LotusNotesContacts
        LotusNotes = LotusNotesContacts
        msLotusNotes = LotusNotesContacts
        Url = Web
        LDAPSERVER = LDAP
        SQLServer = SQL
        msSQLServer = SQL
        BusinessPhone = BSServerBMS
        FritzBox = BSServerBMS
        TCP = BSServerBMS
        BS = BSServerBMS
        POLYBASEINTERN = BSServerBMS
        SQLServerCE = BSServerBMS
        SolroViaServerBusinessFamily = BSServerBMS
        ElbetroCentral = BSServerCentral
        BBERRYENTERPRISE = BSServerCentral
        ServerAddressBook = BSServerCentral
        CentralFile = BSServerCentral
        POLYBASE = BSServerCentral
        GmailCOM = BSServerCentral
        SolroViaServer = BSServerCentral
        David = DavidContacts
        TelekomCentral = DavidContacts
        DavidSphone = DavidContacts
        MSExcel = Excel
        MSAccess = Access
        GoogleContacts = Google
        GContacts = Google
        GOOGLE_CONTACTS = Google
    End Enum

    Partial Public Class strucPhonebook


        ''' <summary>
        ''' Clearing WebBrowserStop first lets DocumentCompleted link phone numbers on the page
        ''' reached by going back; any exception from the navigation is swallowed.
        ''' </summary>
        Private Sub Bottom_Back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bottom_Back.Click
            Try
                WebBrowserStop = False
                WebBrowser1.GoBack()
            Catch
            End Try
        End Sub

        Private Sub Bottom_Home_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bottom_Home.Click
            Try
                WebBrowserStop = False
                WebBrowser1.Navigate(URL)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Copies the browser's current selection by keystroke rather than reading the DOM: focus
        ''' moves to the browser so SendWait delivers the copy keys there, then the clipboard is
        ''' read and parsed. The selection checker timer enables this button only while a text
        ''' selection exists.
        ''' </summary>
        Private Sub Bottom_CreateContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bottom_CreateContact.Click
            Dim clipboardText As String = ""
            Dim Phonedata As strucPhonebookData
            Try
                WebBrowser1.Focus()
            Catch : End Try

            Try
                ' An empty hotkeyclipboardcharvar falls back to "^c", SendKeys syntax for Ctrl+C;
                ' a set value is sent as it stands. SendWait returns only after the keys are
                ' processed, so the clipboard read below sees the copy.
                If SettingsBS.hotkeyclipboardcharvar.Length < 1 Then
                    SendKeys.SendWait("^c")
                Else
                    SendKeys.SendWait(SettingsBS.hotkeyclipboardcharvar)
                End If
            Catch : End Try

            Try
                ' If reading the clipboard fails, clipboardText stays empty and is still handed to
                ' the parser.
                clipboardText = Clipboard.GetText()
            Catch : End Try


            Try
                Phonedata = New strucPhonebookData
                Phonedata = clsGeneral.FindPhoneDataInText(clipboardText)

                Phonedata.ForcedSave = True

                Books.FillDropDownAddToPhonebooks(Phonedata)
                ' The menu opens at the button's right edge less 10 pixels: a button at Left 200
                ' and Width 24 puts it at x = 214, level with the button's top.
                Books.ContextMenuAddToPhonebook.Show(ToolStripBottom, Bottom_CreateContact.Bounds.Left + Bottom_CreateContact.Width - 10, Bottom_CreateContact.Bounds.Top)

            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Takes the first selected grid row, whose Tag holds its strucPhonebookData, loads it into
        ''' gUserData, then hands the number to the window recorded in gUserData.ComeFrom. With no
        ''' row selected, Item(0) throws, the inner Catch swallows it and PhonebookData stays
        ''' Nothing.
        ''' </summary>
        Private Sub Bottom_Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bottom_Select.Click
            Dim row As DataGridViewRow
            Dim PhonebookData As strucPhonebookData = Nothing
            Dim c2 As AllCommunications.clsCommunication = Nothing

            Try
                Try
                    row = Me.DataGrid.SelectedRows.Item(0)
                    PhonebookData = New strucPhonebookData
                    PhonebookData = CType(row.Tag, strucPhonebookData)
                    gUserData.FillWithData(CType(row.Tag, strucPhonebookData), True)
                Catch
                End Try
                ' Cleared so MainWindow does not stay above the window brought forward below.
                MainWindow.TopMost = False
                Select Case gUserData.ComeFrom
                    Case UserDataDisplay.enumComeFrom.MainWindow
                        MainWindow.Select_MainPanel("FEATURE")

                    Case UserDataDisplay.enumComeFrom.DiversionWindow
                        DiversionWindow.BringToFront()

                    Case UserDataDisplay.enumComeFrom.AlertWindow
                        ' An entry with no number returns here before the toolbar is hidden, so
                        ' select mode stays on for another pick.
                        If PhonebookData Is Nothing OrElse PhonebookData.Number.Length = 0 Then Exit Sub

                        Try
                            ' Prefers the call shown in the alerting popup, falling back to the
                            ' selected communication, then deflects or transfers it to the entry
                            ' and stamps DeflectionTime with the current time of day.
                            If Not PopupAlertingCallWindow Is Nothing Then
                                c2 = PopupAlertingCallWindow.AlertingCommunication
                            End If
                            If c2 Is Nothing Then
                                c2 = Communications.GetSelected
                            End If
                            Phone_DeflectOrTransferToPhoneData(c2, PhonebookData)
                            c2.DeflectionTime = Now.TimeOfDay
                        Catch
                        End Try

                    Case UserDataDisplay.enumComeFrom.PropertiesProfile
                        ' The profile column gets the number after prepare_number and then
                        ' prepare_cutaccesscode; the feature column below gets prepare_number
                        ' alone. Both write into the properties grid's first selected row, so that
                        ' row must exist.
                        PropertiesWindow.Profile_DataGrid.SelectedRows(0).Cells(0).Value = prepare_cutaccesscode(prepare_number(gUserData.PhoneData.Number, Nothing), False, "")
                        PropertiesWindow.BringToFront()

                    Case UserDataDisplay.enumComeFrom.PropertiesFeature
                        PropertiesWindow.Profile_DataGrid.SelectedRows(0).Cells(1).Value = prepare_number(gUserData.PhoneData.Number, Nothing)
                        PropertiesWindow.BringToFront()

                End Select
            Catch
            End Try
            ' Runs on every path except the early exit above, even after a swallowed error.
            Me.ToolStripBottom.Visible = False
            PhonebookSelectMode = False
        End Sub

        ''' <summary>
        ''' Leaves select mode without taking data: the main window is returned to by clicking its
        ''' Diversion split button through PerformItemClick, other callers are brought to front, and
        ''' AlertWindow has no case, so nothing is activated for it.
        ''' </summary>
        Private Sub Bottom_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bottom_Close.Click
            Try
                Select Case gUserData.ComeFrom
                    Case UserDataDisplay.enumComeFrom.MainWindow
                        PerformItemClick(MainWindow.ToolStripSplitButtonDiversion)
                    Case UserDataDisplay.enumComeFrom.DiversionWindow
                        DiversionWindow.BringToFront()
                    Case UserDataDisplay.enumComeFrom.PropertiesProfile
                        PropertiesWindow.BringToFront()
                    Case UserDataDisplay.enumComeFrom.PropertiesFeature
                        PropertiesWindow.BringToFront()
                End Select
            Catch
            End Try
            Me.ToolStripBottom.Visible = False
            PhonebookSelectMode = False
        End Sub

        Private Sub WebBrowserStop_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowserStop_timer.Tick
            Try
                ' One-shot: stopping first means the flag is cleared once, one second after
                ' DocumentCompleted rewrote the page.
                WebBrowserStop_timer.Stop()
                WebBrowserStop = False
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Rewrites the loaded page so phone numbers become links, once per navigation: while
        ''' WebBrowserStop is set, further DocumentCompleted events are ignored until the timer
        ''' clears it a second later.
        ''' </summary>
        Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
            Try
                If Not AutoLink Then Exit Sub
                If WebBrowserStop Then Exit Sub
                WebBrowserStop = True
                clsGeneral.WaitEvents(200)
                ' Set again after the 200 ms wait so the flag is true when the rewrite starts even
                ' if a Back or Home click or the timer cleared it during the wait.
                WebBrowserStop = True
                ' The body markup is replaced with what Books.HTMLLinkPhoneNumber builds from the
                ' current markup, the live document and AutoLinkParam.
                WebBrowser1.Document.Body.InnerHtml = Books.HTMLLinkPhoneNumber(WebBrowser1.Document.Body.InnerHtml, WebBrowser1.Document, AutoLinkParam)

                WebBrowserStop_timer.Interval = 1000
                WebBrowserStop_timer.Start()
            Catch : End Try
        End Sub


        ''' <summary>
        ''' Empty handler: e.Cancel stays False, so the browser opens new windows in its default
        ''' way.
        ''' </summary>
        Private Sub WebBrowser1_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WebBrowser1.NewWindow
        End Sub

        Private Sub WebBrowserSelctionChecker_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowserSelctionChecker_timer.Tick
            'https://msdn.microsoft.com/en-us/library/windows/desktop/ms533032(v=vs.85).aspx Example 14: Determining whether there is a selected text range
            Dim SelectionType As Object
            Try
                ' Reads the selection type through the late-bound DomDocument; "Text" means a text
                ' range is selected. When there is no document yet the access throws and the
                ' button keeps its state.
                SelectionType = Me.WebBrowser1.Document.DomDocument.selection.type
                If SelectionType = "Text" Then
                    Bottom_CreateContact.Enabled = True
                Else
                    Bottom_CreateContact.Enabled = False
                End If
            Catch : End Try
        End Sub
    End Class

    ''' <summary>
    ''' Zero-based positions: POS_ATTRIBUTE_PIC is 0, POS_NAME 1 and POS_SERVER 9; inserting a
    ''' member shifts every later position.
    ''' </summary>
    Public Enum enumPhonebookColumn
        POS_ATTRIBUTE_PIC
        POS_NAME
        POS_NUMBER
        POS_EMAIL
        POS_PICTUREPATH
        POS_ATTRIBUTE
        POS_DATASOURCE
        POS_GUID
        POS_ISINTERN
        POS_SERVER
    End Enum

    Public Enum enumChrType
        PHONEDIGIT
        PHONEDELIMITER
        OTHER
    End Enum

    Public Enum enumAnalysis 'not existing fields for OutlookToPhonebookdata
        Name
        NameNumber
        Number
        NumberWithAnalysis
        ''' <summary>
        ''' Contains has NameNumber's value (1), so a Select Case testing one also matches the
        ''' other.
        ''' </summary>
        Contains = NameNumber 'entries whose name or number holds the text
    End Enum

    ''' <summary>_Search's count as the callers read it: 0 hits (use the text as typed), 1 hit (Data(1)).</summary>
    Public Enum enumAnalysisResult
        sofieldname = 0
        soname_list = 1
    End Enum

    ''' <summary>_Search's count: exactly one entry found.</summary>
    Public Enum enumSearchResult
        OK = 1
    End Enum

    ''' <summary>Index in a result book's Data collection (1-based): the entry found.</summary>
    Public Enum enumPhoneBookType
        LOCALPHONEBOOK = 1
    End Enum
End Class

''' <summary>
''' ComboBox that owner-draws each item as an icon from ImageList followed by its text.
''' </summary>
Public Class clsComboIcon
    Inherits System.Windows.Forms.ComboBox
    Private ListaImg1 As ImageList
    Public Property ImageList As System.Windows.Forms.ImageList
        Get
            Return ListaImg1
        End Get
        Set(ByVal value As System.Windows.Forms.ImageList)
            ListaImg1 = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Starts with an empty ImageList so ImageSize has a value before one is assigned;
        ' OwnerDrawFixed makes the control call OnDrawItem for every item.
        ListaImg1 = New ImageList
        Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        'Draw the background of the ListBox control for each item.
        e.DrawBackground()
        e.DrawFocusRectangle()
        Dim Item As New ComboBoxIconItem
        Dim tamanho As Size = New Size
        tamanho = ListaImg1.ImageSize
        Dim tamanhoitem As System.Drawing.Rectangle = New System.Drawing.Rectangle
        tamanhoitem = e.Bounds
        Using textBrush As New SolidBrush(e.ForeColor)
        ' Items that are not ComboBoxIconItem fail the cast and are drawn from ToString in the
        ' Catch; index -1, the edit area with no item, also fails and draws the control's Text.
        Try

            Item = CType(MyBase.Items.Item(e.Index), ComboBoxIconItem)
            ' Text is shifted right by the image width: with a 16×16 ImageList and bounds starting
            ' at x = 4, the icon draws at 4 and the text at 20.
            If Not Item.ImageIndex = -1 Then
                ImageList.Draw(e.Graphics, tamanhoitem.Left, tamanhoitem.Top, Item.ImageIndex)
                e.Graphics.DrawString(Item.Text, e.Font, textBrush, tamanhoitem.Left + tamanho.Width, tamanhoitem.Top)
            Else
                e.Graphics.DrawString(Item.Text, e.Font, textBrush, tamanhoitem.Left, tamanhoitem.Top)
            End If
        Catch ex As Exception
            If Not e.Index = -1 Then
                e.Graphics.DrawString(Me.Items(e.Index).ToString, e.Font, textBrush, tamanhoitem.Left, tamanhoitem.Top)
            Else
                e.Graphics.DrawString(Me.Text, e.Font, textBrush, tamanhoitem.Left, tamanhoitem.Top)
            End If

        End Try
        End Using

        ' Calling the base after drawing still raises DrawItem for any outside handlers.
        MyBase.OnDrawItem(e)

    End Sub


End Class

Class ComboBoxIconItem
    'Represents an item in the specialized combo box.

    Private _text As String = ""
    ''' <summary>
    ''' Defaults to 0, not -1, so an item built with only a text draws image 0; pass -1 for text
    ''' without an icon.
    ''' </summary>
    Private _imageIndex As Integer

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal value As Integer)
            _imageIndex = value
        End Set
    End Property

    ' The default constructor sets these values.
    Public Sub New()
    End Sub

    ' The overloaded constructor passes values in the string parameters
    Public Sub New(ByVal text As String)
        _text = text
    End Sub

    Public Sub New(ByVal text As String, ByVal imageIndex As Integer)
        Me.New(text)
        _imageIndex = imageIndex
    End Sub

    ''' <summary>
    ''' Returning the text lets the drawing fallback and the ComboBox's own text show the label.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _text
    End Function
End Class


Public Class clsCompletionCombo
    Inherits ComboBox

    ''' <summary>
    ''' Cleared during deletion and while SelectedIndex is set below, which stops completion from
    ''' refilling text the user erased and from re-entering itself.
    ''' </summary>
    Private _AutoComplete As Boolean = True
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' no autocomplete if user presses delete or backspace
        _AutoComplete = Not (e.KeyCode = Keys.Delete) And Not (e.KeyCode = Keys.Back)
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        If _AutoComplete Then
            Dim currentText As String = Me.Text
            ' FindString is a case-insensitive prefix match returning the first hit: with items
            ' "Berlin" and "Bern", typing "ber" picks index 0, the text becomes "Berlin" and
            ' Select(3, ...) highlights "lin", so the next keystroke overwrites the suggested
            ' tail.
            Dim idx As Integer = Me.FindString(currentText)
            If idx >= 0 Then
                _AutoComplete = False
                Me.SelectedIndex = idx
                _AutoComplete = True
                Me.Select(currentText.Length, Me.Text.Length)
            End If
        End If
        MyBase.OnTextChanged(e)
    End Sub

End Class
