Namespace ErrorModels
''' <summary>
''' Marked Serializable, so both integer codes are kept when an instance is serialized.
''' </summary>
<Serializable>
Friend NotInheritable Class ErrorCarrier
    Public PrimaryCode As Integer
    Public SecondaryCode As Integer
End Class
End Namespace
