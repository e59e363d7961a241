''' <summary>
''' A serializable root settings object grouped by section: an untyped ArrayList under the TSAPI
''' heading, serial port values, SMTP addresses and server, phone-number formatting flags, e-mail
''' and SMS notification switches, a journal size limit, TSAPI and monitor retry counts and periods,
''' LDAP connection values, and ten spare strings. Only the ArrayList is initialised; every other
''' field starts as Nothing, False or 0. Runtime serialization works on fields, so renaming a field
''' or changing its type affects data already stored.
''' </summary>
<Serializable()> _
Public Class clsSetMainStructure
    'TSAPI-properties
    Public arrlstTSAPIComputer As New ArrayList
    'BM-Serial-properties
    Public strCommport As String
    Public strCommparameter As String
    Public strSMSDeviceType As Integer
    'SMTP-properties
    Public strSMTPEmailAddress As String
    Public strSenderSMTPEmailAddress As String
    Public strSMTPServer As String
    'Telephone number properties
    Public boolNumberPlus As Boolean
    Public boolNumberCountry As Boolean
    Public boolNumberPrefix As Boolean
    Public strPrefix As String
    'Application properties
    Public boolNotifyViaEmail As Boolean
    Public boolNotifyViaSMS As Boolean

    Public intJournalMaxEntries As Integer
    'Advance settings
    Public intTSAPIRetryCounter As Integer
    Public intTSAPIRetryPeriod As Integer

    Public intMonitorRetryCounter As Integer
    Public intMonitorRetryPeriod As Integer

    Public boolAutoDevice As Boolean
    Public boolCILEnabled As Boolean

    Public strLDAPServername As String
    Public strLDAPDN As String
    Public strLDAPPassword As String
    Public strLDAPUser As String
    Public strLDAPFilter As String

    Public strMisc0 As String
    Public strMisc1 As String
    Public strMisc2 As String
    Public strMisc3 As String
    Public strMisc4 As String
    Public strMisc5 As String
    Public strMisc6 As String
    Public strMisc7 As String
    Public strMisc8 As String
    Public strMisc9 As String

End Class
