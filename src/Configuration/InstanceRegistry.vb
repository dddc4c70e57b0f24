Namespace Configuration
''' <summary>
''' Lists every instance the constructors build by a weak reference, which does not keep it
''' alive. Dead references are dropped when the list is full.
''' </summary>
Friend Module InstanceRegistry
    Private ReadOnly m_Instances As New List(Of WeakReference)

    Friend Sub RegisterInstance(ByVal instance As Object)
        SyncLock m_Instances
            If m_Instances.Count = m_Instances.Capacity Then
                m_Instances.RemoveAll(Function(reference) Not reference.IsAlive)
            End If
            m_Instances.Add(New WeakReference(instance))
        End SyncLock
    End Sub
End Module
End Namespace
