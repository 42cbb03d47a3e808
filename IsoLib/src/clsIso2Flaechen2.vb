' Turns sets of cells into classes and outlines. MakeGruppen2 joins neighbouring cells of one
' scale item into groups. MakeGrpUmringPolygone, MakeUmringGruppeByIdx3 and MakeUmringMarkerByIdx
' trace each group's border as corner coordinates by stepping from cell to neighbour through eight
' directions. MakeUmringGruppe instead collects a group's corner points and builds the ring with
' the gKT routines NNEIPEIN, NNEIRAUS and NNEIUMRI. GetIdxFlaecheByPos maps coordinates to list
' indices for the marking helpers and for the gap filling in CompleteFlaechenUmring, while
' ScalaToFlaechen assigns each cell its scale item.
Imports PelroRix

Partial Public Class clsIso2Flaechen

    ''' <summary>
    ''' Copies the index list. Wherever two consecutive cells are more than one step apart in either
    ''' grid direction, it inserts the cells crossed by the straight line between their centres,
    ''' ahead of the second cell.
    ''' </summary>
    Private Function CompleteFlaechenUmring(ByVal rUmringUr As ArrayList, ByVal MarkerUmring As Integer) As ArrayList
        Dim i As Integer
        Dim lastIdx, idx As Integer
        Dim lastY, lastX As Double
        Dim yMittel, xMittel As Integer
        Dim dify, difx As Double
        Dim lastYIdx, lastXIdx As Integer
        Dim yi, xi As Double
        Dim Richtx, Richty As Integer
        Dim pos As Integer
        Dim dx, dy As Long
        Dim Umring As ArrayList
        Dim rFlaeche As clsIso2Flaeche

        Richty = 1 : Richtx = 1 ' vorherige y- bzw. x-Koordinate größer oder klein als aktuelle y bzw. x

        Umring = New ArrayList

        lastIdx = CInt(rUmringUr.Item(0))

        ' The quotient by mAnzY gives the column and the remainder the y position. Index 7 with
        ' mAnzY = 3 gives column 2 and y 1.
        lastYIdx = lastIdx \ mAnzY
        lastXIdx = lastIdx - lastYIdx * mAnzY

        Umring.Add(lastIdx)
        If rUmringUr.Count > 1 Then
            For i = 1 To rUmringUr.Count - 1
                idx = CInt(rUmringUr.Item(i))

                yMittel = idx \ mAnzY
                xMittel = idx - yMittel * mAnzY
                If (Math.Abs(yMittel - lastYIdx) > 1) Or (Math.Abs(xMittel - lastXIdx) > 1) Then
                    ' Sonderbehandlung, da eine Fläche fehlt
                    rFlaeche = CType(Me.Item(lastIdx), clsIso2Flaeche)
                    lastY = rFlaeche.yMittel
                    lastX = rFlaeche.xMittel

                    rFlaeche = CType(Me.Item(idx), clsIso2Flaeche)
                    dify = rFlaeche.yMittel
                    difx = rFlaeche.xMittel

                    Dim dyy = lastY
                    Dim ddy = dify
                    Dim ddx = difx
                    Dim dxx = lastX
                    ' The direction signs set the sign of the GiLi step and decide which
                    ' comparison ends each loop below.
                    If dify < lastY Then
                        Richty = -1
                    Else
                        Richty = 1
                    End If

                    If difx < lastX Then
                        Richtx = -1
                    Else
                        Richtx = 1
                    End If
                    dy = CLng(Richty * mGili)
                    dx = CLng(Richtx * mGili)

                    yi = dyy / mGili * mGili + dy

                    ' Steps y by GiLi from the first centre towards the second and computes x on
                    ' the joining line. Centres (5, 5) and (35, 25) with GiLi 10 give the points
                    ' (15, 11.67) and (25, 18.33), and the loop ends at y = 35. With a positive
                    ' GiLi and equal y values, the loop exits before the division.
                    Do
                        If Richty > 0 Then
                            If yi >= ddy Then Exit Do
                        Else
                            If yi <= ddy Then Exit Do
                        End If

                        ' Berechnung für xi
                        xi = (difx - lastX) / (dify - lastY) * (yi - lastY) + lastX

                        ' Index der markierten Fläche finden
                        pos = GetIdxFlaecheByPos(yi, xi)

                        ' Fläche markieren und hinzunehmen
                        rFlaeche = CType(Me.Item(pos), clsIso2Flaeche)
                        ' Cells inserted here get bit 2 ^ 11 (2048) as well as MarkerUmring, which
                        ' sets them apart from the cells found by the sweeps.
                        rFlaeche.AddMarker(2 ^ 11) : rFlaeche.AddMarker(MarkerUmring)

                        Umring.Add(pos)
                        yi += dy
                    Loop
weiter1: ' y-}bergang -> y-Koordinate wird aufgestockt

                    ' The same stepping along x, with y computed on the line. For the centres
                    ' above, x = 15 gives y = 20, and the loop ends at x = 25; equal x values exit
                    ' before dividing.
                    xi = dxx / mGili * mGili + dx

                    ' wie bei yRemain nun bei xRemain
                    Do

                        If Richtx > 0 Then
                            If xi >= ddx Then Exit Do
                        Else
                            If xi <= ddx Then Exit Do
                        End If
                        yi = (dify - lastY) / (difx - lastX) * (xi - lastX) + lastY

                        ' Index der markierten Fläche finden
                        pos = GetIdxFlaecheByPos(yi, xi)

                        rFlaeche = CType(Me.Item(pos), clsIso2Flaeche)
                        rFlaeche.AddMarker(2 ^ 11) : rFlaeche.AddMarker(MarkerUmring)

                        Umring.Add(pos)
                        xi += dx
                    Loop
weiter2:
                End If
                ' The original cell is appended after any inserted ones and becomes the reference
                ' for the next gap test.
                Umring.Add(idx)

                lastYIdx = yMittel
                lastXIdx = xMittel
                lastIdx = idx
            Next
        End If

        Return Umring

    End Function
    ''' <summary>
    ''' Returns the cell containing the coordinate, or Nothing when the coordinate lies outside the
    ''' grid.
    ''' </summary>
    Public Function GetFlaecheByPos(ByVal yi As Double, ByVal xi As Double) As clsIso2Flaeche
        Dim idx As Integer

        idx = GetIdxFlaecheByPos(yi, xi)
        If idx < 0 Then
            Return Nothing
        End If
        If idx > Count - 1 Then
            Return Nothing
        End If

        Return CType(Item(idx), clsIso2Flaeche)
    End Function
    ''' <summary>
    ''' Maps a coordinate to a list index by flooring its offset from YMin and XMin in units of
    ''' GiLi. With YMin = XMin = 0, GiLi = 10 and mAnzY = 4, the point y = 25, x = 13 gives y cell
    ''' 2, column 1 and index 1 * 4 + 2 = 6.
    ''' </summary>
    Public Function GetIdxFlaecheByPos(ByVal yi As Double, ByVal xi As Double) As Integer
        Dim idx As Integer = -1
        Try
            yi = yi - mYMin
            xi = xi - mXMin

            Dim Y As Integer
            Dim x As Integer

            Y = CInt(Math.Floor(yi / mGili))
            If Y < 0 Or Y > mAnzY - 1 Then
                Return -1
            End If

            ' Only the upper column limit is tested here. Any negative column yields an index of
            ' at most Y - mAnzY, which is negative, so GetFlaecheByPos and MarkerFlaecheByPos
            ' reject it just as they reject -1.
            x = CInt(Math.Floor(xi / mGili))
            If x > mAnzX - 1 Then
                Return -1
            End If

            idx = x * mAnzY + Y
        Catch ex As Exception
            Return -1
        End Try

        Return idx
    End Function
    ''' <summary>
    ''' Collects the indices of cells carrying marker bit 1, as set by AttachSPToFlaechen, around
    ''' their outer extent. It starts from the first such cell (columns ascending, y descending),
    ''' then runs four sweeps that each take one cell per column or y value: towards larger x below
    ''' the current y, towards larger y right of the current column, back to the start column above
    ''' the current y, and back to the start y left of the current column. With no marked cell, the
    ''' ring starts at index 0.
    ''' </summary>
    Public Function MakeUmringSPAlt() As clsYXKoordinaten
        Dim yIdx, xIdx As Integer
        Dim GefFla As Integer = 0
        Dim Abgeschlossen As Integer = 0
        Dim grx, gry As Integer
        Dim Umring As New clsYXKoordinaten
        Dim i, j As Integer
        Dim iFirst, jFirst As Integer
        Dim rFla As clsIso2Flaeche
        Dim pos As Integer
        Dim idx As Integer = 0

        grx = mAnzX
        gry = mAnzY

        ' erste Fläche suchen
        For xIdx = 0 To grx - 1
            For yIdx = gry - 1 To 0 Step -1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(1) Then
                    i = xIdx
                    j = yIdx
                    GoTo JUMPGefFla
                End If
            Next

        Next
JUMPGefFla:
        iFirst = i : jFirst = j

        pos = i * gry + j
        rFla = CType(Me.Item(pos), clsIso2Flaeche)
        Umring.Add(pos)

        ' Anfangsfläche de Umringes gefunden
        For xIdx = i To grx - 1
            For yIdx = 0 To j - 1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(1) Then
                    j = yIdx
                    i = xIdx
                    Umring.Add(idx)
                    Exit For
                End If
            Next
        Next

        For yIdx = j To gry - 1
            For xIdx = grx - 1 To i + 1 Step -1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(1) Then
                    i = xIdx
                    j = yIdx
                    Umring.Add(idx)
                    Exit For
                End If
            Next
        Next

        For xIdx = i To iFirst Step -1
            For yIdx = gry - 1 To j + 1 Step -1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(1) Then
                    j = yIdx
                    i = xIdx
                    Umring.Add(idx)
                    Exit For
                End If
            Next
        Next

        For yIdx = j To jFirst + 1 Step -1
            For xIdx = 0 To i - 1
                idx = xIdx * gry + yIdx
                If CType(Me.Item(idx), clsIso2Flaeche).IsMarker(1) Then
                    j = yIdx
                    i = xIdx
                    Umring.Add(idx)
                    Exit For
                End If
            Next
        Next

        Return Umring

    End Function
    ''' <summary>
    ''' Traces the border of the cells carrying any bit of IdMarker as corner coordinates. It starts
    ''' at the RU corner of the first such cell in list order and steps from cell to neighbour,
    ''' adding the corners of the current cell between its entry side and its exit side. The walk
    ''' ends when the start corner comes round again or when no neighbour can be found.
    ''' </summary>
    Public Function MakeUmringMarkerByIdx(ByVal IdMarker As Integer) As clsYXKoordinaten
        Dim IdxY, IdxX, IdxR, IdxStartX, IdxStartY As Integer
        Dim idx As Integer = 0
        Dim rGp As clsIso2Gitterpunkt
        Dim IsFlaeche As Boolean = False
        Dim i, j As Integer
        Dim loops As Integer = 0
        Dim stimmt As Boolean = False

        Dim rfla As clsIso2Flaeche
        Dim rFlaStart As clsIso2Flaeche
        Dim rFlaNext As clsIso2Flaeche = Nothing
        Dim gip As Integer
        Dim gri As Integer
        Dim gro As Integer
        Dim ri As Integer
        Dim riold As Integer
        Dim idxFlaeches As Integer
        Dim rGITold As clsIso2Gitterpunkt
        Dim Umring As New clsYXKoordinaten
        Dim rKoord As clsYXKoordinate = Nothing

        Dim pos As Integer
        Dim x, y As Integer
        Dim grx, gry As Integer

        grx = mAnzX : gry = mAnzY
        'Suche erste Fläche
        For IdxY = 0 To grx - 1
            ' Linear search through the list: the outer counter runs over columns, bounded by
            ' mAnzX, and the inner counter over y.
            For IdxX = 0 To gry - 1
                rfla = CType(Me.Item(idx), clsIso2Flaeche) : idx += 1
                If (rfla.Marker And IdMarker) <> 0 Then
                    IdxStartY = IdxY
                    IdxStartX = IdxX
                    Exit For
                End If
            Next
            If (rfla.Marker And IdMarker) <> 0 Then Exit For
        Next

        ' Start erste Fläche
        idxFlaeches = IdxStartY * gry + IdxStartX ' Index der ersten Fläche

        ' With no marked cell, both start indices keep their default 0 and the walk begins at cell
        ' 0.
        j = IdxStartY : i = IdxStartX
        rFlaStart = CType(Me.Item(idxFlaeches), clsIso2Flaeche)
        rfla = rFlaStart
        ' The walk begins as if entered from the right, so GetStartRichtung makes 180 (VON_OM1)
        ' the first direction tried.
        riold = VON_R ' erste richtung
        rGp = rfla.GP_RU
        rKoord = New clsYXKoordinate(rGp.Y, rGp.X)
        Umring.Add(rKoord)

        ri = GetStartRichtung(riold)

        Do
            ' Neighbour offsets per direction. IdxY indexes columns and IdxX the y position, so
            ' VON_R tests y - 1 in the same column, VON_U tests the next column at the same y, and
            ' the diagonals combine both.
            Select Case ri
                Case VON_R : IdxY = j : IdxX = i - 1
                Case VON_UR : IdxY = j + 1 : IdxX = i - 1
                Case VON_U : IdxY = j + 1 : IdxX = i
                Case VON_UL : IdxY = j + 1 : IdxX = i + 1
                Case VON_L : IdxY = j : IdxX = i + 1
                Case VON_OL : IdxY = j - 1 : IdxX = i + 1
                Case VON_OM1 : IdxY = j - 1 : IdxX = i
                Case VON_OR : IdxY = j - 1 : IdxX = i - 1
            End Select

            ' Positions outside the grid count as no neighbour.
            If IdxY < 0 Or IdxX < 0 Or IdxY >= grx Or IdxX >= gry Then
                rFlaNext = Nothing
            Else
                ' ix den weiteren Anker
                idxFlaeches = IdxY * gry + IdxX 'errechnen wo suchen
                rFlaNext = GetFlaecheByMarkerPos(IdMarker, idxFlaeches)
            End If

            If Not (rFlaNext Is Nothing) Then
                ' Corners of the current cell are emitted cyclically, from the one after the entry
                ' side up to the exit side. Entering from VON_R (LU, id 1) and leaving towards
                ' VON_OM1 (RU, id 0) gives gri = 0 - 1 + 4 + 1 = 4 corners: LU, LO, RO and RU.
                gip = GetAnkerIdNext(riold)
                gro = GetAnkerIdOut(ri)

                gri = 1 : gip = gip
                gri = gro - gip
                If gri < 0 Then gri += 4
                gri += 1
                If gri = 0 Then
                    gri = 1
                End If
                For pos = 0 To gri - 1
                    rGITold = GetAnkerPunkt(rfla, gip)
                    ' Reaching the start corner closes the ring without adding that corner a
                    ' second time.
                    If rGITold Is rGp Then Exit Do

                    rKoord = New clsYXKoordinate(rGITold.Y, rGITold.X)
                    Umring.Add(rKoord)

                    gip += 1 : If gip > 3 Then gip = 0
                Next

                j = IdxY : i = IdxX
                rfla = rFlaNext
                riold = ri
                ' The next search starts 90 degrees back from the direction just taken and turns
                ' on by 45 for each miss.
                ri = GetStartRichtung(riold) : loops = 0

            Else
                ' The check comes before the rotation, so the forced end happens on the seventh
                ' consecutive miss. Three more corners of the current cell are then added from the
                ' entry anchor, and the walk stops even if the start corner was not reached.
                If loops > 5 Then ' bei 5 Versuchen wrd die Abschluss erzwungen
                    gip = GetAnkerIdNext(riold)
                    gri = 3
                    For pos = 0 To gri - 1
                        rGITold = GetAnkerPunkt(rfla, gip)

                        If rGITold Is rGp Then Exit Do
                        rKoord = New clsYXKoordinate(rGITold.Y, rGITold.X)

                        Umring.Add(rKoord)

                        gip += 1 : If gip > 3 Then gip = 0
                    Next
                    Exit Do
                End If
                ri = GetNextRichtung(ri)
                loops += 1
            End If
        Loop

        Return CType(Umring, clsYXKoordinaten)
    End Function
    ''' <summary>
    ''' The same corner walk as MakeUmringMarkerByIdx, except that a neighbour belongs to the
    ''' outline when its KeyGruppe equals the key of the group at position IdxGrp in mGruppen.
    ''' </summary>
    Public Function MakeUmringGruppeByIdxNotRound(ByVal IdxGrp As Integer) As clsYXKoordinaten
        Dim yIdx, xIdx, cYIdx, cXIdx, IdxR, idxStartX, idxStartY As Integer
        Dim idx As Integer = 0
        Dim rGp As clsIso2Gitterpunkt
        Dim IsFlaeche As Boolean = False
        Dim i, j As Integer
        Dim loops As Integer = 0
        Dim stimmt As Boolean = False

        Dim rfla As clsIso2Flaeche
        Dim rFlaStart As clsIso2Flaeche
        Dim rFlaNext As clsIso2Flaeche = Nothing
        Dim gip As Integer
        Dim gri As Integer
        Dim gro As Integer
        Dim ri As Integer
        Dim riold As Integer
        Dim idxFlaeches As Integer
        Dim rGITold As clsIso2Gitterpunkt
        Dim Umring As New clsYXKoordinaten
        Dim rKoord As clsYXKoordinate = Nothing

        Dim pos As Integer
        Dim x, y As Integer

        Dim grx, gry As Integer
        Dim KeyGrp As Integer


        grx = mAnzX : gry = mAnzY
        ' IdxGrp is a position in the sorted group list, not a group key.
        KeyGrp = CType(mGruppen.GetByIndex(IdxGrp), clsIsoGruppe).Key
        'Suche erste Fläche der Gruppe
        For yIdx = 0 To grx - 1
            For xIdx = 0 To gry - 1
                rfla = CType(Me.Item(idx), clsIso2Flaeche) : idx += 1
                If rfla.KeyGruppe = KeyGrp Then
                    idxStartY = yIdx
                    idxStartX = xIdx
                    Exit For
                End If
            Next
            If rfla.KeyGruppe = KeyGrp Then Exit For
        Next

        ' Start erste Fläche der Gruppe
        idxFlaeches = idxStartY * gry + idxStartX ' Index der ersten Fläche
        ' If no cell carries that key, the start stays at cell 0.
        cYIdx = idxStartY : cXIdx = idxStartX
        rFlaStart = CType(Me.Item(idxFlaeches), clsIso2Flaeche)
        rfla = rFlaStart
        riold = VON_R ' erste richtung
        rGp = rfla.GP_RU
        rKoord = New clsYXKoordinate(rGp.Y, rGp.X)
        Umring.Add(rKoord)

        ri = GetStartRichtung(riold)

        Do
            Select Case ri
                Case VON_R : yIdx = cYIdx : xIdx = cXIdx - 1
                Case VON_UR : yIdx = cYIdx + 1 : xIdx = cXIdx - 1
                Case VON_U : yIdx = cYIdx + 1 : xIdx = cXIdx
                Case VON_UL : yIdx = cYIdx + 1 : xIdx = cXIdx + 1
                Case VON_L : yIdx = cYIdx : xIdx = cXIdx + 1
                Case VON_OL : yIdx = cYIdx - 1 : xIdx = cXIdx + 1
                Case VON_OM1 : yIdx = cYIdx - 1 : xIdx = cXIdx
                Case VON_OR : yIdx = cYIdx - 1 : xIdx = cXIdx - 1
            End Select

            If yIdx < 0 Or xIdx < 0 Or yIdx >= grx Or xIdx >= gry Then
                rFlaNext = Nothing
            Else
                ' ix den weiteren Anker
                idxFlaeches = yIdx * gry + xIdx 'errechnen wo suchen
                rFlaNext = GetFlaecheByGrpPos(KeyGrp, idxFlaeches)
            End If

            If Not (rFlaNext Is Nothing) Then
                gip = GetAnkerIdNext(riold)
                gro = GetAnkerIdOut(ri)

                gri = 1 : gip = gip
                gri = gro - gip
                If gri < 0 Then gri += 4
                gri += 1
                If gri = 0 Then
                    gri = 1
                End If
                For pos = 0 To gri - 1
                    rGITold = GetAnkerPunkt(rfla, gip)
                    If rGITold Is rGp Then Exit Do

                    rKoord = New clsYXKoordinate(rGITold.Y, rGITold.X)
                    Umring.Add(rKoord)

                    gip += 1 : If gip > 3 Then gip = 0
                Next

                cYIdx = yIdx : cXIdx = xIdx
                rfla = rFlaNext

                riold = ri
                ri = GetStartRichtung(riold) : loops = 0

            Else
                If loops > 5 Then ' bei 5 Versuchen wrd die Abschluss erzwungen
                    gip = GetAnkerIdNext(riold)
                    gri = 3
                    For pos = 0 To gri - 1

                        rGITold = GetAnkerPunkt(rfla, gip)

                        If rGITold Is rGp Then Exit Do

                        rKoord = New clsYXKoordinate(rGITold.Y, rGITold.X)
                        Umring.Add(rKoord)
                        gip += 1 : If gip > 3 Then gip = 0
                    Next
                    Exit Do
                End If
                ri = GetNextRichtung(ri)
                loops += 1
            End If
        Loop
        Return Umring

    End Function
    ''' <summary>
    ''' Clears the given bit on every cell, skipping Nothing entries such as those left by
    ''' LimitByUmring.
    ''' </summary>
    Public Sub SubMarker(ByVal idmarker As Integer)
        Dim idx As Integer
        Dim rfla As clsIso2Flaeche

        For idx = 0 To Count - 1
            rfla = CType(Me.Item(idx), clsIso2Flaeche)
            If rfla IsNot Nothing AndAlso rfla.IsMarker(idmarker) Then
                rfla.SubMarker(idmarker)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Outlines the group at position IdxGrp by placing the scratch bit 2 ^ 10 (1024) on exactly
    ''' that group's cells and tracing the bit with MakeUmringMarkerByIdx. Each call overwrites the
    ''' bit left by the previous call.
    ''' </summary>
    Public Function MakeUmringGruppeByIdx3(ByVal IdxGrp As Integer) As clsYXKoordinaten
        Dim rIsoGrp As clsIsoGruppe
        Dim KeyGrp As Integer
        Dim rIsoFlaeche As clsIso2Flaeche = Nothing
        Dim idxFlaeche As Integer = 0
        Dim Umring As clsYXKoordinaten
        Dim ErrCol As clsErrCol = Nothing

        rIsoGrp = CType(mGruppen.GetByIndex(IdxGrp), clsIsoGruppe)
        KeyGrp = rIsoGrp.Key
        Dim diNotRound As Object = New SortedList
        ' The bit is cleared first so that cells of a group traced earlier do not still carry it
        ' and join this outline.
        SubMarker(2 ^ 10)
        For XIdx = 0 To mAnzX - 1
            For YIdx = 0 To mAnzY - 1
                idxFlaeche = XIdx * AnzY + YIdx
                rIsoFlaeche = CType(Me.Item(idxFlaeche), clsIso2Flaeche)


                If rIsoFlaeche.KeyGruppe = KeyGrp Then
                    rIsoFlaeche.AddMarker(2 ^ 10)
                End If
            Next
        Next

        Umring = MakeUmringMarkerByIdx(2 ^ 10)
        If Not (ErrCol Is Nothing) Then
            ShowErrCol(ErrCol)
        End If


        Return Umring

    End Function

    ''' <summary>
    ''' Maps a corner id to the cell's grid point. An id outside 0 to 3 returns Nothing.
    ''' </summary>
    Private Function GetAnkerPunkt(ByVal rFlaeche As clsIso2Flaeche, ByVal id As Integer) As clsIso2Gitterpunkt
        Dim rgpunkt As clsIso2Gitterpunkt = Nothing
        Select Case id
            Case ID_ANKER_RU : rgpunkt = rFlaeche.GP_RU
            Case ID_ANKER_LU : rgpunkt = rFlaeche.GP_LU
            Case ID_ANKER_LO : rgpunkt = rFlaeche.GP_LO
            Case ID_ANKER_RO : rgpunkt = rFlaeche.GP_RO
        End Select
        Return rgpunkt
    End Function
    ''' <summary>
    ''' First corner to emit after entering from the given direction. Each pair of neighbouring
    ''' directions shares one corner.
    ''' </summary>
    Private Function GetAnkerIdNext(ByVal Richt As Integer) As Integer
        Dim id As Integer = 0
        Select Case Richt
            Case VON_U : id = ID_ANKER_LO
            Case VON_UL : id = ID_ANKER_LO
            Case VON_L : id = ID_ANKER_RO
            Case VON_OL : id = ID_ANKER_RO
            Case VON_OM1 : id = ID_ANKER_RU
            Case VON_OR : id = ID_ANKER_RU
            Case VON_R : id = ID_ANKER_LU
            Case VON_UR : id = ID_ANKER_LU

        End Select
        Return id
    End Function
    ''' <summary>
    ''' Last corner to emit before leaving towards the given direction. Diagonal directions pick the
    ''' corner shared with the diagonal neighbour.
    ''' </summary>
    Private Function GetAnkerIdOut(ByVal Richt As Integer) As Integer
        Dim id As Integer = 0
        Select Case Richt
            Case VON_U : id = ID_ANKER_LO
            Case VON_UL : id = ID_ANKER_RO
            Case VON_L : id = ID_ANKER_RO
            Case VON_OL : id = ID_ANKER_RU
            Case VON_OM1 : id = ID_ANKER_RU
            Case VON_OR : id = ID_ANKER_LU
            Case VON_R : id = ID_ANKER_LU
            Case VON_UR : id = ID_ANKER_LO
        End Select
        Return id
    End Function
    ''' <summary>
    ''' Turns back by 90 degrees with wrap: 270 gives 180, and 45 gives 315.
    ''' </summary>
    Private Function GetStartRichtung(ByVal Richt As Integer) As Integer
        Dim ri As Integer
        ri = Richt
        ri -= VON_L
        If ri < 0 Then
            ri += 360
        End If
        Return ri
    End Function
    ''' <summary>
    ''' Turns on by 45 degrees with wrap: 315 gives 0.
    ''' </summary>
    Private Function GetNextRichtung(ByVal Richt As Integer) As Integer
        Dim ri As Integer
        ri = Richt
        ri += VON_UL
        If ri >= 360 Then
            ri -= 360
        End If
        Return ri
    End Function
    ''' <summary>
    ''' Builds the outline of the group at position IdxGrp from its corner grid points through
    ''' MakeUmringByNNEIUMRI, appending the points to Umring. Returns Nothing on success, otherwise
    ''' the collected messages.
    ''' </summary>
    Public Function MakeUmringGruppe(ByVal IdxGrp As Integer, ByVal MinAuWi As Double, ByVal Umring As clsYXKoordinaten) As clsErrCol
        Dim idxFlaeche As Integer = 0
        Dim rIsoGrp As clsIsoGruppe
        Dim rIsoFlaeche As clsIso2Flaeche
        Dim sp As SortedList
        Dim ErrCol As New clsErrCol(-2)


        sp = New SortedList

        rIsoGrp = CType(Gruppen.GetByIndex(IdxGrp), clsIsoGruppe)

        ' zusammenfügen gleicher Gitterpunkte 
        For Each rIsoFlaeche In rIsoGrp
            idxFlaeche += 1 '-- index hochzählen da in neuer Fläche
            ' SortedList.Item returns Nothing for a missing key, so a grid point shared by
            ' neighbouring cells is stored only once under its Key.
            If CType(sp.Item(rIsoFlaeche.GP_LO.Key), clsIso2Gitterpunkt) Is Nothing Then
                sp.Add(rIsoFlaeche.GP_LO.Key, rIsoFlaeche.GP_LO)
            End If
            If CType(sp.Item(rIsoFlaeche.GP_LU.Key), clsIso2Gitterpunkt) Is Nothing Then
                sp.Add(rIsoFlaeche.GP_LU.Key, rIsoFlaeche.GP_LU)
            End If
            If CType(sp.Item(rIsoFlaeche.GP_RO.Key), clsIso2Gitterpunkt) Is Nothing Then
                sp.Add(rIsoFlaeche.GP_RO.Key, rIsoFlaeche.GP_RO)
            End If
            If CType(sp.Item(rIsoFlaeche.GP_RU.Key), clsIso2Gitterpunkt) Is Nothing Then
                sp.Add(rIsoFlaeche.GP_RU.Key, rIsoFlaeche.GP_RU)
            End If
        Next

        Dim ec As clsErrCol


        ec = MakeUmringByNNEIUMRI(sp, MinAuWi, Umring)
        If Not (ec Is Nothing) Then ErrCol.Add(ec)
        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        Else
            ErrCol.Name = "Fehler bzw. Warnung bei Erstellung des Umrings"
        End If
        Return ErrCol


    End Function
    ''' <summary>
    ''' Runs the three gKT routines on the given points and appends the ring points to Umring, which
    ''' may already hold points. The result is Nothing, or a clsErrCol holding the messages.
    ''' </summary>
    Public Shared Function MakeUmringByNNEIUMRI(ByVal pSTP As SortedList, ByVal MinAuWi As Double, ByVal Umring As clsYXKoordinaten) As clsErrCol
        Dim msel As Integer
        Dim idx As Integer = 0
        Dim ierr As Integer
        Dim pd As Object
        Dim rKoord As clsYXKoordinate

        Dim maxEinf As Integer
        Dim anzSTP As Integer
        Dim anzEinf As Integer
        Dim idxUmri As Integer
        Dim ErrCol As New clsErrCol(-2)
        Dim AnzVorher As Integer = Umring.Count

        anzSTP = pSTP.Count

        ' The arrays are used from index 1, so each one is sized one above its count, since VB Dim
        ' gives upper bounds. The working lists allow four entries per point.
        maxEinf = anzSTP * 4
        Dim Y(anzSTP) As Double
        Dim X(anzSTP) As Double
        Dim idxSort(anzSTP) As Integer
        Dim idxAkt(maxEinf) As Integer
        Dim idxLeft(maxEinf) As Integer
        Dim idxRight(maxEinf) As Integer
        Dim idxNext(maxEinf) As Integer

        Dim XLeft(maxEinf) As Double
        Dim YLeft(maxEinf) As Double
        Dim XRight(maxEinf) As Double
        Dim idxNewNext As Integer
        Dim idxNewLeft As Integer


        ' pd is Object, so Y and X are read by late binding. Any stored value with those members
        ' works, and any other value fails at run time.
        For idx = 0 To pSTP.Count - 1
            pd = pSTP.GetByIndex(idx)
            Y(idx + 1) = pd.Y
            X(idx + 1) = pd.X
        Next

        ' Aufruf NNEIPEIN
        For idx = 1 To anzSTP

            ' Points are handed over one at a time by their 1-based index, passing the first
            ' element of each array. Every nonzero ierr is recorded, and if any call failed the
            ' method ends before NNEIRAUS.
            Call gKT.NNEIPEIN(idx, Y(1), X(1), idxSort(1), maxEinf, anzEinf, idxAkt(1), idxLeft(1), idxRight(1), _
            idxNext(1), XLeft(1), YLeft(1), XRight(1), ierr, msel)

            If ierr <> 0 Then
                If (ierr = 1) Then
                    ErrCol.AddString("Fehler beim " & idx & ".Aufruf von NNEIPEIN: 1= Überlauf der Mittelsenkrechten")
                ElseIf ierr = 2 Then
                    ErrCol.AddString("Fehler beim " & idx & ".Aufruf von NNEIPEIN: 2= indPAS ist auf 0.001mm identisch mit indPASfelÜberlauf der Mittelsenkrechten")
                Else
                    ErrCol.AddString("Fehler beim " & idx & ".Aufruf von NNEIPEIN: " & ierr & "= unbekannter Fehler")
                End If
            End If
        Next
        If ErrCol.Count > 0 Then
            GoTo Labres
        End If

        ' Aufruf NNEIRAUS
        Call gKT.NNEIRAUS(anzEinf, idxAkt(1), idxLeft(1), idxRight(1), idxNext(1), XLeft(1), YLeft(1), XRight(1), _
        MinAuWi, ierr)


        ' An error from NNEIRAUS is recorded but does not stop the ring extraction.
        If ierr <> 0 Then
            If ierr = 5 Then
                ErrCol.AddString("Fehler beim Aufruf von NNEIRAUS: 5= Aussenwinkel kleiner 100 oder größer 200 gon")
            Else
                ErrCol.AddString("Fehler beim Aufruf von NNEIRAUS: " & ierr & "= unbekannter Fehler")
            End If

        End If

        'Aufruf NNEIUMRI
        Dim ianf As Integer = -1
        ' The first NNEIUMRI call supplies two points, idxNewNext and idxNewLeft, which open the
        ' ring.
        Call gKT.NNEIUMRI(anzEinf, idxAkt(1), idxLeft(1), idxRight(1), idxNext(1), _
        idxUmri, idxNewNext, idxNewLeft, ianf, ierr)
        If (ierr <> 0) Then
            ErrCol.AddString("Fehler beim Aufruf von NNEIUMRI: " & ierr & "= unbekannter Fehler")
        End If

        ' die nachfolgenden punkte solange zum Umring hinzunahme
        ' bis nächster Punkt zum Startpunkt (s-linie geschlossen) 
        ' gerechnet wird
        rKoord = New clsYXKoordinate
        rKoord.Y = Y(idxNewNext)
        rKoord.X = X(idxNewNext)
        Umring.Add(rKoord)

        rKoord = New clsYXKoordinate
        rKoord.Y = Y(idxNewLeft)
        rKoord.X = X(idxNewLeft)
        Umring.Add(rKoord)

        ' Each further call adds its idxNewLeft point, until NNEIUMRI returns ianf = 1.
        Do
            Call gKT.NNEIUMRI(anzEinf, idxAkt(1), idxLeft(1), idxRight(1), idxNext(1), _
            idxUmri, idxNewNext, idxNewLeft, ianf, ierr)
            If (ianf = 1) Then Exit Do


            rKoord = New clsYXKoordinate
            rKoord.Y = Y(idxNewLeft)
            rKoord.X = X(idxNewLeft)
            Umring.Add(rKoord)

            ' Stops the loop from running on indefinitely. The count is relative to the points
            ' present beforehand, so with 10 input points the loop stops once 11 points have been
            ' added.
            If (Umring.Count - AnzVorher > pSTP.Count) Then
                ErrCol.AddString("Fehler: Anzahl Umringpunkte größer Anzahl Stützpunkte", 0)
                Exit Do
            End If
        Loop
Labres:
        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        Else
            ErrCol.Name = "Fehler bzw. Warnung bei Erstellung des Umrings"
        End If
        Return ErrCol


    End Function

    Private Sub WriteStuetzpunkte(ByVal pSTP As SortedList, ByVal Filename As String)
        Dim lfd As Integer
        Dim sp As clsIso2Gitterpunkt
        Dim linp As Integer
        Dim line As String

        linp = FreeFile()
        FileOpen(linp, Filename, OpenMode.Output, OpenAccess.Write)

        For lfd = 0 To pSTP.Count - 1
            sp = CType(pSTP.GetByIndex(lfd), clsIso2Gitterpunkt)
            line = sp.Y.ToString & ";" & sp.X.ToString
            PrintLine(linp, line)
        Next
        FileClose(linp)

    End Sub

    ''' <summary>
    ''' Groups the cells whose IdxItemScala equals idxWertebereich into connected groups in one pass
    ''' over the list. Each cell looks at four neighbours that have already been visited: the
    ''' previous column at y - 1, y and y + 1, and the same column at y - 1. It joins the first
    ''' group found, and a cell with no such neighbour opens a new group.
    ''' </summary>
    Public Sub MakeGruppen2(ByVal idxWertebereich As Integer, ByVal bOnlyAdd As Boolean)
        Dim rGruppe As clsIsoGruppe
        Dim rFlaeche As clsIso2Flaeche
        Dim rFlash As clsIso2Flaeche
        Dim ParallelFli As Integer, Zeile As Integer, idxFlaeche As Integer
        Dim bOK As Boolean

        Dim rGruppeWe As clsIsoGruppe = Nothing
        Dim rGruppeWw As clsIsoGruppe = Nothing
        Dim rGruppeNo As clsIsoGruppe = Nothing
        Dim rGruppeNw As clsIsoGruppe = Nothing


        ' With bOnlyAdd, the existing groups are kept so that several value ranges can be grouped
        ' into one list, and new keys continue from mKeyAktGruppe.
        If bOnlyAdd = False Then
            mGruppen.Clear() ' Erst mal alle Ausgaben löschen
            mKeyAktGruppe = 0
            mGrpPolygone = Nothing
        End If
        If Me.Count > 0 Then
            For Zeile = 0 To mAnzX - 1
                ' zuerst alle Flächen von Idx-Wertebereich markieren
                For ParallelFli = 0 To mAnzY - 1
                    bOK = False
                    rGruppeNw = Nothing : rGruppeWw = Nothing : rGruppeNo = Nothing : rGruppeWe = Nothing
                    ' Example with AnzY = 3: the cell at column 1, y 1 has index 4, and the
                    ' neighbours tested are indices 0, 3, 1 and 2.
                    idxFlaeche = Zeile * AnzY + ParallelFli
                    rFlaeche = CType(Me.Item(idxFlaeche), clsIso2Flaeche)

                    If Not (rFlaeche Is Nothing) Then
                        If rFlaeche.IdxItemScala = idxWertebereich Then
                            If ParallelFli > 0 Then

                                ' ist SW-Fläche vorhanden - Gruppen zusammenführen

                                If Zeile > 0 Then
                                    rFlash = CType(Me.Item((Zeile - 1) * AnzY + ParallelFli - 1), clsIso2Flaeche)
                                    If Not (rFlash Is Nothing) Then
                                        If rFlash.IdxItemScala = idxWertebereich Then
                                            ' A neighbour's group is found through its KeyGruppe,
                                            ' so every grouped cell has to carry the key of the
                                            ' group that holds it.
                                            rGruppeNw = CType(mGruppen.Item(rFlash.KeyGruppe), clsIsoGruppe)
                                            bOK = True
                                        Else
                                            rGruppeNw = Nothing
                                        End If
                                    Else
                                        rGruppeNw = Nothing
                                    End If

                                End If

                                    rFlash = CType(Me.Item(Zeile * AnzY + ParallelFli - 1), clsIso2Flaeche)
                                    If Not (rFlash Is Nothing) Then
                                        If rFlash.IdxItemScala = idxWertebereich Then
                                            rGruppeWw = CType(mGruppen.Item(rFlash.KeyGruppe), clsIsoGruppe)
                                            bOK = True
                                        Else
                                            rGruppeWw = Nothing
                                        End If
                                    Else
                                        rGruppeWw = Nothing
                                    End If
                            End If

                            If Zeile > 0 Then
                                rFlash = CType(Me.Item((Zeile - 1) * AnzY + ParallelFli), clsIso2Flaeche)
                                If Not (rFlash Is Nothing) Then
                                    If rFlash.IdxItemScala = idxWertebereich Then
                                        rGruppeNo = CType(mGruppen.Item(rFlash.KeyGruppe), clsIsoGruppe)
                                        bOK = True
                                    Else
                                        rGruppeNo = Nothing
                                    End If
                                Else
                                    rGruppeNo = Nothing
                                End If
                            End If


                            If Zeile > 0 AndAlso ParallelFli < mAnzY - 1 Then
                                rFlash = CType(Me.Item((Zeile - 1) * AnzY + ParallelFli + 1), clsIso2Flaeche)
                                If Not (rFlash Is Nothing) Then
                                    If rFlash.IdxItemScala = idxWertebereich Then
                                        rGruppeWe = CType(mGruppen.Item(rFlash.KeyGruppe), clsIsoGruppe)
                                        bOK = True
                                    Else
                                        rGruppeWe = Nothing
                                    End If
                                Else
                                    rGruppeWe = Nothing
                                End If
                            End If

                            ' The cell joins the first group found, in the order Nw, Ww, No, We.
                            If bOK Then
                                If Not (rGruppeNw Is Nothing) Then
                                    rGruppeNw.AddFlaeche(rFlaeche)
                                ElseIf Not (rGruppeWw Is Nothing) Then
                                    rGruppeWw.AddFlaeche(rFlaeche)
                                ElseIf Not (rGruppeNo Is Nothing) Then
                                    rGruppeNo.AddFlaeche(rFlaeche)
                                ElseIf Not (rGruppeWe Is Nothing) Then
                                    rGruppeWe.AddFlaeche(rFlaeche)
                                End If
                                ' When We is a different group from the one reached through Nw or
                                ' Ww, the two meet at this cell. We's cells move over to that
                                ' group, and We's entry is removed from mGruppen.
                                If Not (rGruppeWe Is Nothing) Then 'Gruppen zusammenfassen
                                    If Not (rGruppeNw Is Nothing) Then
                                        If rGruppeNw.Key <> rGruppeWe.Key Then
                                            rGruppeNw.AddGruppe(rGruppeWe)
                                            rGruppeWe.Clear()
                                            mGruppen.Remove(rGruppeWe.Key)
                                        End If
                                    ElseIf Not (rGruppeWw Is Nothing) Then
                                        If rGruppeWw.Key <> rGruppeWe.Key Then
                                            rGruppeWw.AddGruppe(rGruppeWe)
                                            rGruppeWe.Clear()
                                            mGruppen.Remove(rGruppeWe.Key)
                                        End If
                                    End If
                                End If

                            Else
                                ' A new group takes the next key, which is also written onto the
                                ' cell.
                                rFlaeche.KeyGruppe = mKeyAktGruppe
                                rGruppe = New clsIsoGruppe
                                rGruppe.Key = mKeyAktGruppe
                                rGruppe.AddFlaeche(rFlaeche)

                                mGruppen.Add(rGruppe.Key, rGruppe)
                                mKeyAktGruppe += 1
                            End If
                        End If

                    End If
                Next ParallelFli
            Next Zeile

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds mGrpPolygone with one corner outline per group in the sorted order of mGruppen, so
    ''' list position i matches group position i.
    ''' </summary>
    Public Sub MakeGrpUmringPolygone()
        Dim i As Integer
        Dim Umring As ArrayList

        mGrpPolygone = New ArrayList

        For i = 0 To mGruppen.Count - 1
            Umring = MakeUmringGruppeByIdx3(i)
            mGrpPolygone.Add(Umring)
        Next
    End Sub
    Private Sub ScalaToFlaechen()
        ScalaToFlaechen(mScala)
    End Sub

    ''' <summary>
    ''' Classifies every cell. The item counters are reset, then each cell gets the index of the
    ''' first item whose closed range [Startwert, Endwert] holds its mean (the absolute mean in ABS
    ''' mode), or SCALA_OUTOFAREA if none does. Items that share a bound give that value to the
    ''' earlier item: with [0, 5] and [5, 10], a mean of 5 gets index 0.
    ''' </summary>
    Private Sub ScalaToFlaechen(ByVal rScala As clsScala)
        Dim xi As Integer
        Dim idx As Integer
        Dim Iso As clsIso2Flaeche
        Dim rSai As ClsScalaItem
        Dim wert As Double
        ' Zähler rücksetzen
        Dim AnzScala As Integer = rScala.Count
        For idx = 0 To AnzScala - 1
            rSai = CType(rScala.Item(idx), ClsScalaItem)
            rSai.Zaehler = 0
        Next

        For xi = 0 To Count - 1
            Iso = CType(Item(xi), clsIso2Flaeche)
            Iso.IdxItemScala = SCALA_OUTOFAREA
            wert = Iso.Mittelwert
            If mUseSchwellwert = USESCHWELLWERT_ABS Then
                wert = Math.Abs(wert)
            End If
            For idx = 0 To AnzScala - 1
                rSai = CType(rScala.Item(idx), ClsScalaItem)
                If wert >= rSai.Startwert And wert <= rSai.Endwert Then
                    Iso.IdxItemScala = idx
                    rSai.Zaehler += 1
                    Exit For
                End If

            Next idx
        Next xi


    End Sub
    ''' <summary>
    ''' Drops cells by testing their centres against the given ring with UMRPIP. An empty ring
    ''' changes nothing.
    ''' </summary>
    Public Sub LimitByUmring(ByVal Umring As clsYXKoordinaten)
        If Umring.Count = 0 Then
            Exit Sub
        End If
        Dim ypos, xpos As Double

        Dim Yp(Umring.Count) As Double
        Dim Xp(Umring.Count) As Double

        Dim Anz As Integer
        Dim idxFla As Integer
        Dim idx As Integer
        Dim y As Double
        Dim x As Double
        Dim loops As Integer
        Dim ierr As Integer

        Dim rFla As clsIso2Flaeche
        Dim rKoord As clsYXKoordinate


        Anz = Umring.Count
        For idx = 0 To Anz - 1
            rKoord = CType(Umring.Item(idx), clsYXKoordinate)
            Yp(idx) = rKoord.Y
            Xp(idx) = rKoord.X

        Next
        For idxFla = 0 To Count - 1
            rFla = CType(Item(idxFla), clsIso2Flaeche)
            ' The cell centre is the mean of its four corner points.
            y = (rFla.GP_LU.Y + rFla.GP_RU.Y + rFla.GP_LO.Y + rFla.GP_RO.Y) / 4
            x = (rFla.GP_LU.X + rFla.GP_RU.X + rFla.GP_LO.X + rFla.GP_RO.X) / 4

            Call gKT.UMRPIP(y, x, Yp(0), Xp(0), Anz, loops, ierr)

            ' An error from UMRPIP stops the loop and leaves the remaining cells unchanged.
            If ierr > 0 Then
                Exit For
            End If
            If loops = 0 Then
                ' The entry is set to Nothing rather than removed, so every other index still
                ' follows x * mAnzY + y. Code that reads cells afterwards has to allow for
                ' Nothing.
                Me.Item(idxFla) = Nothing
            End If
        Next idxFla


    End Sub
    ''' <summary>
    ''' Turns polygon points into the list of cell indices they fall in, dropping an index that
    ''' repeats the one just before it. Points in cells 5, 5, 6, 5 give 5, 6, 5.
    ''' </summary>
    Public Function MakeUmringFlaechenByPolygon(ByVal rPunkte As clsYXKoordinaten) As ArrayList
        Dim i As Integer
        Dim idx As Integer
        Dim Y, X As Integer
        Dim irfla As Integer = -1
        Dim Umring As ArrayList = New ArrayList
        For i = 0 To rPunkte.Count - 1
            Dim rKoord As clsYXKoordinate = CType(rPunkte.Item(i), clsYXKoordinate)
            ' Coordinates are divided by GiLi as given, without subtracting YMin or XMin, so they
            ' must already be relative to the grid origin.
            Y = CInt(Math.Floor(rKoord.Y / mGili))
            X = CInt(Math.Floor(rKoord.X / mGili))
            idx = X * mAnzY + Y

            If idx <> irfla Then
                Umring.Add(idx)
            End If
            irfla = idx

        Next

        Return Umring
    End Function
    ''' <summary>
    ''' Sets marker bit 2 ^ 0 (1) on the cell under each support point; this is the bit
    ''' MakeUmringSPAlt traces. A point outside the grid gives a negative index, so Item throws; the
    ''' message is returned, and the points before it stay marked.
    ''' </summary>
    Public Function AttachSPToFlaechen(ByVal anzSP As Integer, ByVal YSP() As Double, ByVal XSP() As Double) As clsErrCol
        Dim i As Integer
        Dim YStp As Double
        Dim XStp As Double
        Dim idxfla As Integer
        Dim rF As clsIso2Flaeche

        Try

            For i = 0 To anzSP - 1
                YStp = YSP(i) : XStp = XSP(i)
                idxfla = GetIdxFlaecheByPos(YStp, XStp)
                rF = CType(Item(idxfla), clsIso2Flaeche)
                rF.AddMarker(2 ^ 0)

            Next

        Catch ex As Exception
            Return New clsErrCol(ex.Message)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Adds MarkerId to the cell under the coordinate and returns its index. A coordinate outside
    ''' the grid yields a negative index, and nothing is marked.
    ''' </summary>
    Public Function MarkerFlaecheByPos(ByVal yi As Double, ByVal xi As Double, ByVal MarkerId As Integer) As Integer
        Dim idx As Integer = -1

        idx = GetIdxFlaecheByPos(yi, xi)
        If idx >= 0 Then
            CType(Item(idx), clsIso2Flaeche).AddMarker(MarkerId)
        End If
        Return idx
    End Function

End Class
