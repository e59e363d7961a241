Imports System.Runtime.InteropServices

' Stands in for Tobit David's object API (COM "DVOBJAPILib.DvISEAPI") as the program reaches it through
' CreateObject and late binding (modLotusNotes.vb, AllPhoneBooks.FillDataGrid.vb, MainForm.AddressListWorker.vb): the account's archives and
' their address books. David is a host program that can't be had here: a plain stand-in, only the members the
' program calls. Its data file is David.txt (OfficeDataFile): one [Address] item per address-book entry, its archive
' in Archive= (none: the account's own address book, special archive 106).
Namespace DVOBJAPILib

    <ComVisible(True), ProgId("DVOBJAPILib.DvISEAPI")>
    Public Class DvISEAPI

        Friend ReadOnly Data As New OfficeDataFile("David.txt",
            "# Stands in for David's address books (stubs/David.vb): [Address] items with Archive= (none: the own address" & vbLf &
            "# book), DisplayName=, EMail=, PhonePrivate=, PhoneOffice=, PhoneMobile=.")

        Public Function Logon(Optional ByVal server As String = "", Optional ByVal user As String = "", Optional ByVal password As String = "") As Account
            Return New Account With {.Api = Me}
        End Function
    End Class

    Public Class Account
        Friend Api As DvISEAPI

        ' 106: the account's own address book.
        Public Function GetSpecialArchive(ByVal kind As Integer) As Archive
            If kind <> 106 Then Throw New COMException("No special archive " & kind)
            Return GetArchive("")
        End Function

        Public Function GetArchive(ByVal name As String) As Archive
            Dim archive As New Archive
            For Each entry In Api.Data.Read()
                Dim a As String = If(entry.Value.ContainsKey("Archive"), entry.Value("Archive"), "")
                If entry.Key.Equals("Address", StringComparison.OrdinalIgnoreCase) AndAlso a.Equals(name, StringComparison.OrdinalIgnoreCase) Then
                    Dim address As New Address
                    OfficeDataFile.ToObject(entry.Value, address)
                    archive.Addressbook.Add(address)
                End If
            Next
            Return archive
        End Function

        Public Sub Logoff()
        End Sub
    End Class

    Public Class Archive
        Public ReadOnly Addressbook As New List(Of Address)
    End Class

    Public Class Address
        Public DisplayName As String = ""
        Public EMail As String = ""
        Public PhonePrivate As String = ""
        Public PhoneOffice As String = ""
        Public PhoneMobile As String = ""

        ' The entry's address data (its numbers).
        Public ReadOnly Property AddressItem As Address
            Get
                Return Me
            End Get
        End Property
    End Class

End Namespace
