''' <summary>
''' Holds one support point for the interpolation: the inherited point data plus the value to
''' interpolate (InterWert), a per-point coefficient (Koeff) and an integer key that is stored in a
''' Long field behind an Integer property.
''' </summary>
Public Class clsInterPunkt
    Inherits PelroRix.clsVermPunkt
    Private mInterWert As Double
    Private mKoeff As Double
    Private mKey As Long
    Public Property Key() As Integer
        Get
            Return mKey
        End Get
        Set(ByVal Value As Integer)
            mKey = Value
        End Set
    End Property
    Public Property Koeff() As Double
        Get
            Return mKoeff
        End Get
        Set(ByVal Value As Double)
            mKoeff = Value
        End Set
    End Property
    Public Property InterWert() As Double
        Get
            Return mInterWert
        End Get
        Set(ByVal Value As Double)
            mInterWert = Value
        End Set
    End Property
End Class
