''' <summary>
''' Serializable settings for one TSAPI computer entry. The constructor sets the three computer
''' strings to empty and creates an empty arrlstDevice, so those are never Nothing on a new
''' instance. The remaining fields keep their default values.
''' </summary>
<Serializable()> _
Public Class clsSetTSAPIComputer
    Sub New()
        strTSAPIComputerDescription = ""
        strTSAPIComputer = ""
        strBMSComputer = ""
        arrlstDevice = New ArrayList
    End Sub
    Public strTSAPIComputerDescription As String
    Public strTSAPIComputer As String
    Public strBMSComputer As String

    Public boolAutoAddServer As Boolean
    Public strBusinessPhoneNodeNumber As String
    Public NodeID As String

    Public arrlstDevice As ArrayList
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
