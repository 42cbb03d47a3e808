''' <summary>
''' Die projizierten Vierecke der 3D-Ansicht (frmView3D), je eines aus vier Geländepunkten.
''' </summary>
Public Class cls2DPolys
    Inherits ArrayList

    Private mMinWert, mMaxWert As Double
    Private mMinY, mMinX, mMaxY, mMaxX As Double

    Public ReadOnly Property MinWert() As Double
        Get
            Return mMinWert
        End Get
    End Property
    Public ReadOnly Property MaxWert() As Double
        Get
            Return mMaxWert
        End Get
    End Property
    Public ReadOnly Property MinY() As Double
        Get
            Return mMinY
        End Get
    End Property
    Public ReadOnly Property MinX() As Double
        Get
            Return mMinX
        End Get
    End Property
    Public ReadOnly Property MaxY() As Double
        Get
            Return mMaxY
        End Get
    End Property
    Public ReadOnly Property MaxX() As Double
        Get
            Return mMaxX
        End Get
    End Property

    ''' <summary>
    ''' Grenzen der Werte und der Eckpunkte aller Vierecke; alle 0, wenn keines vorhanden ist.
    ''' </summary>
    Public Sub BerechneMaxWerte()
        Dim p As cls2DPoly
        Dim erster As Boolean = True
        mMinWert = 0 : mMaxWert = 0
        mMinY = 0 : mMinX = 0 : mMaxY = 0 : mMaxX = 0
        For Each p In Me
            If erster Or p.wert < mMinWert Then mMinWert = p.wert
            If erster Or p.wert > mMaxWert Then mMaxWert = p.wert
            For Each pt As Point In p.poly
                If erster Or pt.Y < mMinY Then mMinY = pt.Y
                If erster Or pt.Y > mMaxY Then mMaxY = pt.Y
                If erster Or pt.X < mMinX Then mMinX = pt.X
                If erster Or pt.X > mMaxX Then mMaxX = pt.X
                erster = False
            Next
        Next
    End Sub
End Class

Public Class cls2DPoly
    ''' <summary>
    ''' Fünf Punkte, der letzte wiederholt den ersten.
    ''' </summary>
    Public poly(4) As Point
    Public wert As Double
    Public Farbe As Brush
End Class
