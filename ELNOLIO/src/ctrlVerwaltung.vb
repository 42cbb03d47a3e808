''' <summary>
''' Its order, gravity status and accuracy type boxes come from the designer part.
''' </summary>
Public Class ctrlVerwaltung

End Class
