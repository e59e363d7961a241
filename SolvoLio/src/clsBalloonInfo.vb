''' <summary>
''' Plain holder of four public string fields, each starting empty.
''' </summary>
Public Class clsBalloonInfo
    Public ID As String = ""
    Public UniqueName As String = ""
    Public Name As String = ""
    Public Number As String = ""
End Class
