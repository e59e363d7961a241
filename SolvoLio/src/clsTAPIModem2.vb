''' <summary>
''' Type of MainForm.goTAPIModem2, a second TAPI-modem object; nothing creates or uses it, so it
''' has no members.
''' </summary>
Public Class clsTAPIModem2
End Class
