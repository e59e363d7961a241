Imports System.IO.Ports

''' <summary>
''' The serial line to the GSM phone of the SMS path (modSMS_FAX), over System.IO.Ports. Port n is
''' COMn on Windows and /dev/ttyS(n-1) elsewhere. Read(n) returns the number of bytes read into
''' InputStream, or -1 when nothing is waiting.
''' </summary>
Public Class Rs232

    Public Enum DataParity
        Parity_None = Parity.None
    End Enum

    Public Enum DataStopBit
        StopBit_1 = StopBits.One
    End Enum

    Public Enum ModemStatusBits
        ClearToSendOn = &H10
    End Enum

    Private Port As SerialPort
    Private Buffer() As Byte = New Byte() {}

    Public Sub Open(ByVal portNumber As Integer, ByVal baudRate As Integer, ByVal dataBits As Integer, ByVal parity As DataParity, ByVal stopBit As DataStopBit, ByVal bufferSize As Integer)
        Dim name As String = "COM" & portNumber
        If Environment.OSVersion.Platform = PlatformID.Unix Then name = "/dev/ttyS" & (portNumber - 1)
        Port = New SerialPort(name, baudRate, CType(parity, Parity), dataBits, CType(stopBit, StopBits))
        Port.ReadBufferSize = bufferSize
        Port.WriteBufferSize = bufferSize
        Port.DtrEnable = True
        Port.RtsEnable = True
        Port.Open()
    End Sub

    Public Sub Close()
        If Port IsNot Nothing Then
            Port.Close()
            Port = Nothing
        End If
    End Sub

    ''' <summary>True when the line given is set (only Clear To Send is asked).</summary>
    Public Function CheckLineStatus(ByVal line As ModemStatusBits) As Boolean
        Return Port.CtsHolding
    End Function

    Public Sub Write(ByVal data() As Byte)
        Port.Write(data, 0, data.Length)
    End Sub

    Public Sub Write(ByVal data As String)
        Port.Write(data)
    End Sub

    Public Function Read(ByVal count As Integer) As Integer
        If Port Is Nothing OrElse Port.BytesToRead = 0 Then Return -1
        ReDim Buffer(count - 1)
        Return Port.Read(Buffer, 0, count)
    End Function

    ''' <summary>The bytes of the last Read.</summary>
    Public ReadOnly Property InputStream() As Byte()
        Get
            Return Buffer
        End Get
    End Property

End Class
