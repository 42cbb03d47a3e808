Imports PelroRix

''' <summary>
''' Geländemodell für die 3D-Ansicht (frmView3D): die Punkte eines Isogitters mit ihrer Projektion
''' Dx, Dy in die Bildebene. Gespeichert Spalte für Spalte (je Reihen Punkte gleichen Hochwerts),
''' die nördlichste Spalte zuerst, damit die Vierecke von hinten nach vorn gezeichnet werden.
''' </summary>
Public Class clsGelaendepunkte
    Private Const AL_START As Integer = 30
    Private Const V_START As Integer = 30

    Private mPunkte As New ArrayList
    Private mUmriss As New clsYXKoordinaten
    Private mReihen As Integer
    Private mSpalten As Integer
    Private mYMitte, mXMitte, mHMitte As Double
    Private mFaktorZ As Double = 1.0
    Private mFaktorZStart As Double = 1.0
    Private mMS As Double = 1.0
    Private mAl_S As Integer = AL_START
    Private mV_S As Integer = V_START

    Public ReadOnly Property Anzahl() As Integer
        Get
            Return mPunkte.Count
        End Get
    End Property
    Public ReadOnly Property Reihen() As Integer
        Get
            Return mReihen
        End Get
    End Property
    Public ReadOnly Property Spalten() As Integer
        Get
            Return mSpalten
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal idx As Integer) As clsGelaendepunkt
        Get
            Return CType(mPunkte(idx), clsGelaendepunkt)
        End Get
    End Property
    ''' <summary>
    ''' Die vier Ecken des Gitters.
    ''' </summary>
    Public ReadOnly Property Umriss() As clsYXKoordinaten
        Get
            Return mUmriss
        End Get
    End Property
    ''' <summary>
    ''' Überhöhung: Dz = H * FaktorZ.
    ''' </summary>
    Public Property FaktorZ() As Double
        Get
            Return mFaktorZ
        End Get
        Set(ByVal Value As Double)
            mFaktorZ = Value
        End Set
    End Property
    ''' <summary>
    ''' Maßstab der Projektion.
    ''' </summary>
    Public Property MS() As Double
        Get
            Return mMS
        End Get
        Set(ByVal Value As Double)
            mMS = Value
        End Set
    End Property
    ''' <summary>
    ''' Horizontaler Blickwinkel in Grad: Drehung des Modells um die Senkrechte.
    ''' </summary>
    Public Property Al_S() As Integer
        Get
            Return mAl_S
        End Get
        Set(ByVal Value As Integer)
            mAl_S = Value
        End Set
    End Property
    ''' <summary>
    ''' Vertikaler Blickwinkel in Grad: 0 von der Seite, 90 senkrecht von oben.
    ''' </summary>
    Public Property V_S() As Integer
        Get
            Return mV_S
        End Get
        Set(ByVal Value As Integer)
            mV_S = Value
        End Set
    End Property

    ''' <summary>
    ''' Übernimmt alle Punkte des Gitters; FaktorZ ist vorher zu setzen und gilt als Wert für Reset.
    ''' </summary>
    Public Sub IniFromIsoGitter(ByVal rGitter As clsIso2GitterPunkte)
        Dim iX, iY As Integer
        Dim gp As clsIso2Gitterpunkt
        Dim p As clsGelaendepunkt

        mPunkte.Clear()
        mUmriss.Clear()
        mReihen = CInt(rGitter.AnzPunkteY)
        mSpalten = CInt(rGitter.AnzPunkteX)
        For iX = mSpalten - 1 To 0 Step -1
            For iY = 0 To mReihen - 1
                gp = CType(rGitter(iX * mReihen + iY), clsIso2Gitterpunkt)
                p = New clsGelaendepunkt
                p.Y = gp.Y
                p.X = gp.X
                p.H = gp.H
                mPunkte.Add(p)
            Next
        Next
        mUmriss.Add(New clsYXKoordinate(rGitter.YMin, rGitter.XMin))
        mUmriss.Add(New clsYXKoordinate(rGitter.YMax, rGitter.XMin))
        mUmriss.Add(New clsYXKoordinate(rGitter.YMax, rGitter.XMax))
        mUmriss.Add(New clsYXKoordinate(rGitter.YMin, rGitter.XMax))
        mYMitte = (rGitter.YMin + rGitter.YMax) / 2
        mXMitte = (rGitter.XMin + rGitter.XMax) / 2
        mHMitte = (rGitter.HMin + rGitter.HMax) / 2
        mFaktorZStart = mFaktorZ
        AktBerechnung()
    End Sub

    ''' <summary>
    ''' Dreht jeden Punkt um die Mitte des Gitters um Al_S, neigt ihn um V_S und skaliert mit MS.
    ''' </summary>
    Public Sub AktBerechnung()
        Dim al As Double = mAl_S * Math.PI / 180
        Dim v As Double = mV_S * Math.PI / 180
        Dim dy, dx, tiefe As Double
        For Each p As clsGelaendepunkt In mPunkte
            dy = p.Y - mYMitte
            dx = p.X - mXMitte
            tiefe = dy * Math.Sin(al) + dx * Math.Cos(al)
            p.Dz = p.H * mFaktorZ
            p.Dx = (dy * Math.Cos(al) - dx * Math.Sin(al)) * mMS
            p.Dy = (tiefe * Math.Sin(v) + (p.H - mHMitte) * mFaktorZ * Math.Cos(v)) * mMS
        Next
    End Sub

    Public Sub Reset()
        mFaktorZ = mFaktorZStart
        mMS = 1.0
        mAl_S = AL_START
        mV_S = V_START
        AktBerechnung()
    End Sub
End Class

Public Class clsGelaendepunkt
    Inherits clsYXKoordinate
    Public H As Double
    ''' <summary>
    ''' Projektion: Dx nach rechts, Dy nach oben; Dz ist die überhöhte Höhe (0 blendet aus).
    ''' </summary>
    Public Dx, Dy, Dz As Double
End Class
