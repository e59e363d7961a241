Partial Public Class MainForm

    ''' <summary>
    ''' Command parameter (DTMF digits to send once connected) that the Dial button hands to
    ''' Phone_Command with the number; Nothing when the dial has none.
    ''' </summary>
    Friend CommandParameter As clsCommandParameter = Nothing

    ''' <summary>
    ''' Windows Media Player control that plays voice messages; not available here, so it stays
    ''' Nothing (its Stop call sits in a Try).
    ''' </summary>
    Friend WMP As Object = Nothing

    ''' <summary>The own device (SettingsBS.devicevar).</summary>
    Private ReadOnly Property devicevar() As String
        Get
            Return SettingsBS.devicevar
        End Get
    End Property

End Class
