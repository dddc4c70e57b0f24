Namespace MyMessageBox
    Partial Class MyMessageBox
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.Container

        Friend WithEvents StampLabel As System.Windows.Forms.Label

        Private panel2 As System.Windows.Forms.Panel
        Private cationlabel As System.Windows.Forms.Label
        Private textlabel As System.Windows.Forms.Label
        Private stampbox As System.Windows.Forms.TextBox

        Friend WithEvents IntructionsLabel As System.Windows.Forms.Label

        Friend WithEvents button1 As System.Windows.Forms.Button
        Friend WithEvents button2 As System.Windows.Forms.Button

        Private colorpanel1 As System.Windows.Forms.Panel
        Private colorpanel2 As System.Windows.Forms.Panel
        Private FileDialogue As System.Windows.Forms.OpenFileDialog

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyMessageBox))
            Me.panel2 = New System.Windows.Forms.Panel
            Me.cationlabel = New System.Windows.Forms.Label
            Me.stampbox = New System.Windows.Forms.TextBox
            Me.textlabel = New System.Windows.Forms.Label
            Me.button1 = New System.Windows.Forms.Button
            Me.button2 = New System.Windows.Forms.Button
            Me.colorpanel1 = New System.Windows.Forms.Panel
            Me.colorpanel2 = New System.Windows.Forms.Panel
            Me.StampLabel = New System.Windows.Forms.Label
            Me.IntructionsLabel = New System.Windows.Forms.Label
            Me.FileDialogue = New System.Windows.Forms.OpenFileDialog
            Me.panel2.SuspendLayout()
            Me.SuspendLayout()
            '
            'panel2
            '
            Me.panel2.BackColor = System.Drawing.SystemColors.Control
            Me.panel2.Controls.Add(Me.cationlabel)
            Me.panel2.Location = New System.Drawing.Point(8, 0)
            Me.panel2.Name = Literals.LiteralTable.getDecryptedString(32696)
            Me.panel2.Size = New System.Drawing.Size(232, 26)
            Me.panel2.TabIndex = 1
            '
            'cationlabel
            '
            Me.cationlabel.BackColor = System.Drawing.SystemColors.Control
            Me.cationlabel.Font = New System.Drawing.Font(Literals.LiteralTable.getDecryptedString(32712), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cationlabel.Location = New System.Drawing.Point(8, 3)
            Me.cationlabel.Name = Literals.LiteralTable.getDecryptedString(32756)
            Me.cationlabel.Size = New System.Drawing.Size(216, 16)
            Me.cationlabel.TabIndex = 0
            Me.cationlabel.Text = Me.Language_LicenseStatusLabel
            Me.cationlabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'stampbox
            '
            Me.stampbox.BackColor = System.Drawing.SystemColors.Window
            Me.stampbox.Font = New System.Drawing.Font(Literals.LiteralTable.getDecryptedString(32782), 9.0!)
            Me.stampbox.Location = New System.Drawing.Point(18, 132)
            Me.stampbox.Name = Literals.LiteralTable.getDecryptedString(32826)
            Me.stampbox.ReadOnly = True
            Me.stampbox.Size = New System.Drawing.Size(232, 21)
            Me.stampbox.TabIndex = 5
            Me.stampbox.Text = Literals.LiteralTable.getDecryptedString(32846)
            Me.stampbox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'textlabel
            '
            Me.textlabel.BackColor = System.Drawing.SystemColors.Window
            Me.textlabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.textlabel.Location = New System.Drawing.Point(8, 27)
            Me.textlabel.Name = Literals.LiteralTable.getDecryptedString(32860)
            Me.textlabel.Size = New System.Drawing.Size(232, 83)
            Me.textlabel.TabIndex = 1
            Me.textlabel.Text = Me.Language_IntroTextStart + CStr(Identity.HardwareInfo.GetRemainingDays()) + Me.Language_IntroTextEnd

            Me.textlabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'button1
            '
            Me.button1.BackColor = System.Drawing.SystemColors.Control
            Me.button1.Location = New System.Drawing.Point(18, 220)
            Me.button1.Name = Literals.LiteralTable.getDecryptedString(32882)
            Me.button1.Size = New System.Drawing.Size(100, 23)
            Me.button1.TabIndex = 2
            Me.button1.Text = Me.Language_Button1
            Me.button1.UseVisualStyleBackColor = False
            '
            'button2
            '
            Me.button2.BackColor = System.Drawing.SystemColors.Control
            Me.button2.Location = New System.Drawing.Point(132, 220)
            Me.button2.Name = Literals.LiteralTable.getDecryptedString(32900)
            Me.button2.Size = New System.Drawing.Size(100, 23)
            Me.button2.TabIndex = 10
            Me.button2.Text = Me.Language_Button2
            Me.button2.UseVisualStyleBackColor = False
            '
            'colorpanel1
            '
            Me.colorpanel1.Location = New System.Drawing.Point(19, 218)
            Me.colorpanel1.Name = Literals.LiteralTable.getDecryptedString(32918)
            Me.colorpanel1.Size = New System.Drawing.Size(25, 25)
            Me.colorpanel1.TabIndex = 8
            Me.colorpanel1.Visible = False
            '
            'colorpanel2
            '
            Me.colorpanel2.Location = New System.Drawing.Point(202, 217)
            Me.colorpanel2.Name = Literals.LiteralTable.getDecryptedString(32944)
            Me.colorpanel2.Size = New System.Drawing.Size(25, 25)
            Me.colorpanel2.TabIndex = 9
            Me.colorpanel2.Visible = False
            '
            'StampLabel
            '
            Me.StampLabel.AutoSize = True
            Me.StampLabel.Location = New System.Drawing.Point(81, 114)
            Me.StampLabel.Name = Literals.LiteralTable.getDecryptedString(32970)
            Me.StampLabel.Size = New System.Drawing.Size(86, 13)
            Me.StampLabel.TabIndex = 6
            Me.StampLabel.Text = Me.Language_StampLabel
            '
            'IntructionsLabel
            '
            Me.IntructionsLabel.BackColor = System.Drawing.SystemColors.Window
            Me.IntructionsLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.IntructionsLabel.Location = New System.Drawing.Point(8, 158)
            Me.IntructionsLabel.Name = Literals.LiteralTable.getDecryptedString(32994)
            Me.IntructionsLabel.Size = New System.Drawing.Size(232, 55)
            Me.IntructionsLabel.TabIndex = 7
            Me.IntructionsLabel.Text = Me.Language_InstructionText
            Me.IntructionsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'FileDialogue
            '
            Me.FileDialogue.Title = Me.Language_SelectLicenseFile
            Me.FileDialogue.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
            Me.FileDialogue.Filter = Me.Language_DialogueFilter
            Me.FileDialogue.RestoreDirectory = True

            '
            'MyMessageBox
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.ClientSize = New System.Drawing.Size(246, 248)
            Me.Controls.Add(Me.IntructionsLabel)
            Me.Controls.Add(Me.StampLabel)
            Me.Controls.Add(Me.panel2)
            Me.Controls.Add(Me.button1)
            Me.Controls.Add(Me.button2)
            Me.Controls.Add(Me.colorpanel1)
            Me.Controls.Add(Me.colorpanel2)
            Me.Controls.Add(Me.textlabel)
            Me.Controls.Add(Me.stampbox)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
            Me.Icon = My.Resources.Resources.WatchItIcon
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = Literals.LiteralTable.getDecryptedString(33030)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = Literals.LiteralTable.getDecryptedString(33058)
            Me.panel2.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub
    End Class
End Namespace
