''' <summary>
''' Holds one grid cell bounded by the four corner grid points GP_LU, GP_RU, GP_LO and GP_RO, and
''' derives its centre coordinates and mean height from them. yMittel and xMittel are recomputed on
''' every read, whereas Mittelwert changes only through BerechneMittelwert or its setter and must be
''' recalculated after corner heights change. A bit mask of MARKER_ flags is set with AddMarker,
''' cleared with SubMarker and tested with IsMarker.
''' </summary>
Public Class clsIso2Flaeche


    ''' <summary>
    ''' Each marker is a distinct single bit, so several flags combine with Or in one Integer.
    ''' </summary>
    Public Const MARKER_SP As Integer = &H1
    Public Const MARKER_SPUMRING As Integer = &H4
    Public Const MARKER_OUTSPF As Integer = &H8
    Public Const MARKER_INSPF As Integer = &H10
    Public Const MARKER_LINKS As Integer = &H20
    Public Const MARKER_OBEN As Integer = &H40
    Public Const MARKER_RECHTS As Integer = &H80
    Public Const MARKER_UNTEN As Integer = &H100
    Public Const MARKER_GRP As Integer = &H400
    Public Const MARKER_TEST2 As Integer = &H800
    Public Const MARKER_FLAECHENUMRING As Integer = &H1000

    ''' <summary>
    ''' Corners start as new instances, so the averages below can be read before any corner is
    ''' assigned.
    ''' </summary>
    Private mGP_LU As New clsIso2Gitterpunkt 'Gitterpunkte
    Private mGP_RU As New clsIso2Gitterpunkt
    Private mGP_LO As New clsIso2Gitterpunkt
    Private mGP_RO As New clsIso2Gitterpunkt
    Private mMittelwert As Double 'Mittelwert
    Private mIdxItemScala As Integer
    Private mKeyGruppe As Integer = -1
    Private mMarker As Integer = 0

    Public Property KeyGruppe As Integer
        Get
            Return mKeyGruppe
        End Get
        Set(value As Integer)
            mKeyGruppe = value
        End Set
    End Property
    Public Property IdxItemScala As Integer
        Get
            Return mIdxItemScala
        End Get
        Set(value As Integer)
            mIdxItemScala = value
        End Set
    End Property
    Public Property Mittelwert As Double
        Get
            Return mMittelwert
        End Get
        Set(value As Double)
            mMittelwert = value
        End Set
    End Property
    Public Property GP_LU As clsIso2Gitterpunkt
        Get
            Return mGP_LU
        End Get
        Set(value As clsIso2Gitterpunkt)
            mGP_LU = value
        End Set
    End Property
    Public Property GP_RU As clsIso2Gitterpunkt
        Get
            Return mGP_RU
        End Get
        Set(value As clsIso2Gitterpunkt)
            mGP_RU = value
        End Set
    End Property
    Public Property GP_LO As clsIso2Gitterpunkt
        Get
            Return mGP_LO
        End Get
        Set(value As clsIso2Gitterpunkt)
            mGP_LO = value
        End Set
    End Property
    Public Property GP_RO As clsIso2Gitterpunkt
        Get
            Return mGP_RO
        End Get
        Set(value As clsIso2Gitterpunkt)
            mGP_RO = value
        End Set
    End Property
    Public ReadOnly Property yMittel As Double
        Get
            Return (mGP_LU.Y + mGP_RU.Y + mGP_LO.Y + mGP_RO.Y) / 4
        End Get
    End Property
    Public ReadOnly Property xMittel As Double
        Get
            Return (mGP_LU.X + mGP_RU.X + mGP_LO.X + mGP_RO.X) / 4
        End Get
    End Property


    '==== Marker ===================================================================
    Public ReadOnly Property Marker As Integer
        Get
            Return mMarker
        End Get
    End Property
    ''' <summary>
    ''' All four corner H values count equally; e.g. 10, 12, 14 and 16 give 13.
    ''' </summary>
    Public Sub BerechneMittelwert()
        mMittelwert = (mGP_LU.H + mGP_RU.H + mGP_LO.H + mGP_RO.H) / 4
    End Sub

    Public Sub AddMarker(ByVal wert As Integer)
        mMarker = mMarker Or wert
    End Sub
    ''' <summary>
    ''' Or first sets the bits and Xor then clears them, so exactly wert's bits end up cleared
    ''' whatever their prior state: &amp;H21 with wert &amp;H20 gives &amp;H01, and &amp;H01 with
    ''' &amp;H20 stays &amp;H01.
    ''' </summary>
    Public Sub SubMarker(ByVal wert As Integer)
        mMarker = mMarker Or wert
        mMarker = mMarker Xor wert
    End Sub
    ''' <summary>
    ''' True only if every bit of wert is set, so a combined wert requires all its flags; wert 0
    ''' always gives True.
    ''' </summary>
    Public Function IsMarker(ByVal wert As Integer) As Boolean
        If (mMarker And wert) = wert Then
            IsMarker = True
        Else
            IsMarker = False
        End If
    End Function


End Class
