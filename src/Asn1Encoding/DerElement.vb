' DER node and conversions, shared by Asn1Encoding and App.Cryptography. The work is handed on
' to Mono.Security's ASN1 and ASN1Convert; a DerElement only wraps one of their nodes, so a child
' taken with GetChild is the same node the parent holds.
Friend NotInheritable Class DerElement
    Friend ReadOnly Node As Mono.Security.ASN1

    Public Sub New(ByVal tag As Byte)
        Node = New Mono.Security.ASN1(tag)
    End Sub

    Public Sub New(ByVal tag As Byte, ByVal data As Byte())
        Node = New Mono.Security.ASN1(tag, data)
    End Sub

    ''' <summary>Parses one encoded element, with its children when the tag is constructed.</summary>
    Public Sub New(ByVal data As Byte())
        Node = New Mono.Security.ASN1(data)
    End Sub

    Friend Sub New(ByVal node As Mono.Security.ASN1)
        Me.Node = node
    End Sub

    Public Function GetTag() As Byte
        Return Node.Tag
    End Function

    Public Function GetChild(ByVal index As Integer) As DerElement
        Return New DerElement(Node(index))
    End Function

    Public Function GetChildCount() As Integer
        Return Node.Count
    End Function

    ''' <summary>The content bytes; for a node with children, their encodings one after another.</summary>
    Public Function GetData() As Byte()
        Return Node.Value
    End Function

    Public Sub SetData(ByVal data As Byte())
        Node.Value = data
    End Sub

    Public Function Add(ByVal child As DerElement) As DerElement
        Node.Add(child.Node)
        Return child
    End Function

    ''' <summary>Tag, length and content.</summary>
    Public Function Encode() As Byte()
        Return Node.GetBytes()
    End Function
End Class

Friend NotInheritable Class AsnConvert
    Public Shared Function ToText(ByVal element As DerElement) As String
        Return Mono.Security.ASN1Convert.ToOid(element.Node)
    End Function

    Public Shared Function ToInt32(ByVal element As DerElement) As Integer
        Return Mono.Security.ASN1Convert.ToInt32(element.Node)
    End Function

    ''' <summary>Turns a dotted OID such as 2.5.4.3 into its OBJECT IDENTIFIER element.</summary>
    Public Shared Function FromOid(ByVal oid As String) As DerElement
        Return New DerElement(Mono.Security.ASN1Convert.FromOid(oid))
    End Function

    Public Shared Function FromInt32(ByVal value As Integer) As DerElement
        Return New DerElement(Mono.Security.ASN1Convert.FromInt32(value))
    End Function
End Class
