Partial Public Class PropertiesForm

    ''' <summary>
    ''' Called when the phone-book settings are saved, after the internal web lookup settings.
    ''' No setting, control or file of the program holds VB code to load (nothing else names
    ''' one), so there is nothing to load here; the caller swallows any failure.
    ''' </summary>
    Private Sub LoadVBCode()
    End Sub

End Class
