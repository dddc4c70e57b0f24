' Manages the add/edit panel for watched items. It lets the user browse for a watched file or
' folder and an optional content file, checks what was entered, and writes the result into the
' "HistoryData" table of the shared DataSet. Check_Edit_New_Item_Complete_For_Save colours the
' fields and shows the save button only when the path exists (or the panel is in edit mode), the
' name is non-empty and unique, and any required content file exists. Save, cancel and delete each
' finish by hiding the panel and showing the grid again. A timer tick runs the check sequence only
' when SMTP is configured.
Imports System.IO


Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form


    Private Sub BrowseSendContentFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendContentTextBox.DoubleClick

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = ""
        ' Reset returns the dialog to its default settings before the starting folder is derived
        ' from the watched path.
        OpenFileDialog1.Reset()

        Try
            If FilePathTextBox.Text <> "" Then
                ' An invalid path string makes FileInfo throw, and a root path gives a Nothing
                ' DirectoryName whose ToString throws. Either way the catch falls back to a
                ' special folder.
                Dim TryFileSetDir As FileInfo = New FileInfo(FilePathTextBox.Text)
                OpenFileDialog1.InitialDirectory = TryFileSetDir.DirectoryName.ToString
            Else
                OpenFileDialog1.InitialDirectory = ""
            End If
        Catch ex As Exception
            OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonOemLinks)
        End Try

        Dim result As DialogResult = OpenFileDialog1.ShowDialog()
        If result = DialogResult.OK Then
            SendContentTextBox.Text = OpenFileDialog1.FileName
            ' Focus is moved off the text box after a pick, as the other browse handlers also do.
            QuantityOfItemsDisplay.Select()
        End If

    End Sub


    Private Sub ToggleSendContentVisibility(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileSendContent.CheckedChanged

        If FileSendContent.Checked = True Then
            SendContentTextBox.Visible = True
        Else
            SendContentTextBox.Visible = False
        End If

        ' Revalidate here because ticking the box makes an existing content file a requirement for
        ' saving, and unticking it removes that requirement.
        Check_Edit_New_Item_Complete_For_Save()

    End Sub


    ''' <summary>
    ''' Three flags are combined. AllowSave comes from path existence or edit mode. AllowPath is
    ''' false only when a required content file is missing. ErrorPresent is set when the name is
    ''' empty or duplicated. The method also colours each field green when its own check passes.
    ''' </summary>
    Public Sub Check_Edit_New_Item_Complete_For_Save()


        Dim AllowSave As Boolean = False
        Dim AllowPath As Boolean = True
        Dim ErrorPresent As Boolean = False

        ' The watched path is trimmed and checked as a file or as a directory, depending on the
        ' current mode.
        If Not ThisWatchedFileIsFolder Then
            Try
                If (System.IO.File.Exists(Trim(FilePathTextBox.Text.ToString))) Then
                    FilePathTextBox.BackColor = Color.LightGreen
                    AllowSave = True
                Else
                    FilePathTextBox.BackColor = SystemColors.Window
                End If
            Catch ex As Exception
                FilePathTextBox.BackColor = SystemColors.Window
            End Try
        Else
            Try
                If (System.IO.Directory.Exists(Trim(FilePathTextBox.Text.ToString))) Then
                    FilePathTextBox.BackColor = Color.LightGreen
                    AllowSave = True
                Else
                    FilePathTextBox.BackColor = SystemColors.Window
                End If
            Catch ex As Exception
                FilePathTextBox.BackColor = SystemColors.Window
            End Try
        End If

        ' In edit mode an item can be saved even when its stored path no longer exists on disk.
        If AddEditModeIsEdit Then
            AllowSave = True
        End If

        If Trim(NameTextBox.Text) = "" Then
            ErrorPresent = True
        End If

        ' Name must be non-empty and unique. Rows whose "name" is DBNull are not compared.
        For i As Integer = 1 To (DataSet.Tables("HistoryData").Rows.Count)

            If Trim(NameTextBox.Text) <> "" Then
                Try
                    ' The row being edited is skipped so an item does not clash with its own name.
                    ' In add mode, if CurrentCell is Nothing, reading RowIndex throws, and the
                    ' catch compares against every row instead.
                    If (i - 1) <> DataGridView1.CurrentCell.RowIndex Then
                        If DataSet.Tables("HistoryData").Rows(i - 1)("name") IsNot DBNull.Value Then
                            ' The untrimmed box text is compared with the stored value. For
                            ' example, "Log " and "Log" count as different names even though the
                            ' emptiness test trims.
                            If DataSet.Tables("HistoryData").Rows(i - 1)("name") = NameTextBox.Text Then
                                ErrorPresent = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    If DataSet.Tables("HistoryData").Rows(i - 1)("name") IsNot DBNull.Value Then
                        If DataSet.Tables("HistoryData").Rows(i - 1)("name") = NameTextBox.Text Then
                            ErrorPresent = True
                        End If
                    End If
                End Try
            Else
                ' With an empty name, every iteration sets the error. With zero rows the loop body
                ' never runs, and the earlier trim check covers that case.
                ErrorPresent = True
            End If

        Next

        ' Unlike the watched path, the content path is not trimmed before the existence check.
        If FileSendContent.Checked Then
            If System.IO.File.Exists(SendContentTextBox.Text) Then
                SendContentTextBox.BackColor = Color.LightGreen
            Else
                SendContentTextBox.BackColor = SystemColors.Window
                AllowPath = False
            End If
        End If

        ' The name turns green only when both the name check and the content-file check pass.
        If Not ErrorPresent Then
            If AllowPath Then
                NameTextBox.BackColor = Color.LightGreen
            End If
        Else
            NameTextBox.BackColor = SystemColors.Window
        End If

        ' For example, in file mode with an existing path, a unique name and the content box
        ' unticked, the button shows. Ticking the content box while its file is missing hides it
        ' again.
        If Not ErrorPresent And AllowSave Then
            If AllowPath Then
                SaveItemButton.Visible = True
            Else
                SaveItemButton.Visible = False
            End If
        Else
            SaveItemButton.Visible = False
        End If

    End Sub


    Private Sub ToggleFileOrFolderMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileFolderPictureBox.DoubleClick
        If Not ThisWatchedFileIsFolder Then
            ' The path is cleared when switching modes so a file path is not later checked as a
            ' folder, or the reverse.
            FilePathTextBox.Text = ""
            FileFolderPictureBox.Image = My.Resources.FolderIcon
            ThisWatchedFileIsFolder = True
        Else
            FilePathTextBox.Text = ""
            FileFolderPictureBox.Image = My.Resources.FileIcon2
            ThisWatchedFileIsFolder = False
        End If
    End Sub


    Private Sub BrowseFilePath(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilePathTextBox.DoubleClick

        If Not ThisWatchedFileIsFolder Then
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Title = ""
            OpenFileDialog1.Reset()

            Try
                OpenFileDialog1.InitialDirectory = ""
            Catch ex As Exception
                OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonOemLinks)
            End Try

            Dim result As DialogResult = OpenFileDialog1.ShowDialog()
            If result = DialogResult.OK Then
                FilePathTextBox.Text = OpenFileDialog1.FileName
                QuantityOfItemsDisplay.Select()
            End If
        Else
            ' In folder mode the folder browser is used instead, and its selection is cleared
            ' before it opens.
            FolderBrowserDialog1.SelectedPath = ""
            FolderBrowserDialog1.Reset()

            Dim result As DialogResult = FolderBrowserDialog1.ShowDialog()

            If result = DialogResult.OK Then
                FilePathTextBox.Text = FolderBrowserDialog1.SelectedPath
                QuantityOfItemsDisplay.Select()
            End If

        End If

    End Sub


    Private Sub SaveItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveItemButton.Click

        ' Edit mode writes back to the table row at the grid's current row index, so it relies on
        ' the grid rows and the table rows being in the same order.
        If AddEditModeIsEdit Then
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("icon") = My.Resources.WatchItLogo
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("name") = NameTextBox.Text
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("path") = FilePathTextBox.Text
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("IsFolder") = ThisWatchedFileIsFolder


            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("SendContentBit") = FileSendContent.Checked
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("Email1") = ItemEmail1.Checked
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("Email2") = ItemEmail2.Checked
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("Email3") = ItemEmail3.Checked
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("EmailUntilAbsense") = AlertAbsenseCheckBox.Checked
            If FileSendContent.Checked Then
                DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("SendContentFile") = SendContentTextBox.Text
            Else
                ' When content sending is off, an empty string is stored rather than the stale
                ' text box value.
                DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("SendContentFile") = ""
            End If
            ' Both period combo boxes need a selected item here, since SelectedItem.ToString is
            ' called on each.
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("EmailAlertPeriod") = AlertPeriodComboBox.SelectedItem.ToString
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("CheckPeriod") = RepeatPeriodComboBox.SelectedItem.ToString


            ' Editing clears both timestamps, so the item's check and email timing start from
            ' empty after a change.
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("FirstCheckDateTime") = DBNull.Value
            DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex)("LastEmailDateTime") = DBNull.Value
        Else
            Dim dr As DataRow
            dr = DataSet.Tables("HistoryData").NewRow()

            dr("icon") = My.Resources.WatchItLogo
            dr("name") = NameTextBox.Text
            dr("path") = FilePathTextBox.Text
            dr("IsFolder") = ThisWatchedFileIsFolder

            dr("SendContentBit") = FileSendContent.Checked
            dr("Email1") = ItemEmail1.Checked
            dr("Email2") = ItemEmail2.Checked
            dr("Email3") = ItemEmail3.Checked
            dr("EmailUntilAbsense") = AlertAbsenseCheckBox.Checked
            If FileSendContent.Checked Then
                dr("SendContentFile") = SendContentTextBox.Text
            Else
                dr("SendContentFile") = ""
            End If
            dr("EmailAlertPeriod") = AlertPeriodComboBox.SelectedItem.ToString
            dr("CheckPeriod") = RepeatPeriodComboBox.SelectedItem.ToString

            ' A new row is appended only after every column is filled, so Rows.Add sees the
            ' complete row.
            DataSet.Tables("HistoryData").Rows.Add(dr)
        End If

        FilePassingToAdd = ""

        ' The table is written out immediately, so the saved configuration includes the new or
        ' changed item.
        SaveConfigXml()

        QuantityOfItemsDisplay.Text = DataSet.Tables("HistoryData").Rows.Count
        AddEditPanel.Visible = False
        DataGridView1.Visible = True
        SettingsPanel.Visible = True
        AddButton.Visible = True
        SettingsButton.Visible = True
        ' The selection is cleared so the next save runs in add mode without a current cell.
        ClearGridSelection()

    End Sub


    Private Sub CancelEdit(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelItemButton.Click

        FilePassingToAdd = ""
        AddEditPanel.Visible = False
        DataGridView1.Visible = True
        SettingsPanel.Visible = True
        AddButton.Visible = True
        SettingsButton.Visible = True
        QuantityOfItemsDisplay.Select()
        ' CurrentCell is cleared only when rows exist. This leaves no row highlighted after the
        ' panel closes.
        If DataGridView1.RowCount > 0 Then
            DataGridView1.CurrentCell = Nothing
        End If

    End Sub


    Private Sub DeleteSelectedItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteItemButton.Click

        ' The row removed is the one at the grid's current row index, which assumes the same
        ' grid-to-table order as SaveItem.
        DataSet.Tables("HistoryData").Rows(DataGridView1.CurrentCell.RowIndex).Delete()

        QuantityOfItemsDisplay.Text = DataSet.Tables("HistoryData").Rows.Count

        ' Saving straight after the delete keeps the stored configuration in step with the table.
        SaveConfigXml()

        AddEditPanel.Visible = False
        DataGridView1.Visible = True
        SettingsPanel.Visible = True
        AddButton.Visible = True
        SettingsButton.Visible = True
        QuantityOfItemsDisplay.Select()
        If DataGridView1.RowCount > 0 Then
            DataGridView1.CurrentCell = Nothing
        End If

    End Sub


    Private Sub OnCheckingTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckingTimer.Tick

        If IsSmtpConfigured() Then
            ' The timer is stopped while the checks run and restarted afterwards, so the next
            ' interval counts from the end of the sequence rather than from the previous tick.
            CheckingTimer.Stop()
            RunCheckSequence()
            CheckingTimer.Start()
        End If

    End Sub


    Private Sub RunCheckSequence()
        ' IsRunningCheckSequence stays true for the length of the checks and the activity report.
        ' SMTP configuration is tested again here before anything runs.
        IsRunningCheckSequence = True
        If IsSmtpConfigured() Then
            Check_File_Modified_Dates_Of_Monitored_Files()
            SendActivityReport()
        End If
        IsRunningCheckSequence = False
    End Sub


End Class
End Namespace
