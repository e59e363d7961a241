' Stands in for the Google Data API client library for contacts (Google.GData.Client, Google.GData.Extensions,
' Google.GData.Contacts), used by the Google branch of the phone-book synchronisation (MainForm.AddressListWorker.vb). That is a
' sign-in service whose server can't be had here: a plain stand-in whose sign-in always fails (Query throws
' InvalidCredentialsException), so the program's own error path runs. Only the members MainForm.AddressListWorker.vb uses.
Namespace Google.GData.Client

    Public Class InvalidCredentialsException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class AtomTextConstruct
        Public Text As String = ""
    End Class

End Namespace

Namespace Google.GData.Extensions

    Public Class EMail
        Public Address As String = ""
    End Class

    Public Class StructuredPostalAddress
        Public FormattedAddress As String = ""
    End Class

    Public Class PhoneNumber
        Public Value As String = ""
        Public Home As Boolean
        Public Rel As String = ""
    End Class

End Namespace

Namespace Google.GData.Contacts

    Public Class ContactsService
        Private _user As String

        Public Sub New(ByVal applicationName As String)
        End Sub

        Public Sub setUserCredentials(ByVal username As String, ByVal password As String)
            _user = username
        End Sub

        ''' <summary>Signs in first, which always fails here: no Google sign-in server is reachable.</summary>
        Public Function Query(ByVal feedQuery As ContactsQuery) As ContactsFeed
            Throw New Client.InvalidCredentialsException("Google sign-in for """ & _user & """ is not available on this machine (no sign-in server).")
        End Function
    End Class

    Public Class ContactsQuery
        Public Uri As String
        Public ExtraParameters As String = ""

        Public Sub New(ByVal uri As String)
            Me.Uri = uri
        End Sub

        Public Shared Function CreateContactsUri(ByVal userEmail As String) As String
            Return "https://www.google.com/m8/feeds/contacts/" & userEmail & "/full"
        End Function
    End Class

    Public Class ContactsFeed
        Public ReadOnly Entries As New List(Of ContactEntry)
    End Class

    Public Class ContactEntry
        Public ReadOnly Title As New Client.AtomTextConstruct
        Public ReadOnly Emails As New List(Of Extensions.EMail)
        Public ReadOnly PostalAddresses As New List(Of Extensions.StructuredPostalAddress)
        Public ReadOnly Phonenumbers As New List(Of Extensions.PhoneNumber)
    End Class

End Namespace
