''' <summary>
''' Delegate for handlers that take a sender and a clsIsoLibEventArgs.
''' </summary>
Public Delegate Sub IsoLibEventHandler(ByVal sender As Object, ByVal e As clsIsoLibEventArgs)
