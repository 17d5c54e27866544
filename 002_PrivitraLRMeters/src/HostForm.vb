''' <summary>
''' Form that tracks a PropertyProxy. SetProxy passes the proxy on to LRMeter and subscribes, so
''' each later Size change on the proxy resizes this form.
''' </summary>
Friend Class HostForm
    Inherits Form

    Private proxy As PropertyProxy

    Friend Sub SetProxy(proxy As PropertyProxy)
        Me.proxy = proxy
        LRMeter.SetProxy(proxy)
        AddHandler proxy.PropertyChanged, AddressOf PropertyChanged
    End Sub

    Private Function PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If InvokeRequired Then
            ' Proxy events are raised on whichever thread wrote the value. Invoke reruns this
            ' handler on the thread that created the form, which is the thread started in
            ' CreateLRMeter.
            Invoke(New Func(Of Object)(Function() PropertyChanged(sender, e)))
        Else
            Select Case e.PropertyName
                Case "Size"
                    Me.Size = proxy.Size
            End Select
        End If
        Return Nothing
    End Function

End Class
