''' <summary>
''' Extends clsYXKoordinate with a TK25Nr string and a TKLinie flag; the constructor sets the flag
''' to True, and TK25Nr starts as Nothing.
''' </summary>
Public Class clsGitterlinienpunkt
    Inherits clsYXKoordinate

#Region "Declarations"
    Public TK25Nr As String

    Private mTKLinie As Boolean
#End Region

#Region "Properties"
    Property TKLinie() As Boolean
        Get
            TKLinie = mTKLinie
        End Get
        Set(ByVal Value As Boolean)
            mTKLinie = Value
        End Set
    End Property
#End Region


    Public Sub New()
        MyBase.New()
        mTKLinie = True
    End Sub

End Class
