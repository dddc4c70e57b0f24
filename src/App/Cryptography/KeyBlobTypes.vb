' The structures KeyBlobCodec builds and reads. The PKCS#8 and PKCS#7 ones hand their work on to
' Mono.Security, whose classes they extend unchanged.
Imports Mono.Security

Namespace App.Cryptography

    ''' <summary>Private-key info: algorithm and private key.</summary>
    Friend NotInheritable Class ByteReader
        Inherits Mono.Security.Cryptography.PKCS8.PrivateKeyInfo

        Public Sub New()
        End Sub

        Public Sub New(ByVal data As Byte())
            MyBase.New(data)
        End Sub
    End Class

    ''' <summary>Encrypted private-key info: algorithm, salt, iteration count, encrypted data.</summary>
    Friend NotInheritable Class DerDocument
        Inherits Mono.Security.Cryptography.PKCS8.EncryptedPrivateKeyInfo

        Public Sub New()
        End Sub

        Public Sub New(ByVal data As Byte())
            MyBase.New(data)
        End Sub
    End Class

    ''' <summary>Content info: content type, and the [0] element that holds the content.</summary>
    Friend NotInheritable Class AsnWriter
        Inherits Mono.Security.PKCS7.ContentInfo

        Public Sub New()
        End Sub

        Public Sub New(ByVal data As Byte())
            MyBase.New(data)
        End Sub

        ''' <summary>The [0] element; the content is its first child.</summary>
        Public Function GetElements() As ASN1
            Return Content
        End Function

        Public Function GetContent() As ASN1
            Return GetElements()(0)
        End Function
    End Class

    ''' <summary>A bag: its type identifier and its whole element.</summary>
    Friend NotInheritable Class KeyCursor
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

    ''' <summary>PKCS#12 password-based derivation: hash name, password, salt, iteration count.</summary>
    Friend NotInheritable Class CipherSetup
        Inherits Mono.Security.X509.PKCS12.DeriveBytes
    End Class

End Namespace
