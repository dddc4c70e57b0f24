Namespace KeyProtection
    Partial Friend NotInheritable Class ProtectedKey
        ''' <summary>
        ''' Forwards to the shared registry, which holds the instance only by weak reference.
        ''' </summary>
        Private Shared Sub RegisterInstance(ByVal instance As Object)
            Configuration.RegisterInstance(instance)
        End Sub
    End Class
End Namespace
