Namespace ErrorModels
<Serializable>
Friend NotInheritable Class LocalizedException
    Inherits SystemException
    Private _errorCarrier As ErrorCarrier = Nothing
    Private _messageText As String = ""
    ''' <summary>
    ''' Both codes read as 0 when there is no carrier.
    ''' </summary>
    Public ReadOnly Property PrimaryCode As Integer
        Get
            If _errorCarrier IsNot Nothing Then
                Return _errorCarrier.PrimaryCode
            End If
            Return 0
        End Get
    End Property
    Public ReadOnly Property SecondaryCode As Integer
        Get
            If _errorCarrier IsNot Nothing Then
                Return _errorCarrier.SecondaryCode
            End If
            Return 0
        End Get
    End Property
    Public Overrides ReadOnly Property Message As String
        Get
            ' Without a carrier the base message is returned unchanged, so the codes appear only
            ' when a carrier exists.
            If _errorCarrier Is Nothing Then
                Return MyBase.Message
            Else
                ' Invariant culture keeps the codes' digits independent of the user's locale.
                ' Format arguments are {0} base message, {1} secondary code, {2} primary code.
                Return String.Format(Globalization.CultureInfo.InvariantCulture,
                                     Messages.StringDecoder.GetString(24108), MyBase.Message, SecondaryCode, PrimaryCode)
            End If
        End Get
    End Property
    Public Sub New()
        MyBase.New()
        _messageText = Messages.StringDecoder.GetString(24174)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
        _messageText = message
    End Sub
    Protected Sub New(ByVal serializationInfo As Runtime.Serialization.SerializationInfo,
                      ByVal streamingContext As Runtime.Serialization.StreamingContext)
        MyBase.New(serializationInfo, streamingContext)
    End Sub

    Public Overrides Sub GetObjectData(ByVal serializationInfo As Runtime.Serialization.SerializationInfo,
                                       ByVal streamingContext As Runtime.Serialization.StreamingContext)
        ' Base data is written first. The two codes are added only when a carrier exists.
        MyBase.GetObjectData(serializationInfo, streamingContext)
        If _errorCarrier Is Nothing Then
            Return
        End If
        serializationInfo.AddValue(Messages.StringDecoder.GetString(24220), _errorCarrier.SecondaryCode)
        serializationInfo.AddValue(Messages.StringDecoder.GetString(24244), _errorCarrier.PrimaryCode)
    End Sub
End Class
End Namespace
