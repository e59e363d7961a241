''' <summary>
''' Plain record tying a client command to its connection, device, invoke IDs and timestamp.
''' </summary>
Public Class clsStrucClientCommand
    Public Device As String
    Public TSAPIComputer As String
    Public IPClient As clsSocketClient
    Public strCommand As String
    Public strInvokeIDClient As String
    Public dwInvokeIDTSAPI As Long
    Public timestamp As Double
End Class
