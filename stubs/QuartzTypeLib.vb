' Stand-in for DirectShow's QuartzTypeLib interop: only IVideoWindow, the window of a TAPI 3 video
' terminal that clsTAPI places into the video form. Plain stand-in: TAPI3Lib's video window terminal
' implements it, keeps the values and draws nothing.
Namespace QuartzTypeLib

    Public Interface IVideoWindow
        Property WindowStyle As Integer
        Property Top As Integer
        Property Left As Integer
        Property Owner As Integer
        Property Visible As Integer
        Sub SetWindowForeground(ByVal Focus As Integer)
    End Interface

End Namespace
