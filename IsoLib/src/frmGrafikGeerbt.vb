''' <summary>
''' An empty class whose body declares no members or behaviour.
''' </summary>
Public Class frmGrafikGeerbt

End Class
