' Base collection of survey points kept in a SortedList, with spatial queries over its
' clsVermPunkt values. Points are read by position through GetByIndex, so every method works in
' key order. It groups points into Gauss-Krüger strips by the leading digits of Y, reprojects
' off-strip points through gKT and builds boundary polygons with clsUmring. It also finds nearest
' and near-duplicate points. MaxStreifen caches the dominant strip, and the reference systems
' default to ETRS89, DHHN92 and DHSN96 unless the three-string constructor sets them.
Option Explicit On
Imports KoordtransLib
Imports VB = Microsoft.VisualBasic

Public MustInherit Class clsVermPunkte
    Inherits SortedList
    ''' <summary>
    ''' Default limit for CheckLageDoppelt(); pairs closer than this are reported, and the report
    ''' states it in metres.
    ''' </summary>
    Private Const MINABSTAND_PUNKTE As Double = 0.01
    Public Const LP_SYSTEMLAGE_DHDN90 As String = "DHDN90"      ' Lage
    Public Const LP_SYSTEMLAGE_ETRS89 As String = "ETRS89"      ' Lage
    Public Const LP_SYSTEMHOEHE_DHHN12 As String = "DHHN12"     ' Höhe
    Public Const LP_SYSTEMHOEHE_DHHN85 As String = "DHHN85"     ' Höhe
    Public Const LP_SYSTEMHOEHE_DHHN92 As String = "DHHN92"     ' Höhe
    Public Const LP_SYSTEMHOEHE_DHHN2016 As String = "DHHN2016" ' Höhe
    Public Const LP_SYSTEMSCHWERE_DHSN82 As String = "DHSN82"   ' Schwere
    Public Const LP_SYSTEMSCHWERE_DHSN96 As String = "DHSN96"   ' Schwere
    Public Const LP_SYSTEMSCHWERE_DHSN2016 As String = "DHSN2016" ' Schwere
    Dim mFilename As String

    Dim mSystemLage As String
    Dim mSystemHoehe As String
    Dim mSystemSchwere As String

    Dim mAktPunkt As Object = Nothing
    Dim mUmring As clsYXKoordinaten = Nothing
    ''' <summary>
    ''' Cache for MaxStreifen; -1 means not yet computed, and GetMaxStreifen refreshes it.
    ''' </summary>
    Dim mMaxStreifen As Integer = -1
    ''' <summary>Initialisiert die Klasse.
    ''' </summary>
    Public Overridable Sub IniKlasse()
    End Sub
    ''' <summary>Kennung des Systems der Positionsangaben
    ''' </summary>
    Public MustOverride Property IdSystemlage() As Integer
    ''' <summary>Liefert den am meisten verwendeten Gauß-Krüger Streifen
    ''' </summary>
    ''' <remarks>-2 : Die Streifenkennungen der Punkte haben unterschiedliche Länge; -1 : Noch keine Punkte geladen</remarks>
    Public ReadOnly Property MaxStreifen() As Integer
        Get
            ' Any value below zero, including the -2 result, triggers a fresh computation, so a -2
            ' is recomputed on every read.
            If mMaxStreifen < 0 Then mMaxStreifen = GetMaxStreifen()
            Return mMaxStreifen
        End Get
    End Property
    ''' <summary>Der Umringpolygon der Punkte
    ''' </summary>
    Public Property Umring() As Object
        Get
            Return mUmring
        End Get
        Set(ByVal value As Object)
            mUmring = value
        End Set
    End Property
    ''' <summary>Der aktuelle Referenzpunkt
    ''' </summary>
    Public Property AktPunkt() As Object
        Get
            Return mAktPunkt
        End Get
        Set(ByVal value As Object)
            mAktPunkt = value
        End Set
    End Property
    ''' <summary>Lage-Koordinatensystem der Punkte
    ''' </summary>
    Public Property SystemLage() As String
        Get
            Return mSystemLage
        End Get
        Set(ByVal value As String)
            mSystemLage = value
        End Set
    End Property
    ''' <summary>Höhen-Koordinatensystem der Punkte
    ''' </summary>
    Public Property SystemHoehe() As String
        Get
            Return mSystemHoehe
        End Get
        Set(ByVal value As String)
            mSystemHoehe = value
        End Set
    End Property
    ''' <summary>Schwere-Koordinatensystem der Punkte
    ''' </summary>
    Public Property SystemSchwere() As String
        Get
            Return mSystemSchwere
        End Get
        Set(ByVal value As String)
            mSystemSchwere = value
        End Set
    End Property
    ''' <summary>Dateiname aus dem die Punkte geladen wurden
    ''' </summary>
    Public Property Filename() As String
        Get
            Return mFilename
        End Get
        Set(ByVal value As String)
            mFilename = value
        End Set
    End Property
    Public Function GetMaxStreifen() As Integer
        Dim streifen As SortedList = GetStreifenliste()
        mMaxStreifen = GetMaxStreifenFromListe(streifen)
        Return mMaxStreifen
    End Function
    ''' <summary>
    ''' Counts points per strip, where the strip number is the integer part of Y / 1,000,000, e.g. Y
    ''' = 3512345.67 gives 3. Each point is matched against the strips found so far by a linear
    ''' search. New strips are keyed by their number as text, so the list sorts as text, with "10"
    ''' before "3".
    ''' </summary>
    Private Function GetStreifenliste() As SortedList
        Dim ret As New SortedList
        Dim akt As clsStreifen
        Dim merid As Integer
        For i As Integer = 0 To Count - 1
            merid = Int(DirectCast(GetByIndex(i), clsVermPunkt).Y / 1000000)
            If ret.Count > 0 Then
                For j As Integer = 0 To ret.Count - 1
                    akt = ret.GetByIndex(j)
                    If akt.Name = merid Then
                        akt.AnzPunkte = akt.AnzPunkte + 1
                        ' Skips creating a new strip once the point has been counted in an
                        ' existing one.
                        GoTo nextPunkt
                    End If
                Next
            End If
            akt = New clsStreifen
            akt.AnzPunkte = 1       ' Punkt hinzufügen
            akt.Name = merid
            ret.Add(CStr(merid), akt)
nextPunkt:
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Picks the strip with the most points, keeping the first in key order on a tie, so counts of
    ''' 5 for strips 3 and 4 give 3. Returns -1 for an empty collection, and -2 when any strip name
    ''' differs in length from the winner's, e.g. strips 3 and 32.
    ''' </summary>
    Public Function GetMaxStreifenFromListe(ByVal Streifen As SortedList) As Integer
        Dim ret As Integer
        Dim max2 As clsStreifen = Nothing
        Dim aktStreifen As clsStreifen
        Dim i As Long
        Dim l As Integer
        ' With no points, max2 stays Nothing and L1 yields -1.
        If Me.Count = 0 Then GoTo L1
        max2 = Streifen.GetByIndex(0)
        If Streifen.Count > 1 Then
            For i = 1 To Streifen.Count - 1
                aktStreifen = Streifen.GetByIndex(i)
                If aktStreifen.AnzPunkte > max2.AnzPunkte Then
                    max2 = aktStreifen
                End If
            Next
        End If
        If Not max2 Is Nothing Then
            l = Len(max2.Name)
            For i = 0 To Streifen.Count - 1
                aktStreifen = Streifen.GetByIndex(i)
                If Len(aktStreifen.Name) <> l Then
                    ret = -2
                    GoTo L0
                End If
            Next
        End If
L1:
        If Not max2 Is Nothing Then
            ret = Integer.Parse(max2.Name)
        Else
            ret = -1
        End If
L0:
        Return ret
    End Function
    ''' <summary>Stellt sicher, dass alle Punkte dieselbe Projektion haben.
    ''' </summary>
    ''' <param name="KoordSystem">Koordinatensystem</param>
    ''' <param name="merid">Meridian, auf den alle Punkte projiziert werden sollen.</param>
    Public Sub Streifenanpassen(ByVal KoordSystem As Integer, ByVal merid As Integer)
        Dim i As Long
        Dim p As clsVermPunkt
        Dim y As Double
        Dim x As Double
        Dim rw As Long
        For i = 0 To Count - 1
            p = GetByIndex(i)
            ' Only points whose strip number differs from merid are converted. y and x are both
            ' input and output of GKOMER, and the results go back through YStr/XStr as text, so
            ' later reads of Y and X return the new values.
            If CInt(Int(p.Y / 1000000)) <> merid Then
                y = p.Y
                x = p.X
                gKT.GKOMER(KoordSystem, y, x, merid, y, x, 3, rw)
                p.YStr = y
                p.XStr = x
            End If
        Next
    End Sub
    ''' <summary> Bestimmt den Punkt mit kürzestem Abstand zu (yPos, xPos)
    ''' </summary>
    ''' <param name="yPos">Bezugs-Koordinate (Rechtswert)</param>
    ''' <param name="xPos">Bezugs-Koordinate (Hochwert)</param>
    ''' <param name="NearestDistanz">Maximale Suchdistanz</param>
    ''' <returns>Nächster Punkt; Nothing wenn kein solcher Punkt gefunden wurde.</returns>
    Public Function GetNearestPunkt(ByVal yPos As Double, ByVal xPos As Double, ByVal NearestDistanz As Double) As clsVermPunkt
        Dim i As Long
        Dim rp As clsVermPunkt = Nothing
        Dim dx As Double
        Dim dy As Double
        Dim ds As Double
        Dim sp As clsVermPunkt = Nothing
        Dim y As Double
        Dim x As Double
        For i = 0 To Count - 1
            rp = GetByIndex(i)
            y = rp.Y
            x = rp.X
            dy = y - yPos
            dx = x - xPos
            ds = Math.Sqrt(dy * dy + dx * dx)
            ' NearestDistanz starts as the search radius and shrinks to the best distance so far,
            ' so a later point must be strictly closer to win; a point exactly at the radius is
            ' never returned. The caller's value is unchanged, as it is passed ByVal.
            If ds < NearestDistanz Then
                sp = rp
                NearestDistanz = ds
            End If
        Next
        Return sp
    End Function
    ''' <summary>Bestimmt den Umringpolygon der Stützpunkte.
    ''' </summary>
    ''' <returns>Eine Collection mit clsYXKoordinate Objekten</returns>
    Public Function MakeUmring() As ArrayList
        ' Builds the determining polygon; any error from BerechneUmring is discarded, and the
        ' point list is returned regardless.
        Dim umr As New clsUmring
        Dim i As Integer
        Dim p As clsVermPunkt
        umr.IniByAnzSP(Me.Count)
        For i = 0 To Me.Count - 1
            p = GetByIndex(i)
            umr.AddStuetzpunkt(p.Y, p.X)
        Next
        umr.BerechneUmring()
        Return umr.GetUmring
    End Function
    ''' <summary>Bestimmt den Umringpolygon der Stützpunkte
    ''' </summary>
    ''' <param name="rUmringPunkte">Die neuen Polygonpunkte</param>
    ''' <param name="bNatural">True: "natürlicher Umring", False: Bestimmender Umring</param>
    ''' <param name="MinAuWi">Minimaler Winkel für natürlicher Umring</param>
    ''' <returns>Fehlercollection (Nothing wenn ok)</returns>
    Public Function MakeUmring(ByRef rUmringPunkte As clsYXKoordinaten, ByVal bNatural As Boolean, ByVal MinAuWi As Integer) As clsErrCol
        Dim umr As New clsUmring
        Dim i As Integer
        Dim p As clsVermPunkt
        Dim err As clsErrCol

        ' Must come before IniByAnzSP, because clsUmring sizes and indexes its support arrays by
        ' this flag.
        umr.bNatural = bNatural

        umr.IniByAnzSP(Me.Count)
        For i = 0 To Me.Count - 1
            p = GetByIndex(i)
            umr.AddStuetzpunkt(p.Y, p.X)
        Next
        err = umr.BerechneUmring(bNatural, MinAuWi)
        ' Filled even when err is not Nothing; after a failed natural trace it holds the points
        ' traced so far.
        rUmringPunkte = umr.GetUmring
        Return err
    End Function
    Public Function MakeUmring(ByVal bNatural As Boolean, ByVal MinAuWi As Integer) As clsErrCol
        Dim umr As New clsUmring
        Dim i As Integer
        Dim p As clsVermPunkt
        Dim err As clsErrCol
        umr.bNatural = bNatural
        umr.IniByAnzSP(Me.Count)
        For i = 0 To Me.Count - 1
            p = GetByIndex(i)
            umr.AddStuetzpunkt(p.Y, p.X)
        Next
        err = umr.BerechneUmring(bNatural, MinAuWi)
        ' Stores the polygon in mUmring, read through Umring, instead of returning it.
        Me.mUmring = umr.GetUmring
        Return err
    End Function
    ''' <summary>Bestimmt die Min- und Max-Werte der Y/X-Werte
    ''' </summary>
    ''' <param name="YMin">Der minimale Y-Wert</param>
    ''' <param name="XMin">Der minimale X-Wert</param>
    ''' <param name="YMax">Der maximale Y-Wert</param>
    ''' <param name="XMax">Der maximale X-Wert</param>
    ''' <returns>Die Anzahl der Stützpunkte</returns>
    Public Function GetMinMaxYX(ByRef YMin As Double, ByRef XMin As Double, ByRef YMax As Double, ByRef XMax As Double) As Integer
        Dim i As Integer
        Dim p As clsVermPunkt
        ' On an empty collection the four ByRef values keep what the caller passed, and 0 is
        ' returned.
        If Me.Count > 0 Then
            p = GetByIndex(0)
            YMin = p.Y
            XMin = p.X
            YMax = p.Y
            XMax = p.X
            For i = 0 To Me.Count - 1
                p = GetByIndex(i)
                If p.Y > YMax Then YMax = p.Y
                If p.X > XMax Then XMax = p.X
                If p.Y < YMin Then YMin = p.Y
                If p.X < XMin Then XMin = p.X
            Next
        End If
        Return Me.Count
    End Function
    Public Function FindNearestPunkt(ByVal Y As Double, ByVal X As Double) As clsVermPunkt
        Dim i As Long
        Dim p As clsVermPunkt
        Dim d1 As Double
        Dim d2 As Double
        Dim Ret As clsVermPunkt
        ' The first point is the starting candidate, so any non-empty collection yields a point;
        ' on equal distances the earlier point is kept.
        If Me.Count > 0 Then
            p = GetByIndex(0)
            Ret = p
            d2 = Math.Sqrt(((Y - p.Y) ^ 2) + ((X - p.X) ^ 2))
            For i = 0 To Me.Count - 1
                p = GetByIndex(i)
                d1 = Math.Sqrt(((Y - p.Y) ^ 2) + ((X - p.X) ^ 2))
                If d1 < d2 Then
                    Ret = p
                    d2 = d1
                End If
            Next
        Else
            Return Nothing
        End If
        Return Ret
    End Function
    ''' <summary> Testet auf identische bzw. fast identische Punkte.
    ''' </summary>
    ''' <returns>Fehlercollection und Liste der Punkte, welche zu gleich liegen</returns>
    Public Function CheckLageDoppelt() As clsErrCol
        Return CheckLageDoppelt(MINABSTAND_PUNKTE)
    End Function
    ''' <summary>
    ''' Testet auf identische bzw. fast identische Punkte.
    ''' </summary>
    ''' <param name="rPunkte">Liste der zu testenden Punkte</param>
    ''' <returns>Fehlercollection und Liste der Punkte, welche zu gleich liegen</returns>
    Public Function CheckLageDoppelt(ByVal rPunkte As ArrayList, ByVal StreckeMin As Double) As clsErrCol
        Dim i, j As Integer
        Dim p1, p2 As clsVermPunkt
        Dim back As New SortedList
        Dim blg As clsErrCol = New clsErrCol
        Dim AddedStr As String
        ' Any error jumps to L0, where the pairs found so far are reported.
        On Error GoTo L0
        ' Compares each pair once, n(n-1)/2 distance checks, e.g. 45 for 10 points.
        If rPunkte.Count > 1 Then
            For i = 0 To rPunkte.Count - 2
                p1 = CType(rPunkte.Item(i), clsVermPunkt)
                For j = i + 1 To rPunkte.Count - 1
                    p2 = CType(rPunkte.Item(j), clsVermPunkt)
                    If Math.Abs(Math.Pow((p1.Y - p2.Y) * (p1.Y - p2.Y) + (p1.X - p2.X) * (p1.X - p2.X), 0.5)) < StreckeMin Then
                        ' Ordering the two numbers makes A-B and B-A the same key, so the
                        ' SortedList holds one entry per pair.
                        If p2.PKZ < p1.PKZ Then
                            AddedStr = p2.PKZ & "-" & p1.PKZ
                        Else
                            AddedStr = p1.PKZ & "-" & p2.PKZ
                        End If
                        back(AddedStr) = AddedStr
                    End If
                Next
            Next
            If back.Count > 0 Then
                For i = 0 To back.Count - 1
                    blg.AddString(CType(back.GetByIndex(i), String))
                Next
            End If
        End If
' Reached by normal flow or from the error handler; if a failure came before the pairs were
' listed, those found so far are listed here.
L0:
        If blg.Count = 0 Then
            For i = 0 To back.Count - 1
                blg.AddString(CType(back.GetByIndex(i), String))
            Next
        End If
        If blg.Count = 0 Then
            blg = Nothing
        Else
            ' The leading count is the number of reported pairs.
            blg.Name = blg.Count & " Punkte liegen zu nah (<" & Format2(StreckeMin, "#0.00") & "m) beieinander"
        End If
        Return blg
    End Function
    Public Function CheckLageDoppelt2(ByVal StreckeMin As Double) As clsErrCol
        Return CheckLageDoppelt(StreckeMin)
    End Function
    ''' <summary>
    ''' Testet die Punkte auf identische bzw. fast identische Punkte.
    ''' </summary>
    ''' <param name="StreckeMin">Minimaler Abstand zwischen zwei Punkten</param>
    ''' <returns>Fehlercollection mit den Punktpaaren, welche zu nah beieinander liegen (Nothing wenn ok)</returns>
    Public Function CheckLageDoppelt(ByVal StreckeMin As Double) As clsErrCol
        Dim i As Long
        Dim p1, p2 As clsVermPunkt
        Dim doppSL As New SortedList
        Dim obj As Object
        Dim ix As String
        Dim doppAL As New ArrayList
        Dim ok1 As Boolean = False
        Dim erg As New clsErrCol

        If Me.Count > 1 Then
            For i = 0 To Me.Count - 1
                obj = GetByIndex(i)
                ' Points without an X string are left out. The key joins X times 100, formatted to
                ' the nine-digit pattern, with the point's position, so equal X values still get
                ' distinct keys.
                ix = "0000000"
                If obj.XStr <> "" Then
                    ix = Format2((obj.X) * 100, "000000000") & "_" & Format2(i, "00000")
                    If doppSL(ix) Is Nothing Then
                        doppSL.Add(ix, obj)
                    End If
                End If
            Next

            ' Only neighbours in key order are compared, by X alone. Runs of neighbours with X
            ' gaps below StreckeMin become candidates, e.g. X = 100.000, 100.005 and 250.0 with
            ' StreckeMin 0.01 keep the first two. The full distance test then runs on the
            ' candidates only.
            For i = 0 To doppSL.Count - 2
                p1 = doppSL.GetByIndex(i)
                p2 = doppSL.GetByIndex(i + 1)
                If Math.Abs(p1.X - p2.X) < StreckeMin Then
                    Try
                        ' ok1 marks that the run's previous point is already in doppAL, so each
                        ' point of a run is added once, and a gap at or above StreckeMin starts a
                        ' new run. Points without a Y string are not added.
                        If Not ok1 Then
                            If p1.YStr <> "" Then doppAL.Add(p1)
                        End If
                        If p2.YStr <> "" Then
                            doppAL.Add(p2)
                            ok1 = True
                        End If
                    Catch
                    End Try
                Else
                    ok1 = False
                End If
            Next
            ' A pair needs at least two candidates; with fewer, erg stays empty and turns into
            ' Nothing below.
            If doppAL.Count > 1 Then
                erg = CheckLageDoppelt(doppAL, StreckeMin)
            End If
        End If
        If erg Is Nothing OrElse erg.Count = 0 Then
            erg = Nothing
        End If
        Return erg
    End Function
    ''' <summary>
    ''' IniKlasse runs before the default systems are assigned, so values an override sets for these
    ''' three fields are overwritten.
    ''' </summary>
    Public Sub New()
        IniKlasse()
        mSystemLage = LP_SYSTEMLAGE_ETRS89
        mSystemHoehe = LP_SYSTEMHOEHE_DHHN92

        mSystemSchwere = LP_SYSTEMSCHWERE_DHSN96
    End Sub
    Public Sub New(ByVal LS As String, ByVal HS As String, ByVal SS As String)
        ' Chains to the default constructor, so IniKlasse runs first and the defaults are then
        ' replaced by the given systems.
        Me.New()
        mSystemLage = LS
        mSystemHoehe = HS

        mSystemSchwere = SS
    End Sub
End Class
