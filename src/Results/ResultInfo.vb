Namespace Results
Friend Class ResultInfo
    Private _kind As EntryKind
    Private _description As String = ""
    Private _key As String = ""
    ''' <summary>
    ''' Source starts as Nothing, unlike the empty-string defaults of key and description.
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

    Public Property Key As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' There is no setter, so only the constructor sets the description.
    ''' </summary>
    Public ReadOnly Property Description As String
        Get
            Return _description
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
    Protected Friend Sub New(ByVal description As String,
                             ByVal key As String,
                             ByVal kind As EntryKind,
                             ByVal source As String)
        _description = description
        _key = key
        _kind = kind
        _source = source
    End Sub
End Class
End Namespace
