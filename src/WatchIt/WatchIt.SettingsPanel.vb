' Drives the settings panel and the add/edit panel of the main form. Stored SMTP and recipient
' values are copied into text boxes, and each edit is written straight back to the shared fields,
' usually followed by UpdateSettingsControls. BuildRecipientLists turns the ticked recipient boxes
' into the To, CC and BCC arrays, and it runs before the test send so those arrays match the
' screen. The check-frequency box maps its choice to FrequencyMinutes and the CheckingTimer
' interval, saving config only once DoneLoading is True. The add/edit panel is filled with
' defaults, or from the HistoryData row under the grid's current cell.
Imports System.IO
Imports System.Net.Mail
Imports System.Security.Cryptography


Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each assignment has its own Try, so one failing value leaves only that box unchanged and the
    ''' rest still load. Setting each Text raises that box's TextChanged handler, which writes the
    ''' same value back to its field.
    ''' </summary>
    Private Sub LoadServerSettings()

        Try : EmailSMTPTextBox.Text = SMTPServerAddress : Catch ex As Exception : End Try
        Try : SMTPPortTextBox.Text = SMTPPort : Catch ex As Exception : End Try
        Try : SMTPPasswordTextBox.Text = SMTPPassword : Catch ex As Exception : End Try
        Try : SMTPUserTextBox.Text = SMTPUserName : Catch ex As Exception : End Try
        Try : FromEmailTextbox.Text = FromEmailAddress : Catch ex As Exception : End Try
        Try : ToEmail1TextBox.Text = ToEmail1Address : Catch ex As Exception : End Try
        Try : ToEmail2TextBox.Text = ToEmail2Address : Catch ex As Exception : End Try
        Try : ToEmail3TextBox.Text = ToEmail3Address : Catch ex As Exception : End Try
        ' If reading or selecting the stored frequency throws, for example when
        ' RegularReportString is Nothing, the box falls back to "None".
        Try : RegularReportFrequency.SelectedItem = RegularReportString.ToString : Catch ex As Exception : RegularReportFrequency.SelectedItem = "None" : End Try

    End Sub

    Private Sub OnBrowseFolderClick(sender As Object, e As EventArgs) Handles DownloadServerSettingsPictureBox.Click
        ' Clearing the path and calling Reset makes each browse start from the dialog's defaults
        ' rather than the last folder chosen.
        FolderBrowserDialog1.SelectedPath = ""
        FolderBrowserDialog1.Reset()
        Dim DialogResult As DialogResult = FolderBrowserDialog1.ShowDialog

        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' The file name is fixed, so saving into the same folder again replaces the earlier
            ' file.
            SaveSettingsToFile(FolderBrowserDialog1.SelectedPath & "\WatchIt_Server_Settings.txt")
        End If

    End Sub
    ''' <summary>
    ''' Writes five trimmed lines in a fixed order: server, port, user name, password, from address.
    ''' Anything that reads this file must use the same order. Recipients and report frequency are
    ''' not written. Every error is swallowed, so the caller gets no sign of failure.
    ''' </summary>
    Private Sub SaveSettingsToFile(ByVal FileName As String)
        Dim ServerDetailsStreamWriter As IO.StreamWriter
        ' The writer below opens in append mode, so deleting first makes the file hold only this
        ' save's five lines instead of adding them after an older copy.
        Try : IO.File.Delete(FileName) : Catch ex As Exception : End Try
        Try
            ServerDetailsStreamWriter = New IO.StreamWriter(FileName, True)

            ServerDetailsStreamWriter.WriteLine(Trim(EmailSMTPTextBox.Text))
            ServerDetailsStreamWriter.WriteLine(Trim(SMTPPortTextBox.Text))
            ServerDetailsStreamWriter.WriteLine(Trim(SMTPUserTextBox.Text))
            ServerDetailsStreamWriter.WriteLine(Trim(SMTPPasswordTextBox.Text))
            ServerDetailsStreamWriter.WriteLine(Trim(FromEmailTextbox.Text))

            ' Close flushes the buffered lines to disk.
            ServerDetailsStreamWriter.Close()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub OnSmtpServerChanged(sender As Object, e As EventArgs) Handles EmailSMTPTextBox.TextChanged
        ' The field is updated on every keystroke, so code that sends mail reads the live value
        ' without a separate save step.
        SMTPServerAddress = EmailSMTPTextBox.Text
        UpdateSettingsControls()
    End Sub

    Private Sub OnSmtpPortChanged(sender As Object, e As EventArgs) Handles SMTPPortTextBox.TextChanged
        ' If storing the text throws, the box is set to "0". That raises this handler again, which
        ' stores the 0. This handler does not call UpdateSettingsControls, unlike the other text
        ' handlers.
        Try : SMTPPort = SMTPPortTextBox.Text : Catch ex As Exception : SMTPPortTextBox.Text = 0 : End Try
    End Sub

    Private Sub OnSmtpUserChanged(sender As Object, e As EventArgs) Handles SMTPUserTextBox.TextChanged
        SMTPUserName = SMTPUserTextBox.Text
        UpdateSettingsControls()
    End Sub
    Private Sub OnToEmail1Changed(sender As Object, e As EventArgs) Handles ToEmail1TextBox.TextChanged
        ToEmail1Address = ToEmail1TextBox.Text
        UpdateSettingsControls()
    End Sub
    Private Sub OnToEmail2Changed(sender As Object, e As EventArgs) Handles ToEmail2TextBox.TextChanged
        ToEmail2Address = ToEmail2TextBox.Text
        UpdateSettingsControls()
    End Sub
    Private Sub OnToEmail3Changed(sender As Object, e As EventArgs) Handles ToEmail3TextBox.TextChanged
        ToEmail3Address = ToEmail3TextBox.Text
        UpdateSettingsControls()
    End Sub

    ''' <summary>
    ''' The To, CC and BCC checkbox handlers only refresh the controls. The address arrays are
    ''' rebuilt later, by BuildRecipientLists.
    ''' </summary>
    Private Sub OnRegularReportTo1Changed(sender As Object, e As EventArgs) Handles RegularReportTo1.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportTo2Changed(sender As Object, e As EventArgs) Handles RegularReportTo2.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportTo3Changed(sender As Object, e As EventArgs) Handles RegularReportTo3.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportCC1Changed(sender As Object, e As EventArgs) Handles RegularReportCC1.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportBCC1Changed(sender As Object, e As EventArgs) Handles RegularReportBCC1.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportCC2Changed(sender As Object, e As EventArgs) Handles RegularReportCC2.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportBCC2Changed(sender As Object, e As EventArgs) Handles RegularReportBCC2.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportCC3Changed(sender As Object, e As EventArgs) Handles RegularReportCC3.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnRegularReportBCC3Changed(sender As Object, e As EventArgs) Handles RegularReportBCC3.CheckedChanged
        UpdateSettingsControls()
    End Sub

    Private Sub OnSmtpPasswordChanged(sender As Object, e As EventArgs) Handles SMTPPasswordTextBox.TextChanged
        SMTPPassword = SMTPPasswordTextBox.Text
        UpdateSettingsControls()
    End Sub

    Private Sub OnFromEmailChanged(sender As Object, e As EventArgs) Handles FromEmailTextbox.TextChanged
        FromEmailAddress = FromEmailTextbox.Text
        UpdateSettingsControls()
    End Sub
    ''' <summary>
    ''' Packs each of the To, CC and BCC arrays from index 0 with the ticked addresses, in order 1,
    ''' 2, 3, with one counter that restarts for each list. Example: if only To2 and To3 are ticked,
    ''' EmailTo(0) becomes ToEmail2Address, EmailTo(1) becomes ToEmail3Address, and the remaining
    ''' slots stay cleared. Each array needs at least three slots when all three boxes of its kind
    ''' are ticked.
    ''' </summary>
    Private Sub BuildRecipientLists()
        ' Clearing first stops addresses from an earlier call, which had more boxes ticked, from
        ' staying in slots the new pass doesn't reach.
        Array.Clear(EmailTo, 0, EmailTo.Length)
        Array.Clear(EmailToCC, 0, EmailToCC.Length)
        If EmailToBCC IsNot Nothing Then Array.Clear(EmailToBCC, 0, EmailToBCC.Length)

        Dim RegularReportNumber As Integer = 0

        If RegularReportTo1.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailTo(RegularReportNumber - 1) = ToEmail1Address
        End If

        If RegularReportTo2.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailTo(RegularReportNumber - 1) = ToEmail2Address
        End If

        If RegularReportTo3.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailTo(RegularReportNumber - 1) = ToEmail3Address
        End If


        ' Restarting the counter makes the CC list start at index 0 and not continue from where
        ' the To list stopped.
        RegularReportNumber = 0

        If RegularReportCC1.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailToCC(RegularReportNumber - 1) = ToEmail1Address
        End If
        If RegularReportCC2.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailToCC(RegularReportNumber - 1) = ToEmail2Address
        End If
        If RegularReportCC3.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailToCC(RegularReportNumber - 1) = ToEmail3Address
        End If


        ' The BCC list is packed the same way, from index 0.
        RegularReportNumber = 0

        If RegularReportBCC1.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailToBCC(RegularReportNumber - 1) = ToEmail1Address
        End If
        If RegularReportBCC2.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailToBCC(RegularReportNumber - 1) = ToEmail2Address
        End If
        If RegularReportBCC3.Checked = True Then
            RegularReportNumber = RegularReportNumber + 1
            EmailToBCC(RegularReportNumber - 1) = ToEmail3Address
        End If

    End Sub

    Private Sub OnSmtpTestClick(sender As Object, e As EventArgs) Handles SMTPTestButton.Click
        ' The test message has fixed text. Only the current server settings and ticked recipients
        ' vary.
        Dim SMTPTestBody As String = "This is a test from welsavex watching tool :)" & Environment.NewLine & "If you get this, then your settings are correct."
        ' Rebuilding the lists first sends the test to the boxes ticked right now.
        BuildRecipientLists()

        ' The button turns green or red from the Boolean that Send_Email_Simple returns. The timer
        ' started below puts the colour back.
        If Send_Email_Simple("Watch IT Server Test", SMTPTestBody, "") = True Then
            SMTPTestButton.BackColor = Color.PaleGreen
        Else
            SMTPTestButton.BackColor = Color.PaleVioletRed
        End If

        TestButtonColourTimer.Start()
    End Sub

    Private Sub OnRegularReportFrequencyChanged(sender As Object, e As EventArgs) Handles RegularReportFrequency.SelectedIndexChanged
        ' Only the selected text is stored. Moving focus to QuantityOfItemsDisplay takes it away
        ' from the combo box, so the mouse wheel or keys don't change the choice by accident.
        RegularReportString = RegularReportFrequency.SelectedItem.ToString
        QuantityOfItemsDisplay.Select()
    End Sub

    Private Sub OnTestButtonColourTimerTick(sender As Object, e As EventArgs) Handles TestButtonColourTimer.Tick
        ' The timer is stopped first, so each test resets the colour on one tick only.
        TestButtonColourTimer.Stop()
        SMTPTestButton.BackColor = SMTPTestButton.DefaultBackColor
    End Sub

    ''' <summary>
    ''' Hides the settings panel, calls GenerateLicenseFile, and returns to the grid view with Add
    ''' and Settings shown. Edit stays hidden while the grid selection is cleared.
    ''' </summary>
    Private Sub OnSettingsBackClick(sender As Object, e As EventArgs) Handles SettingsDoneButton.Click
        SettingsPanel.Visible = False
        GenerateLicenseFile()
        AddButton.Visible = True
        SettingsButton.Visible = True
        EditButton.Visible = False
        DataGridView1.Visible = True
        SettingsDisplayed = False
        ClearGridSelection()

    End Sub

    Private Sub ToggleFrequencyComboBox(sender As Object, e As EventArgs) Handles FrequencyButton.Click
        ' The button shows or hides the frequency box on each click.
        If FrequencyComboBox.Visible = False Then
            FrequencyComboBox.Visible = True
        Else
            FrequencyComboBox.Visible = False
        End If
    End Sub

    Private Sub OnFrequencyComboBoxChanged(sender As Object, e As EventArgs) Handles FrequencyComboBox.SelectedIndexChanged
        ' Setting SelectedItem in code, for example in SyncFrequencyComboBoxToMinutes, also raises
        ' this event. The DoneLoading guard stops the interval change and the config save from
        ' running during start-up.
        If DoneLoading = True Then
            ' Only these four texts set FrequencyMinutes. Any other item keeps the previous value.
            If FrequencyComboBox.SelectedItem = "1 Min" Then
                FrequencyMinutes = 1
            End If
            If FrequencyComboBox.SelectedItem = "1 Hour" Then
                FrequencyMinutes = 60
            End If
            If FrequencyComboBox.SelectedItem = "12 Hour" Then
                FrequencyMinutes = 720
            End If
            If FrequencyComboBox.SelectedItem = "24 Hour" Then
                FrequencyMinutes = 1440
            End If
            ' Minutes are turned into milliseconds. For example, "12 Hour" gives 720 minutes, and
            ' 720 * 60000 gives 43,200,000 ms.
            CheckingTimer.Interval = FrequencyMinutes * 60000
            SaveConfigXml()
        End If
        ' The box is hidden and the grid selection cleared even when DoneLoading is False.
        FrequencyComboBox.Visible = False
        ClearGridSelection()
    End Sub

    ''' <summary>
    ''' Setting SelectedItem here raises OnFrequencyComboBoxChanged. Once DoneLoading is True, that
    ''' handler also saves the config and hides the box.
    ''' </summary>
    Private Sub SyncFrequencyComboBoxToMinutes()
        ' Only 1, 60, 720 and 1440 have matching items. Any other FrequencyMinutes leaves the
        ' current selection as it is, but the interval below is still set from the minutes.
        If FrequencyMinutes = 1 Then
            FrequencyComboBox.SelectedItem = "1 Min"
        End If
        If FrequencyMinutes = 60 Then
            FrequencyComboBox.SelectedItem = "1 Hour"
        End If
        If FrequencyMinutes = 720 Then
            FrequencyComboBox.SelectedItem = "12 Hour"
        End If
        If FrequencyMinutes = 1440 Then
            FrequencyComboBox.SelectedItem = "24 Hour"
        End If
        ' For example, 60 minutes gives an interval of 3,600,000 ms.
        CheckingTimer.Interval = FrequencyMinutes * 60000
    End Sub

    Private Sub OnAddButtonClick(sender As Object, e As EventArgs) Handles AddButton.Click
        BeginAddItem()
    End Sub
    ''' <summary>
    ''' AddEditModeIsEdit must be set before PopulateAddEditPanel, because that method branches on
    ''' it to choose blank defaults over row data.
    ''' </summary>
    Private Sub BeginAddItem()
        SettingsPanel.Visible = False
        SettingsButton.Visible = False
        AddButton.Visible = False
        EditButton.Visible = False
        AddEditModeIsEdit = False
        PopulateAddEditPanel()
    End Sub

    ''' <summary>
    ''' Edit mode reads DataGridView1.CurrentCell inside PopulateAddEditPanel, so a current cell
    ''' must exist when this button is clicked.
    ''' </summary>
    Private Sub OnEditButtonClick(sender As Object, e As EventArgs) Handles EditButton.Click

        AddButton.Visible = False
        EditButton.Visible = False
        SettingsButton.Visible = False
        AddEditModeIsEdit = True
        PopulateAddEditPanel()
    End Sub

    ''' <summary>
    ''' In add mode, resets every field to defaults. In edit mode, reads the HistoryData row whose
    ''' index equals the grid's current row index: column 1 is the name, 2 the path, 5 the
    ''' send-content flag, 6 the content, 7 the alert period, 8 the absence alert, 9 the repeat
    ''' period, 10 the folder flag, and 11 to 13 the per-recipient flags.
    ''' </summary>
    Private Sub PopulateAddEditPanel()
        If AddEditModeIsEdit = False Then 'Reset boxes
            NameTextBox.Text = ""
            FileSendContent.Checked = False
            SendContentTextBox.Text = ""
            AlertPeriodComboBox.SelectedItem = "0"
            RepeatPeriodComboBox.SelectedItem = "0"
            ItemEmail1.Checked = False
            ItemEmail2.Checked = False
            ItemEmail3.Checked = False
            AlertAbsenseCheckBox.Checked = True
            FileFolderPictureBox.Image = My.Resources.FileIcon2 'File icon
            ThisWatchedFileIsFolder = False  'Folder icon/file icon

            ' FilePassingToAdd, when set, fills in the path ahead of time for a new item.
            If FilePassingToAdd = "" Then
                FilePathTextBox.Text = ""
            Else
                FilePathTextBox.Text = FilePassingToAdd 'Pass to look for file
            End If

            ' A recipient box is shown only when that address is set. Hidden boxes are unchecked,
            ' so an unset address can't be chosen.
            If ToEmail1Address <> "" Then
                ItemEmail1.Visible = True
                ItemEmail1.Checked = False
            Else
                ItemEmail1.Checked = False
                ItemEmail1.Visible = False
            End If
            If ToEmail2Address <> "" Then
                ItemEmail2.Visible = True
                ItemEmail2.Checked = False
            Else
                ItemEmail2.Checked = False
                ItemEmail2.Visible = False
            End If
            If ToEmail3Address <> "" Then
                ItemEmail3.Visible = True
                ItemEmail3.Checked = False
            Else
                ItemEmail3.Checked = False
                ItemEmail3.Visible = False
            End If
            NameTextBox.Select()
        Else
            NameTextBox.Text = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(1).ToString  'Get name
            FilePathTextBox.Text = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(2).ToString  'Get file path
            ' The column's text is converted to Boolean. An empty value, for example from DBNull,
            ' fails to convert, so the item is treated as a file.
            Try : ThisWatchedFileIsFolder = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(10).ToString : Catch ex As Exception : ThisWatchedFileIsFolder = False : End Try

            If ThisWatchedFileIsFolder = False Then  'Folder icon/file icon
                FileFolderPictureBox.Image = My.Resources.FileIcon2 'File icon
            Else
                FileFolderPictureBox.Image = My.Resources.FolderIcon 'Folder icon
            End If
            ' If column 5 can't be converted to Boolean, the box is left unchecked.
            Try : FileSendContent.Checked = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(5) : Catch ex As Exception : FileSendContent.Checked = False : End Try  'Get file check selection
            Try : SendContentTextBox.Text = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(6).ToString : Catch ex As Exception : End Try 'Get this item content
            AlertPeriodComboBox.SelectedItem = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(7).ToString 'Get alert selection
            ' If column 8 can't be converted, the absence alert defaults to on, the same as a new
            ' item.
            Try : AlertAbsenseCheckBox.Checked = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(8) : Catch ex As Exception : AlertAbsenseCheckBox.Checked = True : End Try 'Get absence alert selection
            RepeatPeriodComboBox.SelectedItem = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(9).ToString 'Get repeat selection
            ' Columns 11 to 13 are read only when the matching address is set. Otherwise the box
            ' is forced off and hidden.
            If ToEmail1Address <> "" Then
                ItemEmail1.Visible = True
                ItemEmail1.Checked = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(11) 'Get email1 check selection
            Else
                ItemEmail1.Checked = False
                ItemEmail1.Visible = False
            End If
            If ToEmail2Address <> "" Then
                ItemEmail2.Visible = True
                ItemEmail2.Checked = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(12) 'Get email2 check selection
            Else
                ItemEmail2.Checked = False
                ItemEmail2.Visible = False
            End If
            If ToEmail3Address <> "" Then
                ItemEmail3.Visible = True
                ItemEmail3.Checked = DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Item(13) 'Get email3 check selection
            Else
                ItemEmail3.Checked = False
                ItemEmail3.Visible = False
            End If
        End If
        DataGridView1.Visible = False
        AddEditPanel.Visible = True
        ' An edited item is already filled in, so completeness is checked at once to update the
        ' save state. A new item just gets focus on the name box.
        If AddEditModeIsEdit = False Then
            NameTextBox.Select()
        Else
            Check_Edit_New_Item_Complete_For_Save()
        End If
        ' Switching TopMost on and then off brings the window to the front without leaving it
        ' always on top.
        TopMost = True
        TopMost = False
        Me.Focus()
    End Sub

    Private Sub OnAlertPeriodChanged(sender As Object, e As EventArgs) Handles AlertPeriodComboBox.SelectedIndexChanged
        ' Choosing "None" hides the send-content and repeat controls, clears the content flag, and
        ' sets the repeat to "Forever".
        If AlertPeriodComboBox.SelectedItem = "None" Then
            FileSendContent.Visible = False
            FileSendContent.Checked = False
            RepeatPictureBox.Visible = False
            RepeatPeriodComboBox.Visible = False
            RepeatPeriodComboBox.SelectedItem = "Forever"
        Else
            FileSendContent.Visible = True
            RepeatPictureBox.Visible = True
            RepeatPeriodComboBox.Visible = True
            ' If the repeat was "None", it takes the alert's text. For example, an alert of "1
            ' Hour" selects "1 Hour" as the repeat.
            If RepeatPeriodComboBox.SelectedItem = "None" Then
                RepeatPeriodComboBox.SelectedItem = AlertPeriodComboBox.SelectedItem
            End If
        End If
        QuantityOfItemsDisplay.Select()
    End Sub

    ''' <summary>
    ''' The name, path and content handlers each recheck whether the item is complete enough to
    ''' save, after every edit.
    ''' </summary>
    Private Sub OnNameTextChanged(sender As Object, e As EventArgs) Handles NameTextBox.TextChanged
        Check_Edit_New_Item_Complete_For_Save()
    End Sub

    Private Sub OnFilePathTextChanged(sender As Object, e As EventArgs) Handles FilePathTextBox.TextChanged
        Check_Edit_New_Item_Complete_For_Save()
    End Sub

    Private Sub OnSendContentTextChanged(sender As Object, e As EventArgs) Handles SendContentTextBox.TextChanged
        Check_Edit_New_Item_Complete_For_Save()
    End Sub
End Class
End Namespace
