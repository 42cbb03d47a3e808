''' <summary>
''' Handler signature taking the raising object and a clsViewGrafikEventArgs instance.
''' </summary>
Public Delegate Sub ViewGrafikEventHandler(sender As Object, e As clsViewGrafikEventArgs)
