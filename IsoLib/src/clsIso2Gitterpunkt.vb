''' <summary>
''' Grid point made of the inherited Y/X coordinates, an interpolated value H, and a Key that
''' clsIso2GitterPunkte sets to the point's position in grid order.
''' </summary>
Public Class clsIso2Gitterpunkt
    Inherits PelroRix.clsYXKoordinate
    Private mH As Double
    Private mKey As Long
    Property Key() As Long
        Get
            Return mKey
        End Get
        Set(ByVal value As Long)
            mKey = value
        End Set
    End Property
    Public Property H() As Double
        Get
            H = mH
        End Get
        Set(ByVal Value As Double)
            mH = Value
        End Set
    End Property
End Class
