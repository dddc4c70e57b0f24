' Exposes the title and message labels and the background panel's two colors as getter and setter
' pairs, holding no state of its own. Several pairs are aliases of each other, so a write through
' one name is read back through the other.
Namespace App.Ui
    Partial Friend Class MainForm
        Public Function GetTitleText() As String
            Return TitleLabel.Text
        End Function

        Public Sub SetTitleText(value As String)
            TitleLabel.Text = value
        End Sub

        ''' <summary>
        ''' Reads the same label as GetTitleText, so setting the caption also changes the text.
        ''' </summary>
        Public Function GetTitleCaption() As String
            Return TitleLabel.Text
        End Function

        Public Sub SetTitleCaption(value As String)
            TitleLabel.Text = value
        End Sub

        Public Function GetMessageText() As String
            Return MessageLabel.Text
        End Function

        Public Sub SetMessageText(value As String)
            MessageLabel.Text = value
        End Sub

        Public Function GetMessageCaption() As String
            Return MessageLabel.Text
        End Function

        Public Sub SetMessageCaption(value As String)
            MessageLabel.Text = value
        End Sub

        ''' <summary>
        ''' The Color and BackColor pairs both map to the panel's start color, and the ForeColor and
        ''' TextColor pairs both map to its end color.
        ''' </summary>
        Public Function GetPanelColor() As Color
            Return BackgroundPanel.GetStartColor()
        End Function

        Public Sub SetPanelColor(value As Color)
            BackgroundPanel.SetStartColor(value)
        End Sub

        Public Function GetPanelBackColor() As Color
            Return BackgroundPanel.GetStartColor()
        End Function

        Public Sub SetPanelBackColor(value As Color)
            BackgroundPanel.SetStartColor(value)
        End Sub

        Public Function GetPanelForeColor() As Color
            Return BackgroundPanel.GetEndColor()
        End Function

        Public Sub SetPanelForeColor(value As Color)
            BackgroundPanel.SetEndColor(value)
        End Sub

        Public Function GetPanelTextColor() As Color
            Return BackgroundPanel.GetEndColor()
        End Function

        Public Sub SetPanelTextColor(value As Color)
            BackgroundPanel.SetEndColor(value)
        End Sub

        ''' <summary>
        ''' InitializeComponent runs here so that the labels and panel exist before any accessor is
        ''' called.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            Me.Close()
        End Sub
    End Class
End Namespace
