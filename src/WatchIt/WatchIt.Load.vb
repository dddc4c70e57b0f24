' Runs the main form's one-time startup when it loads. It sets up the checking timer and the combo
' box lists, and lays the add/edit and settings panels over the grid. It then hides the window
' into the tray icon and builds the config paths from the startup folder. Next it creates the
' items table, then either loads the data config or writes one, loads settings, binds the grid and
' handles the license type. Finally it attaches the drag/drop handlers, applies the English
' tooltips and sets DoneLoading. Depending on IsSmtpConfigured it either starts the checking timer
' and stays hidden, or opens the settings panel on screen.
Imports System.IO

Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

    'LOAD THE INTERFACE + Resize (YEAH ALOT just for resizing lol)
    Private Sub OnFormLoad(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Mono raises Load again when ShowInTaskbar or Visible change during Load; only the first runs.
        Static Started As Boolean : If Started Then Exit Sub Else Started = True

        ' The form icon comes from the project resources rather than from the designer, so
        ' replacing the resource changes both the window icon and the taskbar icon.
        Me.Icon = My.Resources.WatchItIcon

        'Sets the timer interval to 1minute (60000 milliseconds)
        CheckingTimer.Interval = 60000

        'This adds the items to the combobox without having to add them during designtimel
        PopulateComboBoxes()

        'Itialise the form to the size of the Datagrid
        LayoutPanels()

        ' Together with the next three lines, this starts the app as a tray icon only: no visible
        ' window, no taskbar button, and the notify icon shown. AppMinimised is set to match that
        ' hidden state.
        Me.Visible = False
        ShowInTaskbar = False
        NotifyIcon.Visible = True
        AppMinimised = True
        ' Both config paths are built by plain string concatenation onto StartupPath, not
        ' Path.Combine, so each resource text is appended exactly as stored.
        ThisAppPath = System.Windows.Forms.Application.StartupPath
        DataConfigPath = ThisAppPath & My.Resources.DataConfigPath

        ' Runs before the config file check, so the items table already exists whichever of the
        ' two branches below is taken.
        CreateItemsTable()

        ' On first run, when nothing exists at DataConfigPath, SaveConfigXml is called instead of
        ' loading.
        If File.Exists(DataConfigPath) Then
            LoadDataSetFromConfig()
        Else
            SaveConfigXml()
        End If

        ' The file check happens before LoadSettingsOrDefault runs. The flag therefore records
        ' whether the file was there at startup, not after the settings work that follows.
        If File.Exists(ThisAppPath & My.Resources.dataconfigfilepath) Then ConfigFileExistedOnStartup = True
        ' Settings are loaded before the grid is bound and before the license check below, so
        ' ThisLicType and ThisHardwareID are read after this call.
        LoadSettingsOrDefault()
        BindItemsGrid()
        ' The license box shows ThisHardwareID as read after LoadSettingsOrDefault and before any
        ' license file work in the branch below.
        LicenseKeyBox.Text = ThisHardwareID

        ' This is an exact string comparison against the single value "W". Any other value,
        ' including an empty one, takes the Else branch and shows the license panel.
        If ThisLicType = ("W") Then
            ' The license steps run only when the resource-named code file exists in the startup
            ' folder. Otherwise a "W" license skips them and the license panel stays as it was.
            If File.Exists(Application.StartupPath & My.Resources.wCodeConfigFile) Then
                LoadLicenseSettings()
                GenerateLicenseFile()
                ' The delete is wrapped in a Try with an empty Catch, so a failed delete (locked
                ' file, no permission) never stops the form from loading. File.Delete also does
                ' not throw when the file is simply absent.
                Try
                    File.Delete(Application.StartupPath & My.Resources.UpgradeConfigFile)
                Catch ex As Exception
                End Try

            End If
        Else
            ' Every license type other than "W" gets the license panel shown at startup.
            LicensePanel.Visible = True
        End If

        ' Handlers are attached here with AddHandler rather than Handles clauses. Because the
        ' Static guard lets this body run only once, each handler is attached exactly once. A
        ' second call would attach them again and make each drag event fire its handler twice.
        WireDragDropEvents()

        ' Only "English" has a branch in ApplyLocalizedToolTips, so passing any other language
        ' string leaves every tooltip and both quit-confirmation strings unset.
        ApplyLocalizedToolTips("English")

        ' DoneLoading is set only after every setup step above has run, including loading config,
        ' settings and the grid binding.
        DoneLoading = True

        ' With SMTP configured the app starts monitoring straight away and stays in the tray.
        ' Without it, nothing starts the checking timer here and the user is taken to settings
        ' instead.
        If IsSmtpConfigured() Then
            StartCheckingTimer()
            ' Showing the form after Load makes it visible again, so it is hidden once shown.
            BeginInvoke(New MethodInvoker(AddressOf Hide))
        Else
            ' The settings panel is shown first and the window is then restored from the tray, so
            ' the first thing the user sees is the panel where SMTP must be configured.
            ShowSettingsPanel()
            RestoreFromTray()
        End If

    End Sub

    ''' <summary>
    ''' Sets every tooltip text and the quit-confirmation title and text for the given language. The
    ''' texts mix resource strings with string literals written here. Only an exact match on
    ''' "English" does anything; for any other value the method returns without changing any
    ''' control.
    ''' </summary>
    Private Sub ApplyLocalizedToolTips(ByVal SetLanguage As String)

        If SetLanguage = ("English") Then

            ToolTip1.SetToolTip(AddButton, My.Resources.AddButtonTooltip)
            ToolTip1.SetToolTip(EditButton, My.Resources.EditButtonTooltip)
            ToolTip1.SetToolTip(SettingsButton, My.Resources.SettingsButton)
            ToolTip1.SetToolTip(QuantityOfItemsDisplay, My.Resources.ItemsSavedDisplay)
            ToolTip1.SetToolTip(NamePictureBox, My.Resources.ItemNamePictureBox)
            ToolTip1.SetToolTip(NameTextBox, My.Resources.ItemNameTextBox)
            ' The resource tooltip and an extra literal sentence are joined with
            ' Environment.NewLine, so the tooltip shows them on separate lines.
            ToolTip1.SetToolTip(FileFolderPictureBox, My.Resources.FilePictureBoxTooltip & System.Environment.NewLine & "Since WatchIt copies the files location it is targeting before being taken offline, Changing the source file without WatchIt stops WatchIt from being able to send the file's current content via email at certain times, only if a client authority has forwarded on your location only requests to WatchIt is this likely to happen")

            ToolTip1.SetToolTip(FilePathTextBox, "Since WatchIt copies the files location it is targeting before being taken offline, Changing the" & System.Environment.NewLine & "source file without WatchIt stops WatchIt being able to send the file's current content via email at certain times, only if a client authority has forwarded on your location only requests to WatchIt is this likely to happen")

            ToolTip1.SetToolTip(AlertPictureBox, My.Resources.ItemAlertSendPictureBox)
            ToolTip1.SetToolTip(AlertPeriodComboBox, My.Resources.ItemAlertPeriodComboBox)

            ' vbCrLf and Environment.NewLine are both used as line breaks in these tooltips. On
            ' Windows both produce CR LF, so the displayed result is the same.
            ToolTip1.SetToolTip(EmailPictureBox, "This displays the email addresses that the Item email-alerts/emails will be sent to" & vbCrLf & "first move your mouse over the top so I can tell you why people are missing" & vbCrLf & "All Email addresses must be configured within settings for this item, and set as people | |")
            ToolTip1.SetToolTip(ItemEmail1, "Valid people will go here once they are configured")
            ToolTip1.SetToolTip(ItemEmail2, "Valid people will go here once they are set configured")

            ToolTip1.SetToolTip(ItemEmail3, "Valid people will go here once they are configured")

            ToolTip1.SetToolTip(AlertAbsenseCheckBox, "The ALERT SENT PICTURE BOX and this checkbox work together, If the Alert" & System.Environment.NewLine & "Sent Picturebox is red then no-one has been emailed to alert them to the items" & System.Environment.NewLine & "absence. Red and checked means the dates outside of your limits, but you've ignored the message box asking you to send an email and you selected to not send an email & no resolution. NO means the item is just set to BUSY by the admin....")

            ToolTip1.SetToolTip(RepeatPictureBox, "This picturebox will behave differently depending on the item situation, but will only" & vbCrLf & "be clickable when the item is SET to DISABLED (Blue in the picturebox within datagrid)" & vbCrLf & "Color alerts sent pic, blue only when all actions have been performed upon disabling the" & vbCrLf & "item, and no resolution was given within the messagebox. Clicking on it will bring up" & vbCrLf & "a messagebox asking for resolution")


            ToolTip1.SetToolTip(RepeatPeriodComboBox, "This shows the period of time after which the admin will be contacted to give resolution or further information to contact him/her" & System.Environment.NewLine & "This combobox is only selectable / enabled when the items repeat picturebox is enabled (on only when the PB is red & in Alert Color)")


            ToolTip1.SetToolTip(AttachPictureBox, "This picturebox will show green when your item has been selected to have the files content" & vbCrLf & "sent as an attachment. To determine this, you select the button below which contains the files content")
            ToolTip1.SetToolTip(FileSendContent, "Click to select true or false, if you want this items content to also be sent as an attachment." & vbCrLf & "If it is selected, then the attachment can reach a maximum of 100MB/file, but if the" & vbCrLf & "file is >1MB/sec, then over 50Mb emails will be throttled from sending to increasespeed")
            ToolTip1.SetToolTip(SendContentTextBox, "The selected files CONSTANTLY updated" & System.Environment.NewLine & "(when the app is running) content will show here as long as it is set to run, and the content is <100,000 characters")

            ToolTip1.SetToolTip(DeleteItemButton, "This buttons purpose given away by the name")
            ToolTip1.SetToolTip(SaveItemButton, "This is visible when you have selected to edit or add item, and red the save button lets you" & vbCrLf & "know you have changed an item via edit, and not via add")

            ToolTip1.SetToolTip(CancelItemButton, "This button shows when you want to cancel your addition or edits before selecting" & vbCrLf & "either ""ok"" to save your changes, or ""cancel"" to return to the listing")
            ToolTip1.SetToolTip(MailSettingPictureBox, "Valid emails turns blue when SMTP settings are configured" & System.Environment.NewLine & "(This also periodically checks the servers configuration)")
            ToolTip1.SetToolTip(ServerSettingsPictureBox, "Your SMTP server, Port, and user are required, however your password is optional" & System.Environment.NewLine & "If email sending to a local mail server is enabled only the server is required, but port required if not 25")
            ToolTip1.SetToolTip(SMTPLabel, "This is in many cases the same server that sends your email, like mail.myserver.com" & vbCrLf & "If you want to send email to local addresses unauthenticated and you cant send to all unauthenticated then this should be the IP or local name of your local mailserver")


            ToolTip1.SetToolTip(EmailSMTPTextBox, "This is in many cases the same server that sends your email, like mail.myserver.com" & vbCrLf & "If you want to send email to local addresses unauthenticated and you cant send to all unauthenticated then this should be the IP or local name of your local mailserver")
            ToolTip1.SetToolTip(PortLabel, "When sending email authenticated the port is usually 587, but can be set to anything," & vbCrLf & "check with your service provider which port to use .... not required for unauthenticated local email server ")


            ToolTip1.SetToolTip(SMTPPortTextBox, "When sending email authenticated the port is usually 587 can be set to anything," & vbCrLf & "check with your service provider" & vbCrLf & "if different to documented likely numbers. Not required for unauthenticated local email server ")
            ToolTip1.SetToolTip(SMTPUserLabel, "When sending email, your username is required in authenticated mode, check with your provider")
            ToolTip1.SetToolTip(SMTPUserTextBox, "When sending email, your username is required in authenticated mode, check with your provider")

            ToolTip1.SetToolTip(PasswordLabel, "Your password is optional, but sometimes required when sending email authenticated to your SMTP server." & vbCrLf & "If you do not have a password come email authentication time leave this field blank")
            ToolTip1.SetToolTip(SMTPPasswordTextBox, "Your password is optional, but sometimes required when sending authenticated email to your SMTP server." & vbCrLf & "If you do not have a password come email authentication time leave this field blank")

            ToolTip1.SetToolTip(FromAddressLabel, "AUTHENTICATED - Any email sent will be shown as having come from this email address" & vbCrLf & "no guarantees about the ""REPLY-TO"" field. I recommend setting to SMTP Authentication email address")

            ToolTip1.SetToolTip(FromEmailTextbox, "When sending email authenticated the port is usually 587 can be set to anything, check with your service provider" & System.Environment.NewLine & "if different to documented likely numbers. Occasionally some providers relabel to ReplyTo but in general this is an authentication detail")
            ToolTip1.SetToolTip(DownloadServerSettingsPictureBox, "This picture box will glow Red when there is an update to your servers settings to be downloaded" & System.Environment.NewLine & "If this is available and the admin has not configured to automatically update. Click it to update")
            ToolTip1.SetToolTip(SettingsPeoplePictureBox, "After the 3 minor checks/updates have been performed, This picturebox will go light blue, when your" & vbCrLf & "1. server settings are determined to be valid, from it's configuration settings" & vbCrLf & "2. people are determined to be sending email alerts to BE valid / configured for this particular server" & vbCrLf & "3. email addresses are configured / validated so you can send email")

            ToolTip1.SetToolTip(ToEmail1Label, "Valid Person who receives email reports - Set when email address is ticked below," & vbCrLf & "the checkbox is only enabled when the SERVER has been properly configured to send mail with the" & vbCrLf & "email address it wants to send to and from CONFIGURED with a server name, port, user, (and if req'd) password")

            ToolTip1.SetToolTip(ToEmail1TextBox, "Changing the email address here does not do anything." & vbCrLf & "You are unable to save changes under this text box unless you change settings in line with the change of email you have made so it can be validated")
            ToolTip1.SetToolTip(ToEmail2Label, "Valid Person who receives email reports - Set when email address is ticked below," & vbCrLf & "the checkbox is only enabled when the SERVER has been properly configured to send mail with the" & vbCrLf & "email address it wants to send to and from CONFIGURED with a server name, port, user, (if req'd)password")

            ToolTip1.SetToolTip(ToEmail2TextBox, "Changing the email address here does not do anything." & vbCrLf & "You are unable to save changes under this text box unless you change settings in line with the change of email you have made so it can be validated")


            ToolTip1.SetToolTip(ToEmail3Label, "Valid Person who receives email reports - Set when email address is ticked below," & vbCrLf & "the checkbox is only enabled when the SERVER has been properly configured to send mail with the" & vbCrLf & "email address it wants to send to and from IS configured with a server name, port, user, (and if req'd) password")

            ToolTip1.SetToolTip(ToEmail3TextBox, "Changing the email address here does not do anything." & vbCrLf & "You are unable to save changes under this text box unless you change settings in line with the change of email you have made so it can be validated")
            ToolTip1.SetToolTip(SettingsMailPictureBox, "After the 1 major check has been performed, this PB does not change in this version")

            ToolTip1.SetToolTip(RegularReportTo1, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; commonly EG," & vbCrLf & """me@thisserverdomain.com; me2@thisserverdomain.com""")


            ToolTip1.SetToolTip(RegularReportCC1, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; commonly EG," & vbCrLf & """cc3@thisserverdomain.com; cc4@thisserverdomain.com""")


            ToolTip1.SetToolTip(RegularReportBCC1, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; EG," & vbCrLf & " ""bcc3@thisserverdomain.com; bcc4@thisserverdomain.com""")


            ToolTip1.SetToolTip(RegularReportTo2, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; commonly EG," & vbCrLf & """me@thisserverdomain.com; me2@thisserverdomain.com""")
            ToolTip1.SetToolTip(RegularReportCC2, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; commonly EG," & vbCrLf & """cc3@thisserverdomain.com; cc4@thisserverdomain.com""")

            ToolTip1.SetToolTip(RegularReportBCC2, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; EG," & vbCrLf & " ""bcc3@thisserverdomain.com; bcc4@thisserverdomain.com""")

            ToolTip1.SetToolTip(RegularReportTo3, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; commonly EG," & vbCrLf & """me@thisserverdomain.com; me2@thisserverdomain.com""")

            ToolTip1.SetToolTip(RegularReportCC3, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; commonly EG," & vbCrLf & """cc3@thisserverdomain.com; cc4@thisserverdomain.com""")

            ToolTip1.SetToolTip(RegularReportBCC3, "Only Valid and enabled email addresses are able to be typed here, for seperate addresses use a ; EG," & vbCrLf & " ""bcc3@thisserverdomain.com; bcc4@thisserverdomain.com""")

            ToolTip1.SetToolTip(ReportFrequencyPictureBox, "Any email addresses must be 100% correct to show here, you can send an antispam code, for your own recipient," & vbCrLf & "Just set repeat period to 12 hours and use the SMTP Test Button in settings, and set an email address to receive your regular daily reports to your own address" & vbCrLf & "In this version email address validity is checked just by syntax, not by verifying against their servers with an antispam address")

            ToolTip1.SetToolTip(RegularReportFrequency, "You can disable the Regular report by setting it to blank" & System.Environment.NewLine & "It will revert to its default setting of 12 hours if a setting of 0 is selected but another field is selected (CC / To / BCC) NB: For your peace of mind If a user specifically wants to have ""me 100 emails a day"", that is absolutely up to them")

            ToolTip1.SetToolTip(SMTPTestButton, "The SMTP test button creates a notifcation message in your administrators inbox, the notification" & vbCrLf & "message can only be seen in detail with an MS Exchange client or other clientSMTP validation, because" & vbCrLf & "otherwise you cant view extended fields added to email. Your settings have to be showing correct for you to make this work" & vbCrLf & "otherwise WatchIt tells you if it sent the email. does not guarantee delivery")

            ToolTip1.SetToolTip(SettingsDoneButton, "When this is clicked and you have not saved your settings, it will cancel your changes")

            ToolTip1.SetToolTip(LicenseButton, "Click to visit WatchIt web, (NB: Selecting upgrade via email will change your license type to an email address," & vbCrLf & "this allows you to confirm you are the owner of this application)")


            ToolTip1.SetToolTip(LicenseKeyBox, "This displays information about the WatchIt user access, you can save your settings anywhere" & vbCrLf & "by clicking and holding for 1 second within the textbox. The clipboard will contain your option for 1 minute" & vbCrLf & "EG. press CTRL-V immediately after right clicking to paste the selected text")


            ToolTip1.SetToolTip(IconLogoPictureBox, "Click to save your config file from within memory to the application folder")


            ToolTip1.SetToolTip(FrequencyButton, "Click to select your desired frequency for disk space checks, or to disable checking entirely")


            ToolTip1.SetToolTip(FrequencyComboBox, "Select from the generic options above or choose to leave blank to disable disk monitoring entirely")

            ' The quit-confirmation title and text are set inside the language branch so they
            ' follow the same language choice as the tooltips. Chr(13) & Chr(10) is a CR LF line
            ' break.
            LanguageQuitAskTitle = "Exit Confirmation"
            LanguageQuitAskText = "You are about to close WatchIt, " & Chr(13) & Chr(10) & ("Stopping the service entirely, If you are sure you want to close it down, click yes below, if not click no to return WatchItPro running in the background to where it was")

        End If


    End Sub
    ''' <summary>
    ''' Places the add/edit panel and the settings panel inside DatagridPanel with exactly the
    ''' grid's size and position, so either panel covers the grid when made visible. Both panels
    ''' start hidden. Left and Top are copied from DataGridView1, so the overlay lines up only while
    ''' the grid sits in DatagridPanel as well.
    ''' </summary>
    Private Sub LayoutPanels()

        AddEditPanel.Parent = DatagridPanel
        AddEditPanel.Visible = False
        AddEditPanel.Height = DataGridView1.Height
        AddEditPanel.Width = DataGridView1.Width
        AddEditPanel.Left = DataGridView1.Left
        AddEditPanel.Top = DataGridView1.Top
        SettingsPanel.Parent = DatagridPanel
        SettingsPanel.Visible = False
        SettingsPanel.Height = DataGridView1.Height
        SettingsPanel.Width = DataGridView1.Width
        SettingsPanel.Left = DataGridView1.Left
        SettingsPanel.Top = DataGridView1.Top
        ' The save button starts hidden because neither an add nor an edit is in progress at load.
        SaveItemButton.Visible = False
        ' The form height is set to a fixed 394 pixels rather than being computed from the grid.
        Me.Height = 394
        ' Reset returns OpenFileDialog1 to its default settings before first use.
        OpenFileDialog1.Reset()

    End Sub
    ''' <summary>
    ''' Items.Add appends, so the order of these calls fixes each entry's index. For example,
    ''' "Weekly" ends up at index 4 of RegularReportFrequency. Any code that stores or compares
    ''' SelectedIndex depends on this order. Running this method twice would duplicate every entry,
    ''' which the one-time Load guard prevents.
    ''' </summary>
    Private Sub PopulateComboBoxes()
        ' "None" is added first, so it sits at index 0 of the report frequency list.
        RegularReportFrequency.Items.Add("None")
        RegularReportFrequency.Items.Add("Every 5 Minutes")
        RegularReportFrequency.Items.Add("Every Other Day")
        RegularReportFrequency.Items.Add("Twice a Week")
        RegularReportFrequency.Items.Add("Weekly")
        RegularReportFrequency.Items.Add("Bi-Weekly")
        RegularReportFrequency.Items.Add("Monthly")

        'Add the items to the RepeatComoboBox and the AlertCombobox
        AlertPeriodComboBox.Items.Add("None")
        ' The alert list holds indexes 0 ("None") to 7 ("Quarterly Check"). The repeat list below
        ' repeats these same eight entries at the same indexes.
        AlertPeriodComboBox.Items.Add("Daily Check")
        AlertPeriodComboBox.Items.Add("Bi-Daily Check")
        AlertPeriodComboBox.Items.Add("Weekly Check")
        AlertPeriodComboBox.Items.Add("Bi-Weekly Check")
        AlertPeriodComboBox.Items.Add("Monthly Check")
        AlertPeriodComboBox.Items.Add("Bi-Monthly Check")
        AlertPeriodComboBox.Items.Add("Quarterly Check")

        RepeatPeriodComboBox.Items.Add("None")
        RepeatPeriodComboBox.Items.Add("Daily Check")
        RepeatPeriodComboBox.Items.Add("Bi-Daily Check")
        RepeatPeriodComboBox.Items.Add("Weekly Check")
        RepeatPeriodComboBox.Items.Add("Bi-Weekly Check")
        RepeatPeriodComboBox.Items.Add("Monthly Check")
        RepeatPeriodComboBox.Items.Add("Bi-Monthly Check")
        RepeatPeriodComboBox.Items.Add("Quarterly Check")
        ' "Forever" exists only in the repeat list, at index 8, so an index of 8 has no matching
        ' entry in the alert list.
        RepeatPeriodComboBox.Items.Add("Forever")

        ' The disk-check frequency list has no "None" entry, so its four options sit at indexes 0
        ' to 3, from "1 Min" to "24 Hour".
        FrequencyComboBox.Items.Add("1 Min")
        FrequencyComboBox.Items.Add("1 Hour")
        FrequencyComboBox.Items.Add("12 Hour")
        FrequencyComboBox.Items.Add("24 Hour")
    End Sub
    ''' <summary>
    ''' Enables dropping files onto the add button and the two settings picture boxes. AllowDrop
    ''' must be True for a control to raise drag events at all. The add button drops into
    ''' HandleFileDropAndAdd and is checked on enter by AcceptFileDragEnter. Both picture boxes
    ''' share HandleFileDropForLoad and HandleDragEnterFileCheck. All three controls share
    ''' HandleDragOverCopy.
    ''' </summary>
    Private Sub WireDragDropEvents()
        AddButton.AllowDrop = True
        AddHandler AddButton.DragDrop, AddressOf HandleFileDropAndAdd
        AddHandler AddButton.DragOver, AddressOf HandleDragOverCopy
        AddHandler AddButton.DragEnter, AddressOf AcceptFileDragEnter
        MailSettingPictureBox.AllowDrop = True
        ServerSettingsPictureBox.AllowDrop = True
        AddHandler MailSettingPictureBox.DragDrop, AddressOf HandleFileDropForLoad
        AddHandler ServerSettingsPictureBox.DragDrop, AddressOf HandleFileDropForLoad
        AddHandler MailSettingPictureBox.DragOver, AddressOf HandleDragOverCopy
        AddHandler MailSettingPictureBox.DragEnter, AddressOf HandleDragEnterFileCheck
        AddHandler ServerSettingsPictureBox.DragOver, AddressOf HandleDragOverCopy
        AddHandler ServerSettingsPictureBox.DragEnter, AddressOf HandleDragEnterFileCheck

    End Sub
    ''' <summary>
    ''' Sets the drag effect when something is dragged onto the add button. Windows Forms raises
    ''' DragDrop only when the effect is not None, so rejecting here means HandleFileDropAndAdd
    ''' never runs for that drag.
    ''' </summary>
    Private Sub AcceptFileDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        ' Data that is not a file-drop list (for example dragged text) is rejected before any cast
        ' is attempted.
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        ' The FileDrop data is a string array of paths. Only element 0 is read, so with several
        ' files dragged together, only the first path decides whether the drag is accepted.
        Dim files As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), Array).GetValue(0).ToString()
        ' File.Exists returns False for directories, so a dragged folder is refused. A dragged
        ' existing file such as C:\a.txt gives the Copy effect.
        If File.Exists(files) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub
End Class

End Namespace
