#Region "Imports"

Imports System.Net.Mail
Imports System.IO
Imports Microsoft.Win32
Imports System.Net
Imports System.Xml
Imports System.Management

#End Region

Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

#Region "declarations"

#End Region

#Region "subs"

    ''' <summary>
    ''' Every row in HistoryData gets the same three flags cleared, because the tests read the
    ''' shared ToEmail1Address to ToEmail3Address fields and not any row value. An empty address
    ''' turns off its EmailN column in all rows.
    ''' </summary>
    Private Sub DisableEmptyRecipients()

        Dim IsDBNull As Boolean = False

        ' With no rows the loop body never runs, so the flag stays False and nothing is saved.
        For i As Integer = 1 To DataSet.Tables("HistoryData").Rows.Count

            If ToEmail1Address Is DBNull.Value Or ToEmail1Address = "" Then
                DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("Email1") = False
                IsDBNull = True
            End If

            If ToEmail2Address Is DBNull.Value Or ToEmail2Address = "" Then
                DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("Email2") = False
                IsDBNull = True
            End If

            If ToEmail3Address Is DBNull.Value Or ToEmail3Address = "" Then
                DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("Email3") = False
                IsDBNull = True
            End If

        Next

        ' The file is rewritten whenever any address is empty and at least one row exists, even if
        ' those EmailN columns were already False.
        If IsDBNull = True Then SaveConfigXml()

    End Sub

    Private Sub SaveConfigXml()

        Try

            ' A fresh document is built on each call. writeXmlTag appends to this shared SaveDoc
            ' field, so it must keep holding this document until SafeSaveXMLFile writes it.
            SaveDoc = New Xml.XmlDocument
            SaveDoc.LoadXml("<WatchItData></WatchItData>")
            ' The declaration goes before the root element, which leaves WatchItData as the
            ' document's LastChild. writeXmlTag relies on that for positions 0 and 1.
            Dim xmlProcessingInstruction As Xml.XmlProcessingInstruction = SaveDoc.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8""")
            SaveDoc.InsertBefore(xmlProcessingInstruction, SaveDoc.ChildNodes.Item(0))

            ' Position 0 appends directly under WatchItData. The count written here equals the
            ' number of ProcessN elements that follow.
            writeXmlTag("NumberOfProcesses", DataSet.Tables("HistoryData").Rows.Count.ToString, 0)
            writeXmlTag("CheckFrequencyMinutes", FrequencyMinutes.ToString, 0)

            For i As Integer = 1 To DataSet.Tables("HistoryData").Rows.Count ' For every row in the table do the following ...

                ' Each ProcessN element must be written at position 0 before its children, because
                ' position 1 appends to the root's last child, which is this element. With two
                ' rows the file holds Process1 and Process2, each with thirteen child tags.
                writeXmlTag("Process" & i, "", 0)
                ' Each tag takes the column named on its line, so the tag names here, not the
                ' column names, are what the saved file contains.
                writeXmlTag("ProcessName", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("name"), 1)
                writeXmlTag("ProcessExeName", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("path"), 1)
                writeXmlTag("OnSuccessTitle", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("SendContentFile"), 1)
                writeXmlTag("OnSuccessBody", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("EmailAlertPeriod"), 1)
                writeXmlTag("OnFailureTitle", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("CheckPeriod"), 1)
                writeXmlTag("OnFailureBody", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("SendContentBit"), 1)
                ' ToString turns a DBNull cell into an empty string, so rows whose values were
                ' cleared still produce every element.
                writeXmlTag("RegularReportTo1", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("Email1").ToString, 1)
                writeXmlTag("RegularReportTo2", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("Email2").ToString, 1)
                writeXmlTag("RegularReportTo3", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("Email3").ToString, 1)
                writeXmlTag("OnSuccessAction", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("EmailUntilAbsense").ToString, 1)
                writeXmlTag("OnFailureAction", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("IsFolder").ToString, 1)
                writeXmlTag("OnRunExit", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("FirstCheckDateTime").ToString, 1)
                writeXmlTag("OnFailureRestartLimit", DataSet.Tables("HistoryData").Rows.Item(i - 1).Item("LastEmailDateTime").ToString, 1)

            Next

        Catch ex As Exception
            ' A failure while building the document returns before the file on disk is touched.
            Exit Sub
        End Try

        Try
            ' Visibility is reset before writing and the file is hidden again afterwards. On a
            ' first save the file does not exist yet, SetAttributes throws, and that error is
            ' ignored.
            Make_File_Visible(DataConfigPath)
        Catch ex As Exception

        End Try

        Try
            ' SafeSaveXMLFile swallows its own save errors, so this line hides the file even when
            ' the write failed.
            SafeSaveXMLFile(SaveDoc, DataConfigPath)
            Make_File_Hidden(DataConfigPath)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub NotifyIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseClick

        ' Clicks while a check pass is running are ignored, so the window is only restored between
        ' passes.
        If IsRunningCheckSequence = False Then RestoreFromTray()

    End Sub

    Private Sub RestoreFromTray()

        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        ' The timer runs only while the form sits in the tray: it is stopped here and restarted by
        ' MinimizeToTray.
        CheckingTimer.Stop()
        Me.ShowInTaskbar = True
        Me.Visible = True
        Me.MaximizeBox = False
        Me.NotifyIcon.Visible = False
        Me.Activate()
        ClearGridSelection()

    End Sub

    Private Sub MinimizeToTray(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Resize fires for every size change, but only minimizing moves the form into the tray.
        If Me.WindowState = FormWindowState.Minimized Then

            Me.ShowInTaskbar = False
            Me.Visible = False
            Me.NotifyIcon.Visible = True

            If IsRunningCheckSequence = False Then StartCheckingTimer()

        End If

    End Sub

    'Sends Email to SMTP server
    Public Function SendEmailFull(ByVal EmailSubjectText As String, ByVal EmailText As String, ByVal ToEmailAddress As String)

        ' The function has no declared return type, so it returns this Boolean as an Object. Any
        ' failure, including a rejected address or a server error, yields False and the exception
        ' is discarded.
        Dim SuccessfulSent As Boolean = False
        Try
            Dim oSmtpClient As New SmtpClient()
            Dim MailMessage As New MailMessage()

            oSmtpClient.UseDefaultCredentials = False
            oSmtpClient.Credentials = New NetworkCredential(SMTPUserName, SMTPPassword)
            ' The port is set without a check, and SmtpClient rejects a zero or negative port with
            ' an exception. An unset SMTPPort therefore makes this function return False, whereas
            ' Send_Email_Simple guards that case.
            oSmtpClient.Port = SMTPPort
            oSmtpClient.EnableSsl = False
            oSmtpClient.Host = SMTPServerAddress

            ' set email caracteristics
            MailMessage = New MailMessage()
            MailMessage.From = New MailAddress(FromEmailAddress, "Watch It!")
            ' The message goes to this one address only; the EmailTo arrays used by
            ' Send_Email_Simple are not read.
            MailMessage.To.Add(ToEmailAddress)
            MailMessage.Subject = EmailSubjectText
            MailMessage.IsBodyHtml = False
            MailMessage.Body = EmailText
            oSmtpClient.Send(MailMessage)

            SuccessfulSent = True

        Catch ex As Exception

        End Try

        Return SuccessfulSent

    End Function

    'Sends Email to SMTP server
    Public Function Send_Email_Simple(ByVal EmailSubjectText As String, ByVal EmailText As String, Optional ByVal AttachmentFile As String = "")

        Dim SuccessfulSent As Boolean = False
        Try
            Dim oSmtpClient As New SmtpClient()
            Dim MailMessage As New MailMessage()

            oSmtpClient.UseDefaultCredentials = False
            oSmtpClient.Credentials = New NetworkCredential(SMTPUserName, SMTPPassword)

            ' With SMTPPort at zero or below, the client keeps its default port of 25.
            If SMTPPort > 0 Then oSmtpClient.Port = SMTPPort

            oSmtpClient.EnableSsl = False
            oSmtpClient.Host = SMTPServerAddress
            ' set email caracteristics
            MailMessage = New MailMessage()
            MailMessage.From = New MailAddress(FromEmailAddress, "Watch It!")

            ' UBound covers the whole array and blank slots are skipped, so the arrays may hold
            ' gaps. If every slot in all three arrays is blank, the message has no recipient, Send
            ' throws, and the function returns False.
            For i = 0 To UBound(EmailTo, 1)
                If EmailTo(i) <> "" Then MailMessage.To.Add(EmailTo(i))
            Next

            For i = 0 To UBound(EmailToCC, 1)
                If EmailToCC(i) <> "" Then MailMessage.CC.Add(EmailToCC(i))
            Next

            For i = 0 To UBound(EmailToBCC, 1)
                If EmailToBCC(i) <> "" Then MailMessage.Bcc.Add(EmailToBCC(i))
            Next
            MailMessage.Subject = EmailSubjectText
            MailMessage.IsBodyHtml = False
            MailMessage.Body = EmailText
            ' A path that does not exist is skipped silently, and the mail is still sent without
            ' an attachment.
            If AttachmentFile <> "" Then
                If File.Exists(AttachmentFile) Then MailMessage.Attachments.Add(New Mail.Attachment(AttachmentFile))
            End If
            oSmtpClient.Send(MailMessage)
            ' Closes the attached file, which Mono's MailMessage.Dispose leaves open.
            MailMessage.Attachments.Dispose()
            oSmtpClient.Dispose()

            SuccessfulSent = True

        Catch ex As Exception

        End Try

        Return SuccessfulSent

    End Function

    Public Sub Make_File_Hidden(ByVal FileToHide)

        ' Hidden is ORed into the current attributes, so any ReadOnly or Archive bits already set
        ' are kept.
        File.SetAttributes(FileToHide, File.GetAttributes(FileToHide) Or FileAttributes.Hidden)

    End Sub

    Public Sub Make_File_Visible(ByVal FileToShow)

        ' Unlike Make_File_Hidden, this replaces every attribute with Archive alone, so ReadOnly
        ' and System are cleared as well as Hidden.
        File.SetAttributes(FileToShow, FileAttributes.Archive)

    End Sub

    Public Sub writeXmlTag(ByVal TagName As String, ByVal TagContents As String, ByVal TagPosition As Integer)

        Dim write As Xml.XmlElement
        write = SaveDoc.CreateElement(TagName)
        write.InnerText = TagContents
        ' TagPosition is the depth below the root: 0 appends to the root, 1 to the root's last
        ' child, and so on down to 3. Any other value creates the element but attaches nothing.
        ' Each depth needs an element already written one level up.
        If TagPosition = 0 Then SaveDoc.LastChild.AppendChild(write)
        If TagPosition = 1 Then SaveDoc.LastChild.LastChild.AppendChild(write)
        If TagPosition = 2 Then SaveDoc.LastChild.LastChild.LastChild.AppendChild(write)
        If TagPosition = 3 Then SaveDoc.LastChild.LastChild.LastChild.LastChild.AppendChild(write)

    End Sub

    Public Sub SafeSaveXMLFile(ByVal ThisXMLDocument As Xml.XmlDocument, ByVal ThisSaveLocation As String)

        Try
            ' The backup name appends ".xml.bak" to the full path, so settings.xml becomes
            ' settings.xml.xml.bak. File.Copy does not overwrite, so if a backup already exists
            ' the copy fails, the error is ignored, and the older backup stays.
            File.Copy(ThisSaveLocation, ThisSaveLocation & ".xml.bak")
        Catch ex As Exception
        End Try

        Try
            Make_File_Visible(ThisSaveLocation)
        Catch ex As Exception
        End Try

        Try
            ThisXMLDocument.Save(ThisSaveLocation)
        Catch ex As Exception
            ' On a failed save the method returns before the delete below, leaving the backup
            ' beside the file so the previous contents can be recovered.
            Exit Sub
        End Try

        'deletes the backup
        Try
            ' The backup is removed only after a successful save.
            File.Delete(ThisSaveLocation & ".xml.bak")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub SettingsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingsButton.Click

        ShowSettingsPanel()

    End Sub

    Private Sub ShowSettingsPanel()

        AddButton.Visible = False
        EditButton.Visible = False
        SettingsButton.Visible = False
        DataGridView1.Visible = False
        HideProcessControls()
        SMTPTestButton.Visible = False
        ' This must be set before UpdateSettingsControls, which does nothing while
        ' SettingsDisplayed is False.
        SettingsDisplayed = True
        UpdateSettingsControls()
        SettingsPanel.Visible = True

    End Sub

    Private Sub HideProcessControls()
        AddEditPanel.Visible = False
        FrequencyComboBox.Visible = False
    End Sub

    Private Sub UpdateSettingsControls()

        Dim AtLeastOneReportChecked As Boolean
        Dim AtLeastOneValidEmailFilledOut As Boolean

        ' The To, CC and BCC boxes of each of the three recipient slots act as one choice among
        ' three. A checked box hides and unchecks the other two, and a slot with no address hides
        ' all three.
        If SettingsDisplayed = True Then

            AtLeastOneReportChecked = False
            AtLeastOneValidEmailFilledOut = False

            'its mainly to verify if there is anything in the textbox from the settings.. if they arent from settings of course there are checked and visible... so, the EMPTY ones we MAKE INVISIBLE!

            If ToEmail1Address = "" Then

                ' A slot with no address has its boxes cleared as well as hidden, so no checked
                ' state survives for it.
                RegularReportTo1.Visible = False
                RegularReportCC1.Visible = False
                RegularReportBCC1.Visible = False
                RegularReportTo1.Checked = False
                RegularReportCC1.Checked = False
                RegularReportBCC1.Checked = False

                ' we include the SMTP testing button at this phase
                SMTPTestButton.Visible = False
            Else
                ' The checks run in To, CC, BCC order, so if several boxes arrive checked the
                ' earliest wins. With To and BCC both checked, the To block unchecks BCC, and the
                ' CC and BCC blocks then do nothing.
                If RegularReportTo1.Checked = True Then
                    RegularReportTo1.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportCC1.Visible = False
                    RegularReportBCC1.Visible = False
                    RegularReportCC1.Checked = False
                    RegularReportBCC1.Checked = False
                End If
                If RegularReportCC1.Checked = True Then
                    RegularReportCC1.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportTo1.Visible = False
                    RegularReportBCC1.Visible = False
                    RegularReportTo1.Checked = False
                    RegularReportBCC1.Checked = False
                End If
                If RegularReportBCC1.Checked = True Then
                    RegularReportBCC1.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportTo1.Visible = False
                    RegularReportCC1.Visible = False
                    RegularReportTo1.Checked = False
                    RegularReportCC1.Checked = False
                End If
                ' All three boxes are offered again only when nothing in the slot is checked.
                If RegularReportTo1.Checked = False And RegularReportCC1.Checked = False And RegularReportBCC1.Checked = False Then
                    RegularReportTo1.Visible = True
                    RegularReportCC1.Visible = True
                    RegularReportBCC1.Visible = True
                End If
            End If

            If ToEmail2Address = "" Then

                RegularReportTo2.Visible = False
                RegularReportCC2.Visible = False
                RegularReportBCC2.Visible = False
                RegularReportTo2.Checked = False
                RegularReportCC2.Checked = False
                RegularReportBCC2.Checked = False

                ' we include the SMTP testing button at this phase
                SMTPTestButton.Visible = False
            Else
                If RegularReportTo2.Checked = True Then
                    RegularReportTo2.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportCC2.Visible = False
                    RegularReportBCC2.Visible = False
                    RegularReportCC2.Checked = False
                    RegularReportBCC2.Checked = False
                End If
                If RegularReportCC2.Checked = True Then
                    RegularReportCC2.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportTo2.Visible = False
                    RegularReportBCC2.Visible = False
                    RegularReportTo2.Checked = False
                    RegularReportBCC2.Checked = False
                End If
                If RegularReportBCC2.Checked = True Then
                    RegularReportBCC2.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportTo2.Visible = False
                    RegularReportCC2.Visible = False
                    RegularReportTo2.Checked = False
                    RegularReportCC2.Checked = False
                End If
                If RegularReportTo2.Checked = False And RegularReportCC2.Checked = False And RegularReportBCC2.Checked = False Then
                    RegularReportTo2.Visible = True
                    RegularReportCC2.Visible = True
                    RegularReportBCC2.Visible = True
                End If
            End If

            If ToEmail3Address = "" Then

                RegularReportTo3.Visible = False
                RegularReportCC3.Visible = False
                RegularReportBCC3.Visible = False
                RegularReportTo3.Checked = False
                RegularReportCC3.Checked = False
                RegularReportBCC3.Checked = False

                ' we include the SMTP testing button at this phase
                SMTPTestButton.Visible = False
            Else
                If RegularReportTo3.Checked = True Then
                    RegularReportTo3.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportCC3.Visible = False
                    RegularReportBCC3.Visible = False
                    RegularReportCC3.Checked = False
                    RegularReportBCC3.Checked = False
                End If
                If RegularReportCC3.Checked = True Then
                    RegularReportCC3.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportTo3.Visible = False
                    RegularReportBCC3.Visible = False
                    RegularReportTo3.Checked = False
                    RegularReportBCC3.Checked = False
                End If
                If RegularReportBCC3.Checked = True Then
                    RegularReportBCC3.Visible = True
                    AtLeastOneReportChecked = True
                    RegularReportTo3.Visible = False
                    RegularReportCC3.Visible = False
                    RegularReportTo3.Checked = False
                    RegularReportCC3.Checked = False
                End If
                If RegularReportTo3.Checked = False And RegularReportCC3.Checked = False And RegularReportBCC3.Checked = False Then
                    RegularReportTo3.Visible = True
                    RegularReportCC3.Visible = True
                    RegularReportBCC3.Visible = True
                End If
            End If

            ' Only a To box counts here. A slot set to CC or BCC alone sets
            ' AtLeastOneReportChecked but leaves the frequency controls hidden.
            If RegularReportTo1.Checked = True Or RegularReportTo2.Checked = True Or RegularReportTo3.Checked = True Then
                AtLeastOneValidEmailFilledOut = True
                ' An empty RegularReportString starts the frequency list at "None".
                If RegularReportString = "" Then RegularReportFrequency.SelectedItem = "None"
                ReportFrequencyPictureBox.Visible = True
                RegularReportFrequency.Visible = True
            Else
                ReportFrequencyPictureBox.Visible = False
                RegularReportFrequency.Visible = False
            End If

            Dim EmailServerSettingsAreFilledOut As Boolean = False
            DownloadServerSettingsPictureBox.Visible = False

            ' All four server fields must be non-empty to show DownloadServerSettingsPictureBox.
            ' The test button further needs some box checked and at least one To box checked.
            If SMTPServerAddress <> "" Then
                If SMTPUserName <> "" Then
                    If SMTPPassword <> "" Then
                        If FromEmailAddress <> "" Then

                            DownloadServerSettingsPictureBox.Visible = True

                            If AtLeastOneReportChecked = True Then
                                If AtLeastOneValidEmailFilledOut = True Then
                                    EmailServerSettingsAreFilledOut = True
                                End If
                            End If

                        End If
                    End If
                End If
            End If

            ' Together these two lines make the button's visibility equal
            ' EmailServerSettingsAreFilledOut, overriding any hiding done above for empty slots.
            ' For example, an empty slot 3 hides the button in its branch, yet with all server
            ' fields set and To1 checked, the first line here shows it again.
            If SMTPTestButton.Visible = False And EmailServerSettingsAreFilledOut = True Then SMTPTestButton.Visible = True
            If SMTPTestButton.Visible = True And EmailServerSettingsAreFilledOut = False Then SMTPTestButton.Visible = False

        End If

    End Sub

#End Region

End Class
End Namespace
