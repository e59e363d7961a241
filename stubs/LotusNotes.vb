Imports System.Runtime.InteropServices

' Stands in for Lotus Notes' COM session (COM "Lotus.NotesSession") as the program reaches it through CreateObject
' and late binding (modLotusNotes.vb, AllPhoneBooks.FillDataGrid.vb, MainForm.AddressListWorker.vb): a database's view and its documents'
' items. Lotus Notes is a host program that can't be had here: a plain stand-in, only the members the program
' calls. Its data file is LotusNotes.txt (OfficeDataFile): one [Document] item per Notes document, its database in
' Database= (default names.nsf), the other fields its items (FirstName, LastName, OfficePhoneNumber ...). A view of
' a database shows all of its documents.
Namespace Lotus

    <ComVisible(True), ProgId("Lotus.NotesSession")>
    Public Class NotesSession

        Friend ReadOnly Data As New OfficeDataFile("LotusNotes.txt",
            "# Stands in for Lotus Notes' documents (stubs/LotusNotes.vb): [Document] items, Database= (default names.nsf)" & vbLf &
            "# and the document's items: FirstName, MiddleInitial, LastName, MailAddress, PhoneNumber, OfficePhoneNumber, CellPhoneNumber.")

        Public Sub Initialize(Optional ByVal password As String = "")
        End Sub

        Public Function GetDatabase(ByVal server As String, ByVal fileName As String, Optional ByVal createOnFail As Boolean = True) As NotesDatabase
            Return New NotesDatabase With {.Session = Me, .FileName = fileName}
        End Function
    End Class

    Public Class NotesDatabase
        Friend Session As NotesSession
        Public FileName As String

        Public Function GetView(ByVal name As String) As NotesView
            Dim view As New NotesView
            For Each entry In Session.Data.Read()
                Dim db As String = If(entry.Value.ContainsKey("Database"), entry.Value("Database"), "names.nsf")
                If entry.Key.Equals("Document", StringComparison.OrdinalIgnoreCase) AndAlso db.Equals(FileName, StringComparison.OrdinalIgnoreCase) Then
                    view.Documents.Add(New NotesDocument With {.Items = entry.Value})
                End If
            Next
            Return view
        End Function
    End Class

    Public Class NotesView
        Friend ReadOnly Documents As New List(Of NotesDocument)

        Public Function GetFirstDocument() As NotesDocument
            Return If(Documents.Count > 0, Documents(0), Nothing)
        End Function

        ' The document after the given one; Nothing after the last.
        Public Function GetNextDocument(ByVal document As NotesDocument) As NotesDocument
            Dim i As Integer = Documents.IndexOf(document)
            Return If(i >= 0 AndAlso i + 1 < Documents.Count, Documents(i + 1), Nothing)
        End Function
    End Class

    Public Class NotesDocument
        Friend Items As Dictionary(Of String, String)

        ' An item's values; a missing item has one empty value, as in Notes.
        Public Function GetItemValue(ByVal name As String) As Object()
            Return New Object() {If(Items.ContainsKey(name), Items(name), "")}
        End Function
    End Class

End Namespace
