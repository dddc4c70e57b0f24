' Builds ASN.1 attribute nodes that pair an OID with a length-checked string value, using
' Mono.Security's ASN1 and ASN1Convert. Asn1StringType holds the OID, the value, a maximum length
' and a preferred string tag, and derived types supply these through its protected constructors.
' The Value setter enforces the limit. Element and both EncodeBytes overloads route through
' BuildNode, which emits a SEQUENCE of the OID followed by the encoded string.
Imports Mono.Security

Namespace Asn1Encoding
Partial Friend Class Asn1Schema

    Public MustInherit Class Asn1StringType
        Private m_oid As String
        Private m_value As String
        Private m_maxLength As Integer
        Private m_tag As Byte

        Protected Sub New(ByVal oid As String, ByVal maxLength As Integer)
            m_oid = oid
            m_maxLength = maxLength
            ' Tag 255 means no preset tag, so BuildNode chooses between 19 and 30 from the value
            ' itself.
            m_tag = 255
        End Sub

        Protected Sub New(ByVal oid As String, ByVal maxLength As Integer, ByVal tag As Byte)
            m_oid = oid
            m_maxLength = maxLength
            m_tag = tag
        End Sub

        Public Property Value() As String
            Get
                Return m_value
            End Get
            Set(ByVal value As String)
                ' Nothing passes without a check, and length counts UTF-16 chars, so with a limit
                ' of 64 a 65-char string throws.
                If value IsNot Nothing AndAlso value.Length > m_maxLength Then
                    Throw New System.FormatException(String.Format(Messages.StringDecoder.GetString(34782), m_maxLength))
                End If
                m_value = value
            End Set
        End Property

        Public ReadOnly Property Element() As ASN1
            Get
                Return BuildNode()
            End Get
        End Property

        ''' <summary>
        ''' A tag argument overrides the stored tag. Only 19, 22 and 30 add a string child, so any
        ''' other tag gives a SEQUENCE holding just the OID.
        ''' </summary>
        Friend Function BuildNode(ByVal tag As Byte) As ASN1
            Dim stringTag As Byte = tag
            If stringTag = 255 Then
                stringTag = ChooseStringTag()
            End If
            ' 48 (0x30) is the constructed SEQUENCE tag.
            Dim node As ASN1 = New ASN1(CByte(48))
            node.Add(ASN1Convert.FromOid(m_oid))
            Select Case stringTag
                Case 19
                    node.Add(New ASN1(CByte(19), System.Text.Encoding.ASCII.GetBytes(m_value)))
                Case 22
                    node.Add(New ASN1(CByte(22), System.Text.Encoding.ASCII.GetBytes(m_value)))
                Case 30
                    ' Tag 30 (BMPString) takes two big-endian bytes per char, so "é" becomes 00
                    ' E9, while 19 and 22 take one ASCII byte.
                    node.Add(New ASN1(CByte(30), System.Text.Encoding.BigEndianUnicode.GetBytes(m_value)))
            End Select
            Return node
        End Function

        Friend Function BuildNode() As ASN1
            Return BuildNode(m_tag)
        End Function

        Public Function EncodeBytes(ByVal tag As Byte) As Byte()
            Return BuildNode(tag).GetBytes()
        End Function

        Public Function EncodeBytes() As Byte()
            Return BuildNode().GetBytes()
        End Function

        ''' <summary>
        ''' Reads m_value directly, so Value must be set before an automatic tag is chosen.
        ''' </summary>
        Private Function ChooseStringTag() As Byte
            Dim text As String = m_value
            ' An empty string returns 19. "Smith, J." also gives 19, and "Müller" gives 30.
            For i As Integer = 0 To text.Length - 1
                Dim c As Char = text(i)
                ' PrintableString (tag 19) holds only letters, digits and " '()+,-./:=?", so any
                ' other character, '@' or '&' among them, forces tag 30.
                If AscW(c) > 127 OrElse Not (Char.IsLetterOrDigit(c) OrElse " '()+,-./:=?".IndexOf(c) >= 0) Then
                    Return 30
                End If
            Next
            Return 19
        End Function

    End Class

    Partial Public Class StringTypeVariant1
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant2
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant3
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant4
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant5
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant6
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant7
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant8
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant9
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant10
        Inherits Asn1StringType
    End Class

    Public Class UnboundedStringType
        Inherits Asn1StringType

        Public Sub New(ByVal oid As String)
            ' With Integer.MaxValue as the limit, the length check in Value can never fail.
            MyBase.New(oid, Integer.MaxValue)
        End Sub
    End Class

    Partial Public Class StringTypeVariant11
        Inherits Asn1StringType
    End Class

    Partial Public Class StringTypeVariant12
        Inherits Asn1StringType
    End Class

End Class
End Namespace
