Namespace App.Ui
    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form

        Private components As System.ComponentModel.Container = Nothing
        Private BackgroundPanel As App.Painting.GradientPanel
        Private OkButton As System.Windows.Forms.Button
        Private TitleLabel As System.Windows.Forms.Label
        Private MessageLabel As System.Windows.Forms.Label

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub InitializeComponent()
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
            BackgroundPanel = New App.Painting.GradientPanel()
            MessageLabel = New System.Windows.Forms.Label()
            TitleLabel = New System.Windows.Forms.Label()
            OkButton = New System.Windows.Forms.Button()
            BackgroundPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'BackgroundPanel
            '
            BackgroundPanel.SetStartColor(Color.White)
            BackgroundPanel.Controls.Add(MessageLabel)
            BackgroundPanel.Controls.Add(TitleLabel)
            BackgroundPanel.Controls.Add(OkButton)
            BackgroundPanel.SetReversed(False)
            BackgroundPanel.SetDiagonal(True)
            BackgroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
            BackgroundPanel.SetEndColor(Color.FromArgb(157, 211, 252))
            BackgroundPanel.SetHorizontal(True)
            BackgroundPanel.SetGradientEnabled(True)
            BackgroundPanel.Location = New System.Drawing.Point(0, 0)
            BackgroundPanel.Name = Messages.StringDecoder.GetString(36374)
            BackgroundPanel.SetBellShaped(False)
            BackgroundPanel.Size = New System.Drawing.Size(282, 154)
            BackgroundPanel.TabIndex = 0
            '
            'MessageLabel
            '
            MessageLabel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            MessageLabel.BackColor = Color.Transparent
            MessageLabel.Location = New System.Drawing.Point(8, 32)
            MessageLabel.Name = Messages.StringDecoder.GetString(36390)
            MessageLabel.Size = New System.Drawing.Size(268, 88)
            MessageLabel.TabIndex = 2
            MessageLabel.Text = Messages.StringDecoder.GetString(36406)
            '
            'TitleLabel
            '
            TitleLabel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            TitleLabel.BackColor = Color.Transparent
            TitleLabel.Font = New System.Drawing.Font(Messages.StringDecoder.GetString(36568), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            TitleLabel.Location = New System.Drawing.Point(0, 8)
            TitleLabel.Name = Messages.StringDecoder.GetString(36612)
            TitleLabel.Size = New System.Drawing.Size(280, 16)
            TitleLabel.TabIndex = 1
            TitleLabel.Text = Messages.StringDecoder.GetString(36628)
            TitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'OkButton
            '
            OkButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            OkButton.BackColor = SystemColors.Control
            OkButton.Location = New System.Drawing.Point(200, 127)
            OkButton.Name = Messages.StringDecoder.GetString(36674)
            OkButton.Size = New System.Drawing.Size(75, 20)
            OkButton.TabIndex = 0
            OkButton.Text = Messages.StringDecoder.GetString(36692)
            AddHandler OkButton.Click, AddressOf OkButton_Click
            '
            'MainForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(282, 154)
            Me.Controls.Add(BackgroundPanel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.Icon = CType(resources.GetObject(Messages.StringDecoder.GetString(36700)), System.Drawing.Icon)
            Me.Name = Messages.StringDecoder.GetString(36724)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.TopMost = True
            BackgroundPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
