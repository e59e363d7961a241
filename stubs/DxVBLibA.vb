' Stand-in for DxVBLibA, DirectX 8 for Visual Basic (DirectSound part), which clsTones uses to play
' ring-back, busy and ringing tones. Plain stand-in for the sound device: the enumeration lists the
' primary driver and one default device; a sound buffer takes the samples written to it and
' plays nothing.
Imports System.Runtime.InteropServices

Namespace DxVBLibA

    Public Enum CONST_DSSCLFLAGS
        DSSCL_PRIORITY = 2
    End Enum

    Public Enum CONST_DSBCAPSFLAGS
        DSBCAPS_CTRLVOLUME = &H80
        DSBCAPS_GLOBALFOCUS = &H8000
    End Enum

    Public Enum CONST_DSBPLAYFLAGS
        DSBPLAY_DEFAULT = 0
        DSBPLAY_LOOPING = 1
    End Enum

    Public Structure WAVEFORMATEX
        Public nFormatTag As Short
        Public nChannels As Short
        Public lSamplesPerSec As Integer
        Public lAvgBytesPerSec As Integer
        Public nBlockAlign As Short
        Public nBitsPerSample As Short
        Public nSize As Short
        Public lExtra As Integer
    End Structure

    Public Structure DSBUFFERDESC
        Public fxFormat As WAVEFORMATEX
        Public lBufferBytes As Integer
        Public lFlags As CONST_DSBCAPSFLAGS
    End Structure

    Public Interface DirectX8
        Function GetDSEnum() As DirectSoundEnum8
        Function DirectSoundCreate(ByVal guid As String) As DirectSound8
    End Interface

    Public Class DirectX8Class
        Implements DirectX8

        Public Function GetDSEnum() As DirectSoundEnum8 Implements DirectX8.GetDSEnum
            Return New DirectSoundEnum8
        End Function

        Public Function DirectSoundCreate(ByVal guid As String) As DirectSound8 Implements DirectX8.DirectSoundCreate
            Return New DirectSound8
        End Function
    End Class

    ''' <summary>Entries are 1-based; entry 1 is the primary driver (empty GUID = default device).</summary>
    Public Class DirectSoundEnum8
        Private ReadOnly Descriptions As String() = {"Primary Sound Driver", "Default Sound Device"}
        Private ReadOnly Guids As String() = {"", "{00000000-0000-0000-0000-000000000001}"}

        Friend Sub New()
        End Sub

        Public Function GetCount() As Integer
            Return Descriptions.Length
        End Function

        Public Function GetDescription(ByVal index As Integer) As String
            Return Descriptions(index - 1)
        End Function

        ''' <summary>An index that names no device gives the default device ("").</summary>
        Public Function GetGuid(ByVal index As Integer) As String
            If index < 1 Or index > Guids.Length Then Return ""
            Return Guids(index - 1)
        End Function
    End Class

    Public Class DirectSound8
        Friend Sub New()
        End Sub

        Public Sub SetCooperativeLevel(ByVal hwnd As Integer, ByVal level As CONST_DSSCLFLAGS)
        End Sub

        Public Function CreateSoundBuffer(ByRef BufferDesc As DSBUFFERDESC) As DirectSoundSecondaryBuffer8
            Return New DirectSoundSecondaryBuffer8(BufferDesc.lBufferBytes)
        End Function
    End Class

    Public Class DirectSoundSecondaryBuffer8
        Private ReadOnly Data As Byte()
        Private Playing As Boolean

        Friend Sub New(ByVal size As Integer)
            Data = New Byte(size - 1) {}
        End Sub

        Public Sub SetVolume(ByVal lVolume As Integer)
        End Sub

        ''' <summary>Copies lSize bytes from the caller's memory to the buffer at lStart.</summary>
        Public Sub WriteBuffer(ByVal lStart As Integer, ByVal lSize As Integer, ByVal Buffer As IntPtr, ByVal flags As Integer)
            Marshal.Copy(Buffer, Data, lStart, Math.Min(lSize, Data.Length - lStart))
        End Sub

        Public Sub Play(ByVal flags As CONST_DSBPLAYFLAGS)
            Playing = True
        End Sub

        Public Sub [Stop]()
            Playing = False
        End Sub
    End Class

End Namespace
