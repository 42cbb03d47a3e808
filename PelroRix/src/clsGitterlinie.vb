''' <summary>
''' An ArrayList that also carries an IsTKLinie flag, stored in mTK and set to True by the
''' constructor until a caller changes it.
''' </summary>
Public Class clsGitterlinie
    Inherits System.Collections.ArrayList

#Region "Declarations"
    Private mTK As Boolean
#End Region

#Region "Properties"
    Property IsTKLinie() As Boolean
        Get
            IsTKLinie = mTK
        End Get
        Set(ByVal Value As Boolean)
            mTK = Value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()
        mTK = True
    End Sub
End Class
