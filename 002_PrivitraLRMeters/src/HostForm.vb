''' <summary>
''' Top-level window that LRMeter runs on its own thread and reparents into itself.
''' </summary>
Friend Class HostForm
    Inherits Form

    Private proxy As PropertyProxy

    Friend Sub SetProxy(proxy As PropertyProxy)
        Me.proxy = proxy
    End Sub

End Class
