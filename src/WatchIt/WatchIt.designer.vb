Namespace WatchIt
Partial Class WatchIt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WatchIt))
        Me.ConfigPanel = New System.Windows.Forms.Panel()
        Me.EmailPanel = New System.Windows.Forms.Panel()
        Me.LicensePanel = New System.Windows.Forms.Panel()
        Me.LicenseButton = New System.Windows.Forms.Button()
        Me.LicenseKeyBox = New System.Windows.Forms.TextBox()
        Me.IconLogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.FrequencyComboBox = New System.Windows.Forms.ComboBox()
        Me.FrequencyButton = New System.Windows.Forms.Button()
        Me.SettingsPanel = New System.Windows.Forms.Panel()
        Me.DownloadServerSettingsPictureBox = New System.Windows.Forms.PictureBox()
        Me.ServerSettingsPictureBox = New System.Windows.Forms.PictureBox()
        Me.SettingsMailPictureBox = New System.Windows.Forms.PictureBox()
        Me.ReportFrequencyPictureBox = New System.Windows.Forms.PictureBox()
        Me.SettingsPeoplePictureBox = New System.Windows.Forms.PictureBox()
        Me.MailSettingPictureBox = New System.Windows.Forms.PictureBox()
        Me.BCCLabel = New System.Windows.Forms.Label()
        Me.CCLabel = New System.Windows.Forms.Label()
        Me.ToLabel = New System.Windows.Forms.Label()
        Me.RegularReportBCC3 = New System.Windows.Forms.CheckBox()
        Me.RegularReportBCC2 = New System.Windows.Forms.CheckBox()
        Me.RegularReportBCC1 = New System.Windows.Forms.CheckBox()
        Me.RegularReportCC3 = New System.Windows.Forms.CheckBox()
        Me.RegularReportCC2 = New System.Windows.Forms.CheckBox()
        Me.RegularReportCC1 = New System.Windows.Forms.CheckBox()
        Me.RegularReportTo3 = New System.Windows.Forms.CheckBox()
        Me.RegularReportTo2 = New System.Windows.Forms.CheckBox()
        Me.RegularReportTo1 = New System.Windows.Forms.CheckBox()
        Me.ToEmail3TextBox = New System.Windows.Forms.TextBox()
        Me.ToEmail3Label = New System.Windows.Forms.Label()
        Me.ToEmail2TextBox = New System.Windows.Forms.TextBox()
        Me.ToEmail2Label = New System.Windows.Forms.Label()
        Me.SettingsDoneButton = New System.Windows.Forms.Button()
        Me.SMTPTestButton = New System.Windows.Forms.Button()
        Me.SMTPPortTextBox = New System.Windows.Forms.TextBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.ToEmail1TextBox = New System.Windows.Forms.TextBox()
        Me.ToEmail1Label = New System.Windows.Forms.Label()
        Me.SMTPUserLabel = New System.Windows.Forms.Label()
        Me.SMTPUserTextBox = New System.Windows.Forms.TextBox()
        Me.SMTPPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.FromEmailTextbox = New System.Windows.Forms.TextBox()
        Me.EmailSMTPTextBox = New System.Windows.Forms.TextBox()
        Me.RegularReportFrequency = New System.Windows.Forms.ComboBox()
        Me.SMTPLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.FromAddressLabel = New System.Windows.Forms.Label()
        Me.QuantityOfItemsDisplay = New System.Windows.Forms.Label()
        Me.DatagridPanel = New System.Windows.Forms.Panel()
        Me.SettingsButton = New System.Windows.Forms.Button()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.GridTitlePanel = New System.Windows.Forms.Panel()
        Me.SmallEyePictureBox = New System.Windows.Forms.PictureBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me._components)
        Me.DataSet = New System.Data.DataSet()
        Me.AddEditPanel = New System.Windows.Forms.Panel()
        Me.AlertAbsenseCheckBox = New System.Windows.Forms.CheckBox()
        Me.NamePictureBox = New System.Windows.Forms.PictureBox()
        Me.RepeatPictureBox = New System.Windows.Forms.PictureBox()
        Me.AttachPictureBox = New System.Windows.Forms.PictureBox()
        Me.AlertPictureBox = New System.Windows.Forms.PictureBox()
        Me.EmailPictureBox = New System.Windows.Forms.PictureBox()
        Me.FileFolderPictureBox = New System.Windows.Forms.PictureBox()
        Me.RepeatPeriodComboBox = New System.Windows.Forms.ComboBox()
        Me.ItemEmail3 = New System.Windows.Forms.CheckBox()
        Me.ItemEmail2 = New System.Windows.Forms.CheckBox()
        Me.ItemEmail1 = New System.Windows.Forms.CheckBox()
        Me.SendContentTextBox = New System.Windows.Forms.TextBox()
        Me.DeleteItemButton = New System.Windows.Forms.Button()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.CancelItemButton = New System.Windows.Forms.Button()
        Me.SaveItemButton = New System.Windows.Forms.Button()
        Me.AlertPeriodComboBox = New System.Windows.Forms.ComboBox()
        Me.FilePathTextBox = New System.Windows.Forms.TextBox()
        Me.FileSendContent = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TestButtonColourTimer = New System.Windows.Forms.Timer(Me._components)
        Me.CheckingTimer = New System.Windows.Forms.Timer(Me._components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ConfigPanel.SuspendLayout()
        Me.EmailPanel.SuspendLayout()
        Me.LicensePanel.SuspendLayout()
        CType(Me.IconLogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SettingsPanel.SuspendLayout()
        CType(Me.DownloadServerSettingsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerSettingsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingsMailPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportFrequencyPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingsPeoplePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MailSettingPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DatagridPanel.SuspendLayout()
        Me.GridTitlePanel.SuspendLayout()
        CType(Me.SmallEyePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AddEditPanel.SuspendLayout()
        CType(Me.NamePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepeatPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AttachPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AlertPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FileFolderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConfigPanel
        '
        Me.ConfigPanel.BackgroundImage = My.Resources.Resources.EntryIcon
        Me.ConfigPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ConfigPanel.Controls.Add(Me.EmailPanel)
        Me.ConfigPanel.Location = New System.Drawing.Point(12, 9)
        Me.ConfigPanel.Name = "ConfigPanel"
        Me.ConfigPanel.Size = New System.Drawing.Size(848, 82)
        Me.ConfigPanel.TabIndex = 0
        '
        'EmailPanel
        '
        Me.EmailPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmailPanel.Controls.Add(Me.LicensePanel)
        Me.EmailPanel.Controls.Add(Me.IconLogoPictureBox)
        Me.EmailPanel.Location = New System.Drawing.Point(17, 8)
        Me.EmailPanel.Name = "EmailPanel"
        Me.EmailPanel.Size = New System.Drawing.Size(805, 60)
        Me.EmailPanel.TabIndex = 0
        '
        'LicensePanel
        '
        Me.LicensePanel.Controls.Add(Me.LicenseButton)
        Me.LicensePanel.Controls.Add(Me.LicenseKeyBox)
        Me.LicensePanel.Location = New System.Drawing.Point(389, 3)
        Me.LicensePanel.Name = "LicensePanel"
        Me.LicensePanel.Size = New System.Drawing.Size(407, 50)
        Me.LicensePanel.TabIndex = 8
        Me.LicensePanel.Visible = False
        '
        'LicenseButton
        '
        Me.LicenseButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.LicenseButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LicenseButton.Image = My.Resources.Resources.LicenseIcon
        Me.LicenseButton.Location = New System.Drawing.Point(356, 7)
        Me.LicenseButton.Name = "LicenseButton"
        Me.LicenseButton.Size = New System.Drawing.Size(42, 32)
        Me.LicenseButton.TabIndex = 11
        Me.LicenseButton.UseVisualStyleBackColor = True
        '
        'LicenseKeyBox
        '
        Me.LicenseKeyBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseKeyBox.Location = New System.Drawing.Point(53, 12)
        Me.LicenseKeyBox.Name = "LicenseKeyBox"
        Me.LicenseKeyBox.ReadOnly = True
        Me.LicenseKeyBox.Size = New System.Drawing.Size(297, 26)
        Me.LicenseKeyBox.TabIndex = 0
        Me.LicenseKeyBox.Text = "xxxx-xxxx-xxxx-xxxx"
        '
        'IconLogoPictureBox
        '
        Me.IconLogoPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.IconLogoPictureBox.Image = My.Resources.Resources.WatchItLogo
        Me.IconLogoPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.IconLogoPictureBox.Name = "IconLogoPictureBox"
        Me.IconLogoPictureBox.Size = New System.Drawing.Size(69, 50)
        Me.IconLogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.IconLogoPictureBox.TabIndex = 7
        Me.IconLogoPictureBox.TabStop = False
        '
        'FrequencyComboBox
        '
        Me.FrequencyComboBox.FormattingEnabled = True
        Me.FrequencyComboBox.Location = New System.Drawing.Point(503, 11)
        Me.FrequencyComboBox.Name = "FrequencyComboBox"
        Me.FrequencyComboBox.Size = New System.Drawing.Size(121, 21)
        Me.FrequencyComboBox.TabIndex = 16
        Me.FrequencyComboBox.Visible = False
        '
        'FrequencyButton
        '
        Me.FrequencyButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.FrequencyButton.Image = My.Resources.Resources.MetroNomeIcon
        Me.FrequencyButton.Location = New System.Drawing.Point(456, 3)
        Me.FrequencyButton.Name = "FrequencyButton"
        Me.FrequencyButton.Size = New System.Drawing.Size(42, 32)
        Me.FrequencyButton.TabIndex = 11
        Me.FrequencyButton.UseVisualStyleBackColor = True
        '
        'SettingsPanel
        '
        Me.SettingsPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SettingsPanel.Controls.Add(Me.DownloadServerSettingsPictureBox)
        Me.SettingsPanel.Controls.Add(Me.ServerSettingsPictureBox)
        Me.SettingsPanel.Controls.Add(Me.SettingsMailPictureBox)
        Me.SettingsPanel.Controls.Add(Me.ReportFrequencyPictureBox)
        Me.SettingsPanel.Controls.Add(Me.SettingsPeoplePictureBox)
        Me.SettingsPanel.Controls.Add(Me.MailSettingPictureBox)
        Me.SettingsPanel.Controls.Add(Me.BCCLabel)
        Me.SettingsPanel.Controls.Add(Me.CCLabel)
        Me.SettingsPanel.Controls.Add(Me.ToLabel)
        Me.SettingsPanel.Controls.Add(Me.RegularReportBCC3)
        Me.SettingsPanel.Controls.Add(Me.RegularReportBCC2)
        Me.SettingsPanel.Controls.Add(Me.RegularReportBCC1)
        Me.SettingsPanel.Controls.Add(Me.RegularReportCC3)
        Me.SettingsPanel.Controls.Add(Me.RegularReportCC2)
        Me.SettingsPanel.Controls.Add(Me.RegularReportCC1)
        Me.SettingsPanel.Controls.Add(Me.RegularReportTo3)
        Me.SettingsPanel.Controls.Add(Me.RegularReportTo2)
        Me.SettingsPanel.Controls.Add(Me.RegularReportTo1)
        Me.SettingsPanel.Controls.Add(Me.ToEmail3TextBox)
        Me.SettingsPanel.Controls.Add(Me.ToEmail3Label)
        Me.SettingsPanel.Controls.Add(Me.ToEmail2TextBox)
        Me.SettingsPanel.Controls.Add(Me.ToEmail2Label)
        Me.SettingsPanel.Controls.Add(Me.SettingsDoneButton)
        Me.SettingsPanel.Controls.Add(Me.SMTPTestButton)
        Me.SettingsPanel.Controls.Add(Me.SMTPPortTextBox)
        Me.SettingsPanel.Controls.Add(Me.PortLabel)
        Me.SettingsPanel.Controls.Add(Me.ToEmail1TextBox)
        Me.SettingsPanel.Controls.Add(Me.ToEmail1Label)
        Me.SettingsPanel.Controls.Add(Me.SMTPUserLabel)
        Me.SettingsPanel.Controls.Add(Me.SMTPUserTextBox)
        Me.SettingsPanel.Controls.Add(Me.SMTPPasswordTextBox)
        Me.SettingsPanel.Controls.Add(Me.FromEmailTextbox)
        Me.SettingsPanel.Controls.Add(Me.EmailSMTPTextBox)
        Me.SettingsPanel.Controls.Add(Me.RegularReportFrequency)
        Me.SettingsPanel.Controls.Add(Me.SMTPLabel)
        Me.SettingsPanel.Controls.Add(Me.PasswordLabel)
        Me.SettingsPanel.Controls.Add(Me.FromAddressLabel)
        Me.SettingsPanel.Location = New System.Drawing.Point(31, 553)
        Me.SettingsPanel.Name = "SettingsPanel"
        Me.SettingsPanel.Size = New System.Drawing.Size(805, 177)
        Me.SettingsPanel.TabIndex = 8
        '
        'DownloadServerSettingsPictureBox
        '
        Me.DownloadServerSettingsPictureBox.Image = My.Resources.Resources.DownloadIcon
        Me.DownloadServerSettingsPictureBox.Location = New System.Drawing.Point(214, 133)
        Me.DownloadServerSettingsPictureBox.Name = "DownloadServerSettingsPictureBox"
        Me.DownloadServerSettingsPictureBox.Size = New System.Drawing.Size(26, 26)
        Me.DownloadServerSettingsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.DownloadServerSettingsPictureBox.TabIndex = 36
        Me.DownloadServerSettingsPictureBox.TabStop = False
        '
        'ServerSettingsPictureBox
        '
        Me.ServerSettingsPictureBox.Image = CType(resources.GetObject("ServerSettingsPictureBox.Image"), System.Drawing.Image)
        Me.ServerSettingsPictureBox.Location = New System.Drawing.Point(48, 6)
        Me.ServerSettingsPictureBox.Name = "ServerSettingsPictureBox"
        Me.ServerSettingsPictureBox.Size = New System.Drawing.Size(30, 29)
        Me.ServerSettingsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ServerSettingsPictureBox.TabIndex = 35
        Me.ServerSettingsPictureBox.TabStop = False
        '
        'SettingsMailPictureBox
        '
        Me.SettingsMailPictureBox.Image = My.Resources.Resources.EmailIcon
        Me.SettingsMailPictureBox.Location = New System.Drawing.Point(461, 13)
        Me.SettingsMailPictureBox.Name = "SettingsMailPictureBox"
        Me.SettingsMailPictureBox.Size = New System.Drawing.Size(30, 29)
        Me.SettingsMailPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.SettingsMailPictureBox.TabIndex = 34
        Me.SettingsMailPictureBox.TabStop = False
        '
        'ReportFrequencyPictureBox
        '
        Me.ReportFrequencyPictureBox.Image = My.Resources.Resources.CalenderIcon
        Me.ReportFrequencyPictureBox.Location = New System.Drawing.Point(547, 13)
        Me.ReportFrequencyPictureBox.Name = "ReportFrequencyPictureBox"
        Me.ReportFrequencyPictureBox.Size = New System.Drawing.Size(26, 26)
        Me.ReportFrequencyPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ReportFrequencyPictureBox.TabIndex = 33
        Me.ReportFrequencyPictureBox.TabStop = False
        '
        'SettingsPeoplePictureBox
        '
        Me.SettingsPeoplePictureBox.Image = My.Resources.Resources.PeopleIcon
        Me.SettingsPeoplePictureBox.Location = New System.Drawing.Point(287, 13)
        Me.SettingsPeoplePictureBox.Name = "SettingsPeoplePictureBox"
        Me.SettingsPeoplePictureBox.Size = New System.Drawing.Size(26, 26)
        Me.SettingsPeoplePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.SettingsPeoplePictureBox.TabIndex = 32
        Me.SettingsPeoplePictureBox.TabStop = False
        '
        'MailSettingPictureBox
        '
        Me.MailSettingPictureBox.Image = My.Resources.Resources.EmailIcon
        Me.MailSettingPictureBox.Location = New System.Drawing.Point(21, 7)
        Me.MailSettingPictureBox.Name = "MailSettingPictureBox"
        Me.MailSettingPictureBox.Size = New System.Drawing.Size(30, 29)
        Me.MailSettingPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.MailSettingPictureBox.TabIndex = 31
        Me.MailSettingPictureBox.TabStop = False
        '
        'BCCLabel
        '
        Me.BCCLabel.AutoSize = True
        Me.BCCLabel.Location = New System.Drawing.Point(522, 43)
        Me.BCCLabel.Name = "BCCLabel"
        Me.BCCLabel.Size = New System.Drawing.Size(28, 13)
        Me.BCCLabel.TabIndex = 30
        Me.BCCLabel.Text = "BCC"
        '
        'CCLabel
        '
        Me.CCLabel.AutoSize = True
        Me.CCLabel.Location = New System.Drawing.Point(492, 42)
        Me.CCLabel.Name = "CCLabel"
        Me.CCLabel.Size = New System.Drawing.Size(21, 13)
        Me.CCLabel.TabIndex = 29
        Me.CCLabel.Text = "CC"
        '
        'ToLabel
        '
        Me.ToLabel.AutoSize = True
        Me.ToLabel.Location = New System.Drawing.Point(461, 41)
        Me.ToLabel.Name = "ToLabel"
        Me.ToLabel.Size = New System.Drawing.Size(20, 13)
        Me.ToLabel.TabIndex = 28
        Me.ToLabel.Text = "To"
        '
        'RegularReportBCC3
        '
        Me.RegularReportBCC3.AutoSize = True
        Me.RegularReportBCC3.Location = New System.Drawing.Point(529, 145)
        Me.RegularReportBCC3.Name = "RegularReportBCC3"
        Me.RegularReportBCC3.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportBCC3.TabIndex = 27
        Me.RegularReportBCC3.UseVisualStyleBackColor = True
        '
        'RegularReportBCC2
        '
        Me.RegularReportBCC2.AutoSize = True
        Me.RegularReportBCC2.Location = New System.Drawing.Point(529, 104)
        Me.RegularReportBCC2.Name = "RegularReportBCC2"
        Me.RegularReportBCC2.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportBCC2.TabIndex = 26
        Me.RegularReportBCC2.UseVisualStyleBackColor = True
        '
        'RegularReportBCC1
        '
        Me.RegularReportBCC1.AutoSize = True
        Me.RegularReportBCC1.Location = New System.Drawing.Point(529, 65)
        Me.RegularReportBCC1.Name = "RegularReportBCC1"
        Me.RegularReportBCC1.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportBCC1.TabIndex = 25
        Me.RegularReportBCC1.UseVisualStyleBackColor = True
        '
        'RegularReportCC3
        '
        Me.RegularReportCC3.AutoSize = True
        Me.RegularReportCC3.Location = New System.Drawing.Point(496, 142)
        Me.RegularReportCC3.Name = "RegularReportCC3"
        Me.RegularReportCC3.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportCC3.TabIndex = 24
        Me.RegularReportCC3.UseVisualStyleBackColor = True
        '
        'RegularReportCC2
        '
        Me.RegularReportCC2.AutoSize = True
        Me.RegularReportCC2.Location = New System.Drawing.Point(496, 101)
        Me.RegularReportCC2.Name = "RegularReportCC2"
        Me.RegularReportCC2.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportCC2.TabIndex = 23
        Me.RegularReportCC2.UseVisualStyleBackColor = True
        '
        'RegularReportCC1
        '
        Me.RegularReportCC1.AutoSize = True
        Me.RegularReportCC1.Location = New System.Drawing.Point(496, 62)
        Me.RegularReportCC1.Name = "RegularReportCC1"
        Me.RegularReportCC1.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportCC1.TabIndex = 22
        Me.RegularReportCC1.UseVisualStyleBackColor = True
        '
        'RegularReportTo3
        '
        Me.RegularReportTo3.AutoSize = True
        Me.RegularReportTo3.Location = New System.Drawing.Point(466, 142)
        Me.RegularReportTo3.Name = "RegularReportTo3"
        Me.RegularReportTo3.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportTo3.TabIndex = 21
        Me.RegularReportTo3.UseVisualStyleBackColor = True
        '
        'RegularReportTo2
        '
        Me.RegularReportTo2.AutoSize = True
        Me.RegularReportTo2.Location = New System.Drawing.Point(466, 101)
        Me.RegularReportTo2.Name = "RegularReportTo2"
        Me.RegularReportTo2.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportTo2.TabIndex = 20
        Me.RegularReportTo2.UseVisualStyleBackColor = True
        '
        'RegularReportTo1
        '
        Me.RegularReportTo1.AutoSize = True
        Me.RegularReportTo1.Location = New System.Drawing.Point(466, 62)
        Me.RegularReportTo1.Name = "RegularReportTo1"
        Me.RegularReportTo1.Size = New System.Drawing.Size(15, 14)
        Me.RegularReportTo1.TabIndex = 18
        Me.RegularReportTo1.UseVisualStyleBackColor = True
        '
        'ToEmail3TextBox
        '
        Me.ToEmail3TextBox.Location = New System.Drawing.Point(287, 139)
        Me.ToEmail3TextBox.Name = "ToEmail3TextBox"
        Me.ToEmail3TextBox.Size = New System.Drawing.Size(138, 20)
        Me.ToEmail3TextBox.TabIndex = 17
        '
        'ToEmail3Label
        '
        Me.ToEmail3Label.AutoSize = True
        Me.ToEmail3Label.Location = New System.Drawing.Point(287, 122)
        Me.ToEmail3Label.Name = "ToEmail3Label"
        Me.ToEmail3Label.Size = New System.Drawing.Size(105, 13)
        Me.ToEmail3Label.TabIndex = 16
        Me.ToEmail3Label.Text = "DoD 3rd Email Address"
        '
        'ToEmail2TextBox
        '
        Me.ToEmail2TextBox.Location = New System.Drawing.Point(287, 98)
        Me.ToEmail2TextBox.Name = "ToEmail2TextBox"
        Me.ToEmail2TextBox.Size = New System.Drawing.Size(138, 20)
        Me.ToEmail2TextBox.TabIndex = 15
        '
        'ToEmail2Label
        '
        Me.ToEmail2Label.AutoSize = True
        Me.ToEmail2Label.Location = New System.Drawing.Point(287, 81)
        Me.ToEmail2Label.Name = "ToEmail2Label"
        Me.ToEmail2Label.Size = New System.Drawing.Size(105, 13)
        Me.ToEmail2Label.TabIndex = 14
        Me.ToEmail2Label.Text = "DoD 2nd Email Address"
        '
        'SettingsDoneButton
        '
        Me.SettingsDoneButton.Image = My.Resources.Resources.SaveIcon
        Me.SettingsDoneButton.Location = New System.Drawing.Point(743, 127)
        Me.SettingsDoneButton.Name = "SettingsDoneButton"
        Me.SettingsDoneButton.Size = New System.Drawing.Size(42, 32)
        Me.SettingsDoneButton.TabIndex = 13
        Me.SettingsDoneButton.UseVisualStyleBackColor = True
        '
        'SMTPTestButton
        '
        Me.SMTPTestButton.BackColor = System.Drawing.SystemColors.Control
        Me.SMTPTestButton.Image = My.Resources.Resources.TestIcon
        Me.SMTPTestButton.Location = New System.Drawing.Point(629, 75)
        Me.SMTPTestButton.Name = "SMTPTestButton"
        Me.SMTPTestButton.Size = New System.Drawing.Size(42, 32)
        Me.SMTPTestButton.TabIndex = 12
        Me.SMTPTestButton.UseVisualStyleBackColor = False
        '
        'SMTPPortTextBox
        '
        Me.SMTPPortTextBox.Location = New System.Drawing.Point(101, 60)
        Me.SMTPPortTextBox.Name = "SMTPPortTextBox"
        Me.SMTPPortTextBox.Size = New System.Drawing.Size(59, 20)
        Me.SMTPPortTextBox.TabIndex = 11
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(18, 63)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(26, 13)
        Me.PortLabel.TabIndex = 10
        Me.PortLabel.Text = "Port"
        '
        'ToEmail1TextBox
        '
        Me.ToEmail1TextBox.Location = New System.Drawing.Point(287, 59)
        Me.ToEmail1TextBox.Name = "ToEmail1TextBox"
        Me.ToEmail1TextBox.Size = New System.Drawing.Size(138, 20)
        Me.ToEmail1TextBox.TabIndex = 9
        '
        'ToEmail1Label
        '
        Me.ToEmail1Label.AutoSize = True
        Me.ToEmail1Label.Location = New System.Drawing.Point(287, 42)
        Me.ToEmail1Label.Name = "ToEmail1Label"
        Me.ToEmail1Label.Size = New System.Drawing.Size(105, 13)
        Me.ToEmail1Label.TabIndex = 8
        Me.ToEmail1Label.Text = "DoD 1st Email Address"
        '
        'SMTPUserLabel
        '
        Me.SMTPUserLabel.AutoSize = True
        Me.SMTPUserLabel.Location = New System.Drawing.Point(18, 85)
        Me.SMTPUserLabel.Name = "SMTPUserLabel"
        Me.SMTPUserLabel.Size = New System.Drawing.Size(57, 13)
        Me.SMTPUserLabel.TabIndex = 7
        Me.SMTPUserLabel.Text = "SMTP User"
        '
        'SMTPUserTextBox
        '
        Me.SMTPUserTextBox.Location = New System.Drawing.Point(101, 82)
        Me.SMTPUserTextBox.Name = "SMTPUserTextBox"
        Me.SMTPUserTextBox.Size = New System.Drawing.Size(138, 20)
        Me.SMTPUserTextBox.TabIndex = 6
        '
        'SMTPPasswordTextBox
        '
        Me.SMTPPasswordTextBox.Location = New System.Drawing.Point(101, 104)
        Me.SMTPPasswordTextBox.Name = "SMTPPasswordTextBox"
        Me.SMTPPasswordTextBox.Size = New System.Drawing.Size(138, 20)
        Me.SMTPPasswordTextBox.TabIndex = 5
        Me.SMTPPasswordTextBox.UseSystemPasswordChar = True
        '
        'FromEmailTextbox
        '
        Me.FromEmailTextbox.Location = New System.Drawing.Point(21, 145)
        Me.FromEmailTextbox.Name = "FromEmailTextbox"
        Me.FromEmailTextbox.Size = New System.Drawing.Size(138, 20)
        Me.FromEmailTextbox.TabIndex = 2
        '
        'EmailSMTPTextBox
        '
        Me.EmailSMTPTextBox.Location = New System.Drawing.Point(101, 36)
        Me.EmailSMTPTextBox.Name = "EmailSMTPTextBox"
        Me.EmailSMTPTextBox.Size = New System.Drawing.Size(138, 20)
        Me.EmailSMTPTextBox.TabIndex = 3
        '
        'RegularReportFrequency
        '
        Me.RegularReportFrequency.FormattingEnabled = True
        Me.RegularReportFrequency.Location = New System.Drawing.Point(579, 18)
        Me.RegularReportFrequency.Name = "RegularReportFrequency"
        Me.RegularReportFrequency.Size = New System.Drawing.Size(138, 21)
        Me.RegularReportFrequency.TabIndex = 1
        '
        'SMTPLabel
        '
        Me.SMTPLabel.AutoSize = True
        Me.SMTPLabel.Location = New System.Drawing.Point(18, 43)
        Me.SMTPLabel.Name = "SMTPLabel"
        Me.SMTPLabel.Size = New System.Drawing.Size(71, 13)
        Me.SMTPLabel.TabIndex = 4
        Me.SMTPLabel.Text = "Email Address"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(18, 107)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(53, 13)
        Me.PasswordLabel.TabIndex = 1
        Me.PasswordLabel.Text = "Password"
        '
        'FromAddressLabel
        '
        Me.FromAddressLabel.AutoSize = True
        Me.FromAddressLabel.Location = New System.Drawing.Point(18, 129)
        Me.FromAddressLabel.Name = "FromAddressLabel"
        Me.FromAddressLabel.Size = New System.Drawing.Size(99, 13)
        Me.FromAddressLabel.TabIndex = 1
        Me.FromAddressLabel.Text = "Email Address From"
        '
        'QuantityOfItemsDisplay
        '
        Me.QuantityOfItemsDisplay.AutoSize = True
        Me.QuantityOfItemsDisplay.BackColor = System.Drawing.Color.White
        Me.QuantityOfItemsDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QuantityOfItemsDisplay.Location = New System.Drawing.Point(40, 9)
        Me.QuantityOfItemsDisplay.MinimumSize = New System.Drawing.Size(45, 0)
        Me.QuantityOfItemsDisplay.Name = "QuantityOfItemsDisplay"
        Me.QuantityOfItemsDisplay.Size = New System.Drawing.Size(45, 15)
        Me.QuantityOfItemsDisplay.TabIndex = 1
        Me.QuantityOfItemsDisplay.Text = "0"
        '
        'DatagridPanel
        '
        Me.DatagridPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DatagridPanel.Controls.Add(Me.FrequencyComboBox)
        Me.DatagridPanel.Controls.Add(Me.SettingsButton)
        Me.DatagridPanel.Controls.Add(Me.EditButton)
        Me.DatagridPanel.Controls.Add(Me.FrequencyButton)
        Me.DatagridPanel.Controls.Add(Me.AddButton)
        Me.DatagridPanel.Controls.Add(Me.GridTitlePanel)
        Me.DatagridPanel.Controls.Add(Me.DataGridView1)
        Me.DatagridPanel.Location = New System.Drawing.Point(12, 105)
        Me.DatagridPanel.Name = "DatagridPanel"
        Me.DatagridPanel.Size = New System.Drawing.Size(848, 238)
        Me.DatagridPanel.TabIndex = 1
        '
        'SettingsButton
        '
        Me.SettingsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.SettingsButton.Image = My.Resources.Resources.SettingsIcon
        Me.SettingsButton.Location = New System.Drawing.Point(780, 4)
        Me.SettingsButton.Name = "SettingsButton"
        Me.SettingsButton.Size = New System.Drawing.Size(42, 32)
        Me.SettingsButton.TabIndex = 10
        Me.SettingsButton.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.Image = My.Resources.Resources.EditIcon
        Me.EditButton.Location = New System.Drawing.Point(72, 4)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(42, 32)
        Me.EditButton.TabIndex = 9
        Me.EditButton.UseVisualStyleBackColor = True
        Me.EditButton.Visible = False
        '
        'AddButton
        '
        Me.AddButton.Image = My.Resources.Resources.AddIcon
        Me.AddButton.Location = New System.Drawing.Point(17, 4)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(42, 32)
        Me.AddButton.TabIndex = 8
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'GridTitlePanel
        '
        Me.GridTitlePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GridTitlePanel.Controls.Add(Me.SmallEyePictureBox)
        Me.GridTitlePanel.Controls.Add(Me.QuantityOfItemsDisplay)
        Me.GridTitlePanel.Location = New System.Drawing.Point(344, 4)
        Me.GridTitlePanel.Name = "GridTitlePanel"
        Me.GridTitlePanel.Size = New System.Drawing.Size(106, 31)
        Me.GridTitlePanel.TabIndex = 7
        '
        'SmallEyePictureBox
        '
        Me.SmallEyePictureBox.Image = My.Resources.Resources.WatchItLogo
        Me.SmallEyePictureBox.Location = New System.Drawing.Point(4, 2)
        Me.SmallEyePictureBox.Name = "SmallEyePictureBox"
        Me.SmallEyePictureBox.Size = New System.Drawing.Size(30, 24)
        Me.SmallEyePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.SmallEyePictureBox.TabIndex = 8
        Me.SmallEyePictureBox.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(17, 40)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.LightBlue
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.ShowCellErrors = False
        Me.DataGridView1.ShowEditingIcon = False
        Me.DataGridView1.ShowRowErrors = False
        Me.DataGridView1.Size = New System.Drawing.Size(805, 177)
        Me.DataGridView1.TabIndex = 0
        '
        'NotifyIcon
        '
        Me.NotifyIcon.BalloonTipText = "Click here to open the WatchIt window,double-click here to exit WatchIt"
        Me.NotifyIcon.BalloonTipTitle = "WatchIt closed"
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "Watch It"
        Me.NotifyIcon.Visible = True
        '
        'DataSet
        '
        Me.DataSet.DataSetName = "WatchItDataSet"
        '
        'AddEditPanel
        '
        Me.AddEditPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AddEditPanel.Controls.Add(Me.AlertAbsenseCheckBox)
        Me.AddEditPanel.Controls.Add(Me.NamePictureBox)
        Me.AddEditPanel.Controls.Add(Me.RepeatPictureBox)
        Me.AddEditPanel.Controls.Add(Me.AttachPictureBox)
        Me.AddEditPanel.Controls.Add(Me.AlertPictureBox)
        Me.AddEditPanel.Controls.Add(Me.EmailPictureBox)
        Me.AddEditPanel.Controls.Add(Me.FileFolderPictureBox)
        Me.AddEditPanel.Controls.Add(Me.RepeatPeriodComboBox)
        Me.AddEditPanel.Controls.Add(Me.ItemEmail3)
        Me.AddEditPanel.Controls.Add(Me.ItemEmail2)
        Me.AddEditPanel.Controls.Add(Me.ItemEmail1)
        Me.AddEditPanel.Controls.Add(Me.SendContentTextBox)
        Me.AddEditPanel.Controls.Add(Me.DeleteItemButton)
        Me.AddEditPanel.Controls.Add(Me.NameTextBox)
        Me.AddEditPanel.Controls.Add(Me.CancelItemButton)
        Me.AddEditPanel.Controls.Add(Me.SaveItemButton)
        Me.AddEditPanel.Controls.Add(Me.AlertPeriodComboBox)
        Me.AddEditPanel.Controls.Add(Me.FilePathTextBox)
        Me.AddEditPanel.Controls.Add(Me.FileSendContent)
        Me.AddEditPanel.Location = New System.Drawing.Point(31, 359)
        Me.AddEditPanel.Name = "AddEditPanel"
        Me.AddEditPanel.Size = New System.Drawing.Size(805, 177)
        Me.AddEditPanel.TabIndex = 2
        '
        'AlertAbsenseCheckBox
        '
        Me.AlertAbsenseCheckBox.AutoSize = True
        Me.AlertAbsenseCheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AlertAbsenseCheckBox.Location = New System.Drawing.Point(496, 89)
        Me.AlertAbsenseCheckBox.Name = "AlertAbsenseCheckBox"
        Me.AlertAbsenseCheckBox.Size = New System.Drawing.Size(98, 17)
        Me.AlertAbsenseCheckBox.TabIndex = 23
        Me.AlertAbsenseCheckBox.Text = "Alert Absence"
        Me.AlertAbsenseCheckBox.UseVisualStyleBackColor = True
        '
        'NamePictureBox
        '
        Me.NamePictureBox.Image = My.Resources.Resources.WatchItLogo
        Me.NamePictureBox.Location = New System.Drawing.Point(69, 2)
        Me.NamePictureBox.Name = "NamePictureBox"
        Me.NamePictureBox.Size = New System.Drawing.Size(40, 40)
        Me.NamePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.NamePictureBox.TabIndex = 22
        Me.NamePictureBox.TabStop = False
        '
        'RepeatPictureBox
        '
        Me.RepeatPictureBox.Image = My.Resources.Resources.TimeIcon
        Me.RepeatPictureBox.Location = New System.Drawing.Point(629, 82)
        Me.RepeatPictureBox.Name = "RepeatPictureBox"
        Me.RepeatPictureBox.Size = New System.Drawing.Size(26, 26)
        Me.RepeatPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.RepeatPictureBox.TabIndex = 21
        Me.RepeatPictureBox.TabStop = False
        '
        'AttachPictureBox
        '
        Me.AttachPictureBox.Image = My.Resources.Resources.AttachmentIcon
        Me.AttachPictureBox.Location = New System.Drawing.Point(78, 112)
        Me.AttachPictureBox.Name = "AttachPictureBox"
        Me.AttachPictureBox.Size = New System.Drawing.Size(26, 26)
        Me.AttachPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.AttachPictureBox.TabIndex = 20
        Me.AttachPictureBox.TabStop = False
        '
        'AlertPictureBox
        '
        Me.AlertPictureBox.Image = My.Resources.Resources.CalenderIcon
        Me.AlertPictureBox.Location = New System.Drawing.Point(78, 80)
        Me.AlertPictureBox.Name = "AlertPictureBox"
        Me.AlertPictureBox.Size = New System.Drawing.Size(26, 26)
        Me.AlertPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.AlertPictureBox.TabIndex = 19
        Me.AlertPictureBox.TabStop = False
        '
        'EmailPictureBox
        '
        Me.EmailPictureBox.Image = My.Resources.Resources.EmailIcon
        Me.EmailPictureBox.Location = New System.Drawing.Point(261, 82)
        Me.EmailPictureBox.Name = "EmailPictureBox"
        Me.EmailPictureBox.Size = New System.Drawing.Size(30, 29)
        Me.EmailPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.EmailPictureBox.TabIndex = 18
        Me.EmailPictureBox.TabStop = False
        '
        'FileFolderPictureBox
        '
        Me.FileFolderPictureBox.Image = My.Resources.Resources.FileIcon2
        Me.FileFolderPictureBox.Location = New System.Drawing.Point(78, 47)
        Me.FileFolderPictureBox.Name = "FileFolderPictureBox"
        Me.FileFolderPictureBox.Size = New System.Drawing.Size(26, 26)
        Me.FileFolderPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.FileFolderPictureBox.TabIndex = 17
        Me.FileFolderPictureBox.TabStop = False
        '
        'RepeatPeriodComboBox
        '
        Me.RepeatPeriodComboBox.FormattingEnabled = True
        Me.RepeatPeriodComboBox.Location = New System.Drawing.Point(664, 85)
        Me.RepeatPeriodComboBox.Name = "RepeatPeriodComboBox"
        Me.RepeatPeriodComboBox.Size = New System.Drawing.Size(121, 21)
        Me.RepeatPeriodComboBox.TabIndex = 15
        '
        'ItemEmail3
        '
        Me.ItemEmail3.AutoSize = True
        Me.ItemEmail3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ItemEmail3.Location = New System.Drawing.Point(380, 89)
        Me.ItemEmail3.Name = "ItemEmail3"
        Me.ItemEmail3.Size = New System.Drawing.Size(32, 17)
        Me.ItemEmail3.TabIndex = 14
        Me.ItemEmail3.Text = "3"
        Me.ItemEmail3.UseVisualStyleBackColor = True
        '
        'ItemEmail2
        '
        Me.ItemEmail2.AutoSize = True
        Me.ItemEmail2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ItemEmail2.Location = New System.Drawing.Point(335, 89)
        Me.ItemEmail2.Name = "ItemEmail2"
        Me.ItemEmail2.Size = New System.Drawing.Size(32, 17)
        Me.ItemEmail2.TabIndex = 13
        Me.ItemEmail2.Text = "2"
        Me.ItemEmail2.UseVisualStyleBackColor = True
        '
        'ItemEmail1
        '
        Me.ItemEmail1.AutoSize = True
        Me.ItemEmail1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ItemEmail1.Location = New System.Drawing.Point(293, 89)
        Me.ItemEmail1.Name = "ItemEmail1"
        Me.ItemEmail1.Size = New System.Drawing.Size(32, 17)
        Me.ItemEmail1.TabIndex = 12
        Me.ItemEmail1.Text = "1"
        Me.ItemEmail1.UseVisualStyleBackColor = True
        '
        'SendContentTextBox
        '
        Me.SendContentTextBox.Location = New System.Drawing.Point(150, 117)
        Me.SendContentTextBox.Name = "SendContentTextBox"
        Me.SendContentTextBox.Size = New System.Drawing.Size(635, 20)
        Me.SendContentTextBox.TabIndex = 10
        Me.SendContentTextBox.Visible = False
        '
        'DeleteItemButton
        '
        Me.DeleteItemButton.Image = My.Resources.Resources.DeleteIcon
        Me.DeleteItemButton.Location = New System.Drawing.Point(18, 138)
        Me.DeleteItemButton.Name = "DeleteItemButton"
        Me.DeleteItemButton.Size = New System.Drawing.Size(42, 32)
        Me.DeleteItemButton.TabIndex = 9
        Me.DeleteItemButton.UseVisualStyleBackColor = True
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(119, 15)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(199, 20)
        Me.NameTextBox.TabIndex = 8
        '
        'CancelItemButton
        '
        Me.CancelItemButton.Image = My.Resources.Resources.BackIcon
        Me.CancelItemButton.Location = New System.Drawing.Point(383, 141)
        Me.CancelItemButton.Name = "CancelItemButton"
        Me.CancelItemButton.Size = New System.Drawing.Size(42, 32)
        Me.CancelItemButton.TabIndex = 6
        Me.CancelItemButton.UseVisualStyleBackColor = True
        '
        'SaveItemButton
        '
        Me.SaveItemButton.Image = My.Resources.Resources.SaveIcon
        Me.SaveItemButton.Location = New System.Drawing.Point(743, 141)
        Me.SaveItemButton.Name = "SaveItemButton"
        Me.SaveItemButton.Size = New System.Drawing.Size(42, 32)
        Me.SaveItemButton.TabIndex = 5
        Me.SaveItemButton.UseVisualStyleBackColor = True
        '
        'AlertPeriodComboBox
        '
        Me.AlertPeriodComboBox.FormattingEnabled = True
        Me.AlertPeriodComboBox.Location = New System.Drawing.Point(119, 85)
        Me.AlertPeriodComboBox.Name = "AlertPeriodComboBox"
        Me.AlertPeriodComboBox.Size = New System.Drawing.Size(121, 21)
        Me.AlertPeriodComboBox.TabIndex = 4
        '
        'FilePathTextBox
        '
        Me.FilePathTextBox.Location = New System.Drawing.Point(119, 53)
        Me.FilePathTextBox.Name = "FilePathTextBox"
        Me.FilePathTextBox.Size = New System.Drawing.Size(666, 20)
        Me.FilePathTextBox.TabIndex = 3
        '
        'FileSendContent
        '
        Me.FileSendContent.AutoSize = True
        Me.FileSendContent.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FileSendContent.Location = New System.Drawing.Point(119, 118)
        Me.FileSendContent.Name = "FileSendContent"
        Me.FileSendContent.Size = New System.Drawing.Size(15, 14)
        Me.FileSendContent.TabIndex = 2
        Me.FileSendContent.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'TestButtonColourTimer
        '
        Me.TestButtonColourTimer.Interval = 3000
        '
        'CheckingTimer
        '
        Me.CheckingTimer.Interval = 60000
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'WatchIt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 742)
        Me.Controls.Add(Me.SettingsPanel)
        Me.Controls.Add(Me.AddEditPanel)
        Me.Controls.Add(Me.DatagridPanel)
        Me.Controls.Add(Me.ConfigPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "WatchIt"
        Me.Text = "Watch It"
        Me.ConfigPanel.ResumeLayout(False)
        Me.EmailPanel.ResumeLayout(False)
        Me.LicensePanel.ResumeLayout(False)
        Me.LicensePanel.PerformLayout()
        CType(Me.IconLogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingsPanel.ResumeLayout(False)
        Me.SettingsPanel.PerformLayout()
        CType(Me.DownloadServerSettingsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerSettingsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingsMailPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportFrequencyPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingsPeoplePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MailSettingPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DatagridPanel.ResumeLayout(False)
        Me.GridTitlePanel.ResumeLayout(False)
        Me.GridTitlePanel.PerformLayout()
        CType(Me.SmallEyePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AddEditPanel.ResumeLayout(False)
        Me.AddEditPanel.PerformLayout()
        CType(Me.NamePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepeatPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AttachPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AlertPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FileFolderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
