Imports System.Runtime.InteropServices

' Stands in for Collaboration Data Objects (CDO 1.21, COM "MAPI.Session"), Outlook's MAPI session as the program
' reaches it through CreateObject and late binding (modOutlook.vb, MainForm.AddressListWorker.vb): the address lists with their
' entries' properties, and the out-of-office state and text. A part of the Outlook host program: a plain stand-in,
' only the members the program calls. Its data file is MAPI.txt (OfficeDataFile): [AddressEntry] items (their
' list in AddressList=, default "Global Address List") and one [OutOfOffice] item.
Namespace MAPI

    <ComVisible(True), ProgId("MAPI.Session")>
    Public Class Session

        Private ReadOnly Data As New OfficeDataFile("MAPI.txt",
            "# Stands in for Outlook's MAPI session (CDO, stubs/MAPISession.vb): [AddressEntry] items of address lists" & vbLf &
            "# (AddressList=, DisplayName=, EntryID=, EmailAddress=, HomeTelephoneNumber= ...) and the [OutOfOffice] state.")

        Public Sub Logon(Optional ByVal profileName As Object = Nothing, Optional ByVal profilePassword As Object = Nothing,
                         Optional ByVal showDialog As Object = Nothing, Optional ByVal newSession As Object = Nothing,
                         Optional ByVal parentWindow As Object = Nothing)
        End Sub

        Public Sub Logoff()
        End Sub

        ' The lists in the order their first entry comes in the file.
        Public ReadOnly Property AddressLists As List(Of AddressList)
            Get
                Dim lists As New List(Of AddressList)
                For Each entry In Data.Read()
                    If Not entry.Key.Equals("AddressEntry", StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim name As String = If(entry.Value.ContainsKey("AddressList"), entry.Value("AddressList"), "Global Address List")
                    Dim list As AddressList = lists.Find(Function(l) l.Name = name)
                    If list Is Nothing Then
                        list = New AddressList With {.Name = name}
                        lists.Add(list)
                    End If
                    list.AddressEntries.Add(New AddressEntry(entry.Value))
                Next
                Return lists
            End Get
        End Property

        Public Property OutOfOffice As Boolean
            Get
                Return ReadOutOfOffice("State") = "True"
            End Get
            Set(ByVal value As Boolean)
                WriteOutOfOffice("State", value.ToString)
            End Set
        End Property

        Public Property OutOfOfficeText As String
            Get
                Return ReadOutOfOffice("Text")
            End Get
            Set(ByVal value As String)
                WriteOutOfOffice("Text", value)
            End Set
        End Property

        Private Function ReadOutOfOffice(ByVal field As String) As String
            For Each entry In Data.Read()
                If entry.Key.Equals("OutOfOffice", StringComparison.OrdinalIgnoreCase) AndAlso entry.Value.ContainsKey(field) Then Return entry.Value(field)
            Next
            Return ""
        End Function

        Private Sub WriteOutOfOffice(ByVal field As String, ByVal value As String)
            Dim all = Data.Read()
            Dim i As Integer = all.FindIndex(Function(e) e.Key.Equals("OutOfOffice", StringComparison.OrdinalIgnoreCase))
            If i < 0 Then
                all.Add(New KeyValuePair(Of String, Dictionary(Of String, String))("OutOfOffice", New Dictionary(Of String, String)))
                i = all.Count - 1
            End If
            all(i).Value(field) = value
            Data.Write(all)
        End Sub
    End Class

    Public Class AddressList
        Public Name As String
        Public ReadOnly AddressEntries As New List(Of AddressEntry)
    End Class

    Public Class AddressEntry
        Private ReadOnly Values As Dictionary(Of String, String)

        ' The property IDs (upper 16 bits of a property tag) the program asks for, by their names in the data file.
        Private Shared ReadOnly Names As New Dictionary(Of Integer, String) From {
            {&H3001, "DisplayName"}, {&HFFF, "EntryID"}, {&H3003, "EmailAddress"}, {&H3A15, "PostalAddress"},
            {&H3A09, "HomeTelephoneNumber"}, {&H3A08, "BusinessTelephoneNumber"}, {&H3A1C, "MobileTelephoneNumber"}}

        Friend Sub New(ByVal values As Dictionary(Of String, String))
            Me.Values = values
        End Sub

        ' A property by its tag; one the entry doesn't have is not found, as in MAPI.
        Public ReadOnly Property Fields(ByVal propTag As Integer) As Field
            Get
                Dim name As String = Nothing
                If Names.TryGetValue((propTag >> 16) And &HFFFF, name) AndAlso Values.ContainsKey(name) Then Return New Field With {.Value = Values(name)}
                Throw New COMException("MAPI_E_NOT_FOUND")
            End Get
        End Property
    End Class

    Public Class Field
        Public Value As Object
    End Class

End Namespace
