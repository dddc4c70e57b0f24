Namespace Asn1Encoding
Partial Friend Class Asn1Schema

    ' Each variant takes its identifier and its length limit from the caller.

    Partial Public Class StringTypeVariant1
        ''' <summary>
        ''' Both arguments go unchanged to the base constructor. This variant adds no state or
        ''' checks of its own here.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant2
        ''' <summary>
        ''' Same as the first variant: the identifier and limit are passed straight to the base.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant3
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant4
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant5
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant6
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant7
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant8
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant9
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant10
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant11
        ''' <summary>
        ''' Passes both arguments straight to the base constructor.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

    Partial Public Class StringTypeVariant12
        ''' <summary>
        ''' Passes both arguments straight to the base constructor, like the eleven variants above.
        ''' </summary>
        Public Sub New(ByVal oid As String, ByVal maxLength As Integer)
            MyBase.New(oid, maxLength)
        End Sub
    End Class

End Class
End Namespace
