''' <summary>
''' Plain data holder that pairs a name with a point count and has no behavior.
''' </summary>
Public Class clsStreifen
    Public Name As String
    Public AnzPunkte As Integer
End Class
