Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test, so every test gets its own SMTP sink and temporary
''' folder, and Dispose removes both.
''' </summary>
Public Class WatchItTests
    Implements IDisposable

    Private ReadOnly m_Sink As New SmtpSink
    ''' <summary>
    ''' A GUID suffix keeps the folders of separate runs and tests apart.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "watchit-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Sink.Dispose()
        ' Recursive deletion removes the watched files and the XML the form saved there.
        Directory.Delete(m_Dir, True)
    End Sub

    Private Shared Function Run(ByVal form As Object, ByVal name As String, ParamArray args As Object()) As Object
        ' Finds the method by name, public or not, and invokes it, returning Nothing for a Sub;
        ' the name must match a single overload.
        Return form.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(form, args)
    End Function

    ''' <summary>The form as OnFormLoad sets it up, with its files in a temporary folder and SMTP pointed at the sink.</summary>
    Private Function NewForm() As WatchIt.WatchIt
        Dim form As New WatchIt.WatchIt()
        ' Instead of showing the form, the tests run just these two load steps.
        Run(form, "PopulateComboBoxes")
        Run(form, "CreateItemsTable")
        ' Pointing DataConfigPath into the test folder keeps saves out of the application folder.
        form.DataConfigPath = Path.Combine(m_Dir, "WatchItData.xml")
        ' With the sink's port set, every mail the form sends ends up in m_Sink.Messages.
        form.SMTPServerAddress = "127.0.0.1" : form.SMTPPort = m_Sink.Port
        form.SMTPUserName = "user" : form.SMTPPassword = "pass" : form.FromEmailAddress = "watchit@example.com"
        form.ToEmail1Address = "alice@example.com"
        Return form
    End Function

    Private Function WatchedFile(ByVal name As String, ByVal daysOld As Integer) As String
        Dim file As String = Path.Combine(m_Dir, name)
        IO.File.WriteAllText(file, "watched")
        ' Back-dating the write time by daysOld days makes a file look unchanged for that long; 0
        ' means it was just modified.
        IO.File.SetLastWriteTime(file, Date.Now.AddDays(-daysOld))
        Return file
    End Function

    ''' <summary>What the Add button and a filled-in panel do.</summary>
    Private Sub AddItem(ByVal form As WatchIt.WatchIt, ByVal name As String, ByVal itemPath As String, ByVal alertPeriod As String, Optional ByVal contentFile As String = "")
        Run(form, "BeginAddItem")
        form.NameTextBox.Text = name
        form.FilePathTextBox.Text = itemPath
        form.AlertPeriodComboBox.SelectedItem = alertPeriod
        form.RepeatPeriodComboBox.SelectedItem = alertPeriod
        form.ItemEmail1.Checked = True
        form.FileSendContent.Checked = contentFile <> ""
        form.SendContentTextBox.Text = contentFile
        ' SaveItem takes event-handler parameters, so a Nothing sender and EventArgs.Empty are
        ' passed.
        Run(form, "SaveItem", Nothing, EventArgs.Empty)
    End Sub

    Private Function Subjects() As List(Of String)
        SyncLock m_Sink.Messages
            ' Takes the first line of each message that starts with "Subject:"; the lock keeps the
            ' sink thread from adding while the list is read.
            Return m_Sink.Messages.Select(Function(m) m.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).First(Function(l) l.StartsWith("Subject:"))).ToList()
        End SyncLock
    End Function

    <Fact>
    Public Sub AddItem_NeedsUniqueNameAndExistingPath_ThenSavesRowAndXml()
        Dim form As WatchIt.WatchIt = NewForm()
        form.NameTextBox.Text = "Ledger"
        form.FilePathTextBox.Text = Path.Combine(m_Dir, "missing.txt")
        ' A path that does not exist leaves the box at the window colour.
        Assert.Equal(SystemColors.Window, form.FilePathTextBox.BackColor)

        AddItem(form, "Ledger", WatchedFile("ledger.txt", 0), "Daily Check")
        Dim table As DataTable = form.DataSet.Tables("HistoryData")
        Assert.Equal(1, table.Rows.Count)
        Assert.Equal("1", form.QuantityOfItemsDisplay.Text)
        Assert.Equal(True, table.Rows(0)("Email1"))
        Assert.Contains("<ProcessName>Ledger</ProcessName>", File.ReadAllText(form.DataConfigPath))
        ' A blank row is put first; after saving, the file is still expected to hold Ledger, so
        ' that row does not wipe the saved data.
        Dim unwritable As DataRow = table.NewRow()
        table.Rows.InsertAt(unwritable, 0)
        Run(form, "SaveConfigXml")
        Assert.Contains("<ProcessName>Ledger</ProcessName>", File.ReadAllText(form.DataConfigPath))
        ' Removed again so that the later steps see only Ledger.
        table.Rows.Remove(unwritable)

        Run(form, "BeginAddItem")
        form.NameTextBox.Text = "Ledger"
        ' A name already in the table keeps the window colour, and a new one turns LightGreen.
        Assert.Equal(SystemColors.Window, form.NameTextBox.BackColor)
        form.NameTextBox.Text = "Ledger 2"
        Assert.Equal(Color.LightGreen, form.NameTextBox.BackColor)
    End Sub

    <Fact>
    Public Sub Start_WithSmtpSetStaysInTheTray()
        Dim form As New WatchIt.WatchIt()
        form.SMTPServerAddress = "127.0.0.1" : form.SMTPUserName = "user" : form.SMTPPassword = "pass" : form.FromEmailAddress = "watchit@example.com"
        Try
            ' Show runs the real load; with SMTP settings present, the form is expected to hide
            ' itself and leave only the tray icon.
            form.Show()
            ' DoEvents processes pending window messages before visibility is checked.
            Application.DoEvents()
            Assert.False(form.Visible)
            Assert.True(form.NotifyIcon.Visible)
        Finally
            ' This form has no temporary DataConfigPath, so cleanup hides the icon and deletes the
            ' XML from the startup folder.
            form.NotifyIcon.Visible = False
            form.Dispose()
            File.Delete(Application.StartupPath & "\WatchItData.xml")
        End Try
    End Sub

    <Fact>
    Public Sub EditAndDelete_WorkOnTheSelectedRow()
        Dim form As WatchIt.WatchIt = NewForm()
        AddItem(form, "First", WatchedFile("first.txt", 0), "Daily Check")
        AddItem(form, "Second", WatchedFile("second.txt", 0), "Weekly Check")
        ' Binding the grid creates the rows whose CurrentCell selects the item that edit and
        ' delete act on.
        Run(form, "BindItemsGrid")
        form.DataGridView1.CurrentCell = form.DataGridView1.Rows(1).Cells(1)
        Run(form, "OnEditButtonClick", Nothing, EventArgs.Empty)
        Assert.Equal("Second", form.NameTextBox.Text)
        Assert.Equal("Weekly Check", form.AlertPeriodComboBox.SelectedItem)
        form.NameTextBox.Text = "Renamed"
        ' Saving while editing updates row 1 in place instead of adding a third row.
        Run(form, "SaveItem", Nothing, EventArgs.Empty)
        Assert.Equal("Renamed", form.DataSet.Tables("HistoryData").Rows(1)("name"))

        form.DataGridView1.CurrentCell = form.DataGridView1.Rows(0).Cells(1)
        ' Deleting row 0 leaves one item, and the rewritten XML no longer names First.
        Run(form, "DeleteSelectedItem", Nothing, EventArgs.Empty)
        Assert.Equal("1", form.QuantityOfItemsDisplay.Text)
        Assert.Contains("<ProcessName>Renamed</ProcessName>", File.ReadAllText(form.DataConfigPath))
        Assert.DoesNotContain("First", File.ReadAllText(form.DataConfigPath))
    End Sub

    <Fact>
    Public Sub CheckFrequency_SetsTimerIntervalAndIsSaved()
        Dim form As WatchIt.WatchIt = NewForm()
        ' Set as it is after load; choosing "1 Hour" is then expected to give 60 minutes, an
        ' interval of 60 * 60000 = 3,600,000 ms, and a saved value of 60.
        form.DoneLoading = True
        form.FrequencyComboBox.SelectedItem = "1 Hour"
        Assert.Equal(60 * 60000, form.CheckingTimer.Interval)
        Assert.Contains("<CheckFrequencyMinutes>60</CheckFrequencyMinutes>", File.ReadAllText(form.DataConfigPath))
    End Sub

    <Fact>
    Public Sub CheckPass_AlertsThenRemindsWithContent_AndAChangeResetsIt()
        Dim form As WatchIt.WatchIt = NewForm()
        ' Three days unchanged is past the daily period, so the first pass sends the report
        ' mentioning content.txt and the second pass sends a reminder.
        Dim watched As String = WatchedFile("report.txt", 3)
        AddItem(form, "Report", watched, "Daily Check", WatchedFile("content.txt", 0))

        Run(form, "RunCheckSequence")
        Run(form, "RunCheckSequence")
        Assert.Equal({"Subject: Document Watch Report - Report", "Subject: [Reminder] Document Watch Alert - Report - No Updates Detected"}, Subjects())
        Assert.Contains("content.txt", m_Sink.Messages(0))

        ' Touching the file counts as a change: the third pass sends nothing new, and
        ' LastEmailDateTime is cleared to DBNull.
        File.SetLastWriteTime(watched, Date.Now)
        Run(form, "RunCheckSequence")
        Assert.Equal(2, m_Sink.Messages.Count)
        Assert.Equal(DBNull.Value, form.DataSet.Tables("HistoryData").Rows(0)("LastEmailDateTime"))
    End Sub

    <Fact>
    Public Sub AlertPeriods_AlarmOnlyAfterMoreDaysThanThePeriod()
        Dim form As WatchIt.WatchIt = NewForm()
        ' A 1-day file, already a few milliseconds past one day when checked, and a 7-day weekly
        ' file stay quiet. Files aged 2, 8 and 91 days alarm, in item order, and "None" never
        ' alarms, even at 400 days.
        AddItem(form, "Daily1", WatchedFile("a.txt", 1), "Daily Check")
        AddItem(form, "Daily2", WatchedFile("b.txt", 2), "Daily Check")
        AddItem(form, "Weekly7", WatchedFile("c.txt", 7), "Weekly Check")
        AddItem(form, "Weekly8", WatchedFile("d.txt", 8), "Weekly Check")
        AddItem(form, "Quarterly91", WatchedFile("e.txt", 91), "Quarterly Check")
        AddItem(form, "None", WatchedFile("f.txt", 400), "None")
        Run(form, "Check_File_Modified_Dates_Of_Monitored_Files")
        Assert.Equal({"Subject: Document Watch Report - Daily2", "Subject: Document Watch Report - Weekly8", "Subject: Document Watch Report - Quarterly91"}, Subjects())
    End Sub

    <Fact>
    Public Sub MissingItem_SendsOneAbsenceMailWhileItStaysMissing()
        Dim form As WatchIt.WatchIt = NewForm()
        Dim watched As String = WatchedFile("gone.txt", 0)
        AddItem(form, "Gone", watched, "Daily Check")
        File.Delete(watched)
        Run(form, "Check_File_Modified_Dates_Of_Monitored_Files")
        ' A second pass while the file is still missing sends no second absence mail.
        Run(form, "Check_File_Modified_Dates_Of_Monitored_Files")
        Assert.Equal({"Subject: Document Watch Alert - Gone"}, Subjects())
    End Sub

    <Fact>
    Public Sub RegularReport_GoesToTickedRecipientsWhenDue_ListingTheItems()
        Dim form As WatchIt.WatchIt = NewForm()
        AddItem(form, "Invoices", WatchedFile("invoices.txt", 0), "Weekly Check")
        form.RegularReportTo1.Checked = True
        form.RegularReportString = "Every 5 Minutes"
        ' Two passes in quick succession give one report, because on the second pass the 5-minute
        ' period has not yet passed.
        Run(form, "RunCheckSequence")
        Run(form, "RunCheckSequence")
        Assert.Equal({"Subject: WatchIt Regular Report"}, Subjects())
        Assert.Contains("Invoices", m_Sink.Messages(0))
        ' Ticking RegularReportTo1 sends the report to the first address set in NewForm.
        Assert.Contains("To: alice@example.com", m_Sink.Messages(0))
    End Sub

    <Fact>
    Public Sub RegularReport_ListsAnItemWhoseFileWasNeverFound()
        Dim form As WatchIt.WatchIt = NewForm()
        Dim watched As String = WatchedFile("gone.txt", 0)
        AddItem(form, "Gone", watched, "Weekly Check")
        File.Delete(watched)
        form.RegularReportTo1.Checked = True
        form.RegularReportString = "Every 5 Minutes"
        ' One pass sends the absence alert first and then the report naming the missing file's
        ' path, and IsRunningCheckSequence is clear afterwards.
        Run(form, "RunCheckSequence")
        Assert.Equal({"Subject: Document Watch Alert - Gone", "Subject: WatchIt Regular Report"}, Subjects())
        Assert.Contains(watched, m_Sink.Messages(1))
        Assert.False(form.IsRunningCheckSequence)
    End Sub

    <Fact>
    Public Sub SmtpTest_TurnsButtonGreenOnSendAndRedWhenServerIsDown()
        Dim form As WatchIt.WatchIt = NewForm()
        form.RegularReportTo1.Checked = True
        ' With the sink running, the test mail is kept and the button turns PaleGreen.
        Run(form, "OnSmtpTestClick", Nothing, EventArgs.Empty)
        Assert.Equal(Color.PaleGreen, form.SMTPTestButton.BackColor)
        Assert.Equal({"Subject: Watch IT Server Test"}, Subjects())

        ' Stopping the listener makes the next connection fail, which the form shows as
        ' PaleVioletRed; Dispose later stops the listener a second time.
        m_Sink.Dispose()
        Run(form, "OnSmtpTestClick", Nothing, EventArgs.Empty)
        Assert.Equal(Color.PaleVioletRed, form.SMTPTestButton.BackColor)
    End Sub

    <Fact>
    Public Sub ExportedServerSettings_ImportBack()
        Dim form As WatchIt.WatchIt = NewForm()
        form.EmailSMTPTextBox.Text = "mail.example.com" : form.SMTPPortTextBox.Text = "2525"
        form.SMTPUserTextBox.Text = "user" : form.SMTPPasswordTextBox.Text = "pass" : form.FromEmailTextbox.Text = "watchit@example.com"
        Dim exported As String = Path.Combine(m_Dir, "WatchIt_Server_Settings.txt")
        ' The settings are written from the text boxes, and a second, separate form reads them
        ' back into its own boxes.
        Run(form, "SaveSettingsToFile", exported)

        Dim other As WatchIt.WatchIt = NewForm()
        Run(other, "LoadSettingsFromFile", exported)
        Assert.Equal({"mail.example.com", "2525", "user", "pass", "watchit@example.com"},
                     {other.EmailSMTPTextBox.Text, other.SMTPPortTextBox.Text, other.SMTPUserTextBox.Text, other.SMTPPasswordTextBox.Text, other.FromEmailTextbox.Text})
    End Sub

    <Fact>
    Public Sub Licence_RefusedWithoutVendorKey_AndFileValuesReadBack()
        ' No vendor key is present, so the licence check fails; the hardware stamp equals the ID
        ' built with the first three flags set and the fourth clear.
        Assert.False(Identity.HardwareInfo.IsLicenseValid())
        Assert.Equal(Identity.HardwareInfo.GetHardwareId(True, True, True, False), Identity.HardwareInfo.GetHardwareStamp())

        Dim licenceFile As String = Path.Combine(m_Dir, "WatchIt.ini")
        ' Values pass through the file as text, so the integer 2525 reads back as "2525".
        Dim written As New LicenseGenerator(Nothing)
        written.AddAdditonalLicenseInformation("SMTPServerAddress", "mail.example.com")
        written.AddAdditonalLicenseInformation("SMTPPort", 2525)
        written.HardwareID = "ABC"
        written.Evaluation_Time = "LicType"
        written.CreateLicenseFile(licenceFile)

        Dim read As New LicenseGenerator(Nothing)
        read.LoadLicenseFromFile(licenceFile)
        Assert.Equal("mail.example.com", read.KeyValueTable("SMTPServerAddress"))
        Assert.Equal("2525", read.KeyValueTable("SMTPPort"))
        Assert.Equal("ABC", read.HardwareID)
        Assert.Equal("LicType", read.Evaluation_Time)
        ' An unrelated signature is not accepted for hardware ID "ABC".
        Assert.False(read.IsSignedFor("ABC", "c2lnbmF0dXJl"))
    End Sub
End Class
