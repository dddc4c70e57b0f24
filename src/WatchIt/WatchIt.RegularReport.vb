' Builds an emailed activity report from the rows of the form's data set and handles the form's
' click, double-click and closing events. SendActivityReport sends only when three checks pass:
' there are rows, SMTP is configured and a report is due. It records the send time in
' RegularReportLastSent only when sending succeeds. The click handlers open web pages carrying
' license values, copy the license key or email a license request, and closing the form needs a
' Yes answer.
Imports System.Management

Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

    REM Preferences

    REM Regular Report Option
    Private Const TBL_Items As String = "HistoryData"
    Private Const Col_Name As String = "name"
    Private Const Col_FirstCheckDateTime As String = "FirstCheckDateTime"
    Private Const Col_Path As String = "path"
    Private Const Col_EmailAlertPeriod As String = "EmailAlertPeriod"
    Private Const Regular_Report_Subject As String = "WatchIt Regular Report"

    REM Language

#Region "Regular Report Email Process"

    ''' <summary>
    ''' The nested checks run in order and stop at the first False. RegularReportLastSent changes
    ''' only when Send_Email_Simple returns True, so a failed send leaves the previous time in
    ''' place.
    ''' </summary>
    Private Sub SendActivityReport()
        Dim ii As Integer
        Dim MailText As String

        If HasDataRows() = True Then
            If IsSmtpConfigured() = True Then
                If IsRegularReportDue() = True Then
                    MailText = "Money Loss Process Performed" & System.Environment.NewLine

                    ' The loop counts from 1, so each row is read at index ii - 1. With zero rows
                    ' the body never runs, and the first check already stops the report.
                    For ii = 1 To DataSet.Tables(TBL_Items).Rows.Count

                        MailText = MailText & System.Environment.NewLine & DataSet.Tables(TBL_Items).Rows(ii - 1).Item(Col_Name)

                        MailText = MailText & System.Environment.NewLine & "Remain for:   "
                        ' DateDiff by Day counts midnights crossed since the first check time:
                        ' 23:00 yesterday to 01:00 today gives 1. A time later than now gives a
                        ' negative count. An item whose file no pass has found yet has a null
                        ' first check time and gets no count.
                        If DataSet.Tables(TBL_Items).Rows(ii - 1).Item(Col_FirstCheckDateTime).ToString <> "" Then MailText = MailText & DateDiff(DateInterval.Day, DataSet.Tables(TBL_Items).Rows(ii - 1).Item(Col_FirstCheckDateTime), Date.Now)
                        ' The "Days" label is added even when the first check time is empty and no
                        ' count was written.
                        MailText = MailText & "   Days" & vbNewLine & vbNewLine & "Config:   "

                        ' ToString turns a DBNull path into an empty string.
                        MailText = MailText & DataSet.Tables(TBL_Items).Rows(ii - 1).Item(Col_Path).ToString & vbNewLine & vbNewLine
                        MailText = MailText & System.Environment.NewLine & "SMS Text:   " & DataSet.Tables(TBL_Items).Rows(ii - 1).Item(Col_EmailAlertPeriod) & "  " & "---------------------------------------------" & vbNewLine

                        MailText = MailText & System.Environment.NewLine

                    Next ii

                    MailText = MailText & System.Environment.NewLine & "-------------------------------------------------------------------------------------------"

                    ' The recipient lists are rebuilt for every report, just before the send.
                    BuildRecipientLists()

                    If Send_Email_Simple(Regular_Report_Subject, MailText, "") = True Then
                        RegularReportLastSent = Date.Now
                    End If

                End If
            End If
        End If
    End Sub

#End Region

#Region "Click And Double Click"

    ''' <summary>
    ''' Any exception from reading the license value or starting the browser is swallowed, so the
    ''' click silently does nothing.
    ''' </summary>
    Private Sub OpenWebsite(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IconLogoPictureBox.Click
        Try
            Dim url As String = "http://www.vendor.example/service/watchit/" & Identity.HardwareInfo.License_Key_Value().ToString
            Process.Start(url)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OpenSupportPage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseButton.Click
        Try
            ' The URL joins the PC license value and the computer name with a slash.
            Dim url As String = "http://www.vendor.example/Customer/Order/" & Identity.HardwareInfo.Get_PC_License().ToString & "/" & System.Windows.Forms.SystemInformation.ComputerName
            Process.Start(url)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Quit Button And Close Event"


    Private Sub ConfirmExit(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any answer other than Yes cancels the close. This applies to every close that raises
        ' FormClosing, not just the quit button.
        If Not MessageBox.Show(LanguageQuitAskText, LanguageQuitAskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "-------------------------Help--------------------------"

    Private Sub CopyLicenseKey(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseKeyBox.Click
        ' Clipboard.SetText throws on an empty string, and nothing here catches it.
        My.Computer.Clipboard.SetText(LicenseKeyBox.Text)
    End Sub

    Private Sub SendSupportEmail(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseKeyBox.DoubleClick
        ' All four SMTP and sender settings must be non-empty. If any is empty, the double-click
        ' does nothing and shows no message.
        If Not SMTPServerAddress = "" Then
            If Not SMTPUserName = "" Then
                If Not SMTPPassword = "" Then
                    If Not FromEmailAddress = "" Then
                        Dim Subject, Body, Raison As String

                        Subject = "Please Generate My License: " & System.Environment.MachineName.ToString

                        ' InputBox returns an empty string on Cancel, and the request email is
                        ' still sent.
                        Raison = InputBox("Enter What For You Need This Computer Lincese Key ? Watchit Type Is?", "Language", "Language Type Is?")

                        Body = "Please Generate My License For Watchit" & System.Environment.NewLine & "Requested From: " & System.Environment.MachineName.ToString

                        ' The machine name appears twice in the body, from Environment.MachineName
                        ' and from SystemInformation.ComputerName.
                        Body = (Body + System.Environment.NewLine + System.Environment.NewLine + LicenseKeyBox.Text.ToString + System.Environment.NewLine + "Raison: " + System.Environment.NewLine + System.Environment.NewLine + "Computer Name is: " + System.Environment.MachineName.ToString + "  " + Identity.HardwareInfo.Get_PC_License().ToString + "  " + System.Windows.Forms.SystemInformation.ComputerName + System.Environment.NewLine + System.Environment.NewLine + "Thank You")

                        ' The text typed into the input box goes as the third argument, not inside
                        ' the body.
                        SendEmailFull(Subject, Body, Raison)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
