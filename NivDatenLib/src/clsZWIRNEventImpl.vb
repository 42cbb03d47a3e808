''' <summary>
''' Event delegate type whose handlers receive a sender and clsZWIRNEventArgs.
''' </summary>
Public Delegate Sub ZWIRNEventHandler(ByVal sender As Object, ByVal e As clsZWIRNEventArgs)
