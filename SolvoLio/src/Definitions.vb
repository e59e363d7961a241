''' <summary>
'''Enumeration til brug for en nem Featurekontrol
''' </summary>
Public Enum EnumFeature
    ''' <summary>
    ''' Values are distinct powers of two, so features combine with Or, e.g. INSTANTMESSAGE Or
    ''' TAPI = 5, and are tested with (flags And TAPI) &lt;&gt; 0.
    ''' </summary>
    NONE = 0
    INSTANTMESSAGE = 1
    POWERDIALER = 2
    TAPI = 4
    OTHER3 = 8
    OTHER4 = 16
End Enum

''' <summary>
''' Struktur til forbindelsesstatus
''' </summary>
Public Structure strucConnectInfo
    Public TSAPIconnected As Boolean
    Public H323connected As Boolean
    Public SIPConnected As Boolean
    Public BSServerconnected As Boolean
    ''' <summary>
    ''' Stored on its own; nothing in this structure keeps it in step with the individual
    ''' connection flags.
    ''' </summary>
    Public AllConnected As Boolean
    Public WIBULicensed As Boolean
    Public WIBUErrText As String
    Public TAPIconnected As Boolean
    Public ReasonText As String
End Structure

''' <summary>
''' Struktur til keep_journals_up_to_date
''' </summary>
Public Structure strucFaxJournal
    Public Caller As String
    Public ID As String
    Public FaxDate As Date
    Public Status As String
    Public Name As String
    Public Device As String
    Public PhoneData As AllPhoneBooks.strucPhonebookData

End Structure

''' <summary>
'''Struktur til brug ved logning
''' </summary>
Public Structure struclogItem
    Public Type As String
    Public Text As String
End Structure
