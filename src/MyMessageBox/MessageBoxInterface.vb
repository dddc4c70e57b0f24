Namespace MyMessageBox
    ''' <summary>
    ''' Implementers supply a caption, text and the two colours bounding a gradient.
    ''' </summary>
    Public Interface MessageBoxInterface
        Property MessageBoxCaption As String
        Property MessageBoxText As String
        Property MessageBoxGradientBegin As Color
        Property MessageBoxGradientEnd As Color
    End Interface
End Namespace
