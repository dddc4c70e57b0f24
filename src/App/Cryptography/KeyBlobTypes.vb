' The bag and certificate entries KeyBlobCodec keeps in its list.
Imports Mono.Security

Namespace App.Cryptography

    ''' <summary>A bag: its type identifier and its whole element.</summary>
    Friend NotInheritable Class Bag
        Public ReadOnly BagId As String
        Public ReadOnly Element As ASN1

        Public Sub New(ByVal bagId As String, ByVal element As ASN1)
            Me.BagId = bagId
            Me.Element = element
        End Sub
    End Class

    ''' <summary>A certificate entry, kept as its raw bytes.</summary>
    Friend NotInheritable Class Entry
        Public ReadOnly RawData As Byte()

        Public Sub New(ByVal rawData As Byte())
            Me.RawData = rawData
        End Sub
    End Class

End Namespace
