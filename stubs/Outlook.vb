Imports System.Runtime.InteropServices

' Stands in for Microsoft Outlook as the program reaches it through CreateObject("Outlook.Application") and late
' binding (modOutlook.vb, AllPhoneBooks.FillDataGrid.vb, MainForm.AddressListWorker.vb): the MAPI namespace with its folders, contacts,
' journal items and appointments, a recipient's free/busy time and an item's window. Outlook is a host program
' that can't be had here: a plain stand-in, only the members the program calls. Its items live in the data file
' Outlook.txt (OfficeDataFile): [Contact], [Journal] and [Appointment] items, in the folders Contacts, Journal and
' Calendar unless a Folder= field names another one ("Name/Sub" is a subfolder); a folder's EntryID is its name.
' An appointment in the folder "<person>/Calendar" is busy time of that person.
Namespace Outlook

    <ComVisible(True), ProgId("Outlook.Application")>
    Public Class Application

        Friend ReadOnly Data As New OfficeDataFile("Outlook.txt",
            "# Stands in for Microsoft Outlook's items (stubs/Outlook.vb): [Contact], [Journal], [Appointment]." & vbLf &
            "# Folder= puts an item in another folder than Contacts, Journal or Calendar; <person>/Calendar is that person's calendar.")
        Private Inspector As Inspector

        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Return New [NameSpace](Me)
        End Function

        Public ReadOnly Property ActiveInspector As Inspector
            Get
                Return Inspector
            End Get
        End Property

        ' The items of the data file as it is now.
        Friend Function Items() As List(Of Item)
            Dim list As New List(Of Item)
            For Each entry In Data.Read()
                Dim it As Item
                Select Case entry.Key.ToUpper
                    Case "CONTACT" : it = New ContactItem
                    Case "JOURNAL" : it = New JournalItem
                    Case "APPOINTMENT" : it = New AppointmentItem
                    Case Else : Continue For
                End Select
                OfficeDataFile.ToObject(entry.Value, it)
                If it.Folder = "" Then it.Folder = it.DefaultFolder
                it.App = Me
                list.Add(it)
            Next
            Return list
        End Function

        ' Saves an item: replaces the one with its EntryID, or adds it with a new EntryID.
        Friend Sub Save(ByVal it As Item)
            Dim all = Data.Read()
            If it.EntryID = "" Then it.EntryID = Guid.NewGuid.ToString("N").ToUpper
            Dim entry As New KeyValuePair(Of String, Dictionary(Of String, String))(it.Kind, OfficeDataFile.FromObject(it))
            Dim i As Integer = all.FindIndex(Function(e) e.Key = it.Kind AndAlso e.Value.ContainsKey("EntryID") AndAlso e.Value("EntryID") = it.EntryID)
            If i >= 0 Then all(i) = entry Else all.Add(entry)
            Data.Write(all)
        End Sub

        Friend Sub Show(ByVal it As Object, ByVal title As String)
            Inspector = New Inspector With {.CurrentItem = it, .Caption = title}
            Inspector.Display()
        End Sub

        ' The folder paths that the items use, and the three default folders.
        Friend Function FolderPaths() As List(Of String)
            Dim paths As New List(Of String) From {"Calendar", "Contacts", "Journal"}
            For Each it As Item In Items()
                Dim parts() As String = it.Folder.Split("/"c)
                For n As Integer = 1 To parts.Length
                    Dim p As String = String.Join("/", parts, 0, n)
                    If Not paths.Contains(p) Then paths.Add(p)
                Next
            Next
            Return paths
        End Function

    End Class

    Public Class [NameSpace]
        Private ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        Public Function GetDefaultFolder(ByVal folderType As Integer) As MAPIFolder
            Select Case folderType
                Case 9 : Return New MAPIFolder(App, "Calendar")
                Case 10 : Return New MAPIFolder(App, "Contacts")
                Case 11 : Return New MAPIFolder(App, "Journal")
            End Select
            Throw New COMException("No default folder of type " & folderType)
        End Function

        Public Function GetFolderFromID(ByVal entryID As String) As MAPIFolder
            If Not App.FolderPaths.Contains(entryID) Then Throw New COMException("No folder with the ID " & entryID)
            Return New MAPIFolder(App, entryID)
        End Function

        Public Function GetItemFromID(ByVal entryID As String) As Item
            Dim it As Item = App.Items.Find(Function(i) i.EntryID = entryID)
            If it Is Nothing Then Throw New COMException("No item with the ID " & entryID)
            Return it
        End Function

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(App, "")
            End Get
        End Property

        Public Function CreateRecipient(ByVal name As String) As Recipient
            Return New Recipient(App, name)
        End Function
    End Class

    Public Class Folders
        Implements IEnumerable
        Private ReadOnly List As New List(Of MAPIFolder)

        Friend Sub New(ByVal app As Application, ByVal parent As String)
            For Each p As String In app.FolderPaths
                Dim prefix As String = If(parent = "", "", parent & "/")
                If p.StartsWith(prefix) AndAlso p.Length > prefix.Length AndAlso Not p.Substring(prefix.Length).Contains("/") Then
                    List.Add(New MAPIFolder(app, p))
                End If
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ' By its 1-based position or by its name.
        Default Public ReadOnly Property Item(ByVal index As Object) As MAPIFolder
            Get
                If TypeOf index Is String Then
                    Dim f As MAPIFolder = List.Find(Function(x) String.Equals(x.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If f Is Nothing Then Throw New COMException("No folder " & CStr(index))
                    Return f
                End If
                Return List(CInt(index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator
        End Function
    End Class

    Public Class MAPIFolder
        Private ReadOnly App As Application
        Public ReadOnly EntryID As String

        Friend Sub New(ByVal app As Application, ByVal path As String)
            Me.App = app
            EntryID = path
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return EntryID.Substring(EntryID.LastIndexOf("/"c) + 1)
            End Get
        End Property

        ' Outlook's item type of the folder: 1 appointments, 4 journal items, else 2 contacts.
        Public ReadOnly Property DefaultItemType As Integer
            Get
                If Name = "Calendar" Then Return 1
                If Name = "Journal" Then Return 4
                Return 2
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(App, EntryID)
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                Return New Items(App, Me)
            End Get
        End Property
    End Class

    Public Class Items
        Implements IEnumerable
        Private ReadOnly App As Application
        Private ReadOnly Folder As MAPIFolder
        Private ReadOnly List As List(Of Item)
        Public IncludeRecurrences As Boolean

        Friend Sub New(ByVal app As Application, ByVal folder As MAPIFolder)
            Me.App = app
            Me.Folder = folder
            List = app.Items.FindAll(Function(i) i.Folder = folder.EntryID)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ' A new item of the given Outlook item type (1 appointment, 4 journal item, else contact) in this folder,
        ' kept once it is saved.
        Public Function Add(Optional ByVal itemType As Integer = -1) As Item
            If itemType = -1 Then itemType = Folder.DefaultItemType
            Dim it As Item
            Select Case itemType
                Case 1 : it = New AppointmentItem
                Case 4 : it = New JournalItem
                Case Else : it = New ContactItem
            End Select
            it.Folder = Folder.EntryID
            it.App = App
            Return it
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator
        End Function
    End Class

    Public MustInherit Class Item
        Public EntryID As String = ""
        Public Folder As String = ""
        Friend App As Application

        Friend MustOverride ReadOnly Property Kind As String
        Friend MustOverride ReadOnly Property DefaultFolder As String

        Public Sub Save()
            App.Save(Me)
        End Sub

        Public Sub Display()
            App.Show(Me, Kind)
        End Sub
    End Class

    Public Class ContactItem
        Inherits Item
        Public FileAs As String = ""
        Public Email1Address As String = ""
        Public MailingAddress As String = ""
        Public HomeTelephoneNumber As String = ""
        Public BusinessTelephoneNumber As String = ""
        Public MobileTelephoneNumber As String = ""
        Public Business2TelephoneNumber As String = ""
        Public Home2TelephoneNumber As String = ""
        Public OtherTelephoneNumber As String = ""

        Friend Overrides ReadOnly Property Kind As String = "Contact"
        Friend Overrides ReadOnly Property DefaultFolder As String = "Contacts"
    End Class

    Public Class JournalItem
        Inherits Item
        Public Subject As String = ""
        Public Start As Date
        Public Duration As Integer
        Public ContactNames As String = ""

        Friend Overrides ReadOnly Property Kind As String = "Journal"
        Friend Overrides ReadOnly Property DefaultFolder As String = "Journal"
    End Class

    ' A recurring appointment repeats from PatternStartDate to PatternEndDate (unless NoEndDate) on the days of
    ' DayOfWeekMask (Sunday 1, Monday 2 ... Saturday 64), at the times of day of Start and End. BusyStatus: 0 free,
    ' 1 tentative, 2 busy, 3 out of office.
    Public Class AppointmentItem
        Inherits Item
        Public Subject As String = ""
        Public Start As Date
        Public [End] As Date
        Public BusyStatus As Integer = 2
        Public IsRecurring As Boolean
        Public DayOfWeekMask As Integer
        Public PatternStartDate As Date
        Public PatternEndDate As Date
        Public NoEndDate As Boolean

        Friend Overrides ReadOnly Property Kind As String = "Appointment"
        Friend Overrides ReadOnly Property DefaultFolder As String = "Calendar"

        Public Function GetRecurrencePattern() As RecurrencePattern
            Return New RecurrencePattern With {.PatternStartDate = PatternStartDate, .PatternEndDate = PatternEndDate,
                .StartTime = Start, .EndTime = [End], .DayOfWeekMask = DayOfWeekMask, .NoEndDate = NoEndDate}
        End Function

        ' Whether the appointment takes the given minute.
        Friend Function Covers(ByVal minute As Date) As Boolean
            If Not IsRecurring Then Return minute >= Start AndAlso minute < [End]
            Dim day As Date = minute.Date
            If day < PatternStartDate.Date OrElse (Not NoEndDate AndAlso day > PatternEndDate.Date) Then Return False
            If (DayOfWeekMask And (1 << CInt(day.DayOfWeek))) = 0 Then Return False
            Return minute.TimeOfDay >= Start.TimeOfDay AndAlso minute.TimeOfDay < [End].TimeOfDay
        End Function
    End Class

    Public Class RecurrencePattern
        Public PatternStartDate As Date
        Public PatternEndDate As Date
        Public StartTime As Date
        Public EndTime As Date
        Public DayOfWeekMask As Integer
        Public NoEndDate As Boolean
    End Class

    ' A name to resolve: it resolves to a contact of that FileAs or to a person with a calendar folder.
    Public Class Recipient
        Private ReadOnly App As Application
        Public ReadOnly Name As String
        Public Resolved As Boolean

        Friend Sub New(ByVal app As Application, ByVal name As String)
            Me.App = app
            Me.Name = name
        End Sub

        Public Function Resolve() As Boolean
            Resolved = Name <> "" AndAlso (App.FolderPaths.Contains(Name & "/Calendar") OrElse
                App.Items.Exists(Function(i) TypeOf i Is ContactItem AndAlso String.Equals(CType(i, ContactItem).FileAs, Name, StringComparison.OrdinalIgnoreCase)))
            Return Resolved
        End Function

        Public ReadOnly Property AddressEntry As AddressEntry
            Get
                Return New AddressEntry(App, Name)
            End Get
        End Property

        ' The day of start from midnight, one character per minPerChar minutes: with completeFormat the busy
        ' status of the person's appointment then (0 when none), else 1 busy, 0 free.
        Public Function FreeBusy(ByVal start As Date, ByVal minPerChar As Integer, Optional ByVal completeFormat As Boolean = False) As String
            Dim appointments As New List(Of AppointmentItem)
            For Each it As Item In App.Items
                If it.Folder = Name & "/Calendar" AndAlso TypeOf it Is AppointmentItem Then appointments.Add(CType(it, AppointmentItem))
            Next
            Dim s As New Text.StringBuilder
            For m As Integer = 0 To 1439 Step minPerChar
                Dim a As AppointmentItem = appointments.Find(Function(x) x.Covers(start.Date.AddMinutes(m)))
                s.Append(If(a Is Nothing, "0", If(completeFormat, a.BusyStatus.ToString, "1")))
            Next
            Return s.ToString
        End Function
    End Class

    Public Class AddressEntry
        Private ReadOnly App As Application
        Public ReadOnly Name As String

        Friend Sub New(ByVal app As Application, ByVal name As String)
            Me.App = app
            Me.Name = name
        End Sub

        ' Shows the entry's details: its contact, if it is one.
        Public Sub Details()
            Dim contact As Item = App.Items.Find(Function(i) TypeOf i Is ContactItem AndAlso String.Equals(CType(i, ContactItem).FileAs, Name, StringComparison.OrdinalIgnoreCase))
            App.Show(If(contact, CObj(Me)), "Address entry " & Name)
        End Sub
    End Class

    ' An item's window: a plain window listing the item's fields.
    Public Class Inspector
        Public CurrentItem As Object
        Public Caption As String = ""
        Private Window As Form

        Public Sub Display()
            If Window Is Nothing OrElse Window.IsDisposed Then
                Dim text As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill,
                    .Text = String.Join(vbCrLf, OfficeDataFile.FromObject(CurrentItem).Select(Function(f) f.Key & ": " & f.Value))}
                Window = New Form With {.Text = "Outlook (stand-in): " & Caption, .Width = 400, .Height = 300, .TopMost = True}
                Window.Controls.Add(text)
            End If
            Window.Show()
            Window.Activate()
        End Sub
    End Class

End Namespace
