Public Class Observable

    Private observers As New ArrayList

    Public Sub addObserver(ByVal ob As Observer)
        SyncLock observers
            observers.Add(ob)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Calls update on every observer, on the thread that notifies.
    ''' </summary>
    Public Sub notifyObservers(ByVal msg As Integer, ByVal data As Integer)
        Dim lista As Object()
        SyncLock observers
            lista = observers.ToArray()
        End SyncLock
        For Each ob As Observer In lista
            ob.update(Me, msg, data)
        Next
    End Sub

End Class
