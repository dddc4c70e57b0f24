' STAND-IN: the program hides its own strings behind numbers (Messages.StringDecoder,
' StringTable.TextLookup, Literals.LiteralTable). Their decoder is not part of this
' source and is not written here: this stand-in decodes nothing and returns a
' placeholder that only names the number it was asked for.
Namespace Messages
    Friend NotInheritable Class StringDecoder
        Public Shared Function GetString(ByVal id As Integer) As String
            Return "[hidden string " & id & "]"
        End Function
    End Class
End Namespace

Namespace StringTable
    Friend NotInheritable Class TextLookup
        Public Shared Function GetString(ByVal id As Integer) As String
            Return Messages.StringDecoder.GetString(id)
        End Function
    End Class
End Namespace

Namespace Literals
    Friend NotInheritable Class LiteralTable
        Public Shared Function GetString(ByVal id As Integer) As String
            Return Messages.StringDecoder.GetString(id)
        End Function

        Public Shared Function getDecryptedString(ByVal id As Integer) As String
            Return Messages.StringDecoder.GetString(id)
        End Function
    End Class
End Namespace
