''' <summary>
''' A serializable record of one device's settings: device name, description, parameter, node
''' identifier and ten spare strings. All are public fields with no initial values.
''' </summary>
<Serializable()> _
Public Class clsSetDevice
    Public strDevice As String
    Public strDeviceDescription As String
    Public strParam As String
    Public NodeID As String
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
