' Builds and sends alert mails for rows of the HistoryData table, and decides whether a scheduled
' report is due. Both senders read a row by index and compose a subject and body from its columns.
' They then send one message per ticked recipient flag (Email1 to Email3), loading a single
' address into the shared EmailTo array before each call to Send_Email_Simple. Success is recorded
' back in the row: the stale-report path stamps LastEmailDateTime and saves the configuration,
' while the missing-file path sets is_absent_flag. The remaining functions check that SMTP
' settings are filled in and whether the regular report interval has passed since
' RegularReportLastSent.
Imports System.Net.Mail
Imports System.Management
Imports System.Math


Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends the no-update alert for one row. TimeDiff carries a whole number of days as text and
    ''' is converted implicitly wherever it is compared, divided or subtracted. IsReminderAlert only
    ''' swaps the subject line; the body is the same either way.
    ''' </summary>
    Sub Send_Report_Email(ByVal RowNumber As Integer, ByVal TimeDiff As String, ByVal IsReminderAlert As Boolean)

        BuildRecipientLists()
        Dim isItEmailed As Boolean = False
        Dim DaysPlural As Boolean
        Dim LongWeeks As Boolean
        Dim ExtraTillShort As Boolean
        Dim WeekCounter As Integer
        Dim ShortHalfCounter As Integer
        Dim subjectBuild As String = "Document Watch Report - " & DataSet.Tables("HistoryData").Rows(RowNumber).Item("name") & ""

        If IsReminderAlert = True Then
            subjectBuild = "[Reminder] Document Watch Alert - " & DataSet.Tables("HistoryData").Rows(RowNumber).Item("name") & " - No Updates Detected"
        End If

        Dim attachment As String = ""
        ' A file is only attached when the row asks for it and its content file exists.
        If DataSet.Tables("HistoryData").Rows(RowNumber).Item("SendContentBit") = True Then
            If System.IO.File.Exists(DataSet.Tables("HistoryData").Rows(RowNumber).Item("SendContentFile")) Then
                attachment = DataSet.Tables("HistoryData").Rows(RowNumber).Item("SendContentFile").ToString
            End If
        End If
        ' Splits the day count into whole weeks plus leftover days. Under 7 days no week part is
        ' produced, and 14 or more days pluralizes "week". For example, TimeDiff 16 gives
        ' WeekCounter 2 and ShortHalfCounter 2, so the text reads "2 weeks 2 days"; TimeDiff 7
        ' gives "1 week" with no day part.
        LongWeeks = False
        ExtraTillShort = False
        DaysPlural = False
        WeekCounter = 0
        ShortHalfCounter = 0
        If TimeDiff > 6 Then
            LongWeeks = True
            If TimeDiff > 13 Then
                ExtraTillShort = True
            End If
            WeekCounter = Math.Floor(TimeDiff / 7)
        End If

        ShortHalfCounter = TimeDiff - (WeekCounter * 7)
        If ShortHalfCounter > 1 Then DaysPlural = True

        ' The text starts with the row's EmailAlertPeriod on its own line, followed by the week
        ' and day phrase. A TimeDiff of 0 adds neither part, leaving only the period text.
        Dim TimeDiffTotalString As String = "It has been " + vbNewLine & DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") & vbNewLine & ""
        If LongWeeks Then
            TimeDiffTotalString += CType(WeekCounter, String) + " week"
            If ExtraTillShort Then TimeDiffTotalString += "s"
            ' The separating space is added only when a day part follows, so "1 week" gets no
            ' trailing space.
            If ShortHalfCounter > 0 Then
                TimeDiffTotalString += " "
            End If
        End If

        If ShortHalfCounter > 0 Then
            TimeDiffTotalString += CType(ShortHalfCounter, String) + " day"
            If DaysPlural Then TimeDiffTotalString += "s"
        End If

        Dim body As String = TimeDiffTotalString + ". " + vbNewLine + "" + vbNewLine + vbNewLine + "The following files have not been updated recently:" + vbNewLine + vbNewLine

        ' Each ticked recipient gets a separate message. EmailTo is reset to that one address
        ' before every send. LastEmailDateTime is updated if any single send succeeds.
        If DataSet.Tables("HistoryData").Rows(RowNumber).Item("Email1") = True Then
            ' Slots 1 and 2 are blanked so that an address left from an earlier send cannot stay
            ' in the shared array for this one.
            EmailTo(0) = ToEmail1Address
            EmailTo(1) = ""
            EmailTo(2) = ""
            If Send_Email_Simple(subjectBuild, body, attachment) = True Then
                DataSet.Tables("HistoryData").Rows(RowNumber).Item("LastEmailDateTime") = DateTime.Now
                isItEmailed = True
            End If
        End If
        If DataSet.Tables("HistoryData").Rows(RowNumber).Item("Email2") = True Then
            EmailTo(0) = ToEmail2Address
            EmailTo(1) = ""
            EmailTo(2) = ""
            If Send_Email_Simple(subjectBuild, body, attachment) = True Then
                DataSet.Tables("HistoryData").Rows(RowNumber).Item("LastEmailDateTime") = DateTime.Now
                isItEmailed = True
            End If
        End If
        If DataSet.Tables("HistoryData").Rows(RowNumber).Item("Email3") = True Then
            EmailTo(0) = ToEmail3Address
            EmailTo(1) = ""
            EmailTo(2) = ""
            If Send_Email_Simple(subjectBuild, body, attachment) = True Then
                DataSet.Tables("HistoryData").Rows(RowNumber).Item("LastEmailDateTime") = DateTime.Now
                isItEmailed = True
            End If
        End If

        ' Saves only after at least one successful send, so the new LastEmailDateTime is
        ' persisted; if every send fails, nothing is written.
        If isItEmailed Then
            SaveConfigXml()
        End If

    End Sub

    ''' <summary>
    ''' Handles a watched path that has been moved or deleted. When the row's EmailUntilAbsense is
    ''' False, no mail is sent and the row is simply marked absent. Otherwise the row is marked
    ''' absent only if a send succeeds, so a failed send leaves the flag as it was. Unlike the
    ''' report mail, nothing is attached and the configuration is not saved here.
    ''' </summary>
    Sub Send_FileAbsent_Email(ByVal RowNumber As Integer)

        If DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailUntilAbsense") = True Then

            BuildRecipientLists()
            Dim isItEmailed As Boolean = False
            Dim fiErrorFileInfo As System.IO.FileInfo
            Dim subjectBuild As String = "Document Watch Alert - " & DataSet.Tables("HistoryData").Rows(RowNumber).Item("name") & ""

            ' FileInfo is used only to take the parent directory of the missing path for the body
            ' text; building it does not require the file to exist.
            fiErrorFileInfo = New System.IO.FileInfo(DataSet.Tables("HistoryData").Rows(RowNumber).Item("path"))

            Dim body As String = "The file to be touched has been moved or deleted:" + vbNewLine


            body &= DataSet.Tables("HistoryData").Rows(RowNumber).Item("path")


            ' When SendContentBit is False, the body repeats the path and appends its directory
            ' with a trailing backslash; otherwise only the path is repeated.
            If DataSet.Tables("HistoryData").Rows(RowNumber).Item("SendContentBit") = False Then
                body = body + vbNewLine + "" + vbNewLine + "This file was not tested for activity so the original file was reattached:" & DataSet.Tables("HistoryData").Rows(RowNumber).Item("path") & "" & vbNewLine & "" & fiErrorFileInfo.DirectoryName.ToString() & "\"
            Else
                body = body + vbNewLine + "" + vbNewLine + "" & DataSet.Tables("HistoryData").Rows(RowNumber).Item("path") & ""
            End If

            body += vbNewLine + vbNewLine + "The following files to be updated have not been updated recently:" + vbNewLine + vbNewLine + ""


            ' is_absent_flag becomes True if any one of these sends succeeds.
            If DataSet.Tables("HistoryData").Rows(RowNumber).Item("Email1") = True Then
                EmailTo(0) = ToEmail1Address
                EmailTo(1) = ""
                EmailTo(2) = ""
                If Send_Email_Simple(subjectBuild, body, "") = True Then
                    DataSet.Tables("HistoryData").Rows(RowNumber).Item("is_absent_flag") = True
                End If
            End If
            If DataSet.Tables("HistoryData").Rows(RowNumber).Item("Email2") = True Then
                EmailTo(0) = ToEmail2Address
                EmailTo(1) = ""
                EmailTo(2) = ""
                If Send_Email_Simple(subjectBuild, body, "") = True Then
                    DataSet.Tables("HistoryData").Rows(RowNumber).Item("is_absent_flag") = True
                End If
            End If
            If DataSet.Tables("HistoryData").Rows(RowNumber).Item("Email3") = True Then
                EmailTo(0) = ToEmail3Address
                EmailTo(1) = ""
                EmailTo(2) = ""
                If Send_Email_Simple(subjectBuild, body, "") = True Then
                    DataSet.Tables("HistoryData").Rows(RowNumber).Item("is_absent_flag") = True
                End If
            End If
        Else
            DataSet.Tables("HistoryData").Rows(RowNumber).Item("is_absent_flag") = True
        End If

    End Sub

    ''' <summary>
    ''' This returns True when HistoryData has at least one row.
    ''' </summary>
    Private Function HasDataRows()

        ' An empty table gives False. With no declared return type, the Boolean comes back as
        ' Object.
        Dim RowExist As Boolean = False
        If DataSet.Tables("HistoryData").Rows.Count > 0 Then RowExist = True
        Return RowExist

    End Function

    ''' <summary>
    ''' True only when the server, user name, password and sender address are all non-empty; the
    ''' Boolean is returned as Object.
    ''' </summary>
    Private Function IsSmtpConfigured() As Object
        Dim credentialsAreValid As Boolean = True
        If String.IsNullOrEmpty(SMTPServerAddress) Then credentialsAreValid = False
        If String.IsNullOrEmpty(SMTPUserName) Then credentialsAreValid = False
        If String.IsNullOrEmpty(SMTPPassword) Then credentialsAreValid = False
        If String.IsNullOrEmpty(FromEmailAddress) Then credentialsAreValid = False
        Return credentialsAreValid
    End Function


    ''' <summary>
    ''' Decides whether the scheduled report should go out now. Nothing is due unless at least one
    ''' report recipient is both ticked and has an address.
    ''' </summary>
    Private Function IsRegularReportDue() As Object

        Dim RSendIt As Boolean = False
        Dim ReportCount As Boolean = False
        Dim diff As Long

        If RegularReportTo1.Checked And Not String.IsNullOrEmpty(ToEmail1Address) Then ReportCount = True
        If RegularReportTo2.Checked And Not String.IsNullOrEmpty(ToEmail2Address) Then ReportCount = True
        If RegularReportTo3.Checked And Not String.IsNullOrEmpty(ToEmail3Address) Then ReportCount = True

        If ReportCount Then
            ' A RegularReportLastSent equal to Nothing means no report has been sent yet, so any
            ' schedule other than "None" is due at once. Each check is a strict greater-than, so
            ' "Weekly" needs a DateDiff gap of 8 days and "Every Other Day" needs 2.
            If RegularReportLastSent <> Nothing Then
                If RegularReportString = "Every Other Day" Then
                    diff = DateDiff(DateInterval.Day, RegularReportLastSent, DateTime.Now)
                    If diff > 1 Then RSendIt = True
                ElseIf RegularReportString = "Twice a Week" Then
                    diff = DateDiff(DateInterval.Day, RegularReportLastSent, DateTime.Now)
                    If diff > 2 Then RSendIt = True
                ElseIf RegularReportString = "Weekly" Then
                    diff = DateDiff(DateInterval.Day, RegularReportLastSent, DateTime.Now)
                    If diff > 7 Then RSendIt = True
                ElseIf RegularReportString = "Bi-Weekly" Then
                    diff = DateDiff(DateInterval.Day, RegularReportLastSent, DateTime.Now)
                    If diff > 14 Then RSendIt = True
                ElseIf RegularReportString = "Monthly" Then
                    ' Month intervals count calendar-month boundaries, so a report last sent on
                    ' the 31st is due again on the 1st of the next month.
                    diff = DateDiff(DateInterval.Month, RegularReportLastSent, DateTime.Now)
                    If diff > 0 Then
                        RSendIt = True
                    End If
                ElseIf RegularReportString = "Every 5 Minutes" Then
                    ' More than 5 minute boundaries must have passed. A schedule text that matches
                    ' none of these branches leaves RSendIt False.
                    diff = DateDiff(DateInterval.Minute, RegularReportLastSent, DateTime.Now)
                    If diff > 5 Then RSendIt = True
                End If
            Else
                If Not RegularReportString = "None" Then
                    RSendIt = True
                End If
            End If
        End If
        Return RSendIt

    End Function

End Class
End Namespace
