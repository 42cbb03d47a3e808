''' <summary>
''' Describes a line section by its start point AP and end point EP. APU and EPU return the last
''' character of each id, and APOnly and EPOnly return at most its first ten characters. For an
''' 11-character AP ending in 8, APU gives "8" and APOnly gives the first ten characters.
''' </summary>
Public Class clsZWIRNLinienabschnitte
    Inherits clsZWIRNAbschnitte

    Private mAP As String 'Anfangspunkt_Linie 
    Private mEP As String 'Endpunkt_Linie 



    Sub New()
        MyBase.New()

    End Sub
    Public Property AP As String
        Get
            Return mAP
        End Get
        Set(value As String)
            mAP = value
        End Set
    End Property
    Public Property EP As String
        Get
            Return mEP
        End Get
        Set(value As String)
            mEP = value
        End Set
    End Property
    ReadOnly Property APU As String
        Get
            Return Right(AP, 1)
        End Get
    End Property
    ReadOnly Property EPU As String
        Get
            Return Right(EP, 1)
        End Get
    End Property
    ReadOnly Property APOnly As String
        Get
            ' Ids longer than ten characters are cut to ten, and shorter ones are returned
            ' unchanged.
            If mAP.Length > 10 Then
                Return mAP.Substring(0, 10)
            Else
                Return mAP
            End If
        End Get
    End Property
    ReadOnly Property EPOnly As String
        Get
            If mEP.Length > 10 Then
                Return mEP.Substring(0, 10)
            Else
                Return mEP
            End If
        End Get
    End Property


End Class
