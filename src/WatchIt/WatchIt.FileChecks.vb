' Walks every row of the HistoryData table and checks whether the row's path still exists as a
' file or folder. For a present path it stores the current modification time in
' FirstCheckDateTime, clears LastEmailDateTime when that time has moved forward, and passes the
' zero-based row index to Check_Alarm_Reached_For_Monitored_File. A missing path is looked at
' again after 12 seconds; if it is still missing, Send_FileAbsent_Email is called and
' is_absent_flag is set True. The rows of the shared DataSet carry all state from one call to the
' next.
Imports System.Math
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Management
Imports System.IO
Imports System.IO.Ports
Imports System.Web
Imports System.Text.Encoding
Imports System.Security.Permissions
Imports System.Runtime.Serialization.Formatters.Binary
Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

#Region " Check Folders And Files Modified Date "

    ''' <summary>
    ''' Blocks its calling thread for 12 seconds for each missing path, so a pass over many missing
    ''' entries can take minutes.
    ''' </summary>
    Public Sub Check_File_Modified_Dates_Of_Monitored_Files()

        ' An empty table makes the call do nothing.
        If DataSet.Tables("HistoryData").Rows.Count > 0 Then

            ' The counter is one-based and every row access uses proc_file - 1. The upper bound is
            ' read once when the loop starts, so rows added during the pass are not visited.
            For proc_file As Int32 = 1 To DataSet.Tables("HistoryData").Rows.Count

                ' Any exception ends the work on the current row only. Values already written to
                ' that row stay, and the loop moves on to the next row.
                Try

                    ' Rows with an empty path are skipped.
                    If DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path") <> "" Then
                        ' A False IsFolder checks a file, and False is passed to
                        ' Get_FileFolder_Modified_Date. The Else branch checks a folder and passes
                        ' True.
                        If DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("IsFolder") = False Then
                            If File.Exists(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path")) Then
                                ' Resetting the flag on every sighting means a later disappearance
                                ' sends a fresh absent email.
                                DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = False
                                Try
                                    ' A stored date that is null or cannot be converted throws
                                    ' here and the error is swallowed, so LastEmailDateTime is kept.
                                    ' Otherwise a positive difference clears it; a stored 10:00
                                    ' against a file time of 10:05 gives 5.
                                    If DateDiff(DateInterval.Minute, DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime"), Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), False)) > 0 Then
                                        DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("LastEmailDateTime") = System.DBNull.Value
                                    End If
                                Catch ex1 As Exception
                                End Try
                                ' Runs after the comparison above, so the comparison still sees
                                ' the previous stored time. The next pass then compares against
                                ' this value. This line sits outside the inner Try, so a failure
                                ' here skips the alarm check for this row.
                                DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime") = Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), False)
                                ' Called only after FirstCheckDateTime holds the new time, with
                                ' the zero-based index of the row.
                                Check_Alarm_Reached_For_Monitored_File(proc_file - 1)
                            Else
                                ' Gives a missing file a second look. A file that reappears within
                                ' the 12000 ms wait is handled exactly like one found on the first
                                ' check.
                                Thread.Sleep(12000)
                                If File.Exists(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path")) Then
                                    DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = False
                                    Try
                                        If DateDiff(DateInterval.Minute, DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime"), Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), False)) > 0 Then
                                            DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("LastEmailDateTime") = System.DBNull.Value
                                        End If
                                    Catch ex1 As Exception
                                    End Try
                                    ' Same order as the first-sighting branch: compare, then
                                    ' overwrite, then the alarm check.
                                    DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime") = Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), False)
                                    Check_Alarm_Reached_For_Monitored_File(proc_file - 1)
                                Else
                                    ' A null flag is treated like False, so the email is sent and
                                    ' the flag set. A flag of True sends nothing. For example, a
                                    ' file missing on three passes in a row triggers one email, on
                                    ' the first pass. A new email is sent only after the file has
                                    ' been seen again, which resets the flag.
                                    If DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") IsNot System.DBNull.Value Then
                                        If DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = False Then
                                            Send_FileAbsent_Email(proc_file - 1)
                                            DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = True
                                        End If
                                    Else
                                        Send_FileAbsent_Email(proc_file - 1)
                                        DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = True
                                    End If
                                End If
                            End If
                        Else
                            ' Mirrors the file branch but tests Directory.Exists and passes True
                            ' to Get_FileFolder_Modified_Date.
                            If Directory.Exists(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path")) Then
                                DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = False
                                Try
                                    If DateDiff(DateInterval.Minute, DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime"), Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), True)) > 0 Then
                                        DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("LastEmailDateTime") = System.DBNull.Value
                                    End If
                                Catch ex1 As Exception
                                End Try
                                ' Overwrites the stored folder time only after the comparison,
                                ' keeping the same ordering rule as for files.
                                DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime") = Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), True)
                                Check_Alarm_Reached_For_Monitored_File(proc_file - 1)
                            Else
                                ' Same 12000 ms second look as for files. It blocks the thread
                                ' again for each missing folder.
                                Thread.Sleep(12000)
                                If Directory.Exists(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path")) Then
                                    DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = False
                                    Try
                                        If DateDiff(DateInterval.Minute, DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime"), Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), True)) > 0 Then
                                            DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("LastEmailDateTime") = System.DBNull.Value
                                        End If
                                    Catch ex1 As Exception
                                    End Try
                                    DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("FirstCheckDateTime") = Get_FileFolder_Modified_Date(DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("path"), True)
                                    Check_Alarm_Reached_For_Monitored_File(proc_file - 1)
                                Else
                                    ' Same one-email-per-absence rule as for files, with a null
                                    ' flag counted as not yet reported.
                                    If DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") IsNot System.DBNull.Value Then
                                        If DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = False Then
                                            Send_FileAbsent_Email(proc_file - 1)
                                            DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = True
                                        End If
                                    Else
                                        Send_FileAbsent_Email(proc_file - 1)
                                        DataSet.Tables("HistoryData").Rows(proc_file - 1).Item("is_absent_flag") = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                End Try

            Next
        End If

    End Sub

#End Region

End Class
End Namespace
