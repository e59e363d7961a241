''' <summary>
''' Lets the user choose a phone field name and an attribute, then adds a matching item to the
''' phone-field list view on PropertiesWindow. On load it takes its captions from arrRes, copies the
''' names from PropertiesWindow's first field-name combo box into its own combo box, sets the
''' attribute to Business, and fills the attribute context menu. Pressing the attribute button opens
''' that menu, and the chosen entry is stored in AttributeSelected, which cmdOK_Click reads when it
''' builds the item. PropertiesWindow is read on load and written on OK, so its controls must exist
''' while this form is open.
''' </summary>
Public Class PropertiesFieldsAddForm

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Schließt PropertiesFieldsAddForm:
        Me.Close()
    End Sub

    ''' <summary>
    ''' OK closes the form in every case, whether an item was added, nothing was entered, or an
    ''' exception was swallowed.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Whitespace-only text adds nothing, but the stored FieldName is the untrimmed text,
            ' so "  Mobil " keeps its spaces in the list.
            If Phonebook_cboFieldPhone.Text.Trim.Length > 0 Then
                Dim FieldPhoneData As New AllPhoneBooks.clsFieldPhoneData  'Neue Instanz von FieldPhoneData:
                ' The item carries the FieldPhoneData object in its Tag, so code reading the list
                ' view can recover both the field name and the attribute from each item.
                Dim NewListViewItem As New ListViewItem      'Neues ListViewItem:
                'Daten in FieldPhoneData schreiben:
                With FieldPhoneData
                    .FieldName = Phonebook_cboFieldPhone.Text
                    ' Business from the Load handler unless the user picked another entry from the
                    ' attribute menu.
                    .Attribute = AttributeSelected
                End With
                'Und FieldPhoneData von NewListViewItem zuweisen:
                NewListViewItem.Tag = FieldPhoneData
                'Text von NewListViewItem auf Eigenschaften des FieldPhoneData setzen:
                NewListViewItem.Text = FieldPhoneData.FieldName
                ' Icon and tooltip come from the same attribute, so the list item matches what the
                ' attribute button shows.
                NewListViewItem.ImageKey = Books.GetAttributeImageKey(FieldPhoneData.Attribute)
                NewListViewItem.ToolTipText = Books.GetAttributeText(FieldPhoneData.Attribute)
                'Fügt NewListViewItem zur ListView hinzu:
                PropertiesWindow.Phonebook_lviewFieldPhone.Items.Add(NewListViewItem)
            End If
        Catch
        End Try
        ' Close sits outside the Try, so it runs even when building the item fails.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each setup step has its own Try, so a failure in one (for example a missing resource entry)
    ''' does not stop the later steps.
    ''' </summary>
    Private Sub PropertiesFieldsAddForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'TEXTE AUS RESOURCEN LADEN: ###############################################################################################################
        Try
            'Form Titel laden:
            Text = arrRes(SettingsBS.resvar, 486)
            'Button Caption laden:
            cmdOK.Text = arrRes(SettingsBS.resvar, 30)
            ' Resource 486 serves as both the window title and the label, which gets a colon
            ' appended.
            cmdCancel.Text = arrRes(SettingsBS.resvar, 31)
            'TextBox Caption laden
            Phonebook_lblFieldPhone.Text = arrRes(SettingsBS.resvar, 486) & ":"
        Catch
        End Try
        '#########################################################################################################################################
        'Inhalt aus FieldName items in Combobox laden:
        Try
            Dim FieldName As String
            ' Cleared first, so the list holds exactly the entries of PropertiesWindow's combo
            ' box.
            Phonebook_cboFieldPhone.Items.Clear()
            ' The String loop variable means a non-string entry raises a cast error, and copying
            ' stops there with the earlier names kept.
            For Each FieldName In PropertiesWindow.Phonebook_cboFieldName1.Items
                Phonebook_cboFieldPhone.Items.Add(FieldName)
            Next
        Catch
        End Try
        'AttributeSelected auf Business setzen:
        Try
            AttributeSelected = AllPhoneBooks.enumAttribute.Business
            ' Only the image is set here; the button's text and tooltip are first set when a menu
            ' entry is chosen.
            cmdAttribute.Image = Books.GetAttributeImage(AttributeSelected, False)
        Catch
        End Try
        Try
            'ContextMenueItem Text mit Attributen füllen:
            BusinessToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Business)
            UndefinedToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Undefined)
            InternToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Intern)
            FaxToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Fax)
            HomeToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Home)
            MobileToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Mobile)
            QueueToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Queue)
            'ContextMenueItems mit Symbolen füllen:
            BusinessToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Business, False)
            UndefinedToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Undefined, False)
            InternToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Intern, False)
            FaxToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Fax, False)
            HomeToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Home, False)
            MobileToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Mobile, False)
            QueueToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Queue, False)
        Catch
        End Try
        'CustomRenderer:
        Try
            ContextMenuStripAttribute.BackColor = Drawing.Color.GhostWhite
            ContextMenuStripAttribute.Renderer = New MainForm.myRenderer2
        Catch ex As Exception
        End Try
    End Sub
#Region " Attribute "

    ''' <summary>
    ''' Any mouse button opens the menu, placed at the press point relative to the button.
    ''' </summary>
    Private Sub cmdAttribute_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAttribute.MouseDown
        ContextMenuStripAttribute.Show(CType(sender, Control), e.Location)
    End Sub

    Private Sub cmdAttribute_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAttribute.MouseEnter
        ' sender is typed Object, so this Cursor assignment is late-bound.
        sender.Cursor = Cursors.Hand
    End Sub

    Private Sub cmdAttribute_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAttribute.MouseLeave
        sender.Cursor = Cursors.Default
    End Sub

    Private Sub ContextMenuStripAttribute_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripAttribute.ItemClicked
        Try
            ' Items are matched by Name; the Undefined entry and any unlisted item fall through to
            ' Undefined.
            Select Case e.ClickedItem.Name
                Case BusinessToolStripMenuItem.Name
                    AttributeSelected = AllPhoneBooks.enumAttribute.Business
                Case MobileToolStripMenuItem.Name
                    AttributeSelected = AllPhoneBooks.enumAttribute.Mobile
                Case HomeToolStripMenuItem.Name
                    AttributeSelected = AllPhoneBooks.enumAttribute.Home
                Case FaxToolStripMenuItem.Name
                    AttributeSelected = AllPhoneBooks.enumAttribute.Fax
                Case InternToolStripMenuItem.Name
                    AttributeSelected = AllPhoneBooks.enumAttribute.Intern
                Case QueueToolStripMenuItem.Name
                    AttributeSelected = AllPhoneBooks.enumAttribute.Queue
                Case Else
                    AttributeSelected = AllPhoneBooks.enumAttribute.Undefined
            End Select
            cmdAttribute.Image = Books.GetAttributeImage(AttributeSelected, False)
            cmdAttribute.Text = Books.GetAttributeText(AttributeSelected)
            'ToolTip zum Attribut Button aktualisieren:
            Dim ToolTipText As String
            Try
                ' Drops the previous tooltip before the new attribute text is set.
                Tooltip1.RemoveAll()
            Catch
            End Try
            ToolTipText = Books.GetAttributeText(AttributeSelected)
            Tooltip1.SetToolTip(cmdAttribute, ToolTipText)
            cmdAttribute.Text = ToolTipText
        Catch
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Shared between the menu handler, which writes it, and cmdOK_Click, which reads it.
    ''' </summary>
    Private AttributeSelected As AllPhoneBooks.enumAttribute
    ''' <summary>
    ''' Created with the form and used only for cmdAttribute.
    ''' </summary>
    Private Tooltip1 As New ToolTip    'ToolTip
End Class
