' Declares the state and controls of a Windows Forms window as public or friend fields that the
' other parts of this partial class share: status flags, licence text, mail server settings,
' recipient arrays, a check frequency and the designer's panels, grids, dialogs and timers. The
' constructor must run InitializeComponent before any control field is used. Dispose releases the
' component container before handing off to the base form.
Namespace WatchIt
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These Boolean flags start False and are plain public fields, so any code holding the form
    ''' can read or change them without any locking.
    ''' </summary>
    Public HotKeysReady As Boolean = False
    Public AppMinimised As Boolean = False
    Public ThisAppPath As String
    Public DoneLoading As Boolean = False
    Public SettingsDisplayed As Boolean = False
    Public SaveDoc As Xml.XmlDocument
    Public ConfigFileExistedOnStartup As Boolean = False

    ''' <summary>
    ''' Three licence fields start as literal text that repeats part of their own names, while the
    ''' company name and issue date start empty, so code can tell the two groups apart before real
    ''' values are loaded.
    ''' </summary>
    Public ThisLicenseID As String = "LicenseID"
    Public ThisLicType As String = "LicType"
    Public ThisHardwareID As String = "HardwareID"
    Public ThisCoName As String = ""
    Public DateLicenseIssued As String = ""

    ''' <summary>
    ''' String fields without an initializer start as Nothing, not empty, so callers must handle
    ''' Nothing until settings are read.
    ''' </summary>
    Public SMTPServerAddress As String
    Public SMTPUserName As String
    Public SMTPPassword As String
    ''' <summary>
    ''' The port stays 0 until a configured value is assigned.
    ''' </summary>
    Public SMTPPort As Integer = 0
    Public FromEmailAddress As String
    Public ToEmail1Address As String
    Public ToEmail2Address As String
    Public ToEmail3Address As String
    Public RegularReportString As String
    ''' <summary>
    ''' An unassigned DateTime holds DateTime.MinValue, so this reads as the earliest possible time
    ''' until a send is recorded.
    ''' </summary>
    Public RegularReportLastSent As DateTime
    Public DataConfigPath As String
    Public AddEditModeIsEdit As Boolean
    ''' <summary>
    ''' In Visual Basic, (100) is the upper bound, so each of these arrays has 101 slots, indices 0
    ''' to 100, and unfilled slots hold Nothing.
    ''' </summary>
    Public EmailTo(100) As String
    Public EmailToCC(100) As String
    Public EmailToBCC(100) As String
    Public FrequencyMinutes As Long

    Public IsRunningCheckSequence As Boolean = False

    Public FilePassingToAdd As String = ""
    Public LanguageQuitAskTitle As String
    Public LanguageQuitAskText As String

    Public ThisWatchedFileIsFolder As Boolean = False

    ''' <summary>
    ''' InitializeComponent creates the controls, so the WithEvents fields stay Nothing until it
    ''' returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, and managed objects such
            ' as the container are left alone. The Nothing check covers a form whose container was
            ' never created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new instance moves
    ''' those handlers to it. Friend keeps the controls visible only within this assembly.
    ''' </summary>
    Friend WithEvents ConfigPanel As System.Windows.Forms.Panel
    Friend WithEvents EmailPanel As System.Windows.Forms.Panel
    Friend WithEvents FromAddressLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SMTPLabel As System.Windows.Forms.Label
    Friend WithEvents EmailSMTPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FromEmailTextbox As System.Windows.Forms.TextBox
    Friend WithEvents DatagridPanel As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RegularReportFrequency As System.Windows.Forms.ComboBox
    Friend WithEvents QuantityOfItemsDisplay As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents DataSet As System.Data.DataSet
    Friend WithEvents SettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents GridTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents AddEditPanel As System.Windows.Forms.Panel
    Friend WithEvents SaveItemButton As System.Windows.Forms.Button
    Friend WithEvents AlertPeriodComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileSendContent As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CancelItemButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents SMTPPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToEmail1Label As System.Windows.Forms.Label
    Friend WithEvents SMTPUserLabel As System.Windows.Forms.Label
    Friend WithEvents SMTPUserTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SMTPPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents ToEmail1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents SMTPTestButton As System.Windows.Forms.Button
    Friend WithEvents TestButtonColourTimer As System.Windows.Forms.Timer
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SettingsButton As System.Windows.Forms.Button
    Friend WithEvents SettingsDoneButton As System.Windows.Forms.Button
    Friend WithEvents FrequencyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FrequencyButton As System.Windows.Forms.Button
    Friend WithEvents NamePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DownloadServerSettingsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AlertAbsenseCheckBox As System.Windows.Forms.CheckBox

End Class
End Namespace
