' Works out, for one row of the "Alerts" table, how many days have passed since that alert was
' last updated, and reads a file's or folder's last write time. The alert function checks the
' frequency flags in a fixed order and acts only on the first one set to "Yes". It then waits
' until the alert is older than that flag's minimum age. Both functions have no declared return
' type, so callers receive Object.
Namespace WatchIt
Partial Public Class WatchIt
    Inherits System.Windows.Forms.Form

#Region "AUTO SEND EMAIL - SIMPLE ALERTS"
  'new
  Function Does_Alert_Need_Sending_Answer_In_days(Rownumber As Integer)

    ' An empty string is the "not due yet" result, returned when no flag is "Yes" or the alert is
    ' still too new.
    Dim SINCE_last_send As String = ""
    Dim time_since_added As Long
    Dim time_since_last_update As Long
    Dim alert_send_freqency As String = ""

    ' Only the first flag equal to "Yes" is used, so a row with both Weekly and ninetyDays set is
    ' handled as Weekly.
    If DataSet.Tables("Alerts").Rows(Rownumber)("Weekly") = "Yes" Then
      ' DateDiff with DateInterval.Day counts calendar-day boundaries crossed, not full 24-hour
      ' spans: an alert added at 23:00 yesterday gives 1 at 01:00 today.
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      ' The test is strict: an alert added 1 day ago returns "", and one added 2 days ago returns
      ' the days since LastUpdate.
      If time_since_added > 1 = True Then
        ' LastUpdate is read only once the age test passes, and CDate throws if the field holds no
        ' convertible date.
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If

    ElseIf DataSet.Tables("Alerts").Rows(Rownumber)("Fortnightly") = "Yes" Then
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      If time_since_added > 2 = True Then
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If

    ElseIf DataSet.Tables("Alerts").Rows(Rownumber)("SevenDays") = "Yes" Then
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      If time_since_added > 7 = True Then
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If

    ElseIf DataSet.Tables("Alerts").Rows(Rownumber)("fourteenDays") = "Yes" Then
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      If time_since_added > 14 = True Then
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If

    ElseIf DataSet.Tables("Alerts").Rows(Rownumber)("thirtyOneDays") = "Yes" Then
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      If time_since_added > 31 = True Then
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If

    ElseIf DataSet.Tables("Alerts").Rows(Rownumber)("sixtyDays") = "Yes" Then
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      If time_since_added > 60 = True Then
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If

    ElseIf DataSet.Tables("Alerts").Rows(Rownumber)("ninetyDays") = "Yes" Then
      time_since_added = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("DateAdded")), Date.Now())

      If time_since_added > 90 = True Then
        time_since_last_update = DateDiff(DateInterval.Day, CDate(DataSet.Tables("Alerts").Rows(Rownumber)("LastUpdate")), Date.Now())
        SINCE_last_send = time_since_last_update.ToString
      End If
    End If

    ' The text is the day count since LastUpdate, not since DateAdded, so whether to send is left
    ' to the caller.
    Return SINCE_last_send
  End Function

#End Region

  'NEW
#Region "GET LAST MODIFIED DATE"
  ''' <summary>
  ''' isFolder picks the Directory or File API, and the time returned is local time.
  ''' </summary>
  Function Get_FileFolder_Modified_Date(FileFolderToCheck As String, isFolder As Boolean)
    Dim Datemodified As Date
    If isFolder = False Then
      ' For a path that does not exist, GetLastWriteTime returns a fixed early placeholder time
      ' instead of throwing.
      Datemodified = IO.File.GetLastWriteTime(FileFolderToCheck)
    Else
      Datemodified = IO.Directory.GetLastWriteTime(FileFolderToCheck)
    End If
    Return Datemodified
  End Function
#End Region

End Class
End Namespace
