' Stand-in for the SIP SDK's device manager ActiveX control (AxDeviceManagerLibLib.AxDeviceManagerLib), which
' SIPForm hosts as "DM": lists of audio/video devices, their volumes and the local IP address. Plain stand-in:
' one default device of each kind, volumes (0 to 65535) kept, local IP 127.0.0.1.
Imports System.ComponentModel

Namespace AxDeviceManagerLibLib

    Public Class AxDeviceManagerLib
        Inherits Control
        Implements ISupportInitialize

        Private outputVolume As Integer = &H8000
        Private inputVolume As Integer = &H8000

        ''' <summary>The designer sets it from the form's resources; kept, not used.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub initialize()
        End Sub

        Public Sub getLocalIP(ByVal index As Integer, ByRef localIP As String)
            localIP = "127.0.0.1"
        End Sub

        Public Function getAudioOutputDeviceNums() As Integer
            Return 1
        End Function

        Public Sub getAudioOutputDeviceName(ByVal index As Integer, ByRef deviceName As String)
            deviceName = "Default output device"
        End Sub

        Public Function getAudioInputDeviceNums() As Integer
            Return 1
        End Function

        Public Sub getAudioInputDeviceName(ByVal index As Integer, ByRef deviceName As String)
            deviceName = "Default input device"
        End Sub

        Public Function getVideoDeviceNums() As Integer
            Return 1
        End Function

        Public Sub getVideoDeviceName(ByVal index As Integer, ByRef deviceName As String)
            deviceName = "Default video device"
        End Sub

        Public Function getAudioOutputVolume(ByVal deviceIndex As Integer) As Integer
            Return outputVolume
        End Function

        Public Sub setAudioOutputVolume(ByVal deviceIndex As Integer, ByVal volume As Integer)
            outputVolume = volume
        End Sub

        Public Function getAudioInputVolume(ByVal deviceIndex As Integer) As Integer
            Return inputVolume
        End Function

        Public Sub setAudioInputVolume(ByVal deviceIndex As Integer, ByVal volume As Integer)
            inputVolume = volume
        End Sub

        Public Sub stopVideoPreview()
        End Sub

        Public Sub showCameraPropertyWindow(ByVal parentWindow As IntPtr, ByVal deviceIndex As Integer)
        End Sub
    End Class

End Namespace
