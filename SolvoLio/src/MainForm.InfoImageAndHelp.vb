Partial Public Class MainForm

    ''' <summary>
    ''' The info panel is shared: True when it sits on the main window's feature panel, where the
    ''' main window's own background shows through; False when it moves into InfoWindow, which
    ''' then shows the main background image like the other small windows (PopupAlertingCallForm,
    ''' VideoForm).
    ''' </summary>
    Sub Info_SetBackgroundImage(ByVal InMainWindow As Boolean)
        Try
            FeatureInfoPanel.BackgroundImage = If(InMainWindow, Nothing, MainBackgroundImage)
            FeatureInfoPanel.BackgroundImageLayout = CType(SettingsBS.intLayout, ImageLayout)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Language part of the help names ([LANGUAGE] in SettingsBS.URLHelp, the quick reference
    ''' guide PDF): resvar 0 to 4 in the order of clsGeneral.LanguageDefault; other languages have
    ''' no help of their own and get the English one.
    ''' </summary>
    Function HelpSuffix() As String
        Dim Codes() As String = {"EN", "DE", "FR", "IT", "ES"}
        If SettingsBS.resvar >= 0 AndAlso SettingsBS.resvar <= UBound(Codes) Then Return Codes(SettingsBS.resvar)
        Return Codes(0)
    End Function

    ''' <summary>
    ''' Opens the help in the user's language: the local copy in the program folder
    ''' (Help\[LANGUAGE]\index.html, the layout of the online help), else the online help.
    ''' </summary>
    Sub HelpDirectoryPrepare()
        Dim strFile As String = appPath & "Help\" & HelpSuffix() & "\index.html"
        Try
            If IO.File.Exists(strFile) Then
                clsGeneral.ShellExecute(strFile, False)
            Else
                clsGeneral.ShellExecute(SettingsBS.URLHelp.Replace("[LANGUAGE]", HelpSuffix()), False)
            End If
        Catch ex As Exception
            log_add("INTERN", "Help: " & ex.Message)
        End Try
    End Sub

End Class
