Namespace WatchIt
Partial Class WatchIt
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToEmail3TextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToEmail3Label As System.Windows.Forms.Label
    Friend WithEvents ToEmail2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToEmail2Label As System.Windows.Forms.Label
    Friend WithEvents RegularReportTo3 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportTo2 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportTo1 As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteItemButton As System.Windows.Forms.Button
    Friend WithEvents CheckingTimer As System.Windows.Forms.Timer
    Friend WithEvents BCCLabel As System.Windows.Forms.Label
    Friend WithEvents CCLabel As System.Windows.Forms.Label
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents RegularReportBCC3 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportBCC2 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportBCC1 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportCC3 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportCC2 As System.Windows.Forms.CheckBox
    Friend WithEvents RegularReportCC1 As System.Windows.Forms.CheckBox
    Friend WithEvents SendContentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ItemEmail3 As System.Windows.Forms.CheckBox
    Friend WithEvents ItemEmail2 As System.Windows.Forms.CheckBox
    Friend WithEvents ItemEmail1 As System.Windows.Forms.CheckBox
    Friend WithEvents RepeatPeriodComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents IconLogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ServerSettingsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ReportFrequencyPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SettingsPeoplePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents MailSettingPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SmallEyePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents RepeatPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AttachPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AlertPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents EmailPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FileFolderPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SettingsMailPictureBox As System.Windows.Forms.PictureBox

    Friend WithEvents LicensePanel As System.Windows.Forms.Panel
    Friend WithEvents LicenseButton As System.Windows.Forms.Button
    Friend WithEvents LicenseKeyBox As System.Windows.Forms.TextBox

End Class
End Namespace
