''' <summary>
''' Holds the cells of a rectangular grid as a flat list with one clsIso2Flaeche per cell, where the
''' cell in column x at y position y sits at index x * AnzY + y; every index calculation in the
''' class relies on that layout. BerechneMinMaxWert fixes the value range, then
''' MakeScalierungByMinMax or MakeScalierungBySchwellwert builds a scale from it and calls
''' ScalaToFlaechen, which writes each cell's scale item into IdxItemScala. Marker bits on cells
''' drive the outline code: GetFlaechenUmring sweeps around the cells carrying one marker and tags
''' the border cells it finds, and MarkerExternByUmring tags the cells outside such an outline. Both
''' scales write the same IdxItemScala per cell and share one threshold mode, so the scale applied
''' last decides the classification.
''' </summary>
Public Class clsIso2Flaechen
    Inherits ArrayList

    ''' <summary>
    ''' Threshold modes kept in mUseSchwellwert. MakeScalierungBySchwellwert builds two or three
    ''' scale items according to the mode, and only USESCHWELLWERT_ABS also changes how cells are
    ''' classified, because ScalaToFlaechen then compares the absolute cell value.
    ''' </summary>
    Public Const USESCHWELLWERT_NO As Integer = 0 ' als normale Flächen anzeigen, mit normaler Klassierung und Interpolation
    Public Const USESCHWELLWERT_WERT As Integer = 1
    Public Const USESCHWELLWERT_ABS As Integer = 2
    Public Const USESCHWELLWERT_PN As Integer = 3
    Public Const USESCHWELLWERT_P As Integer = 4
    Public Const USESCHWELLWERT_N As Integer = 5


    ''' <summary>
    ''' Walk directions in degrees, 45 apart, used by the corner-outline walks. GetStartRichtung
    ''' turns a direction back by 90 and GetNextRichtung turns it on by 45, both wrapping at 360,
    ''' and each value selects which neighbour cell is tested next.
    ''' </summary>
    Public Const VON_U As Integer = 0 ' von unten
    Public Const VON_UL As Integer = 45 ' von unten links schräg
    Public Const VON_L As Integer = 90 ' von links
    Public Const VON_OL As Integer = 135 ' von oben links schräg
    Public Const VON_OM1 As Integer = 180 ' von oben 
    Public Const VON_OR As Integer = 225 ' von oben rechts schräg
    Public Const VON_R As Integer = 270 ' von rechts
    Public Const VON_UR As Integer = 315 ' von unten rechts schräg

    ''' <summary>
    ''' Corner ids in the cyclic order RU, LU, LO, RO. The outline walks step an id by one and wrap
    ''' 3 back to 0, so the corners of a cell are always visited in this order.
    ''' </summary>
    Public Const ID_ANKER_RU As Integer = 0
    Public Const ID_ANKER_LU As Integer = 1
    Public Const ID_ANKER_LO As Integer = 2
    Public Const ID_ANKER_RO As Integer = 3

    ''' <summary>
    ''' Stored in IdxItemScala for a cell whose value falls in none of the scale items.
    ''' </summary>
    Private Const SCALA_OUTOFAREA As Integer = -1

    Public Const INIT_FLAECHEN_ABSTUFUNG As Double = 3.0

    ''' <summary>
    ''' Value range of the cell means. The ±1E18 defaults stay in place until BerechneMinMaxWert
    ''' runs, and the scale builders use whatever is stored, so that method must run after the cells
    ''' are loaded.
    ''' </summary>
    Private mWertMin As Double = -1.0E+18
    Private mWertMax As Double = 1.0E+18

    ''' <summary>
    ''' Cells along y per column and number of columns. The list must hold exactly mAnzX * mAnzY
    ''' cells in x * mAnzY + y order for the lookups to find the right cell.
    ''' </summary>
    Private mAnzY As Integer
    Private mAnzX As Integer

    ''' <summary>
    ''' Groups built by MakeGruppen2, keyed by their integer key. A neighbour cell's group is looked
    ''' up with that cell's KeyGruppe as the key, and MakeGrpUmringPolygone visits the groups in key
    ''' order.
    ''' </summary>
    Private mGruppen As New SortedList
    Private mUseSchwellwert As Integer = USESCHWELLWERT_NO ' als normale Flächen anzeigen, mit normaler Klassierung und Interpolation


    Public mSTP As New SortedList ' Key: NEW Einfügelaufende Nummer, GING.Key

    ''' <summary>
    ''' Next key handed to a new group. It returns to 0 only when MakeGruppen2 rebuilds from
    ''' scratch, so groups added later still get unique keys.
    ''' </summary>
    Private mKeyAktGruppe As Integer = 0

    ''' <summary>
    ''' One outline per group in mGruppen order, filled by MakeGrpUmringPolygone. It is Nothing
    ''' until that runs, and again after MakeGruppen2 rebuilds the groups.
    ''' </summary>
    Private mGrpPolygone As ArrayList = Nothing

    ' Werte zur Transformation Parameter "Parameter" <--> "Gitter"
    Private mYMin As Double
    Private mXMin As Double
    ''' <summary>
    ''' Cell edge length in coordinate units. GetIdxFlaecheByPos divides offsets from YMin and XMin
    ''' by it, and CompleteFlaechenUmring steps along a gap in units of it.
    ''' </summary>
    Private mGili As Long

    ''' <summary>
    ''' Scale for the ordinary classification and scale for the threshold classification. Both write
    ''' into the same IdxItemScala of each cell.
    ''' </summary>
    Private mScala As PelroRix.clsScala = Nothing
    Private mScalaBBG As PelroRix.clsScala = Nothing

    Private mColors As clsIsoColors = Nothing
    Private mColorsBBG As clsIsoColors = Nothing

    Public ReadOnly Property Abstufung() As String
        Get
            ' Empty text when no scale is set.
            If Not (mScala Is Nothing) Then
                Return mScala.Abstufung
            Else
                Return ""
            End If

        End Get
    End Property
    Public ReadOnly Property AbstufungBBG() As String
        Get
            If Not (mScalaBBG Is Nothing) Then
                Return mScalaBBG.Abstufung
            Else
                Return ""
            End If

        End Get
    End Property

    Public Property GiLi() As Long
        Get
            Return mGili
        End Get
        Set(ByVal value As Long)
            mGili = value
        End Set
    End Property
    Public Property YMin() As Double
        Get
            Return mYMin
        End Get
        Set(ByVal value As Double)
            mYMin = value
        End Set
    End Property
    Public Property XMin() As Double
        Get
            Return mXMin
        End Get
        Set(ByVal value As Double)
            mXMin = value
        End Set
    End Property


    Public Property Scala() As PelroRix.clsScala
        Get
            Return mScala
        End Get
        Set(ByVal value As PelroRix.clsScala)
            ' Assigning a scale reclassifies all cells at once. Assigning Nothing leaves the
            ' previous IdxItemScala values and item counters as they were.
            mScala = value
            If Not (mScala Is Nothing) Then
                ScalaToFlaechen(mScala)
            End If
        End Set
    End Property
    Public Property ScalaBBG() As PelroRix.clsScala
        Get
            Return mScalaBBG
        End Get
        Set(ByVal value As PelroRix.clsScala)
            ' Works like Scala, so setting this after Scala replaces the cells' scale indices with
            ' threshold classes.
            mScalaBBG = value
            If Not (mScalaBBG Is Nothing) Then
                ScalaToFlaechen(mScalaBBG)
            End If
        End Set
    End Property

    Public Property Colors() As clsIsoColors
        Get
            Return mColors
        End Get
        Set(ByVal value As clsIsoColors)
            ' Stored without any effect on the cells. WriteToOpenFile writes it after the ordinary
            ' scale.
            mColors = value

        End Set
    End Property

    Public Property ColorsBBG() As clsIsoColors
        Get
            Return mColorsBBG
        End Get
        Set(ByVal value As clsIsoColors)
            mColorsBBG = value

        End Set
    End Property


    Public ReadOnly Property Gruppen() As SortedList
        Get
            Return mGruppen
        End Get
    End Property

    Public ReadOnly Property GrpPolygone() As ArrayList
        Get
            Return mGrpPolygone
        End Get
    End Property

    Public Property AnzY() As Integer
        Get
            Return mAnzY
        End Get
        Set(ByVal value As Integer)
            mAnzY = value
        End Set
    End Property
    Public Property AnzX() As Integer
        Get
            Return mAnzX
        End Get
        Set(ByVal value As Integer)
            mAnzX = value
        End Set
    End Property
    Public ReadOnly Property AnzBBG() As Integer
        Get
            ' Counter of the second threshold item, as left by the last ScalaToFlaechen. ScalaBBG
            ' must be set, and the property returns 0 when that scale has fewer than two items. In
            ' ABS mode this counts cells whose absolute value lies above the threshold. In PN mode
            ' it counts the middle band between -|t| and |t|.
            If mScalaBBG.Count > 1 Then
                Dim Sai As PelroRix.ClsScalaItem = CType(mScalaBBG.Item(1), PelroRix.ClsScalaItem)
                If Not (Sai Is Nothing) Then
                    Return Sai.Zaehler
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property AnzSchwellwertflaechen() As Integer
        Get
            ' Counter of the first threshold item. Like AnzBBG it needs at least two items, so a
            ' scale with only one item also yields 0.
            If mScalaBBG.Count > 1 Then
                Dim Sai As PelroRix.ClsScalaItem = CType(mScalaBBG.Item(0), PelroRix.ClsScalaItem)
                If Not (Sai Is Nothing) Then
                    Return Sai.Zaehler
                End If
            End If
            Return 0
        End Get
    End Property


    Public ReadOnly Property WertMin() As Double
        Get
            Return mWertMin
        End Get
    End Property
    Public ReadOnly Property WertMax() As Double
        Get
            Return mWertMax
        End Get
    End Property

    Public Sub ClearFlaechen()
        ' Removes from the front once per element present at the start, because the For bound is
        ' evaluated only once. Groups, scales and polygons are left untouched.
        If Count > 0 Then
            For Each rFlaeche As clsIso2Flaeche In Me
            Next

            For idx = 0 To Count - 1
                RemoveAt(0)
            Next
        End If

    End Sub
    Public Sub BerechneMinMaxWert()

        Dim idx As Integer
        Dim Iso As clsIso2Flaeche

        ' An empty list leaves both bounds at 0. Otherwise both start from the first cell's mean,
        ' so data that is all negative or all positive still yields its true range.
        mWertMin = 0
        mWertMax = 0

        If Count > 0 Then
            Iso = CType(Item(0), clsIso2Flaeche)
            mWertMin = Iso.Mittelwert
            mWertMax = Iso.Mittelwert
        End If
        For idx = 0 To Count - 1
            Iso = CType(Item(idx), clsIso2Flaeche)
            If Iso.Mittelwert < mWertMin Then mWertMin = Iso.Mittelwert
            If Iso.Mittelwert > mWertMax Then mWertMax = Iso.Mittelwert
        Next

    End Sub
    Public Sub MakeScalierungByMinMax(ByVal StrAbstufung As String, ByRef rScala As PelroRix.clsScala)
        Dim xMin As Double
        Dim xMax As Double
        Dim Abstufung As Double
        Dim anz As Integer


        ' An empty step text leaves the scale and the cells unchanged.
        If StrAbstufung <> "" Then

            ' The step text passes through ChangePunktToKomma before CDbl, which parses with the
            ' current culture.
            Abstufung = CDbl(PelroRix.modFB712EngTools.ChangePunktToKomma(StrAbstufung))

            ' When no scale is passed in, the existing mScala is used, or a new one if there is
            ' none, and it is handed back through the ByRef parameter.
            If rScala Is Nothing Then
                If mScala Is Nothing Then mScala = New PelroRix.clsScala
                rScala = mScala
            End If

            ' The bounds are widened to whole multiples of the step. With values -3.2 to 7.9 and a
            ' step of 2, xMin = -4, xMax = 8 and anz = 6 classes.
            xMin = Math.Floor(mWertMin / Abstufung) * Abstufung
            xMax = Math.Ceiling(mWertMax / Abstufung) * Abstufung
            anz = CInt(Math.Ceiling(Math.Abs((xMax - xMin) / Abstufung)))
            ' More than 50 classes would result, so the raw range is split into exactly 50
            ' instead. Values 0 to 1000 with a step of 10 give anz = 100, and the step becomes
            ' (1000 - 0) / 50 = 20.
            If anz > 50 Then
                Dim del As Double = mWertMax - mWertMin

                xMin = mWertMin
                Abstufung = CDbl(del / 50)
                StrAbstufung = Abstufung.ToString
                xMax = mWertMax
            End If


            If Not rScala Is Nothing Then
                ' The scale is built from the bounds and the step text, which is the adjusted step
                ' when the limit above applied. The cells are then classified against it.
                rScala.IniByValue(xMin, xMax, StrAbstufung)
                mScala = rScala
            Else
                mScala.IniByValue(xMin, xMax, StrAbstufung)
            End If

            ScalaToFlaechen(mScala)
        End If
    End Sub
    Public Sub MakeScalierungBySchwellwert(ByVal Schwellwert As Double, ByVal rScala As PelroRix.clsScala, ByVal UseWert As Integer)

        ' When no scale is passed in, mScalaBBG is used, and it is created if needed.
        If rScala Is Nothing Then
            If mScalaBBG Is Nothing Then mScalaBBG = New PelroRix.clsScala
            rScala = mScalaBBG
        End If

        ' Items are built only into an empty scale. A scale that already has items is applied
        ' unchanged, and in that case mUseSchwellwert also keeps its earlier mode.
        If rScala.Count = 0 Then

            rScala.Abstufung = Schwellwert.ToString

            Dim rSai As PelroRix.ClsScalaItem
            Dim wert As Double = CDbl(Schwellwert)

            mUseSchwellwert = UseWert

            ' Builds two items over absolute values: [0, |t|] and [|t|, the larger of |WertMin|
            ' and |WertMax|, at least |t|]. With t = -2 and values from -5 to 3 this gives [0, 2]
            ' and [2, 5], and ScalaToFlaechen compares |value| in this mode.
            If mUseSchwellwert = USESCHWELLWERT_ABS Then
                ' Schwellwertflächen zwischen min und max Wert klassieren, als negative und positive Schwellenwerte
                Dim maxAbs As Double = Math.Abs(mWertMin)
                If Math.Abs(mWertMax) > maxAbs Then
                    maxAbs = Math.Abs(mWertMax)
                End If

                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = 0
                rSai.Endwert = Math.Abs(wert)
                rScala.Add(rSai)


                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = Math.Abs(wert)
                rSai.Endwert = maxAbs
                If maxAbs < Math.Abs(wert) Then
                    rSai.Endwert = Math.Abs(wert)
                End If

                rScala.Add(rSai)
            ElseIf mUseSchwellwert = USESCHWELLWERT_PN Then
                ' nur Schwellflächen zwischen min und max Wert klassieren, als negative und positive Schwellenwerte
                rSai = New PelroRix.ClsScalaItem
                ' Builds three items: below -|t|, between -|t| and |t|, and above |t|. The outer
                ' ends are stretched to WertMin and WertMax when those lie beyond the threshold.
                ' With t = 2 and values from -5 to 3: [-5, -2], [-2, 2] and [2, 3].
                rSai.Startwert = -Math.Abs(wert)
                If mWertMin < rSai.Startwert Then
                    rSai.Startwert = mWertMin
                End If
                rSai.Endwert = -Math.Abs(wert)

                rScala.Add(rSai)

                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = -Math.Abs(wert)
                rSai.Endwert = Math.Abs(wert)

                rScala.Add(rSai)

                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = Math.Abs(wert)
                rSai.Endwert = Math.Abs(wert)
                If mWertMax > rSai.Endwert Then
                    rSai.Endwert = mWertMax
                End If
                rScala.Add(rSai)
            ElseIf mUseSchwellwert = USESCHWELLWERT_N Then
                ' Splits at -|t| into [the lower of WertMin and -|t|, -|t|] and [-|t|, the higher
                ' of WertMax and -|t|]. With t = 2 and values from -5 to 3: [-5, -2] and [-2, 3].
                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = mWertMin
                If -Math.Abs(wert) < mWertMin Then
                    rSai.Startwert = -Math.Abs(wert)
                End If
                rSai.Endwert = -Math.Abs(wert)

                rScala.Add(rSai)

                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = -Math.Abs(wert)
                rSai.Endwert = mWertMax
                If -Math.Abs(wert) > mWertMax Then
                    rSai.Endwert = -Math.Abs(wert)
                End If
                rScala.Add(rSai)
            ElseIf mUseSchwellwert = USESCHWELLWERT_P Then
                ' Splits the same way at +|t|. With t = 2 and values from -5 to 3 this gives [-5,
                ' 2] and [2, 3]. If every value lies above 2, the first item shrinks to [2, 2].
                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = mWertMin
                If Math.Abs(wert) < mWertMin Then
                    rSai.Startwert = Math.Abs(wert)
                End If
                rSai.Endwert = Math.Abs(wert)

                rScala.Add(rSai)

                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = Math.Abs(wert)
                rSai.Endwert = mWertMax
                If Math.Abs(wert) > mWertMax Then
                    rSai.Endwert = Math.Abs(wert)
                End If
                rScala.Add(rSai)
            Else
                ' Every other mode splits at the signed value t: [the lower of WertMin and t, t]
                ' and [t, the higher of WertMax and t].
                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = mWertMin
                If rSai.Startwert > wert Then
                    rSai.Startwert = wert
                End If
                rSai.Endwert = wert

                rScala.Add(rSai)

                rSai = New PelroRix.ClsScalaItem
                rSai.Startwert = wert
                rSai.Endwert = mWertMax
                If rSai.Endwert < wert Then
                    rSai.Endwert = wert
                End If
                rScala.Add(rSai)
            End If
        End If


        ' The scale passed in becomes the threshold scale even when it was filled elsewhere, and
        ' all cells are reclassified against it.
        mScalaBBG = rScala

        ScalaToFlaechen(mScalaBBG)

    End Sub
    ''' <summary>
    ''' Returns the cell at idx only if it belongs to group KeyGrp. An index outside the list or a
    ''' Nothing entry throws inside the Try and also yields Nothing, which the walk treats as no
    ''' neighbour.
    ''' </summary>
    Private Function GetFlaecheByGrpPos(ByVal KeyGrp As Integer, ByVal idx As Integer) As clsIso2Flaeche
        Dim retv As clsIso2Flaeche = Nothing
        Try
            retv = CType(Item(idx), clsIso2Flaeche)
            If retv.KeyGruppe <> KeyGrp Then
                retv = Nothing
            End If

        Catch ex As Exception
            retv = Nothing
        End Try
        Return retv
    End Function
    ''' <summary>
    ''' Works like GetFlaecheByGrpPos, but a cell belongs when any bit of IdMarker is set on it.
    ''' </summary>
    Private Function GetFlaecheByMarkerPos(ByVal IdMarker As Integer, ByVal idx As Integer) As clsIso2Flaeche
        Dim retv As clsIso2Flaeche = Nothing
        Try
            retv = CType(Item(idx), clsIso2Flaeche)
            If (retv.Marker And IdMarker) = 0 Then
                retv = Nothing
            End If

        Catch ex As Exception
            retv = Nothing
        End Try
        Return retv
    End Function

    ''' <summary>
    ''' Adds Marker to anzFlaechen consecutive list entries of column idxZeile, starting at y =
    ''' idxFirstSpalte. Consecutive indices run along y because of the x * mAnzY + y layout.
    ''' </summary>
    Private Sub MarkerZeile(ByVal idxZeile As Integer, ByVal idxFirstSpalte As Integer, ByVal anzFlaechen As Integer, ByVal Marker As Integer)
        Dim i, idx As Integer

        idx = idxZeile * mAnzY + idxFirstSpalte

        For i = 0 To anzFlaechen - 1
            CType(Item(idx), clsIso2Flaeche).AddMarker(Marker)
            idx = idx + 1
        Next
    End Sub
    ''' <summary>
    ''' Adds Marker to anzFlaechen cells at a fixed y, stepping by mAnzY from column idxFirstzeile
    ''' towards larger x.
    ''' </summary>
    Private Sub MarkerSpalte(ByVal idxSpalte As Integer, ByVal idxFirstzeile As Integer, ByVal anzFlaechen As Integer, ByVal Marker As Integer)
        Dim i, idx As Integer

        idx = idxFirstzeile * mAnzY + idxSpalte

        For i = 0 To anzFlaechen - 1
            CType(Item(idx), clsIso2Flaeche).AddMarker(Marker)
            idx = idx + mAnzY
        Next
    End Sub
    ''' <summary>
    ''' Returns the list indices of the border cells of the cells carrying MarkerAktFlaeche. Each
    ''' border cell also receives MarkerUmring, plus a bit that records which sweep found it.
    ''' </summary>
    Public Function GetFlaechenUmring(ByVal MarkerAktFlaeche As Integer, ByVal MarkerUmring As Integer) As ArrayList
        Return GetFlaechenUmring20170727(MarkerAktFlaeche, MarkerUmring)
    End Function
    Private Function GetFlaechenUmring20170727(ByVal MarkerAktFlaeche As Integer, ByVal MarkerUmring As Integer) As ArrayList
        Dim idx As Integer = -1
        Dim xIdx, yIdx As Integer
        Dim rFla As clsIso2Flaeche = Nothing
        Dim ok As Boolean = False
        Dim GefFla As Boolean = False
        Dim Abgeschlossen As Boolean = False
        Dim grx, gry As Integer
        Dim Umring As ArrayList
        Dim i, j As Integer

        Umring = New PelroRix.clsYXKoordinaten

        grx = mAnzX
        gry = mAnzY

        ' erste Fläche suchen
        GefFla = False
        ' Searches column by column, y ascending, for the first marked cell. If none is found, the
        ' result is an empty list.
        For xIdx = 0 To grx - 1
            For yIdx = 0 To gry - 1
                idx = xIdx * gry + yIdx
                rFla = CType(Me.Item(idx), clsIso2Flaeche)
                If rFla.IsMarker(MarkerAktFlaeche) Then
                    i = xIdx
                    j = yIdx
                    GefFla = True
                    Exit For
                End If
            Next
            If GefFla Then Exit For
        Next

        ' Anfangsfläche de Umringes gefunden
        If GefFla Then

            GefFla = False
            Abgeschlossen = False
            ' Start f umring

            ' gehe nach rechts

            i = i + 1
            j = yIdx
            ' First sweep: for each y from 0 upwards, scans the columns right of the start cell
            ' and takes every marked cell. Each one gets MarkerUmring plus 2 ^ 5 (32), and the
            ' sweep stops once a hit lies in the last column.
            For yIdx = 0 To gry - 1
                GefFla = False
                For xIdx = i To grx - 1
                    idx = xIdx * gry + yIdx
                    rFla = CType(Me.Item(idx), clsIso2Flaeche)
                    If rFla.IsMarker(MarkerAktFlaeche) Then
                        GefFla = True
                        i = xIdx
                        j = yIdx

                        rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 5)

                        Umring.Add(idx)
                        If xIdx >= grx - 1 Then
                            Abgeschlossen = True
                            Exit For
                        End If
                    End If

                Next
                If Abgeschlossen Then Exit For
            Next
            If Umring.Count > 0 Then
                ' gefunden => neue Richtung finden
                GefFla = False
                Abgeschlossen = False
                ' gehe nach unten
                j += 1
                If j <= gry - 1 Then
                    ' Second sweep: scans columns from the current one back to column 0 and takes
                    ' marked cells at larger y. Each one is tagged with 2 ^ 6 (64), and the sweep
                    ' ends once a hit reaches y = gry - 1.
                    For xIdx = i To 0 Step -1
                        For yIdx = j To gry - 1
                            idx = xIdx * gry + yIdx
                            rFla = CType(Me.Item(idx), clsIso2Flaeche)
                            If rFla.IsMarker(MarkerAktFlaeche) Then
                                GefFla = True
                                j = yIdx
                                i = xIdx

                                Umring.Add(idx)

                                rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 6)

                                If yIdx >= gry - 1 Then
                                    Abgeschlossen = True
                                    Exit For
                                End If
                            End If

                        Next
                        If Abgeschlossen Then Exit For
                    Next
                End If
                ' gehe nach links
                GefFla = False
                Abgeschlossen = False
                ' Third sweep: for each y from gry - 1 downwards, scans leftwards from column i -
                ' 1 and tags hits with 2 ^ 7 (128). It stops at column 0, and if it finds nothing
                ' the last sweep is skipped.
                If i >= 0 Then
                    i = i - 1
                    j = gry - 1
                    For yIdx = j To 0 Step -1
                        For xIdx = i To 0 Step -1


                            idx = xIdx * gry + yIdx
                            rFla = CType(Me.Item(idx), clsIso2Flaeche)
                            If rFla.IsMarker(MarkerAktFlaeche) Then

                                GefFla = True
                                i = xIdx
                                j = yIdx
                                rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 7)
                                Umring.Add(idx)

                                If xIdx <= 0 Then
                                    Abgeschlossen = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Abgeschlossen Then Exit For
                    Next
                    If Not GefFla Then
                        GoTo TestAbgeschlossen
                    End If
                End If

                GefFla = False
                Abgeschlossen = False

                ' gehe nach oben
                If j > 0 Then
                    j = j - 1
                Else
                    i = i + 1
                End If

                ' Fourth sweep: scans columns from i rightwards with y falling from j to 0. Hits
                ' are tagged with 2 ^ 8 (256), and the sweep stops when a hit lies at y = 0.
                For xIdx = i To grx - 1
                    For yIdx = j To 0 Step -1
                        idx = xIdx * gry + yIdx
                        rFla = CType(Me.Item(idx), clsIso2Flaeche)
                        If rFla.IsMarker(MarkerAktFlaeche) Then
                            GefFla = True
                            j = yIdx
                            Umring.Add(idx)

                            rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 8)

                            If yIdx <= 0 Then
                                Abgeschlossen = True
                                Exit For
                            End If
                        End If

                    Next
                    If Abgeschlossen Then Exit For
                Next

            End If

        End If
TestAbgeschlossen:


        ' Cells that are more than one step apart in the list are joined by
        ' CompleteFlaechenUmring, which inserts the crossed cells and tags them with MarkerUmring
        ' and 2 ^ 11.
        If Umring.Count > 1 Then
            Umring = CompleteFlaechenUmring(Umring, MarkerUmring)

        End If

        Return Umring


    End Function
    Private Function GetFlaechenUmring2013(ByVal MarkerAktFlaeche As Integer, ByVal MarkerUmring As Integer) As ArrayList
        Dim idx As Integer = -1
        Dim xIdx, yIdx As Integer
        Dim rFla As clsIso2Flaeche = Nothing
        Dim ok As Boolean = False
        Dim GefFla As Boolean = False
        Dim Abgeschlossen As Boolean = False
        Dim grx, gry As Integer
        Dim Umring As ArrayList
        Dim i, j As Integer
        Dim ifirst As Integer = -1
        Dim lastIdx As Integer
        Dim ermsg As String = ""

        Umring = New PelroRix.clsYXKoordinaten

        grx = mAnzX
        gry = mAnzY

        ' erste Fläche suchen
        GefFla = False
        For xIdx = 0 To grx - 1
            For yIdx = 0 To gry - 1
                idx = xIdx * gry + yIdx
                rFla = CType(Me.Item(idx), clsIso2Flaeche)
                If rFla.IsMarker(MarkerAktFlaeche) Then
                    lastIdx = idx
                    j = yIdx : i = xIdx
                    GefFla = True
                    Umring.Add(idx)
                    rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 5)
                    Exit For
                End If
            Next
            If GefFla Then Exit For
        Next

        ' Anfangsfläche de Umringes gefunden
        If GefFla Then
            ifirst = CInt(Umring.Item(0))
            Try

                GefFla = False
                Abgeschlossen = False
                ' Start f umring

                ' gehe nach rechts

                j = xIdx + 1
                i = yIdx
                For yIdx = 0 To gry - 1
                    GefFla = False
                    For xIdx = j To grx - 1
                        idx = xIdx * gry + yIdx
                        If idx = ifirst Then
                            GoTo TestAbgeschlossen
                        End If

                        rFla = CType(Me.Item(idx), clsIso2Flaeche)
                        If rFla.IsMarker(MarkerAktFlaeche) Then
                            GefFla = True
                            j = xIdx
                            i = yIdx

                            rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 5)

                            Umring.Add(idx)
                            If xIdx >= grx - 1 Then
                                Abgeschlossen = True
                                Exit For
                            End If
                        End If

                    Next
                    If Abgeschlossen Then Exit For
                Next
            Catch ex As Exception
                ermsg = "Fehler in GetFlaechenUmring2013, Block1 " & ex.Message
                GoTo TestAbgeschlossen

            End Try

            If GefFla Then
                ' gefunden => neue Richtung finden
                GefFla = False
                Abgeschlossen = False

                ' gehe nach unten
                i = i + 1
                If i <= gry - 1 Then
                    Try

                        For xIdx = j To 0 Step -1
                            For yIdx = i To gry - 1
                                idx = xIdx * gry + yIdx
                                If idx = ifirst Then
                                    GoTo TestAbgeschlossen
                                End If

                                rFla = CType(Me.Item(idx), clsIso2Flaeche)
                                If rFla.IsMarker(MarkerAktFlaeche) Then
                                    GefFla = True
                                    i = yIdx
                                    j = xIdx

                                    Umring.Add(idx)

                                    rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 6)

                                    If yIdx >= gry - 1 Then
                                        Abgeschlossen = True
                                        Exit For
                                    End If
                                End If

                            Next
                            If Abgeschlossen Then Exit For
                        Next
                    Catch ex As Exception
                        ermsg = "Fehler in GetFlaechenUmring2013, Block2: " & ex.Message

                        GoTo TestAbgeschlossen
                    End Try

                    If Not GefFla Then
                        GoTo TestAbgeschlossen
                    End If
                End If
                ' gehe nach links
                Try
                    GefFla = False
                    Abgeschlossen = False
                    If j >= 0 Then
                        j = j - 1
                    Else
                        GoTo s3
                    End If

                    i = gry - 1
                    For yIdx = i To 0 Step -1
                        For xIdx = j To 0 Step -1


                            idx = xIdx * gry + yIdx
                            If idx = ifirst Then
                                GoTo TestAbgeschlossen
                            End If

                            rFla = CType(Me.Item(idx), clsIso2Flaeche)
                            If rFla.IsMarker(MarkerAktFlaeche) Then
                                GefFla = False

                                j = xIdx
                                i = yIdx
                                rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 7)
                                Umring.Add(idx)

                                If xIdx <= 0 Then
                                    Abgeschlossen = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Abgeschlossen Then Exit For
                    Next
                Catch ex As Exception
                    ermsg = "Fehler in GetFlaechenUmring2013, Block3: " & ex.Message

                    GoTo TestAbgeschlossen

                End Try

                If Not GefFla Then
                    GoTo TestAbgeschlossen
                End If

                ' gehe nach oben

s3:
                Try

                    If i > 0 Then
                        i = i - 1
                    Else
                        j = j + 1
                    End If

                    For xIdx = 0 To grx - 1
                        For yIdx = gry - 1 To i Step -1
                            idx = xIdx * gry + yIdx
                            If idx = ifirst Then
                                GoTo TestAbgeschlossen
                            End If

                            rFla = CType(Me.Item(idx), clsIso2Flaeche)
                            If rFla.IsMarker(MarkerAktFlaeche) Then

                                i = yIdx
                                Umring.Add(idx)
                                rFla.AddMarker(MarkerUmring) : rFla.AddMarker(2 ^ 8)

                                If yIdx <= 0 Then
                                    Abgeschlossen = True
                                    Exit For
                                End If
                            End If

                        Next
                        If Abgeschlossen Then Exit For
                    Next
                Catch ex As Exception
                    ermsg = "Fehler in GetFlaechenUmring2013, Block4: " & ex.Message

                End Try

            End If

        End If
TestAbgeschlossen:
        If ermsg <> "" Then
            Return Nothing
        End If

        If lastIdx >= 0 Then
            Umring.Add(lastIdx)
        End If
        If Umring.Count > 1 Then
            Umring = CompleteFlaechenUmring(Umring, MarkerUmring)

        End If

        Return Umring

    End Function

    ''' <summary>
    ''' Adds MarkerExtern to the cells outside the outline of the cells carrying MarkerAktFlaeche.
    ''' It works in four passes around that outline: smaller y, larger x, larger y, then smaller x.
    ''' Each pass starts from the position the previous pass reached.
    ''' </summary>
    Public Sub MarkerExternByUmring(ByVal MarkerAktFlaeche As Integer, ByVal MarkerExtern As Integer)
        Dim xIdx, yIdx As Integer
        Dim idx As Integer = -1
        Dim grx, gry As Integer
        Dim x, y As Integer
        Dim lastx, lasty As Integer
        Dim found As Boolean = False


        Dim firstx As Integer = 0
        Dim firsty As Integer = 0
        Dim i As Integer = 0

        grx = mAnzX
        gry = mAnzY

        ' Start 1.Fall: Marker nach rechts
        ' erste Fläche suchen (start oben links => YIdx zuerst von oben suchen)

        For xIdx = 0 To grx - 1
            ' Each column is searched from the largest y downwards. Columns without a marked cell
            ' are marked whole, so if no cell is marked at all, every column is marked before
            ' control reaches gotFirst.
            For yIdx = gry - 1 To 0 Step -1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(MarkerAktFlaeche) Then
                    firstx = xIdx
                    firsty = yIdx
                    If yIdx <= 0 Then
                        GoTo gotFirst
                    End If
                    GoTo gotFirst
                End If
            Next

            MarkerZeile(xIdx, 0, mAnzY, MarkerExtern)

        Next

gotFirst:
        idx = firstx * gry + firsty

        lastx = firstx
        lasty = firsty

        x = lastx
        y = lasty
        ' First pass: for each column from the first marked one to the last, marks the cells below
        ' the lowest marked cell found under the current limit y. When no cell is found, the whole
        ' range 0 to y - 1 is marked and the limit stays.
        For xIdx = lastx To grx - 1
            found = False
            For yIdx = 0 To y - 1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(MarkerAktFlaeche) Then
                    y = yIdx : x = xIdx
                    If yIdx > 0 Then
                        MarkerZeile(xIdx, 0, yIdx, MarkerExtern)
                    End If
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                MarkerZeile(xIdx, 0, y, MarkerExtern)
            End If
        Next

        lastx = x : lasty = y
        ' Second pass: for each y from the reached one upwards, marks the cells right of the
        ' rightmost marked cell beyond column x. With no hit, everything right of column x is
        ' marked.
        For yIdx = lasty To gry - 1
            found = False
            For xIdx = grx - 1 To x + 1 Step -1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(MarkerAktFlaeche) Then
                    x = xIdx : y = yIdx
                    If xIdx < mAnzX - 1 Then
                        MarkerSpalte(yIdx, xIdx + 1, mAnzX - xIdx - 1, MarkerExtern)
                    End If
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                MarkerSpalte(yIdx, x + 1, mAnzX - x - 1, MarkerExtern)
            End If
        Next

        ' Third pass: columns from the reached one back to the first marked column, marking the
        ' cells above the topmost marked cell beyond y.
        lastx = x : lasty = y
        ' Marker nach links (x < 0)
        For xIdx = lastx To firstx Step -1
            found = False
            For yIdx = gry - 1 To y + 1 Step -1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(MarkerAktFlaeche) Then
                    x = xIdx : y = yIdx
                    If yIdx < mAnzY - 1 Then
                        MarkerZeile(xIdx, yIdx + 1, mAnzY - yIdx - 1, MarkerExtern)
                    End If
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                MarkerZeile(xIdx, yIdx + 1, mAnzY - y - 1, MarkerExtern)
            End If
        Next

        ' Fourth pass: y from the reached one down to just above the first cell, marking the cells
        ' left of the leftmost marked cell before column x.
        lastx = x : lasty = y
        ' Marker nach oben (y < 0)
        For yIdx = lasty To firsty + 1 Step -1
            found = False
            For xIdx = 0 To x - 1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(MarkerAktFlaeche) Then
                    x = xIdx : y = yIdx
                    If xIdx > 0 Then
                        MarkerSpalte(yIdx, 0, xIdx, MarkerExtern)
                    End If
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                MarkerSpalte(yIdx, 0, x, MarkerExtern)
            End If
        Next

    End Sub
End Class
