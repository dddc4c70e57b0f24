' Decides, for one row of the HistoryData table held in the form's DataSet, whether a watched
' file's report e-mail is due, and calls Send_Report_Email when it is. FirstCheckDateTime gates
' everything: a DBNull value gives an empty string through ToString, so it ends the check as an
' empty text does. LastEmailDateTime only picks the last argument passed on, False when it is
' DBNull and True otherwise, while the elapsed days are counted from FirstCheckDateTime to the
' current time in every branch. EmailAlertPeriod maps to a fixed day count, and the e-mail goes
' out only when the count is strictly greater than it. The method changes no column of the row
' itself, so whether a later call sends again rests on what Send_Report_Email does with the row.
Imports System.IO
Imports System.IO.Compression
Imports System.Management
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.AccessControl
Imports Microsoft.Win32


Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

#Region "Files - Alarm"


    ''' <summary>
    ''' Checks one row of HistoryData. The row's EmailAlertPeriod label picks a period in days,
    ''' and an e-mail is sent when more whole days than that period have passed since
    ''' FirstCheckDateTime. A label that matches none of the seven texts sends nothing.
    ''' </summary>
    Public Sub Check_Alarm_Reached_For_Monitored_File(RowNumber)

        'If file never checked - no need for alarm , Only when it started to monitored

        If DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime").ToString <> "" Then

            ' Rows whose LastEmailDateTime is DBNull take this branch and send with the last
            ' argument False. All other rows go to the Else branch, which sends True, so both
            ' branches must keep the same thresholds.
            If DataSet.Tables("HistoryData").Rows(RowNumber).Item("LastEmailDateTime") Is DBNull.Value Then
                ' Alarm_Is_Triggered is reused at each level. It first holds whether
                ' EmailAlertPeriod equals a label, then whether the day count beats that label's
                ' threshold, and its final value is neither kept nor returned.
                Dim Alarm_Is_Triggered As Boolean

                ' If date is never checked and file was added to monitoring - It push date to 1970

                Dim Time_Passed_Since_Last_Change As Long
                ' The cell is compared with each text as a whole string, so a label with extra
                ' spaces or other wording matches none of them. Each later label is tried only in
                ' the Else of the one before, so only the first match counts.
                Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Daily Check")
                If Alarm_Is_Triggered = True Then
                    ' The age is measured from FirstCheckDateTime, not LastEmailDateTime. The
                    ' stored value is converted to a Date for DateDiff, so a value that cannot be
                    ' read as a date raises an error here rather than skipping the row.
                    Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                    ' Strictly greater means the period must be passed, not just reached. With
                    ' Daily Check, a row first checked 1 day ago gives 1 > 1, which is false, so
                    ' nothing is sent; at 2 days it sends "2".
                    Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 1
                    If Alarm_Is_Triggered = True Then
                        ' The day count is handed over as text, for example "3". False is the
                        ' value this branch passes for rows whose LastEmailDateTime is DBNull.
                        Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                    End If

                Else


                    ' Bi-Daily Check needs more than 2 days. A row first checked 2 days ago sends
                    ' nothing, and at 3 days it sends "3".
                    Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Bi-Daily Check")
                    If Alarm_Is_Triggered = True Then
                        Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                        Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 2
                        If Alarm_Is_Triggered = True Then
                            Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                        End If

                    Else


                        ' Weekly Check uses 7 days. At 7 days the row is not yet due, and at 8
                        ' days it sends "8".
                        Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Weekly Check")
                        If Alarm_Is_Triggered = True Then
                            Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                            Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 7
                            If Alarm_Is_Triggered = True Then
                                Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                            End If

                        Else


                            ' Bi-Weekly Check uses 14 days, so the first e-mail comes at 15 days.
                            Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Bi-Weekly Check")
                            If Alarm_Is_Triggered = True Then
                                Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 14
                                If Alarm_Is_Triggered = True Then
                                    Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                                End If

                            Else


                                ' Monthly Check is a fixed 31 days, not a calendar month. A row
                                ' first checked 31 days ago is not due and one checked 32 days ago
                                ' is, whatever the lengths of the months in between.
                                Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Monthly Check")
                                If Alarm_Is_Triggered = True Then
                                    Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                    Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 31
                                    If Alarm_Is_Triggered = True Then
                                        Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                                    End If

                                Else


                                    ' Bi-Monthly Check is a fixed 60 days rather than two calendar
                                    ' months. At 60 days nothing is sent, and at 61 days the text
                                    ' "61" is passed on.
                                    Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Bi-Monthly Check")
                                    If Alarm_Is_Triggered = True Then
                                        Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                        Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 60
                                        If Alarm_Is_Triggered = True Then
                                            Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                                        End If

                                    Else

                                        ' This is the last label tried. Any other EmailAlertPeriod
                                        ' falls through every Else and no e-mail goes out for the
                                        ' row.
                                        Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Quarterly Check") 'Every 3 Months
                                        If Alarm_Is_Triggered = True Then
                                            Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                            ' Quarterly Check uses a fixed 90 days, so a row first
                                            ' checked 90 days earlier waits one more day and sends
                                            ' "91".
                                            Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 90
                                            If Alarm_Is_Triggered = True Then
                                                Send_Report_Email(RowNumber, Time_Passed_Since_Last_Change.ToString, False)
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' If this file was checked before - if it is not monitored for awhile ( Same scenario in folders)
                'It sets the date to YEAR 1970 - so we detect it and react only if it's not the year 1970


                Dim Alarm_Is_Triggered As Boolean, Time_Passed_Since_Last_Change As Long

                ' Here FirstCheckDateTime must be non-empty before any period is tested. A row with
                ' an empty value gets no alert from this branch.
                Alarm_Is_Triggered = DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime").ToString <> ""
                ' Whatever value this test leaves in Alarm_Is_Triggered is overwritten by the
                ' first label comparison below, so it only decides whether the label chain runs.
                If Alarm_Is_Triggered = True Then


                    Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Daily Check")
                    If Alarm_Is_Triggered = True Then
                        Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                        Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 1
                        If Alarm_Is_Triggered = True Then
                            ' The text sent comes from a second DateDiff call rather than from
                            ' Time_Passed_Since_Last_Change. Any change to how the days are
                            ' counted must therefore be made in both expressions on every level of
                            ' this branch, or the number tested and the number reported can part.
                            Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                        End If

                    Else


                        Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Bi-Daily Check")
                        If Alarm_Is_Triggered = True Then
                            Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                            Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 2
                            If Alarm_Is_Triggered = True Then
                                ' With Bi-Daily Check, a row first checked 3 days ago passes 3 > 2
                                ' and sends "3" with True as the last argument.
                                Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                            End If

                        Else


                            Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Weekly Check")
                            If Alarm_Is_Triggered = True Then
                                Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 7
                                If Alarm_Is_Triggered = True Then
                                    ' With Weekly Check, a row first checked 10 days ago passes 10
                                    ' > 7 and sends "10" with True.
                                    Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                                End If

                            Else


                                Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Bi-Weekly Check")
                                If Alarm_Is_Triggered = True Then
                                    Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                    Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 14
                                    If Alarm_Is_Triggered = True Then
                                        ' Bi-Weekly Check in this branch also needs more than 14
                                        ' days. At 14 days nothing is sent, and at 15 days "15"
                                        ' goes out with True.
                                        Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                                    End If

                                Else


                                    Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Monthly Check")
                                    If Alarm_Is_Triggered = True Then
                                        Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                        Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 31
                                        If Alarm_Is_Triggered = True Then
                                            ' With Monthly Check, a row first checked 32 days ago
                                            ' passes 32 > 31 and sends "32" with True. At 31 days
                                            ' the row is skipped until the next call.
                                            Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                                        End If

                                    Else


                                        Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Bi-Monthly Check")
                                        If Alarm_Is_Triggered = True Then
                                            Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                            Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 60
                                            If Alarm_Is_Triggered = True Then
                                                ' Bi-Monthly Check keeps the same 60-day line as the
                                                ' DBNull branch, so at 61 days "61" is sent with
                                                ' True.
                                                Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                                            End If

                                        Else

                                            Alarm_Is_Triggered = (DataSet.Tables("HistoryData").Rows(RowNumber).Item("EmailAlertPeriod") = "Quarterly Check") 'Every 3 Months
                                            If Alarm_Is_Triggered = True Then
                                                Time_Passed_Since_Last_Change = DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now)
                                                Alarm_Is_Triggered = Time_Passed_Since_Last_Change > 90
                                                If Alarm_Is_Triggered = True Then
                                                    ' With Quarterly Check, a row first checked 100 days
                                                    ' earlier passes 100 > 90 and sends "100" with True.
                                                    ' A label outside the seven leaves this innermost If
                                                    ' false, and the row gets no e-mail from this call.
                                                    Send_Report_Email(RowNumber, DateDiff(DateInterval.Day, DataSet.Tables("HistoryData").Rows(RowNumber).Item("FirstCheckDateTime"), Date.Now).ToString, True)
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        End If
    End Sub

#End Region


End Class
End Namespace
