' Moves settings between a license file, an XML data configuration and this form.
' LoadLicenseSettings reads a license file under the startup folder with a LicenseGenerator built
' from an embedded resource, and copies each key into the date, ID, SMTP, recipient and report
' fields and the recipient check boxes. GenerateLicenseFile writes that same set of fields back
' with the chosen hardware ID, replacing and hiding the file under ThisAppPath.
' LoadDataSetFromConfig reads a frequency and a task count from the XML at DataConfigPath, appends
' one DataRow per task node to a DataSet table, and shows the table's row count.
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Text
Imports Controls
Imports System.Management
Imports System.IO
Imports System.IO.Ports
Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

    Private Sub LoadLicenseSettings()
        ' LoadLicenseFromFile sits outside any Try, so an unreadable or missing license file
        ' raises an exception to the caller before any field changes.
        Dim Validator As New LicenseGenerator(My.Resources.Secure_FUM)
        Validator.LoadLicenseFromFile(Application.StartupPath & StringTable.TextLookup.GetString(12538))
        Try
            ' Each key is read in its own Try with an empty Catch, so a missing or unconvertible
            ' key leaves only that field at its earlier value while the rest still load.
            DateLicenseIssued = Validator.KeyValueTable(StringTable.TextLookup.GetString(12568)).ToString
        Catch ex As Exception
        End Try
        Try
            ThisLicenseID = Validator.KeyValueTable(StringTable.TextLookup.GetString(12594)).ToString
        Catch ex As Exception
        End Try
        Try
            ThisCoName = Validator.KeyValueTable(StringTable.TextLookup.GetString(12616)).ToString
        Catch ex As Exception
        End Try
        Try
            SMTPServerAddress = Validator.KeyValueTable(StringTable.TextLookup.GetString(12634)).ToString
        Catch ex As Exception
        End Try
        Try
            SMTPUserName = Validator.KeyValueTable(StringTable.TextLookup.GetString(12658)).ToString
        Catch ex As Exception
        End Try
        Try
            SMTPPassword = Validator.KeyValueTable(StringTable.TextLookup.GetString(12678)).ToString
        Catch ex As Exception
        End Try
        Try
            SMTPPort = Validator.KeyValueTable(StringTable.TextLookup.GetString(12698)).ToString
        Catch ex As Exception
        End Try
        Try
            FromEmailAddress = Validator.KeyValueTable(StringTable.TextLookup.GetString(12718)).ToString
        Catch ex As Exception
        End Try
        Try
            ToEmail1Address = Validator.KeyValueTable(StringTable.TextLookup.GetString(12740)).ToString
        Catch ex As Exception
        End Try
        Try
            ' The check boxes take the table value without ToString and rely on VB's implicit
            ' conversion to Boolean. GenerateLicenseFile stores Checked.ToString, giving "True" or
            ' "False" text that converts back. Any other text throws, is swallowed, and the box
            ' keeps its state.
            RegularReportTo1.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12760))
        Catch ex As Exception
        End Try
        Try
            RegularReportCC1.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12788))
        Catch ex As Exception
        End Try
        Try
            RegularReportBCC1.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12820))
        Catch ex As Exception
        End Try
        Try
            ToEmail2Address = Validator.KeyValueTable(StringTable.TextLookup.GetString(12854)).ToString
        Catch ex As Exception
        End Try
        Try
            RegularReportTo2.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12874))
        Catch ex As Exception
        End Try
        Try
            RegularReportCC2.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12902))
        Catch ex As Exception
        End Try
        Try
            RegularReportBCC2.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12934))
        Catch ex As Exception
        End Try
        Try
            ToEmail3Address = Validator.KeyValueTable(StringTable.TextLookup.GetString(12968)).ToString
        Catch ex As Exception
        End Try
        Try
            RegularReportTo3.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(12988))
        Catch ex As Exception
        End Try
        Try
            RegularReportCC3.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(13016))
        Catch ex As Exception
        End Try
        Try
            RegularReportBCC3.Checked = Validator.KeyValueTable(StringTable.TextLookup.GetString(13048))
        Catch ex As Exception
        End Try
        Try
            RegularReportString = Validator.KeyValueTable(StringTable.TextLookup.GetString(13082)).ToString
        Catch ex As Exception
        End Try
        ' This only drops the local reference.
        Validator = Nothing
    End Sub
    Private Sub LoadDataSetFromConfig()

        Dim td As New XmlDocument
        ' Load is not wrapped, so a missing or malformed file at DataConfigPath ends the method
        ' before any row is added.
        td.Load(DataConfigPath)
        Dim BackupDirTasks As XmlNodeList
        Dim BackupDirTaskCount As Integer = 0

        ' Every matching node overwrites BackupDirTaskCount and FrequencyMinutes and resyncs the
        ' combo box, so with several matches the last one decides both values.
        BackupDirTasks = td.SelectNodes(StringTable.TextLookup.GetString(13116))
        For Each BackupDirTaskNode As XmlNode In BackupDirTasks
            ' InnerText is converted implicitly to Integer outside any Try, so a missing count
            ' node (Nothing from SelectSingleNode) or non-numeric text escapes as an exception.
            BackupDirTaskCount = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13128)).InnerText
            Try
                FrequencyMinutes = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13148)).InnerText
                ' A stored 0, or a missing or unreadable node via the Catch, becomes 1 minute.
                If FrequencyMinutes = 0 Then
                    FrequencyMinutes = 1
                End If
            Catch ex As Exception
                'file was just created
                FrequencyMinutes = 1
            End Try

            SyncFrequencyComboBoxToMinutes()
        Next

        If BackupDirTaskCount > 0 Then
            ' Each pass appends x to the base query, so a count of 3 runs three queries with
            ' suffixes 1, 2 and 3. Every node each query matches adds its own row, so duplicates
            ' are all added.
            For x As Integer = 1 To BackupDirTaskCount
                BackupDirTasks = td.SelectNodes(StringTable.TextLookup.GetString(13170) & x)
                For Each BackupDirTaskNode As XmlNode In BackupDirTasks
                    ' NewRow gives a row with the table's columns that stays detached until
                    ' Rows.Add below.
                    Dim dr As DataRow = DataSet.Tables(StringTable.TextLookup.GetString(13194)).NewRow
                    Try
                        ' If the image resource fails to load, the column keeps whatever NewRow
                        ' gave it and the row is still added.
                        dr(StringTable.TextLookup.GetString(13210)) = My.Resources.WatchItLogo
                    Catch ex As Exception
                        'windows unable to load image, bug
                    End Try

                    ' These four values are outside any Try, so a missing node throws and aborts
                    ' the whole load. Rows added for earlier nodes stay in the table.
                    dr(StringTable.TextLookup.GetString(13216)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13228)).InnerText
                    dr(StringTable.TextLookup.GetString(13240)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13252)).InnerText
                    dr(StringTable.TextLookup.GetString(13264)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13288)).InnerText
                    dr(StringTable.TextLookup.GetString(13302)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13334)).InnerText
                    Try
                        ' When the node is missing, the Catch writes False instead.
                        dr(StringTable.TextLookup.GetString(13350)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13370)).InnerText
                    Catch ex As Exception
                        dr(StringTable.TextLookup.GetString(13390)) = False
                    End Try
                    Try
                        ' When this node is missing, the Catch writes True instead.
                        dr(StringTable.TextLookup.GetString(13410)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13438)).InnerText
                    Catch ex As Exception
                        dr(StringTable.TextLookup.GetString(13466)) = True
                    End Try
                    Try
                        ' When this node is missing, the Catch writes a text default from the
                        ' string table.
                        dr(StringTable.TextLookup.GetString(13494)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13520)).InnerText
                    Catch ex As Exception
                        dr(StringTable.TextLookup.GetString(13536)) = StringTable.TextLookup.GetString(13562)
                    End Try
                    Try
                        ' The remaining values are optional. A missing node leaves the column at
                        ' whatever NewRow gave it.
                        dr(StringTable.TextLookup.GetString(13572)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13590)).InnerText
                    Catch ex As Exception
                        'error loading
                    End Try

                    Try
                        dr(StringTable.TextLookup.GetString(13606)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13624)).InnerText
                    Catch ex As Exception
                        'error loading
                    End Try
                    Try
                        dr(StringTable.TextLookup.GetString(13640)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13658)).InnerText
                    Catch ex As Exception
                        'error loading
                    End Try
                    Try
                        dr(StringTable.TextLookup.GetString(13674)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13702)).InnerText
                    Catch ex As Exception
                        'error loading
                    End Try
                    Try
                        dr(StringTable.TextLookup.GetString(13728)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13752)).InnerText
                    Catch ex As Exception
                        'error loading
                    End Try
                    Try
                        dr(StringTable.TextLookup.GetString(13774)) = BackupDirTaskNode.SelectSingleNode(StringTable.TextLookup.GetString(13804)).InnerText
                    Catch ex As Exception
                        'error loading
                    End Try
                    ' The row joins the table only here, after all columns are filled.
                    DataSet.Tables(StringTable.TextLookup.GetString(13832)).Rows.Add(dr)
                Next
            Next

        End If

        ' Nothing clears the table first, so the count includes rows already present before this
        ' call. The Integer is converted implicitly to text.
        QuantityOfItemsDisplay.Text = DataSet.Tables(StringTable.TextLookup.GetString(13848)).Rows.Count
    End Sub
    Private Sub GenerateLicenseFile()

        Dim Validator As New LicenseGenerator(My.Resources.Secure_FUM)
        ' With a configuration present at startup, one lookup value of ThisHardwareID triggers a
        ' fresh GeneratePermanentEncryptedKey result, and any other value is replaced by
        ' GetPreferredHardwareInfo. Without one, the key is always generated.
        If ConfigFileExistedOnStartup = True Then
            'Version 1.4
            If ThisHardwareID = StringTable.TextLookup.GetString(13864) Then
                'no hardware ID was existing in the older version of license so calcualted it
                'version 1.6 this mod
                ThisHardwareID = Identity.HardwareInfo.GeneratePermanentEncryptedKey(True, True, True, False).ToString
            Else
                'either the older version or the newer version
                ThisHardwareID = Identity.HardwareInfo.GetPreferredHardwareInfo().ToString
            End If
        Else
            ThisHardwareID = Identity.HardwareInfo.GeneratePermanentEncryptedKey(True, True, True, False).ToString
            ' Both branches below set HardwareID to ThisHardwareID again, so the file binds to
            ' whichever ID was chosen above.
            Validator.HardwareID = ThisHardwareID
        End If
        ' The same fields LoadLicenseSettings reads are written here in the same order. The check
        ' boxes go in as "True" or "False" text.
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(13916), DateLicenseIssued)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(13942), ThisLicenseID)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(13964), ThisCoName)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(13982), SMTPServerAddress)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14006), SMTPUserName)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14026), SMTPPassword)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14046), SMTPPort)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14066), FromEmailAddress)

        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14088), ToEmail1Address)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14108), RegularReportTo1.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14136), RegularReportCC1.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14168), RegularReportBCC1.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14202), ToEmail2Address)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14222), RegularReportTo2.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14250), RegularReportCC2.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14282), RegularReportBCC2.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14316), ToEmail3Address)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14336), RegularReportTo3.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14364), RegularReportCC3.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14396), RegularReportBCC3.Checked.ToString)
        Validator.AddAdditonalLicenseInformation(StringTable.TextLookup.GetString(14430), RegularReportString)
        ' Hardware binding is on in both branches. Only the evaluation settings differ.
        Validator.Hardware_Enabled = True
        ' In the non-trial branch ThisLicType is also stored as the evaluation time.
        If ThisLicType = StringTable.TextLookup.GetString(14464) Then
            'trial
            Validator.HardwareID = ThisHardwareID
            ' In the trial branch, evaluation is switched off and no other limits are set here.
            Validator.Evaluation_Enabled = False
        Else
            'non trial lic
            Validator.HardwareID = ThisHardwareID
            ' Use-count, expiration and instance limits are turned off, leaving hardware binding
            ' and the day-based evaluation as the settings made here.
            Validator.Individual_Licensing_Behaviour = False
            Validator.Number_Of_Uses_Enabled = False
            Validator.Expiration_Date_Enabled = False
            Validator.Number_Of_Instances_Enabled = False
            Validator.Number_Of_Uses_Enabled = False

            ' The binding uses board, CPU and disk and leaves out the network adapter.
            Validator.HardwareID_Board = True
            Validator.HardwareID_CPU = True
            Validator.HardwareID_HDD = True
            Validator.HardwareID_MAC = False


            'this was already checked here in the licensing process
            Validator.Evaluation_Enabled = True
            Validator.Evaluation_Type = EvaluationType.Trial_Days


            ''NOTE 0 for never running again, but this is only active version of the expired demo, full version supports 0 for actual program execution.
            Validator.Evaluation_Time = ThisLicType 'THIS IS THE MODIFICATION to note days in final application


        End If
        Dim LoadLicPath As String
        ' The outer Try swallows any failure in building the path, creating the file or hiding it,
        ' so the caller gets no sign that no license was written.
        Try
            LoadLicPath = ThisAppPath & StringTable.TextLookup.GetString(14476)
            Try
                ' The delete has its own Try so that a locked or otherwise undeletable old file
                ' does not skip the creation attempt.
                IO.File.Delete(LoadLicPath)
            Catch ex As Exception

            End Try
            Validator.CreateLicenseFile(LoadLicPath)
            Validator = Nothing
            ' Hiding must follow CreateLicenseFile because the file has to exist first.
            Make_File_Hidden(LoadLicPath)
        Catch ex As Exception
        End Try
        Try
            ' DisableEmptyRecipients runs even when writing the file failed, and its own errors
            ' are swallowed too.
            DisableEmptyRecipients()
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
