' Stands in for the Jabra headset telephony SDK (JabraTelephonyAPI), the library through which the program's JabraForm
' finds and opens a Jabra USB headset. A headset is a device that this machine does not have: the stand-in lists no
' device and every open fails with a message, so JabraForm.Connect reports the error and the program logs it.
' Written from the program's use in SolvoLio/src (JabraForm, modStartUp.Start_Jabra).
Namespace JabraTelephonyAPI

    Public Class TelephonyAPI

        ''' <summary>The names of the attached headsets: none.</summary>
        Public Function GetDevices() As String()
            Return New String() {}
        End Function

        ''' <summary>Opens the named headset for the application; "" when it is open, else the reason.</summary>
        Public Function Open(ByVal applicationName As String, ByVal applicationVersion As Version, ByVal device As String) As String
            Return "No Jabra headset found"
        End Function

        Public Sub Close()
        End Sub

    End Class

End Namespace
