Namespace KeyProtection
    Partial Friend NotInheritable Class ProtectedKey
        ' Every instance the constructors build is listed here by a weak reference, which does not
        ' keep it alive. Dead references are dropped when the list is full.
        Private Shared ReadOnly m_Instances As New List(Of WeakReference)

        Private Shared Sub el(ByVal instance As Object)
            SyncLock m_Instances
                If m_Instances.Count = m_Instances.Capacity Then
                    m_Instances.RemoveAll(Function(reference) Not reference.IsAlive)
                End If
                m_Instances.Add(New WeakReference(instance))
            End SyncLock
        End Sub
    End Class
End Namespace
