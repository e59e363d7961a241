' Stands in for the SpeechListBox control of the SAPI 5.1 samples (a list box whose entries can be picked by saying
' them, through the Windows speech recogniser). Speech recognition is a device-like Windows service that this machine
' does not have, so this is a plain ListBox: AddItem adds an entry, SpeechEnabled is kept, and nothing listens.
' In namespace SAPI51Samples: MainForm.NotifyIcon.vb imports it and declares `SpeechListBox1 As SpeechListBox` (a namespace
' named SpeechListBox would make that name mean the namespace, not the type).
Namespace SAPI51Samples

    Public Class SpeechListBox
        Inherits ListBox

        Public SpeechEnabled As Boolean

        Public Sub AddItem(ByVal text As String)
            Items.Add(text)
        End Sub

    End Class

End Namespace
