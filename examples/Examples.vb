''' <summary>
''' Opens the two dialogs that WatchIt holds but never opens itself, as a caller would.
''' </summary>
Module Examples
    Sub Main()
        Using form As New App.Ui.MainForm()
            form.ShowDialog()
        End Using
        ' MyMessageBox's file dialog filter is a hidden string, so under the stand-in its constructor throws.
        Try
            Using box As New MyMessageBox.MyMessageBox()
                box.MessageBoxCaption = "WatchIt"
                box.MessageBoxText = "Trial days left: " & Identity.HardwareInfo.GetRemainingDays()
                box.ShowDialog()
            End Using
        Catch ex As ArgumentException
            Console.WriteLine("MyMessageBox could not open: " & ex.Message)
        End Try
    End Sub
End Module
