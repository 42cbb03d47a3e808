''' <summary>
''' Klasse zur Berechnung der Blattschnitte einer TK100-Karte
''' </summary>
Public Class clsTKBlattschnitte
    ''' <summary>
    ''' Obsolete with error set to True, so any reference to this field fails to compile.
    ''' </summary>
    <Obsolete("bitte andere Version benutzen, TK100 selbst berechnen, nicht mehr die bayerische GK", True)> _
    Private mKartenbreiteGK As Double
    ''' <summary>
    ''' Carries the same compile-time block as the width field above.
    ''' </summary>
    <Obsolete("bitte andere Version benutzen, TK100 selbst berechnen, nicht mehr die bayerische GK", True)> _
    Private mKartenhoeheGK As Double
    ''' <summary>
    ''' Holds one clsGitterlinie per Y index j, each holding CountX points indexed by i; it is
    ''' replaced by a new list on every Ini or Ini2 call.
    ''' </summary>
    Private mSchnitteY As ArrayList ' Schnitte normal zur X-Akse
    ''' <summary>
    ''' Holds one clsGitterlinie per X index i, each holding CountY points indexed by j.
    ''' </summary>
    Private mSchnitteX As ArrayList ' Schnitte normal zur Y-Akse
    ''' <summary>
    ''' Holds every grid point once, ordered with i outer and j inner; the same point objects also
    ''' appear in both line lists.
    ''' </summary>
    Private mSchnitte As ArrayList  ' Schnitte gesamt
    ''' <summary>
    ''' Passed to the ETRSToDHDN and DHDNToETRS calls in Ini2; it is Nothing until the property is
    ''' set.
    ''' </summary>
    Private mBetaXXXX As ClsBeTaXXXX

    ''' <summary>
    ''' property for Beta value object ... use it only in DHDN Koordinates CRS
    ''' </summary>
    Public Property BetaXXXX As ClsBeTaXXXX
        Set(value As ClsBeTaXXXX)
            mBetaXXXX = value
        End Set
        Get
            BetaXXXX = mBetaXXXX
        End Get
    End Property

    ''' <summary>
    ''' Filled by Ini and Ini2; the sheet grid of the graphic view draws through it.
    ''' </summary>
    ReadOnly Property SchnitteY() As ArrayList
        Get
            SchnitteY = mSchnitteY
        End Get
    End Property

    ''' <summary>
    ''' Nothing until the first Ini or Ini2 call; each call swaps in a new list, so a reference
    ''' taken earlier keeps the old grid.
    ''' </summary>
    ReadOnly Property SchnitteX() As ArrayList
        Get
            SchnitteX = mSchnitteX
        End Get
    End Property

    ''' <summary>Unveraenderliche Liste der Schnitte innerhalb des Blattes - nur interner Gebrauch
    ''' </summary>
    ReadOnly Property Schnitte() As ArrayList
        Get
            ' Returns the list instance itself. Ini and Ini2 clear it and then fill it with the
            ' points of the new grid.
            Schnitte = mSchnitte
        End Get
    End Property

    ''' <summary>
    ''' Maps the four corners through gKT.GKOGEG and takes bounds from the results. It then lays a
    ''' grid whose X positions are multiples of 1/6 and whose Y positions are multiples of 1/10,
    ''' clamping the outermost positions to the bounds. Each position becomes one
    ''' clsGitterlinienpunkt holding the GEGGKO output Y/X and the BL2TK25 text.
    ''' </summary>
    Public Function Ini(ByVal y1 As Double, ByVal x1 As Double, ByVal y2 As Double, ByVal x2 As Double)
        ' Koordinaten muessen immer in GK4 uebergeben werden

        Dim i, j, Status As Integer
        Dim y1g, x1g, y2g, x2g As Double ' \ <- Blattgrenzen
        Dim y1l, x1l, y2l, x2l As Double ' / <- Linienbleche
        Dim y11, x11, y22, x22 As Double
        Dim IMaxX, IMinX, IMaxY, IMinY As Integer
        Dim GKY, GKX As Double
        Dim TKY, TKX As Double

        Dim mm As String = "    "
        Dim cfMinusMeter As Integer = 1
        ' Integer part of y1 in millions, e.g. 4468000 gives 4; it is handed to GEGGKO for every
        ' point.
        Dim RechtsWert As Long = Fix(y1 / 1000000)
        gKT.DEFSYSTEM(1, 1, 1, Status)
        gKT.GKOGEG(1, y1, x1, y1g, x1g, Status)
        gKT.GKOGEG(1, y1, x2, y2g, x2g, Status)
        gKT.GKOGEG(1, y2, x1, y1l, x1l, Status)
        gKT.GKOGEG(1, y2, x2, y2l, x2l, Status)

        ' The lower bound comes from the first two converted corners and the upper bound from the
        ' last two.
        x11 = x1g
        If x2g < x11 Then x11 = x2g
        x22 = x1l
        If x2l > x22 Then x22 = x2l

        y11 = y1g
        If y1l < y11 Then y11 = y1l
        y22 = y2g
        If y2l > y22 Then y22 = y2l

        ' cfMinusMeter is 1, so these are floors of the bounds times 6 and 10, widened by one
        ' index above. Example x11 = 47.95, x22 = 48.3 gives IMinX = 287, IMaxX = 290 and CountX =
        ' 4, so the X positions are 47.8333, 48.0, 48.1667 and 48.3333; the loop below clamps the
        ' two ends to 47.95 and 48.3.
        IMinX = Int(x11 * 6 / cfMinusMeter)
        IMaxX = Int(x22 * 6 / cfMinusMeter) + 1
        IMinY = Int(y11 * 10 / cfMinusMeter)
        IMaxY = Int(y22 * 10 / cfMinusMeter) + 1

        Dim CountX As Integer = IMaxX - IMinX + 1
        Dim CountY As Integer = IMaxY - IMinY + 1

        mSchnitte.Clear()
        mSchnitteY = New ArrayList(CountY)
        For i = 0 To CountY - 1
            Dim Linie As New clsGitterlinie
            Linie.Capacity = CountX
            For j = 0 To CountX - 1
                ' Pre-filled with Nothing because ArrayList's indexer can only replace existing
                ' entries; setting Capacity alone adds none.
                Linie.Add(Nothing)
            Next
            mSchnitteY.Add(Linie)
        Next
        mSchnitteX = New ArrayList(CountX)
        For i = 0 To CountX - 1
            Dim Linie As New clsGitterlinie
            Linie.Capacity = CountY
            For j = 0 To CountY - 1
                Linie.Add(Nothing)
            Next
            mSchnitteX.Add(Linie)
        Next

        For i = 0 To CountX - 1
            For j = 0 To CountY - 1
                Dim Linie As clsGitterlinie = mSchnitteX.Item(i)
                Dim LinieY As clsGitterlinie = mSchnitteY.Item(j)
                ' Becomes False once either coordinate of this point is clamped; the point is then
                ' flagged as not a TK line.
                Dim blnMitLinie As Boolean = True

                ' nachträgliche Plausis
                GKY = ((IMinY + j) * cfMinusMeter * 6) / 60
                If GKY < y11 Then
                    ' Positions outside the bounds are pulled onto them, and the whole line object
                    ' is marked IsTKLinie = False; nothing in this call sets it back.
                    GKY = y11
                    LinieY.IsTKLinie = False
                    blnMitLinie = False
                ElseIf GKY > y22 Then
                    GKY = y22
                    LinieY.IsTKLinie = False
                    blnMitLinie = False
                End If

                GKX = ((IMinX + i) * cfMinusMeter * 10) / 60
                If GKX < x11 Then
                    GKX = x11
                    Linie.IsTKLinie = False
                    blnMitLinie = False
                ElseIf GKX > x22 Then
                    GKX = x22
                    Linie.IsTKLinie = False
                    blnMitLinie = False
                End If

                ' mm is reused for every point; each point keeps the text mm holds after this
                ' call.
                gKT.BL2TK25((GKY * 60), (GKX * 60), mm, 4)
                gKT.GEGGKO(1, GKY, GKX, RechtsWert, TKY, TKX, 3, Status)
                Dim aGitterPunkt As New clsGitterlinienpunkt
                aGitterPunkt.Y = TKY
                aGitterPunkt.X = TKX
                aGitterPunkt.TK25Nr = mm
                If Not blnMitLinie Then
                    aGitterPunkt.TKLinie = False
                End If
                ' The same point object goes into the Y line at index i, the X line at index j and
                ' the flat list, so a change made through one is seen by all three.
                LinieY.Item(i) = aGitterPunkt
                Linie.Item(j) = aGitterPunkt
                mSchnitte.Add(aGitterPunkt)
            Next
        Next

    End Function

    ''' <summary>
    ''' Builds the same grid as Ini, but with coordinate system 3. Each GKOGEG corner result is sent
    ''' through ETRSToDHDN with mBetaXXXX before the bounds are taken, so the 1/6 and 1/10 steps
    ''' apply to the converted values. Each grid position is sent back through DHDNToETRS before
    ''' GEGGKO.
    ''' </summary>
    Public Function Ini2(ByVal y1 As Double, ByVal x1 As Double, ByVal y2 As Double, ByVal x2 As Double)
        Dim i, j, Status As Integer
        Dim KoordSystem As Integer = 3
        Dim y1g, x1g, y2g, x2g As Double ' \ <- Blattgrenzen
        Dim y1l, x1l, y2l, x2l As Double ' / <- Linienbleche
        Dim y11, x11, y22, x22 As Double
        Dim IMaxX, IMinX, IMaxY, IMinY As Integer
        Dim GKY, GKX As Double
        Dim TKY, TKX As Double
        Dim ErgY, ErgX As Double
        Dim IGKY, IGKX As Integer

        Dim mm As String
        Dim cfMinusMeter As Integer
        gKT.DEFSYSTEM(2, 1, 1, Status)
        gKT.DEFSYSTEM(KoordSystem, 4, 2, 0)

        Dim RechtsWert As Long = Fix(y1 / 1000000)
        gKT.GKOGEG(KoordSystem, y1, x1, y1g, x1g, Status)
        gKT.GKOGEG(KoordSystem, y1, x2, y2g, x2g, Status)
        gKT.GKOGEG(KoordSystem, y2, x1, y1l, x1l, Status)
        gKT.GKOGEG(KoordSystem, y2, x2, y2l, x2l, Status)

        ' TKY/TKX serve as copies of the inputs, so ETRSToDHDN can write its result back into the
        ' same corner variables.
        TKY = y1g
        TKX = x1g
        modUmrechnung.ETRSToDHDN(TKY, TKX, y1g, x1g, mBetaXXXX)
        TKY = y2g
        TKX = x2g
        modUmrechnung.ETRSToDHDN(TKY, TKX, y2g, x2g, mBetaXXXX)
        TKY = y1l
        TKX = x1l
        modUmrechnung.ETRSToDHDN(TKY, TKX, y1l, x1l, mBetaXXXX)
        TKY = y2l
        TKX = x2l
        modUmrechnung.ETRSToDHDN(TKY, TKX, y2l, x2l, mBetaXXXX)

        mm = "    "
        cfMinusMeter = 1

        x11 = x1g
        If x2g < x11 Then x11 = x2g
        x22 = x1l
        If x2l > x22 Then x22 = x2l

        y11 = y1g
        If y1l < y11 Then y11 = y1l
        y22 = y2g
        If y2l > y22 Then y22 = y2l

        IMinX = Int(x11 * 6 / cfMinusMeter)
        IMaxX = Int(x22 * 6 / cfMinusMeter) + 1
        IMinY = Int(y11 * 10 / cfMinusMeter)
        IMaxY = Int(y22 * 10 / cfMinusMeter) + 1

        Dim CountX As Integer = IMaxX - IMinX + 1
        Dim CountY As Integer = IMaxY - IMinY + 1

        mSchnitte.Clear()
        mSchnitteY = New ArrayList(CountY)
        For i = 0 To CountY - 1
            Dim Linie As New clsGitterlinie
            Linie.Capacity = CountX
            For j = 0 To CountX - 1
                Linie.Add(Nothing)
            Next
            mSchnitteY.Add(Linie)
        Next
        mSchnitteX = New ArrayList(CountX)
        For i = 0 To CountX - 1
            Dim Linie As New clsGitterlinie
            Linie.Capacity = CountY
            For j = 0 To CountY - 1
                Linie.Add(Nothing)
            Next
            mSchnitteX.Add(Linie)
        Next

        For i = 0 To CountX - 1
            For j = 0 To CountY - 1
                Dim Linie As clsGitterlinie = mSchnitteX.Item(i)
                Dim LinieY As clsGitterlinie = mSchnitteY.Item(j)
                Dim blnMitLinie As Boolean = True

                ' IGKY/IGKX hold the position times 60 as whole numbers for BL2TK25, e.g. index
                ' 479 gives 2874, matching GKY = 47.9.
                IGKY = (IMinY + j) * cfMinusMeter * 6
                ' nachträgliche Plausis

                GKY = ((IMinY + j) * cfMinusMeter * 6) / 60
                If GKY < y11 Then
                    GKY = y11
                    ' Clamped positions are rounded on conversion to Integer, e.g. y11 = 47.955
                    ' gives 2877.3, stored as 2877.
                    IGKY = y11 * 60
                    LinieY.IsTKLinie = False
                    blnMitLinie = False
                ElseIf GKY > y22 Then
                    GKY = y22
                    IGKY = y22 * 60
                    LinieY.IsTKLinie = False
                    blnMitLinie = False
                End If

                IGKX = (IMinX + i) * cfMinusMeter * 10
                GKX = ((IMinX + i) * cfMinusMeter * 10) / 60
                If GKX < x11 Then
                    GKX = x11
                    IGKX = x11 * 60
                    Linie.IsTKLinie = False
                    blnMitLinie = False
                ElseIf GKX > x22 Then
                    GKX = x22
                    IGKX = x22 * 60
                    Linie.IsTKLinie = False
                    blnMitLinie = False
                End If

                gKT.BL2TK25(IGKY, IGKX, mm, 4)
                ' The grid or clamped position is converted back with mBetaXXXX, and GEGGKO with
                ' RechtsWert then yields the stored Y/X.
                modUmrechnung.DHDNToETRS(GKY, GKX, TKY, TKX, mBetaXXXX)
                gKT.GEGGKO(KoordSystem, TKY, TKX, RechtsWert, ErgY, ErgX, 3, Status)

                Dim aGitterPunkt As New clsGitterlinienpunkt
                aGitterPunkt.Y = ErgY
                aGitterPunkt.X = ErgX
                aGitterPunkt.TK25Nr = mm
                If Not blnMitLinie Then
                    aGitterPunkt.TKLinie = False
                End If
                LinieY.Item(i) = aGitterPunkt
                Linie.Item(j) = aGitterPunkt
                mSchnitte.Add(aGitterPunkt)
            Next
        Next

    End Function

    ''' <summary>
    ''' Only mSchnitte is created here; SchnitteX and SchnitteY stay Nothing until Ini or Ini2 runs.
    ''' </summary>
    Public Sub New()
        mSchnitte = New ArrayList
        mBetaXXXX = Nothing
    End Sub

End Class
