''' <summary>
''' Extends clsLINIVStrecken with a single BezLinie text property that returns whatever was last
''' set.
''' </summary>
Public Class clsLINIVLinie
    Inherits clsLINIVStrecken

    Private mBezLinie As String

    Public Property BezLinie() As String
        Get
            Return mBezLinie
        End Get
        Set(ByVal value As String)
            mBezLinie = value
        End Set
    End Property

End Class
