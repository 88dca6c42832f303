''' <summary>
''' Signature for handlers that receive a sender and a PropertySpecEventArgs payload.
''' </summary>
Public Delegate Sub PropertySpecEventHandler(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
