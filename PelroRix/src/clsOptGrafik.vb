' Holds the scale, margins and origin that map world coordinates in y and x onto a drawing medium,
' and derives each from the others. RegGrafikausmass records the bounding box, and GrafikEinpassen
' fits it into a medium size through BerechneMass, then places the origin through
' AktUrsprungGrafikUser. BerechneBlattschnitte builds a clsTKBlattschnitte for the box widened by
' the inner margins. PrepareForPrint moves the visible part of another instance onto this one's
' medium. Each scale, MassY or MassX, is paired with a MassYWert or MassXWert equal to the
' matching Massfaktor divided by the scale, and the setters on either side update the other.
Imports System.Collections.SortedList
Imports KoordtransLib

Public Class clsOptGrafik

    ''' <summary>
    ''' AdaptMassM divides 1 by the product of MassY and this constant; with MassY at 1 the result
    ''' is about 3773.6.
    ''' </summary>
    Private Const BPMETER_96 As Single = 0.000265
    Public Const DEV_PRINTER As Long = 1
#Region "Declarations"
    Private mMinY As Double
    Private mMinX As Double
    Private mMaxY As Double
    Private mMaxX As Double
    Private mDy As Double
    Private mDX As Double
    ''' <summary>
    ''' Visible extent in world units; only PrepareForPrint sets these, and AktAusmasseGesamtUser
    ''' turns them back into a medium size.
    ''' </summary>
    Private mDyAusschnitt As Double
    Private mDXAusschnitt As Double

    ''' <summary>
    ''' Medium units per world unit, one per axis; BerechneMass and BerechneMassByAusmass force both
    ''' to the same value.
    ''' </summary>
    Private mMassY As Double
    Private mMassX As Double

    Private mRadiusSymbol As Single
    Private mDevice As Long
    Private mLinienstaerke As Single

    Private mMassYMWert As Double
    Private mMassXMWert As Double
    Private mMassYWert As Double
    Private mMassXWert As Double
    Private mMassFaktorY As Double
    Private mMassFaktorX As Double
    Private mUserRandLinks As Single
    Private mUserRandRechts As Single
    Private mUserRandOben As Single
    Private mUserRandUnten As Single
    Private mGrafikRandOben As Single
    Private mGrafikRandLinks As Single
    Private mGrafikRandRechts As Single
    Private mGrafikRandUnten As Single
    Private mRandInnenOben As Single
    Private mRandInnenLinks As Single
    Private mRandInnenRechts As Single
    Private mRandInnenUnten As Single
        Private mRahmenbreite As Single
    Private mBlattschnitte As clsTKBlattschnitte
    ''' <summary>
    ''' Origin offset in medium units, set by AktUrsprungGrafikUser; YUrOri and XUrOri convert it
    ''' back to world coordinates.
    ''' </summary>
    Private mYUr As Single
    Private mXUr As Single
    Private mWidthMedium As Single
    Private mHeightMedium As Single
    Private mWMSLayers As SortedList
    Private mDimmWert As Integer = 50
    Private mMassWertMap As Integer
    Private mMassH As Double = 1
    Private mMassFaktorH As Double = 1000 '-> durch gelb
    ''' <summary>
    ''' Field initializers run in declaration order, so mMassFaktorH and mMassH are already set here
    ''' and this starts at 1000.
    ''' </summary>
    Private mMassZahlH As Double = mMassFaktorH * mMassH
#End Region

#Region "Properties"

    Public Property MassH() As Double '-> durch gelb
        Get
            Return mMassH
        End Get
        Set(ByVal Value As Double)
            mMassH = Value
            ' Keeps the derived value in step: MassH 2 with the factor at 1000 gives MassZahlH
            ' 2000.
            mMassZahlH = Value * mMassFaktorH
        End Set
    End Property
    Public Property MassZahlH() As Double '-> durch gelb
        Get
            Return mMassZahlH
        End Get
        Set(ByVal Value As Double)
            mMassZahlH = Value
            mMassH = mMassFaktorH / Value
        End Set
    End Property
    Property MassWertMap() As Integer
        Get
            MassWertMap = mMassWertMap
        End Get
        Set(ByVal Value As Integer)
            mMassWertMap = Value
        End Set
    End Property
    Public ReadOnly Property YUrOri() As Double '-> manipuliert durch rot!    mMassY =  mMassFaktorY / mMassYWert
        Get
            ' Divides by the current scale, so mYUr 190 with mMassY 2 puts the origin at world y
            ' 95.
            YUrOri = mYUr / mMassY
        End Get
    End Property
    Public ReadOnly Property XUrOri() As Double
        Get
            ' The sign flip undoes the negation in AktUrsprungGrafikUser: mXUr -110 with mMassX 2
            ' gives world x 55.
            XUrOri = -mXUr / mMassX
        End Get
    End Property
    Public Property DimmWert() As Integer
        Get
            DimmWert = mDimmWert
        End Get
        Set(ByVal Value As Integer)
            mDimmWert = Value
        End Set
    End Property

    Public Property Rahmenbreite() As Single

        Get
            Rahmenbreite = mRahmenbreite
        End Get
        Set(ByVal Value As Single)
            mRahmenbreite = Value
        End Set
    End Property
    Public Property WMSLayers() As SortedList
        Get
            WMSLayers = mWMSLayers
        End Get
        Set(ByVal Value As SortedList)
            mWMSLayers = Value
        End Set
    End Property

    Property RandInnenRechts() As Single
        Get
            RandInnenRechts = mRandInnenRechts
        End Get
        Set(ByVal Value As Single)
            mRandInnenRechts = Value
        End Set
    End Property
    Property RandInnenLinks() As Single
        Get
            RandInnenLinks = mRandInnenLinks
        End Get
        Set(ByVal Value As Single)
            mRandInnenLinks = Value
        End Set
    End Property

    Property RandInnenOben() As Single
        Get
            RandInnenOben = mRandInnenOben
        End Get
        Set(ByVal Value As Single)
            mRandInnenOben = Value
        End Set
    End Property
    Property RandInnenUnten() As Single
        Get
            RandInnenUnten = mRandInnenUnten
        End Get
        Set(ByVal Value As Single)
            mRandInnenUnten = Value
        End Set
    End Property

    Property Blattschnitte() As clsTKBlattschnitte
        Get
            Blattschnitte = mBlattschnitte
        End Get
        Set(ByVal Value As clsTKBlattschnitte)
            mBlattschnitte = Value

        End Set
    End Property

    Property MassY() As Double
        Get
            MassY = mMassY
        End Get
        Set(ByVal Value As Double)
            mMassY = Value
            ' Setting a scale recomputes its paired value: MassY 2 with a factor of 1000 gives
            ' MassYWert 500. A scale of 0 yields an infinite Wert, since these are Doubles.
            mMassYWert = mMassFaktorY / Value
        End Set
    End Property
    Property MassX() As Double
        Get
            MassX = mMassX
        End Get
        Set(ByVal Value As Double)
            mMassX = Value

            mMassXWert = mMassFaktorX / Value
        End Set
    End Property
    Property Linienstaerke() As Single
        Get
            Linienstaerke = mLinienstaerke
        End Get
        Set(ByVal Value As Single)
            mLinienstaerke = Value
        End Set
    End Property
    Property RadiusSymbol() As Single
        Get
            RadiusSymbol = mRadiusSymbol
        End Get
        Set(ByVal Value As Single)
            mRadiusSymbol = Value
        End Set
    End Property
    Property Dy() As Double
        Get
            Dy = mDy
        End Get
        Set(ByVal Value As Double)
            mDy = Value
        End Set
    End Property
    Property Dx() As Double
        Get
            Dx = mDX
        End Get
        Set(ByVal Value As Double)
            mDX = Value
        End Set
    End Property
    ReadOnly Property DyAusschnitt() As Double
        Get
            DyAusschnitt = mDyAusschnitt
        End Get

    End Property
    ReadOnly Property DxAusschnitt() As Double
        Get
            DxAusschnitt = mDXAusschnitt
        End Get
    End Property


    Property Device() As Long
        Get
            Device = mDevice
        End Get
        Set(ByVal Value As Long)
            mDevice = Value
        End Set
    End Property
    Property MassYWert() As Double
        Get
            MassYWert = mMassYWert
        End Get
        Set(ByVal Value As Double)
            mMassYWert = Value
            ' Inverse of the MassY setter, so MassYWert 500 with the factor 1000 restores MassY 2.
            mMassY = mMassFaktorY / Value
        End Set
    End Property
    Property MassXWert() As Double
        Get
            MassXWert = mMassXWert
        End Get
        Set(ByVal Value As Double)
            mMassXWert = Value
            mMassX = mMassFaktorX / Value
        End Set
    End Property
    Property MassYmWert() As Double
        Get
            MassYmWert = mMassYMWert
        End Get
        Set(ByVal Value As Double)
            mMassYMWert = Value
        End Set
    End Property
    Property MassXmWert() As Double
        Get
            MassXmWert = mMassXMWert
        End Get
        Set(ByVal Value As Double)
            mMassXMWert = Value
        End Set
    End Property
    Property WidthMedium() As Single
        Get
            WidthMedium = Me.mWidthMedium
        End Get
        Set(ByVal Value As Single)
            Me.mWidthMedium = Value
        End Set
    End Property

    Property HeightMedium() As Single
        Get
            HeightMedium = Me.mHeightMedium
        End Get
        Set(ByVal Value As Single)
            Me.mHeightMedium = Value
        End Set
    End Property
    Property MinY() As Double
        Get
            MinY = mMinY
        End Get
        Set(ByVal Value As Double)
            mMinY = Value
        End Set
    End Property
    Property MinX() As Double
        Get
            MinX = mMinX
        End Get
        Set(ByVal Value As Double)
            mMinX = Value
        End Set
    End Property
    Property MaxY() As Double
        Get
            MaxY = mMaxY
        End Get
        Set(ByVal Value As Double)
            mMaxY = Value
        End Set
    End Property
    Property MaxX() As Double
        Get
            MaxX = mMaxX
        End Get
        Set(ByVal Value As Double)
            mMaxX = Value
        End Set
    End Property
    Property YUr() As Single
        Get
            YUr = mYUr
        End Get
        Set(ByVal Value As Single)
            mYUr = Value
        End Set
    End Property
    Property XUr() As Single
        Get
            XUr = mXUr
        End Get
        Set(ByVal Value As Single)
            mXUr = Value
        End Set
    End Property
    Property GrafikRandRechts() As Single
        Get
            GrafikRandRechts = mGrafikRandRechts
        End Get
        Set(ByVal Value As Single)
            mGrafikRandRechts = Value
        End Set
    End Property
    Property GrafikRandLinks() As Single
        Get
            GrafikRandLinks = mGrafikRandLinks
        End Get
        Set(ByVal Value As Single)
            mGrafikRandLinks = Value
        End Set
    End Property
    Property GrafikRandOben() As Single
        Get
            GrafikRandOben = mGrafikRandOben
        End Get
        Set(ByVal Value As Single)
            mGrafikRandOben = Value
        End Set
    End Property
    Property GrafikRandUnten() As Single
        Get
            GrafikRandUnten = mGrafikRandUnten
        End Get
        Set(ByVal Value As Single)
            mGrafikRandUnten = Value
        End Set
    End Property


    Property UserRandRechts() As Single
        Get
            UserRandRechts = mUserRandRechts
        End Get
        Set(ByVal Value As Single)
            mUserRandRechts = Value
        End Set
    End Property
    Property UserRandLinks() As Single
        Get
            UserRandLinks = mUserRandLinks
        End Get
        Set(ByVal Value As Single)
            mUserRandLinks = Value
        End Set
    End Property
    Property UserRandOben() As Single
        Get
            UserRandOben = mUserRandOben
        End Get
        Set(ByVal Value As Single)
            mUserRandOben = Value
        End Set
    End Property
    Property UserRandUnten() As Single
        Get
            UserRandUnten = mUserRandUnten
        End Get
        Set(ByVal Value As Single)
            mUserRandUnten = Value

        End Set
    End Property
    Property MassfaktorY() As Double
        Get
            MassfaktorY = mMassFaktorY
        End Get
        Set(ByVal Value As Double)
            mMassFaktorY = Value
        End Set
    End Property
    Property MassfaktorX() As Double
        Get
            MassfaktorX = mMassFaktorX
        End Get
        Set(ByVal Value As Double)
            mMassFaktorX = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Only the scales are set here; MassYWert and MassXWert stay 0 until BerechneMass or a scale
    ''' setter runs.
    ''' </summary>
    Public Sub New()
        mMassFaktorY = 1000
        mMassFaktorX = 1000
        mMassX = 1
        mMassY = 1
        mRadiusSymbol = 3
        mLinienstaerke = 1
        mDevice = 0
        mUserRandLinks = 0
        mUserRandOben = 0
        mUserRandUnten = 0
        mUserRandRechts = 0
        mGrafikRandLinks = 10
        mGrafikRandOben = 10
        mGrafikRandUnten = 20
        mGrafikRandRechts = 10
    End Sub

    Public Sub AktUrsprungGrafikUser()
        ' Anchors the origin at the box's minimum y and maximum x, so the left margins pair with
        ' MinY and the top margins with MaxX.
        AktUrsprungGrafikUser(mMinY, mMaxX)
    End Sub
    Public Sub AktUrsprungGrafikUser(ByVal y0 As Double, ByVal x0 As Double)
        ' Example: MinY 100, MassY 2 and left margins of 0 plus 10 give mYUr 190; MaxX 50, MassX 2
        ' and top margins of 0 plus 10 give mXUr -110.
        mYUr = y0 * mMassY - (mUserRandLinks + mGrafikRandLinks)
        mXUr = -(x0 * mMassX + (mUserRandOben + mGrafikRandOben))

    End Sub
    Public Sub BerechneMass(ByVal dy As Double, ByVal dx As Double, ByVal width As Single, ByVal height As Single)

        ' These fields are written directly, so MassYWert and MassXWert are updated below once
        ' the common scale is known.
        mMassY = width / dy
        mMassX = height / dx
        ' The smaller ratio wins so the whole box fits both ways: width 800 over dy 400 is 2,
        ' height 600 over dx 200 is 3, and both scales become 2.
        If mMassY < mMassX Then
            mMassX = mMassY
        Else
            mMassY = mMassX
        End If
        ' With the factor at 1000 and a scale of 2, both Wert fields become 500.
        mMassYWert = mMassFaktorY / mMassY
        mMassXWert = mMassFaktorX / mMassX


        ' AdaptMassM reads MassY, so it has to follow the unified scale.
        AdaptMassM()

    End Sub
    Public Sub AktAusmasseGesamtUser()
        ' Multiplying by the factor over the Wert recovers the scale: DyAusschnitt 400 at MassY 2
        ' gives 800, and the left and right user and graphic margins of 0, 0, 10 and 10 make 820.
        Me.mWidthMedium = Me.DyAusschnitt * mMassFaktorY / mMassYWert + mUserRandLinks + mUserRandRechts + mGrafikRandLinks + mGrafikRandRechts
        ' mWidthMedium in user scale
        Me.mHeightMedium = Me.DxAusschnitt * mMassFaktorX / mMassXWert + mUserRandOben + mUserRandUnten + mGrafikRandOben + mGrafikRandUnten
        ' mHeightMedium in user scale
    End Sub
    Public Sub BerechneMassByAusmass()
        BerechneMassByAusmass(mDy, mDX)
    End Sub
    ''' <summary>
    ''' Reverses AktAusmasseGesamtUser: it subtracts all margins from the medium size, divides by
    ''' the source extent and keeps the smaller ratio for both axes. For example, 820 wide with 20
    ''' of margins over 400 gives 2.
    ''' </summary>
    Sub BerechneMassByAusmass(ByVal WidthSrc As Double, ByVal HeightSrc As Double)
        Dim w2, h2 As Double
        w2 = (WidthMedium - mUserRandLinks - mUserRandRechts - mGrafikRandLinks - mGrafikRandRechts) / WidthSrc
        h2 = (HeightMedium - mUserRandOben - mUserRandUnten - mGrafikRandOben - mGrafikRandUnten) / HeightSrc
        If h2 < w2 Then
            w2 = h2
        Else
            h2 = w2
        End If
        ' Going through the setters keeps MassYWert and MassXWert paired with the new scale.
        MassY = w2
        MassX = w2

    End Sub
    Sub AdaptMassM()
        ' MassXmWert is copied from MassYmWert, relying on both scales being equal, as
        ' BerechneMass leaves them.
        MassYmWert = 1 / (MassY * BPMETER_96)
        MassXmWert = MassYmWert
    End Sub

    Public Sub GrafikEinpassen(ByVal breite As Single, ByVal hoehe As Single)

        ' Any runtime error jumps to L0, and the method returns without raising it, leaving in
        ' place whatever steps already ran.
        On Error GoTo L0
        ' Only the graphic margins are taken off here; the user margins enter later through
        ' AktUrsprungGrafikUser.
        breite = breite - (mGrafikRandLinks + mGrafikRandRechts)
        hoehe = hoehe - (mGrafikRandOben + mGrafikRandUnten)
        BerechneMass(mDy, mDX, breite, hoehe)
        AktUrsprungGrafikUser()
L0:
    End Sub
    Public Sub GrafikEinpassen(ByVal MinY As Double, ByVal MinX As Double, _
                                ByVal MaxY As Double, ByVal MaxX As Double, _
                                ByVal breite As Single, ByVal hoehe As Single)

        ' The extents must be recorded first, because the fitting overload reads mDy and mDX.
        RegGrafikausmass(MinY, MinX, MaxY, MaxX)
        GrafikEinpassen(breite, hoehe)


    End Sub
    Public Sub RegGrafikausmass(ByVal gMinY As Double, ByVal gMinX As Double, ByVal gMaxY As Double, ByVal gMaxX As Double)

        MinY = gMinY
        MinX = gMinX
        MaxY = gMaxY
        MaxX = gMaxX
        ' Extents are max minus min without checks, so swapped bounds give negative extents and
        ' then negative scales.
        mDy = mMaxY - mMinY
        mDX = mMaxX - mMinX

    End Sub
    Public Sub BerechneBlattschnitte(ByVal IdSystemLage As Integer)
        ' Uses the bounds stored by RegGrafikausmass.
        BerechneBlattschnitte(MinY, MinX, MaxY, MaxX, IdSystemLage)

    End Sub
    Public Sub BerechneBlattschnitte(ByVal MinY0 As Double, ByVal minX0 As Double, ByVal MaxY0 As Double, ByVal maxX0 As Double, ByVal IdSystemLage As Integer)
        Dim yu, xl, yo, xr As Double
        Dim BS As clsTKBlattschnitte
        BS = New clsTKBlattschnitte

        ' Inner margins are in medium units, so dividing by the scale turns them into world units:
        ' MinY0 100, RandInnenLinks 10 and MassY 2 give yu 95.
        yu = MinY0 - Me.RandInnenLinks / Me.MassY
        xl = minX0 - Me.RandInnenUnten / Me.MassX
        yo = MaxY0 + Me.RandInnenRechts / Me.MassY
        xr = maxX0 + Me.RandInnenOben / Me.MassX
        ' With IdSystemLage -1 the new object is stored without calling Ini or Ini2; 0 selects
        ' Ini2, and any other value selects Ini.
        If IdSystemLage <> -1 Then
            If IdSystemLage = 0 Then
                BS.Ini2(yu, xl, yo, xr)
            Else
                BS.Ini(yu, xl, yo, xr)
            End If
        End If

        ' Each call replaces Blattschnitte with a fresh object.
        Me.Blattschnitte = BS

    End Sub
    ''' <summary>
    ''' Expects this instance's WidthMedium, HeightMedium and margins to be set already; the view
    ''' supplies only the visible extent and the origin.
    ''' </summary>
    Sub PrepareForPrint(ByVal rOptView As clsOptGrafik)
        Dim dy, dx, y0, x0 As Double
        ' The view's visible extent in world units is its medium size over its scale, so 820 by
        ' 620 at scale 2 gives 410 by 310.
        dy = rOptView.WidthMedium / rOptView.MassY
        dx = rOptView.HeightMedium / rOptView.MassX
        mDyAusschnitt = dy
        mDXAusschnitt = dx

        ' The origin is read in world units before rescaling, so the same world point becomes the
        ' origin under this instance's new scale.
        y0 = rOptView.YUrOri
        x0 = rOptView.XUrOri
        ' Scale comes first, then origin, because AktUrsprungGrafikUser multiplies by the new
        ' MassY and MassX.
        BerechneMassByAusmass(dy, dx)
        AktUrsprungGrafikUser(y0, x0)
    End Sub

End Class
