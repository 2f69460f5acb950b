''' <summary>
''' Signature of IServerQuery's Log event, passing the sender and an Aj_1618.
''' </summary>
Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As Aj_1618)
