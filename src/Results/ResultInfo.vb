Namespace Results
Friend Class ResultInfo
    Private _kind As EntryKind
    Private _name As String = ""
    Private _value As String = ""
    ''' <summary>
    ''' Source starts as Nothing, unlike the empty-string defaults of name and value.
    ''' </summary>
    Private _source As String = Nothing

    Public Property Kind As EntryKind
        Get
            Return _kind
        End Get
        Set(ByVal value As EntryKind)
            _kind = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' There is no setter, so only the constructor sets the name.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public Property Source As String
        Get
            Return _source
        End Get
        Set(ByVal value As String)
            _source = value
        End Set
    End Property

    ''' <summary>
    ''' Protected Friend limits construction to this assembly and derived types. Arguments are
    ''' stored as given, without null checks.
    ''' </summary>
    Protected Friend Sub New(ByVal name As String,
                             ByVal value As String,
                             ByVal kind As EntryKind,
                             ByVal source As String)
        _name = name
        _value = value
        _kind = kind
        _source = source
    End Sub
End Class
End Namespace
