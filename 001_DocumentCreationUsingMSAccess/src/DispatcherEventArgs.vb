''' <summary>
''' Carries the item an event is about, such as the VBA project that was added or removed.
''' </summary>
Friend Class DispatcherEventArgs(Of T)
    Inherits EventArgs

    Friend ReadOnly Property Item As T

    Friend Sub New(item As T)
        Me.Item = item
    End Sub
End Class
