''' <summary>
''' Zellen der Anomaliestatistik: wie clsIso2Flaechen, legt aber clsIsoStatFlaeche an.
''' </summary>
Public Class clsIsoStatFlaechen
    Inherits clsIso2Flaechen

    Public Overrides Function CreateFlaeche() As Object
        Return New clsIsoStatFlaeche
    End Function
End Class

''' <summary>
''' Statistikzelle: sammelt in GP_S die Isogitterpunkte, die in ihr liegen.
''' </summary>
Public Class clsIsoStatFlaeche
    Inherits clsIso2Flaeche

    Private mGP_S As New ArrayList
    Private mMin As Double
    Private mMax As Double

    Public ReadOnly Property GP_S As ArrayList
        Get
            Return mGP_S
        End Get
    End Property

    ''' <summary>
    ''' Spanne der Werte H der Punkte in GP_S; 0 ohne Punkte.
    ''' </summary>
    Public ReadOnly Property DiffMinMax As Double
        Get
            Return mMax - mMin
        End Get
    End Property

    Public Sub BerechneMinMax()
        Dim gp As clsIso2Gitterpunkt
        mMin = 0
        mMax = 0
        For i As Integer = 0 To mGP_S.Count - 1
            gp = CType(mGP_S(i), clsIso2Gitterpunkt)
            If i = 0 Or gp.H < mMin Then mMin = gp.H
            If i = 0 Or gp.H > mMax Then mMax = gp.H
        Next
    End Sub
End Class
