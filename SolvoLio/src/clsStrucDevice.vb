' Holds everything kept for one device as public fields: its communications, ACD data, phone
' states, profile and journal collections, contact and phone lists, and its own
' clsStructINISettings object. Each of these objects is created together with the instance.
' PhoneStates(2) has three slots, indices 0 to 2.
Imports System.Collections.ObjectModel

Public Class clsStrucDevice
    Public Device As String
    Public Communications As New AllCommunications
    Public TSAPIComputer As String
    Public TSAPIComputerFull As String
    Public WIBUHandle As Integer
    'ACD
    Public ACDData As New clsACDData
    Public isIPconnected As Boolean
    Public isWorkstationLocked As Boolean
    Public PhoneStates(2) As clsTSAPI.structPhoneStates
    Public isBLF As Boolean
    Public colProfiles As New Collection
    Public colJournalItems As New Collection
    Public arrlstOLContacts As New ArrayList
    Public arrlstPhonePrivate As New ArrayList
    Public arrlstPhoneCommon As New ArrayList
    Public Settings As New clsStructINISettings

    Public PhoneBookEntryBMSInterimPhone As String
    Public LastCallerInfo As String
    Public isUMRegistered As Boolean
    Public isCallStateValid As Boolean
    Public strSimpleCallState As String
    Public strSimpleCallID As String
    Public isForwardStateValid As Integer
    Public strForwardState As String
    Public strForwardTarget As String
    Public BPDevicetype As Integer
    Public BPDevicetypeVersion As Integer
    Public isMSU As Boolean

    Public Function findName(ByVal strPhone As String, ByVal oTSAPI As clsTSAPI) As String

        findName = ""

    End Function
End Class
