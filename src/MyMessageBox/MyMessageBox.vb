Namespace MyMessageBox
    Public Class MyMessageBox
        Implements MessageBoxInterface

        Public Sub New()
            MyBase.New()
            ' Language_Apply must run before InitializeComponent, because the designer code copies
            ' the Language_ fields into control texts; if the order were reversed those fields
            ' would still be Nothing and the labels would come up empty.
            Language_Apply()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
        End Sub

#Region "Language Variables"
        Private Language_Button1 As String
        Private Language_Button2 As String
        Private Language_StampLabel As String
        Private Language_LicenseStatusLabel As String
        Private Language_IntroTextStart As String
        Private Language_IntroTextEnd As String
        Private Language_InstructionText As String

        Private Language_SelectLicenseFile As String
        Private Language_DialogueFilter As String
#End Region
#Region "Required methods"
        Private Sub Language_Apply()
            Language_LicenseStatusLabel = Literals.LiteralTable.getDecryptedString(31896)
            Language_Button1 = Literals.LiteralTable.getDecryptedString(31930)
            Language_Button2 = Literals.LiteralTable.getDecryptedString(31956)
            Language_StampLabel = Literals.LiteralTable.getDecryptedString(31986)
            Language_InstructionText = Literals.LiteralTable.getDecryptedString(32018)

            Language_SelectLicenseFile = Literals.LiteralTable.getDecryptedString(32270)
            Language_DialogueFilter = Literals.LiteralTable.getDecryptedString(32312)

            Language_IntroTextStart = Literals.LiteralTable.getDecryptedString(32352)
            Language_IntroTextEnd = Literals.LiteralTable.getDecryptedString(32386) + Environment.NewLine + Literals.LiteralTable.getDecryptedString(32442) + Environment.NewLine + Literals.LiteralTable.getDecryptedString(32506)
        End Sub

        Private DaysFromChecker As String

        Public Property MessageBoxCaption As String Implements MessageBoxInterface.MessageBoxCaption
            Get
                Return cationlabel.Text
            End Get
            Set(value As String)
            End Set
        End Property
        Public Property MessageBoxText As String Implements MessageBoxInterface.MessageBoxText
            Get
                Return textlabel.Text
            End Get
            Set(value As String)
                ' Assigning this property refreshes the stamp box from the current hardware stamp.
                stampbox.Text = Identity.HardwareInfo.GetHardwareStamp()
            End Set
        End Property
        Public Property MessageBoxGradientBegin As Color Implements MessageBoxInterface.MessageBoxGradientBegin
            Get
                Return colorpanel1.BackColor
            End Get
            Set(value As Color)
                colorpanel1.BackColor = value
            End Set
        End Property
        Public Property MessageBoxGradientEnd As Color Implements MessageBoxInterface.MessageBoxGradientEnd
            Get
                Return colorpanel2.BackColor
            End Get
            Set(value As Color)
                colorpanel2.BackColor = value
            End Set
        End Property
#End Region
#Region "button actions"
        Private Sub button1_Click( _
          ByVal sender As System.Object, _
          ByVal e As System.EventArgs _
        ) Handles button1.Click
            Try

                ' The stamp and the computer name are joined into one string that the shell opens.
                Dim strparam As String = Literals.LiteralTable.getDecryptedString(33078) & Identity.HardwareInfo.GetHardwareStamp().ToString + Literals.LiteralTable.getDecryptedString(33174) + SystemInformation.ComputerName

                Process.Start(strparam)
            Catch ex As Exception
            End Try
            ' The dialog closes whether or not the start succeeded.
            Me.Close()
        End Sub

        Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button2.Click

            ' If the picker is cancelled nothing is copied and this dialog stays open.
            If (FileDialogue.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Try
                    ' Each step has its own Try so that one failing step does not stop the later
                    ' copy and launch.
                    System.IO.File.Copy(Application.StartupPath + Literals.LiteralTable.getDecryptedString(33190), Application.StartupPath + Literals.LiteralTable.getDecryptedString(33220), True)
                Catch ex As Exception
                End Try

                Try
                    ' Setting Archive alone replaces every other attribute, so a hidden or
                    ' read-only flag on that file is cleared here.
                    System.IO.File.SetAttributes((Application.StartupPath + Literals.LiteralTable.getDecryptedString(33250)), IO.FileAttributes.Archive)
                Catch ex As Exception
                End Try


                Try
                    System.IO.File.Copy(FileDialogue.FileName, Application.StartupPath + Literals.LiteralTable.getDecryptedString(33280), True)
                    ' Hidden is OR-ed into the current attributes, so the flags the copied file
                    ' already has are kept.
                    System.IO.File.SetAttributes((Application.StartupPath + Literals.LiteralTable.getDecryptedString(33310)), System.IO.File.GetAttributes(Application.StartupPath + Literals.LiteralTable.getDecryptedString(33340)) Or System.IO.FileAttributes.Hidden)
                Catch ex As Exception
                End Try

                Try
                    Process.Start(Application.StartupPath + Literals.LiteralTable.getDecryptedString(33370))
                Catch ex As Exception
                End Try

                ' Closing does not wait for the process started above.
                Me.Close()
            End If
        End Sub
#End Region
    End Class
End Namespace
