' Builds closed loops from a line network: dead-end sections are pruned repeatedly, the remaining
' section ends become nodes joined by node connections, and loops are traced by walking from node
' to node until the walk returns to its start. CreateSchleifen runs IniSchleifenFirstX,
' IniSchleifenSecond and UpdateSchleifen in that order. The first stores the Strecken and takes
' their PunktVerb list, the second prunes that list in place and fills mKnoten and mAbschnitte,
' and the third reads them. IniSchleifenSecond clears the list of groups and UpdateSchleifen
' appends to it, so each rebuild starts empty. CreateKnotenByPKZ, DeleteKnotenByPKZ and
' DeleteAbschnitteKreuzung change which points are nodes and rerun the last two steps on the
' stored state.
Imports PelroRix
''' <summary>
''' Every item added to this list is a clsNIVSchleifen group; FindNearestSchleife, ExportToFile and
''' the final pass of UpdateSchleifen cast each item to that type.
''' </summary>
Public Class clsNIVMultiSchleifen
    Inherits ArrayList
    ''' <summary>
    ''' Land and Ordnung start at -1 and are only copied onto each group just before its
    ''' BerechneWerte call in UpdateSchleifen.
    ''' </summary>
    Private mLand As Integer = -1
    Private mOrdnung As Integer = -1
    ''' <summary>
    ''' Crossing pairs of sections found at the end of IniSchleifenSecond; DeleteAbschnitteKreuzung
    ''' turns the first of them into a node.
    ''' </summary>
    Private mAbschnitteKreuzung As New clsStrKreuzungen
    ''' <summary>
    ''' When True, IniSchleifenSecond marks every point with a nonzero APNum that has a PunktVerb
    ''' entry as a static section end, so such points become nodes; the error report in
    ''' UpdateSchleifen also states this setting.
    ''' </summary>
    Private mAPIsKnoten As Boolean = False
    ''' <summary>
    ''' Nodes keyed by PKZ, rebuilt by IniSchleifenSecond from the PunktVerb entries flagged as
    ''' section ends; the Used flag on each node decides where UpdateSchleifen starts the next
    ''' group.
    ''' </summary>
    Private mKnoten As New clsNivKnotenliste
    Private mPunkte As clsLINIVPunktdaten
    ''' <summary>
    ''' Sections still taking part in loop building after dead ends are pruned; UpdateSchleifen
    ''' reads it for closed single-section loops, and CreateKnotenByPKZ and DeleteKnotenByPKZ treat
    ''' an empty list as not initialised.
    ''' </summary>
    Private mAbschnitte As New clsLinienabschnitte
    ''' <summary>
    ''' Every section found on the first pass of IniSchleifenSecond, before any pruning.
    ''' </summary>
    Private mAbschnitteAll As New clsLinienabschnitte
    Private mAktSchleife As clsNIVSchleife = Nothing
    ''' <summary>
    ''' Kept from the first initialisation so CreateKnotenByPKZ and DeleteKnotenByPKZ can rerun
    ''' IniSchleifenSecond without being handed the Strecken again.
    ''' </summary>
    Private mStrecken As clsLINIVStrecken = Nothing
    ''' <summary>
    ''' Point connections keyed by PKZ, taken from the Strecken in IniSchleifenFirstX;
    ''' IniSchleifenSecond removes entries from this same list while pruning, so later reruns work
    ''' on the reduced list.
    ''' </summary>
    Private mPunktVerb As SortedList
    Public Property Land As Integer
        Get
            Land = mLand
        End Get
        Set(value As Integer)
            mLand = value
        End Set
    End Property
    Public Property Ordnung As Integer
        Get
            Ordnung = mOrdnung
        End Get
        Set(value As Integer)
            mOrdnung = value
        End Set
    End Property
    Public Property APIsKnoten As Boolean
        Get
            APIsKnoten = mAPIsKnoten
        End Get
        Set(value As Boolean)
            mAPIsKnoten = value
        End Set
    End Property

    Public Property AktSchleife As clsNIVSchleife
        Get
            Return mAktSchleife
        End Get
        Set(value As clsNIVSchleife)
            mAktSchleife = value
        End Set
    End Property
    Public ReadOnly Property Punkte As clsLINIVPunktdaten
        Get
            Punkte = mPunkte
        End Get
    End Property

    Public ReadOnly Property PunktVerb As SortedList
        Get
            PunktVerb = mPunktVerb
        End Get
    End Property

    Public ReadOnly Property Knoten As clsNivKnotenliste
        Get
            Knoten = mKnoten
        End Get
    End Property
    Public ReadOnly Property Abschnitte As clsLinienabschnitte
        Get
            Abschnitte = mAbschnitte
        End Get
    End Property
    Public ReadOnly Property AbschnitteAll As clsLinienabschnitte
        Get
            AbschnitteAll = mAbschnitteAll
        End Get
    End Property
    ''' <summary>
    ''' First initialisation step: stores the Strecken, empties the group list and takes the
    ''' PunktVerb list from the Strecken. It returns Nothing, so CreateSchleifen does not stop here.
    ''' </summary>
    Private Function IniSchleifenFirstX(ByVal rStrecken As clsLINIVStrecken) As clsErrCol
        mStrecken = rStrecken
        Clear()
        mPunktVerb = rStrecken.GetPunktVerb
        IniSchleifenFirstX = Nothing
    End Function
    ''' <summary>
    ''' Second initialisation step: prunes dead-end sections until none remain, builds nodes and
    ''' their connections, drops sections that leave a node with a single connection, and lists
    ''' sections whose straight end-to-end lines cross. Crossings come back as messages in the
    ''' returned collection, while callers only abort on ErrCode -1, so a non-Nothing result need
    ''' not mean failure.
    ''' </summary>
    Private Function IniSchleifenSecond(ByVal rStrecken As clsLINIVStrecken, ByVal rPunktVerb As SortedList) As clsErrCol
        Dim lAbschnitt As clsLinienabschnitt = Nothing
        Dim lAbschnitt1 As clsLinienabschnitt = Nothing
        Dim SPKZ As New SortedList
        Dim AKList As New ArrayList
        Dim Err1 As clsErrCol
        Dim Err2 As clsErrCol
        Dim lKnoten As clsNIVKnoten
        Dim lAnzNeuePunkte As Integer
        Dim PV As clsPunktVerb
        Dim lPV1 As clsPunktVerb
        Dim lPV2 As clsPunktVerb
        Dim lPunkt As clsLINIVPunkt
        Dim ix As Integer
        Dim arrAC As ArrayList
        Dim LinAbschnitt As clsLINIVLinienabschnitt
        Dim i1 As Integer
        Dim i2 As Integer
        Dim lPunkt1 As clsLINIVPunkt
        Dim PDone As Boolean = False

        Dim lKrz As clsStrKreuzung

        Dim ysx As Double
        Dim xsx As Double
        Dim islx As Integer
        Dim lekz As Integer
        Dim ipAP As clsLINIVPunkt
        Dim ipEP As clsLINIVPunkt
        Dim l1AP As clsLINIVPunkt
        Dim l1EP As clsLINIVPunkt


        Err1 = New clsErrCol
        ' Clearing the group list here means UpdateSchleifen, which only appends, starts from an
        ' empty list after every rerun.
        Clear()
        If mAPIsKnoten = True Then
            For i1 = 0 To mPunkte.Count - 1
                lPunkt1 = mPunkte.GetByIndex(i1)
                If Not lPunkt1 Is Nothing Then
                    If lPunkt1.APNum <> 0 Then
                        PV = mPunktVerb(lPunkt1.PKZ)
                        If Not PV Is Nothing Then
                            PV.IsAbschnittendeStatic = True
                        End If
                    End If
                End If
            Next
        End If
        LinAbschnitt = New clsLINIVLinienabschnitt
        mAbschnitteAll.Clear()

        ' Pruning loop: each pass recomputes the sections from the current Strecken, collects
        ' every section with an end point of exactly one connection, and removes it together with
        ' its Strecken. Removing one dead end can leave its neighbour as a new dead end, so passes
        ' repeat until a pass collects nothing.
        Do
            mAbschnitte.Clear()
            rStrecken.MarkerStrecken(False)
            LinAbschnitt.PunktVerb = rPunktVerb
            LinAbschnitt.Strecken = rStrecken
            ' A failure to compute sections ends initialisation at once; mAbschnitte has already
            ' been cleared here, while mKnoten keeps its content from the previous run.
            Err2 = LinAbschnitt.GetStrAbschnitte(mAbschnitte)
            If Not Err2 Is Nothing Then
                Err1.Add(Err2)
                GoTo lExit
            End If

            arrAC = New ArrayList
            For lAnzNeuePunkte = 0 To mAbschnitte.Count - 1
                lAbschnitt = mAbschnitte.Item(lAnzNeuePunkte)
                ' PDone limits the copy into mAbschnitteAll to the first pass, so that list holds
                ' the unpruned sections.
                If PDone = False Then
                    mAbschnitteAll.Add(lAbschnitt)
                End If
                lPV1 = rPunktVerb.Item(lAbschnitt.AP)
                lPV2 = rPunktVerb.Item(lAbschnitt.EP)

                ' A section counts as a dead end when either end point has exactly one connection;
                ' a section between two such points is collected as well.
                If lPV1.AnzahlVerb = 1 Or lPV2.AnzahlVerb = 1 Then
                    arrAC.Add(lAbschnitt)
                End If
            Next
            PDone = True
            If arrAC.Count > 0 Then
                For lAnzNeuePunkte = 0 To arrAC.Count - 1
                    lAbschnitt = arrAC.Item(lAnzNeuePunkte)
                    lPV1 = rPunktVerb.Item(lAbschnitt.AP)
                    lPV1.ReduzVerb()
                    ' When the end point's count after ReduzVerb is 0 and the point is not a
                    ' section end, it leaves the PunktVerb list; section-end points keep their
                    ' entry even with no connections left.
                    If lPV1.AnzahlVerb = 0 And lPV1.IsAbschnittendeX = False Then
                        rPunktVerb.Remove(lPV1.PKZ)
                    End If
                    lPV2 = rPunktVerb.Item(lAbschnitt.EP)
                    lPV2.ReduzVerb()
                    If lPV2.AnzahlVerb = 0 And lPV2.IsAbschnittendeX = False Then
                        rPunktVerb.Remove(lPV2.PKZ)
                    End If
                    ' Removing the Strecken and the section means the next GetStrAbschnitte pass
                    ' no longer sees them.
                    rStrecken.RemoveStrecken(lAbschnitt.Strecken)
                    mAbschnitte.Remove(lAbschnitt)
                Next
            End If
        Loop Until arrAC.Count = 0
        ' Nodes are rebuilt from scratch: every remaining PunktVerb entry flagged IsAbschnittendeX
        ' becomes a node, and its point is flagged as a section end.
        mKnoten.Clear()
        For ix = 0 To rPunktVerb.Count - 1
            PV = rPunktVerb.GetByIndex(ix)
            If PV.IsAbschnittendeX Then
                lKnoten = New clsNIVKnoten
                lPunkt = mPunkte.Item(PV.PKZ)
                lPunkt.IsAbschnittsende = True
                lKnoten.pPunkt = lPunkt
                lKnoten.PunktVerb = PV
                mKnoten.Add(lKnoten.PKZ, lKnoten)
            End If
        Next
        '--------------------------------
        Do
            ' Second pruning loop at node level: after connections are rebuilt, a node with
            ' exactly one connection marks a dead-end section, which is removed from mAbschnitte.
            ' lAnzNeuePunkte is reused here as the count of removed sections, and passes repeat
            ' while any were removed.
            Err2 = CreateKnVerb()
            If Not Err2 Is Nothing Then
                Err1.Add(Err2)
                GoTo lExit
            End If
            lAnzNeuePunkte = 0
            For ix = 0 To mKnoten.Count - 1
                lKnoten = mKnoten.GetByIndex(ix)
                If lKnoten.Verb.Count = 1 Then
                    lAbschnitt = CType(lKnoten.Verb.Item(0), clsNivKnVerb).Abschnitt
                    mAbschnitte.Remove(lAbschnitt)
                    lAnzNeuePunkte = lAnzNeuePunkte + 1
                End If
            Next
        Loop While lAnzNeuePunkte > 0

        ' Nodes left with zero or one connection are marked Used so UpdateSchleifen never picks
        ' them as the start of a group.
        For ix = 0 To mKnoten.Count - 1
            lKnoten = mKnoten.GetByIndex(ix)
            If lKnoten.Verb.Count < 2 Then
                lKnoten.Used = True
            End If
        Next

        ' Crossings are tested on the straight lines between each section's two end points, over
        ' every unordered pair with i1 < i2, so n sections give n(n-1)/2 tests; for example 4
        ' sections give 6.
        mAbschnitteKreuzung.Clear()
        If mAbschnitte.Count > 1 Then
            For i1 = 0 To mAbschnitte.Count - 2
                lAbschnitt = CType(mAbschnitte.Item(i1), clsLinienabschnitt)
                ipAP = mPunkte.Item(lAbschnitt.AP)
                ipEP = mPunkte.Item(lAbschnitt.EP)
                For i2 = i1 + 1 To mAbschnitte.Count - 1
                    lAbschnitt1 = CType(mAbschnitte.Item(i2), clsLinienabschnitt)
                    l1AP = mPunkte.Item(lAbschnitt1.AP)
                    l1EP = mPunkte.Item(lAbschnitt1.EP)
                    Geradenschnitt(ipAP.YM, ipAP.XM, ipEP.YM, ipEP.XM, l1AP.YM, l1AP.XM, l1EP.YM, l1EP.XM, ysx, xsx, islx, lekz)

                    ' Only islx = 1 is recorded: the crossing point and both sections are stored,
                    ' and a message is added with code 0.
                    If islx = 1 Then
                        lKrz = New clsStrKreuzung
                        lKrz.YM = ysx
                        lKrz.XM = xsx
                        lKrz.Abschnitt1 = lAbschnitt
                        lKrz.Abschnitt2 = lAbschnitt1
                        mAbschnitteKreuzung.Add(lKrz)
                        Err1.AddString("Knotenverbindungen von " & lAbschnitt.AP & " nach " & lAbschnitt.EP & " und " & lAbschnitt1.AP & " nach " & lAbschnitt1.EP & " kreuzen sich", 0)
                    End If
                Next
            Next
        End If

lExit:
        ' An empty collection becomes Nothing, so callers can test for Nothing to see that there
        ' was nothing to report.
        If Err1.Count = 0 Then
            Err1 = Nothing
        Else
            Err1.Name = "Fehler bzw. Warnungen bei der Initialisierung der Schleifenerstellung Teil 2"
        End If
        IniSchleifenSecond = Err1
    End Function


    ''' <summary>
    ''' Public entry point: takes the point data and Strecken, runs both initialisation steps and
    ''' then builds the loops, gathering every step's messages into one collection. Building stops
    ''' early when the first step reports errors or the second reports ErrCode -1; crossing messages
    ''' from the second step do not stop it.
    ''' </summary>
    Public Function CreateSchleifen(ByVal rPunktinformationen As clsLINIVPunktdaten, ByVal rStrecken As clsLINIVStrecken) As clsErrCol
        Dim Err1 As clsErrCol
        Dim Err2 As clsErrCol
        Dim lAbschn As New clsLinienabschnitte
        Dim lKnVerb As clsNivKnVerb
        Dim SPKZ As New SortedList

        Err2 = New clsErrCol
        ' mPunkte must be set before IniSchleifenSecond, which looks up points by PKZ for node
        ' building and crossing tests.
        mPunkte = rPunktinformationen
        Err1 = IniSchleifenFirstX(rStrecken)
        If Not Err1 Is Nothing Then
            Err2.Add(Err1)
            GoTo lExit
        End If


        Err1 = IniSchleifenSecond(rStrecken, mPunktVerb)
        If Not Err1 Is Nothing Then
            Err2.Add(Err1)
            If Err1.ErrCode = -1 Then GoTo lExit
        End If

        Err1 = UpdateSchleifen()
        If Not Err1 Is Nothing Then
            Err2.Add(Err1)
            If Err1.ErrCode <> -1 Then GoTo lExit
        End If

lExit:
        If Err2.Count = 0 Then
            Err2 = Nothing
        Else
            Err2.Name = "Fehler bzw. Warnungen bei der Erstellung von Schleifen"
        End If
        CreateSchleifen = Err2
    End Function
    ''' <summary>
    ''' Traces loops over mKnoten and groups them. A group starts at the first node not yet Used,
    ''' takes its first active connection, and follows successors from GetKnMinWinkel2 and
    ''' GetKnMinWinkelUhr2 until the walk returns to the start node. Connections walked in only one
    ''' direction wait in lKEinzel, and further loops of the group start from them in reverse. When
    ''' lKEinzel is empty the group is finished and appended, and the search starts over at lBegin.
    ''' Needs IniSchleifenSecond to have run.
    ''' </summary>
    Public Function UpdateSchleifen() As clsErrCol
        Dim lAbschn As New clsLinienabschnitte
        Dim lSchleifen As clsNIVSchleifen = Nothing
        Dim Err2 As clsErrCol = New clsErrCol
        Dim lLinienabschnitt As clsLinienabschnitt = Nothing
        Dim lSchleife As clsNIVSchleife = Nothing
        Dim lKnVerb As clsNivKnVerb
        Dim lAkt As Integer
        Dim lKnoten1 As clsNIVKnoten
        Dim lKnoten As clsNIVKnoten
        Dim kx As Integer
        Dim lDone As Boolean
        Dim lKEinzel As SortedList = New SortedList
        Dim lKVT As clsNivKnVerb
        Dim lKnoten2 As clsNIVKnoten
        Dim lKVA As clsNivKnVerb = Nothing
        Dim lknoten3 As clsNIVKnoten
        Dim lSchleifeMaxKV As clsNIVSchleife = Nothing
        Dim ix As Integer
        Dim lKeyTmp As Integer

        ' kx numbers loops across all groups in creation order; it is not reset at lBegin, so keys
        ' stay unique within one call.
        kx = 0
lBegin:
        Do
            ' On each return to lBegin the group completed in the previous pass is finalised here;
            ' on the first pass there is none yet.
            If Not lSchleifen Is Nothing Then
                lAkt = 0
                lSchleifeMaxKV = Nothing
                If lSchleifen.Count > 0 Then lSchleifeMaxKV = lSchleifen.Item(0)
                ' The loop with the most connections becomes the enclosing loop; on a tie the
                ' earlier one wins because the comparison is strict. A group of one loop is not
                ' flagged.
                If lSchleifen.Count > 1 Then
                    lSchleifeMaxKV = lSchleifen.Item(0)
                    For ix = 1 To lSchleifen.Count - 1
                        lSchleife = lSchleifen.Item(ix)
                        If lSchleife.KnVerb.Count > lSchleifeMaxKV.KnVerb.Count Then
                            lSchleifeMaxKV = lSchleife
                            lAkt = ix
                        End If
                    Next

                    ' The enclosing loop moves to index 0 and swaps keys with the loop that was
                    ' first, so the group's set of keys is unchanged. Example: keys 3, 4, 5 with
                    ' 2, 6 and 4 connections; the key-4 loop moves to the front taking key 3, and
                    ' the former first loop takes key 4.
                    lSchleife = lSchleifen.Item(0)
                    lSchleifen.Remove(lSchleifeMaxKV)
                    lKeyTmp = lSchleifeMaxKV.Key
                    lSchleifeMaxKV.Key = lSchleife.Key
                    lSchleife.Key = lKeyTmp
                    lSchleifeMaxKV.IsUmringSchleife = True
                    lSchleifen.Insert(0, lSchleifeMaxKV)
                End If

                ' lDone is set True before any group exists, so it is True here: with the
                ' enclosing loop already first (lAkt 0) ChangeDirStartBy(1) is applied to the
                ' group, otherwise ChangeDir is applied to the enclosing loop alone.
                If lAkt = 0 Then
                    If lDone = False Then
                        If Not lSchleifeMaxKV Is Nothing Then lSchleifeMaxKV.ChangeDir()
                    Else
                        lSchleifen.ChangeDirStartBy(1)
                    End If
                Else
                    If lDone = True Then
                        lSchleifeMaxKV.ChangeDir()
                    Else
                        lSchleifen.ChangeDirStartBy(1)
                    End If
                End If
                If lDone = False Then
                    lSchleifen.ChangeDirStartBy(0)
                End If
                Me.Add(lSchleifen)
            End If
            lDone = True

            Try
                lKnoten = Nothing
                ' The next group starts at the first node in mKnoten's order whose Used flag is
                ' still False; when none is left the outer loop ends and the closed single-section
                ' loops are added.
                For ix = 0 To mKnoten.Count - 1
                    lKnoten1 = mKnoten.GetByIndex(ix)
                    If lKnoten1.Used Then
                    Else
                        lKnoten = lKnoten1
                        Exit For
                    End If
                Next
                If lKnoten Is Nothing Then Exit Do
                lSchleife = New clsNIVSchleife
                lSchleife.StartPKZ = lKnoten.PKZ
                lKnoten1 = Nothing
                ' Only a connection still marked Akt can start a loop; connections deactivated
                ' while processing two-connection loops are skipped.
                For ix = 0 To lKnoten.Verb.Count - 1
                    lKnVerb = lKnoten.Verb.Item(ix)
                    If lKnVerb.Akt Then
                        lKnoten1 = lKnVerb.Zielknoten
                        lKVA = lKnVerb
                        lSchleife.AddKnVerb(lKnVerb)
                        Exit For
                    End If
                Next

                ' A start node without an active connection is reported and ends loop building
                ' without the closing steps, so groups built so far get no Land, Ordnung or
                ' BerechneWerte.
                If lKnoten1 Is Nothing Then
                    Err2.AddString("Kein Folgenknoten zum Startknoten " & lKnoten.PKZ & " gefunden ")
                    GoTo lExit
                End If

                lSchleifen = New clsNIVSchleifen
                If lKnoten1 Is Nothing Then
                Else
                    ' A connection leading back to its own start node closes a one-connection loop
                    ' at once.
                    If lKnoten1 Is lKnoten Then
                        lSchleife.AktVerb(False)
                        lSchleife.Key = kx
                        kx += 1
                        lSchleifen.Add(lSchleife)
                    Else
                        ' From the second node the successor comes from GetKnMinWinkel2, at later
                        ' nodes from GetKnMinWinkelUhr2; both get the name of the connection just
                        ' taken. If no successor is returned, the open loop is not added to the
                        ' group but is still processed at lWeiter.
                        lKnVerb = lKnoten1.GetKnMinWinkel2(lKVA.Name, lDone)
                        lKnoten2 = Nothing
                        If Not lKnVerb Is Nothing Then lKnoten2 = lKnVerb.Zielknoten
                        If lKnoten2 Is Nothing Then
                        Else
                            lKVT = lKnVerb
                            Do
                                lSchleife.AddKnVerb(lKnVerb)
                                If lKnoten2.PKZ = lKnoten.PKZ Then
                                    lSchleife.AktVerb(False)
                                    lSchleife.Key = kx
                                    kx += 1
                                    lSchleifen.Add(lSchleife)
                                    GoTo lWeiter
                                Else
                                    lknoten3 = lKnoten2
                                    lKnVerb = lknoten3.GetKnMinWinkelUhr2(lKVT.Name, lDone)
                                    lKnoten2 = Nothing
                                    If Not lKnVerb Is Nothing Then lKnoten2 = lKnVerb.Zielknoten
                                    If lKnoten2 Is Nothing Then GoTo lWeiter
                                    lKVT = lKnVerb
                                End If
                            Loop Until lKnoten2.PKZ = lKnoten.PKZ
                            ' Reached when the successor found in the else branch leads to the
                            ' start node: Loop Until exits before the top of the body could add
                            ' that connection, so it is added here.
                            lSchleife.AddKnVerb(lKnVerb)
                            lSchleife.AktVerb(False)
                            lSchleife.Key = kx
                            kx += 1
                            lSchleifen.Add(lSchleife)
                        End If
                    End If
                End If


lWeiter:
                ' Processes the loop just closed, then starts the next loop of the group from a
                ' connection so far walked one way only. lKEinzel works as a toggle keyed by
                ' connection name: a name seen once is added and removed when seen again, and an
                ' empty lKEinzel ends the group.
                Do
                    Dim lKnVerb1 As clsNivKnVerb
                    Dim lKnVerb2 As clsNivKnVerb
                    Dim l1 As Double
                    ' Two-connection loop: the connections are ordered by GetWegKm so lKnVerb1 is
                    ' the shorter, e.g. lengths 3.2 and 1.5 are swapped. Only the shorter is
                    ' toggled in lKEinzel; the longer is deactivated at both of its nodes so it
                    ' cannot start another loop.
                    If lSchleife.KnVerb.Count = 2 Then
                        lKnVerb1 = lSchleife.KnVerb.Item(0)
                        lKnVerb2 = lSchleife.KnVerb.Item(1)
                        lKnVerb = Nothing
                        lKnVerb = lKnVerb2
                        l1 = lKnVerb1.Abschnitt.GetWegKm
                        If lKnVerb2.Abschnitt.GetWegKm < l1 Then
                            lKnVerb = lKnVerb1
                            lKnVerb1 = lKnVerb2
                            lKnVerb2 = lKnVerb
                        End If
                        If lKEinzel.Item(lKnVerb1.Name) Is Nothing Then
                            lKEinzel.Add(lKnVerb1.Name, lKnVerb1)
                        Else
                            lKEinzel.Remove(lKnVerb1.Name)
                        End If
                        lKnVerb1.Aktknoten.Used = True
                        lKnVerb1.Zielknoten.Used = True
                        lKnVerb2.Aktknoten.Used = True
                        lKnVerb2.Zielknoten.Used = True
                        lKnVerb = lKnVerb2.Zielknoten.GetKnVerbByName(lKnVerb2.Name)
                        If lKnVerb Is Nothing Then
                        Else
                            lKnVerb.Akt = False
                        End If
                        lKnVerb = lKnVerb2.Aktknoten.GetKnVerbByName(lKnVerb2.Name)
                        If lKnVerb Is Nothing Then
                        Else
                            lKnVerb.Akt = False
                        End If
                    ElseIf lSchleife.KnVerb.Count = 1 Then
                        lKnVerb1 = lSchleife.KnVerb.Item(0)
                        lKnVerb1.Aktknoten.Used = True

                        If lKEinzel.Item(lKnVerb1.Name) Is Nothing Then
                        Else
                            lKEinzel.Remove(lKnVerb1.Name)
                        End If
                    Else
                        ' Longer loops mark both nodes of every connection Used and toggle each
                        ' connection's name.
                        For ix = 0 To lSchleife.KnVerb.Count - 1
                            lKnVerb1 = lSchleife.KnVerb.Item(ix)
                            lKnVerb1.Aktknoten.Used = True
                            lKnVerb1.Zielknoten.Used = True
                            If lKEinzel.Item(lKnVerb1.Name) Is Nothing Then
                                lKEinzel.Add(lKnVerb1.Name, lKnVerb1)
                            Else
                                lKEinzel.Remove(lKnVerb1.Name)
                            End If
                        Next
                    End If

                    ' No connection waits for its reverse walk, so the group is complete; jumping
                    ' to lBegin finalises it and looks for an unused node.
                    If lKEinzel.Count = 0 Then
                        GoTo lBegin
                    End If

                    ' The first pending entry in lKEinzel's key order is walked backwards: the new
                    ' loop starts at its target node with the same-named connection stored there
                    ' and heads to its former start node.
                    lKVT = lKEinzel.GetByIndex(0)
                    lKnoten = lKVT.Zielknoten
                    lKnoten1 = lKVT.Aktknoten

                    lKVT = lKnoten.GetKnVerbByName(lKVT.Name)
                    lKVA = lKVT

                    lSchleife = New clsNIVSchleife
                    lSchleife.StartPKZ = lKnoten.PKZ

                    lSchleife.AddKnVerb(lKVT)

                    If lKnoten1 Is Nothing Then
                    Else
                        ' A pending connection whose two nodes are the same closes its loop
                        ' immediately.
                        If lKnoten Is lKnoten1 Then
                            lSchleife.AktVerb(False)
                            lSchleife.Key = kx
                            kx += 1
                            lSchleifen.Add(lSchleife)
                        Else
                            lKVT = lKVA
                            lKnoten2 = lKnoten1
                            ' Successors come from GetKnMinWinkelUhr2 until the walk returns to
                            ' the new start node, which jumps back to lWeiter. If no successor
                            ' exists the walk stops; the open loop is not added to the group, yet
                            ' the enclosing Do processes it again as the current loop.
                            Do
                                lknoten3 = lKnoten2
                                lKnVerb = lknoten3.GetKnMinWinkelUhr2(lKVT.Name, lDone)
                                If lKnVerb Is Nothing Then
                                    Exit Do
                                Else
                                    lSchleife.AddKnVerb(lKnVerb)
                                    lKnoten2 = lKnVerb.Zielknoten
                                    If lKnoten2.PKZ = lKnoten.PKZ Then
                                        lSchleife.AktVerb(False)
                                        lSchleife.Key = kx
                                        kx += 1
                                        lSchleifen.Add(lSchleife)
                                        GoTo lWeiter
                                    Else
                                        lKVT = lKnVerb
                                    End If
                                End If
                            Loop
                            lSchleife.AktVerb(False)
                        End If
                    End If
                Loop

            Catch ex As Exception
                ' Any exception while tracing is turned into a report: the node setting, the
                ' groups built so far with each loop's start point, the current loop with its
                ' connections' targets, and the connections still in lKEinzel. Loop building then
                ' ends without the closing steps below.
                Dim Err1 As clsErrCol
                Dim lSchleifenBlock As clsNIVSchleifen
                Dim lSchleifeBlock As clsNIVSchleife
                Dim iy As Integer
                Err1 = New clsErrCol
                Err1.Name = "Fehler in Funktion UpdateSchleife"
                Err1.AddString("Systemfehlermeldung: " & ex.Message)
                If mAPIsKnoten Then
                    Err1.AddString("Anschlußpunkte immer als Abschnittsendepunkte verwenden")
                Else
                    Err1.AddString("Anschlußpunkte nicht automatisch als Abschnittsendepunkte verwenden")
                End If
                Err1.AddString("Anzahl Schleifenblöcke: " & Count)
                If Count > 0 Then
                    For ix = 0 To Count - 1
                        lSchleifenBlock = Me(ix)
                        Err1.AddString("  Anzahl Schleifen im Block " & (ix + 1).ToString)
                        For iy = 0 To lSchleifenBlock.Count - 1
                            lSchleifeBlock = lSchleifenBlock(iy)
                            Err1.AddString("    Startpunkt: " & lSchleifeBlock.StartPKZ)
                        Next
                    Next
                End If
                If Not lSchleifen Is Nothing Then
                    Err1.AddString("Anzahl aktuell registrierte Schleifen: " & lSchleifen.Count)
                End If
                If Not lSchleife Is Nothing Then
                    Err1.AddString("  Aktuelle Schleife: " & lSchleife.Key)
                    Err1.AddString("  Startpunkt: " & lSchleife.StartPKZ)
                    Err1.AddString("  Anzahl Knotenverbindungen: " & lSchleife.KnVerb.Count)
                    If lSchleife.KnVerb.Count > 0 Then
                        For ix = 0 To lSchleife.KnVerb.Count - 1
                            lKnVerb = lSchleife.KnVerb.Item(ix)
                            Err1.AddString("   Zielknotenpunkt: " & lKnVerb.PKZZiel)
                        Next
                    End If
                End If
                Err1.AddString("Anzahl der aktuell noch nicht in 2 Richtungen berücksichtigter Knotenverbindungen: " & lKEinzel.Count)
                For ix = 0 To lKEinzel.Count - 1
                    lKnVerb = lKEinzel.GetByIndex(ix)
                    Err1.AddString("  Knotenverbindung: " & lKnVerb.Name & " von " & lKnVerb.Aktknoten.PKZ & " nach " & lKnVerb.PKZZiel)
                Next

                Err2.Add(Err1)
                GoTo lExit
            End Try
        Loop

        ' Sections whose start and end point are the same form a loop by themselves; each gets its
        ' own group holding one connection that carries the section but no nodes.
        For ix = 0 To mAbschnitte.Count - 1
            lLinienabschnitt = mAbschnitte.Item(ix)
            If lLinienabschnitt.AP = lLinienabschnitt.EP Then
                lSchleife = New clsNIVSchleife
                lSchleife.Key = kx
                kx += 1
                lSchleife.StartPKZ = lLinienabschnitt.AP
                lKnVerb = New clsNivKnVerb
                lKnVerb.Aktknoten = Nothing
                lKnVerb.Zielknoten = Nothing
                lKnVerb.Abschnitt = lLinienabschnitt
                lSchleife.AddKnVerb(lKnVerb)
                lSchleifen = New clsNIVSchleifen
                lSchleifen.Add(lSchleife)
                Me.Add(lSchleifen)
            End If
        Next

        lSchleifen = Nothing
        lSchleife = Nothing
        ' Every group, including those just added, receives Land and Ordnung before BerechneWerte,
        ' so these properties must be set before loops are built.
        For ix = 0 To Count - 1
            lSchleifen = CType(Me.Item(ix), clsNIVSchleifen)
            lSchleifen.Land = mLand
            lSchleifen.Ordnung = mOrdnung
            lSchleifen.BerechneWerte()
        Next

lExit:

        If Err2.Count = 0 Then
            Err2 = Nothing
        Else
            Err2.Name = "Fehler bzw. Warnungen bei der Erstellung von Schleifen"
        End If

        UpdateSchleifen = Err2
    End Function
    ''' <summary>
    ''' Searches every group and keeps the loop reported nearest to (y, x). l2 is passed to each
    ''' group as the current best distance, and a result is taken only when l2 has dropped below l1
    ''' after the call. Returns Nothing when no group returns such a loop.
    ''' </summary>
    Public Function FindNearestSchleife(ByVal y As Double, ByVal x As Double) As clsNIVSchleife
        Dim lSchleife As clsNIVSchleife
        Dim lschleifeX As clsNIVSchleife = Nothing
        ' Starting bound for the distance search.
        Dim l1 As Double = 5000000
        Dim l2 As Double
        Dim li As Long
        l2 = l1
        For li = 0 To Me.Count - 1
            lSchleife = CType(Me.Item(li), clsNIVSchleifen).FindNearestSchleife(y, x, l2)
            If Not lSchleife Is Nothing Then
                If l2 < l1 Then
                    l1 = l2
                    lschleifeX = lSchleife
                End If
            End If
        Next
        FindNearestSchleife = lschleifeX
    End Function

    ''' <summary>
    ''' Writes one line per group, each from ExportToString, to FileOut, replacing any earlier
    ''' content. Open and write errors are caught by On Error and returned as messages, and the file
    ''' is closed at lExit after success and after either error.
    ''' </summary>
    Public Function ExportToFile(ByVal FileOut As String) As clsErrCol
        Dim FNr As Integer
        Dim line As String
        Dim Err2 As clsErrCol
        Err2 = New clsErrCol

        On Error GoTo lOpen_Err
        FNr = FreeFile()
        FileOpen(FNr, FileOut, OpenMode.Output, OpenAccess.Write)
        Dim lSchleifen As clsNIVSchleifen
        Dim l1 As Integer

        ' Switching the handler after the open means any failure from here on is reported as a
        ' write error.
        On Error GoTo lWrite_err
        If Count > 0 Then
            For l1 = 0 To Count - 1
                lSchleifen = CType(Me.Item(l1), clsNIVSchleifen)
                line = lSchleifen.ExportToString
                PrintLine(FNr, line)
            Next
        End If
        GoTo lExit

lOpen_Err:
        Err2.AddString("Fehler beim Öffnen")
        GoTo lExit

lWrite_err:
        Err2.AddString("Fehler beim Schreiben")

lExit:
        FileClose(FNr)
        If Err2.Count > 0 Then
            Err2.Name = "Fehler beim Schreiben der Exportdatei " & FileOut
        Else
            Err2 = Nothing
        End If
        ExportToFile = Err2
    End Function
    ''' <summary>
    ''' Makes an existing point a temporary node and rebuilds nodes and loops. Checks run in order:
    ''' initialisation done (mAbschnitte not empty), point exists, point has a PunktVerb entry,
    ''' point not already a node; a failing check returns its own message and changes nothing.
    ''' Points pruned as dead ends have lost their PunktVerb entry and get the "no connections"
    ''' message.
    ''' </summary>
    Public Function CreateKnotenByPKZ(ByVal PKZ As String) As clsErrCol
        Dim Err1 As clsErrCol = Nothing
        Dim PV As clsPunktVerb
        Dim Err2 As clsErrCol

        Err2 = New clsErrCol
        If mAbschnitte.Count = 0 Then
            Err2.AddString("Schleifeninitialisierung wurde noch nicht durchgeführt oder nicht genügend Daten vorhanden")
            GoTo lExit
        End If

        If mPunkte.Item(PKZ) Is Nothing Then
            Err2.AddString("Punkt " & PKZ & " ist nicht vorhanden")
            GoTo lExit
        End If

        PV = mPunktVerb.Item(PKZ)
        If PV Is Nothing Then
            Err2.AddString("Punkt hat keine Verbindungen")
            GoTo lExit
        End If

        If PV.IsAbschnittendeX Then
            Err2.AddString("Punkt bereits als Knotenpunkt vorhanden")
            GoTo lExit
        End If

        ' This temporary flag is what DeleteKnotenByPKZ checks, so only nodes made here can be
        ' removed again.
        PV.IsAbschnittendeTemp = True
        ' The rebuild reuses the stored Strecken and the PunktVerb list already pruned by the
        ' previous run.
        Err1 = IniSchleifenSecond(mStrecken, mPunktVerb)
        If Not Err1 Is Nothing Then
            Err2.Add(Err1)
            If Err1.ErrCode = -1 Then GoTo lExit
        End If
        Err1 = UpdateSchleifen()
        If Not Err1 Is Nothing Then
            Err2.Add(Err1)
        End If

lExit:
        If Err2.Count = 0 Then
            Err2 = Nothing
        Else
            Err2.Name = "Fehler bzw. Warnungen bei der Festlegung des Punktes " & PKZ & " als Knotenpunkt"
        End If

        CreateKnotenByPKZ = Err2

    End Function
    ''' <summary>
    ''' Reverses CreateKnotenByPKZ: clears the temporary node flag and rebuilds nodes and loops.
    ''' Points that are nodes for any other reason are refused with a message.
    ''' </summary>
    Public Function DeleteKnotenByPKZ(ByVal PKZ As String) As clsErrCol
        Dim Err1 As clsErrCol = Nothing
        Dim PV As clsPunktVerb
        Dim Err2 As clsErrCol
        Err2 = New clsErrCol
        If mAbschnitte.Count = 0 Then
            Err2.AddString("Schleifeninitialisierung wurde noch nicht durchgeführt oder nicht genügend Daten vorhanden")
            GoTo lExit
        End If

        PV = mPunktVerb.Item(PKZ)
        If PV Is Nothing Then
            Err2.AddString("Punkt ist kein Knotenpunkt")
            GoTo lExit
        End If

        If PV.IsAbschnittendeX = False Then
            Err2.AddString("Punkt ist kein Knotenpunkt")
            GoTo lExit
        End If

        If PV.IsAbschnittendeTemp Then

            PV.IsAbschnittendeTemp = False
            Err1 = IniSchleifenSecond(mStrecken, mPunktVerb)
            If Not Err1 Is Nothing Then
                Err2.Add(Err1)
                If Err1.ErrCode = -1 Then GoTo lExit
            End If
            Err1 = UpdateSchleifen()
            If Not Err1 Is Nothing Then
                Err2.Add(Err1)
            End If
        Else
            Err2.AddString("nur temporär erzeugte Knotenpunkte können aufgehoben werden")
        End If
lExit:
        If Err2.Count = 0 Then
            Err2 = Nothing
        Else
            Err2.Name = "Fehler bzw. Warnungen bei der Aufhebung des Punktes " & PKZ & " als Knotenpunkt"
        End If

        DeleteKnotenByPKZ = Err2
    End Function

    ''' <summary>
    ''' Rebuilds the connections between nodes: every node's list is emptied first, then each
    ''' qualifying section is linked through AddKnVerb. Sections whose end point has no PunktVerb
    ''' entry, and AddKnVerb failures, become messages carrying the section's index.
    ''' </summary>
    Private Function CreateKnVerb() As clsErrCol
        Dim lAbschnitt As clsLinienabschnitt = Nothing
        Dim Err2 As clsErrCol

        Err2 = New clsErrCol
        Dim sts As String = ""
        Dim ix As Integer
        Dim PV1 As clsPunktVerb
        Dim PV2 As clsPunktVerb

        For ix = 0 To mKnoten.Count - 1
            Dim lKnoten As clsNIVKnoten
            lKnoten = mKnoten.GetByIndex(ix)
            lKnoten.Verb.Clear()
        Next

        For ix = 0 To mAbschnitte.Count - 1
            lAbschnitt = CType(mAbschnitte.Item(ix), clsLinienabschnitt)
            ' Closed sections are skipped here; UpdateSchleifen turns them into loops of their
            ' own.
            If lAbschnitt.AP <> lAbschnitt.EP Then
                PV1 = mPunktVerb.Item(lAbschnitt.AP)
                PV2 = mPunktVerb.Item(lAbschnitt.EP)
                If PV1 Is Nothing Or PV2 Is Nothing Then
                    Err2.AddString(sts & " mit der Nr " & ix.ToString)
                Else
                    ' A section is linked when at least one of its ends is flagged as a section
                    ' end.
                    If PV1.IsAbschnittendeX Or PV2.IsAbschnittendeX Then
                        sts = AddKnVerb(lAbschnitt)
                        If sts <> "" Then
                            Err2.AddString(sts & " mit der Nr " & ix.ToString)
                        End If
                    End If
                End If
            End If
        Next

        If Err2.Count = 0 Then
            Err2 = Nothing
        Else
            Err2.Name = "Fehler bei der Erstellung und Zuordnung der Verbindungen zwischen den Knotenpunkten"
        End If
        CreateKnVerb = Err2
    End Function

    ''' <summary>
    ''' Links the nodes at both ends of a section in both directions. The number returned for the
    ''' start node's connection is passed negated to the end node's, pairing the two directions of
    ''' one section. Any exception becomes a returned message naming the section's end points; an
    ''' empty string means success.
    ''' </summary>
    Private Function AddKnVerb(ByVal rAbschnitt As clsLinienabschnitt) As String
        Dim KnoZiel As clsNIVKnoten
        Dim KnoAkt As clsNIVKnoten

        Dim pnr As Integer
        AddKnVerb = ""
        pnr = 0
        Try
            KnoAkt = mKnoten.Item(rAbschnitt.AP)
            KnoZiel = mKnoten.Item(rAbschnitt.EP)


            pnr = KnoAkt.AddVerbNeu(KnoZiel, rAbschnitt, 0)
            KnoZiel.AddVerbNeu(KnoAkt, rAbschnitt, -pnr)

        Catch
            AddKnVerb = "Fehler bei der Zuordnung des Abschnittes"
            If Not rAbschnitt Is Nothing Then
                AddKnVerb = AddKnVerb & rAbschnitt.AP & "-" & rAbschnitt.EP
            End If
        End Try

    End Function

    ''' <summary>
    ''' Removes every connection that uses the given section, compared by reference, from all nodes.
    ''' The inner loop runs backwards so removing an item does not shift the ones still to be
    ''' checked.
    ''' </summary>
    Private Sub DeleteKnVerb(ByVal rAbschnitt As clsLinienabschnitt)
        Dim lKnoten As clsNIVKnoten
        Dim lVerbi As Integer
        Dim lknVerb As clsNivKnVerb
        Dim ix As Integer
        Dim iMx As Integer
        For ix = 0 To mKnoten.Count - 1
            lKnoten = mKnoten.GetByIndex(ix)
            iMx = lKnoten.Verb.Count
            If iMx > 0 Then
                For lVerbi = iMx - 1 To 0 Step -1
                    lknVerb = lKnoten.Verb.Item(lVerbi)
                    If lknVerb.Abschnitt Is rAbschnitt Then
                        lKnoten.Verb.Remove(lknVerb)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes the crossing point of the first recorded section pair a temporary node via
    ''' CreateKnotenByPKZ, which rebuilds nodes, loops and the crossing list. Only the first
    ''' crossing is handled per call. When GetNewKnoten returns Nothing, nothing changes and Nothing
    ''' is returned; with no crossings a message is returned instead.
    ''' </summary>
    Public Function DeleteAbschnitteKreuzung() As clsErrCol
        Dim Err1 As clsErrCol = Nothing
        Dim lPunktKrz As clsLINIVPunkt
        Dim SPKZ As New SortedList
        Dim li As Integer
        If mAbschnitteKreuzung.Count > 0 Then
            lPunktKrz = CType(mAbschnitteKreuzung.Item(0), clsStrKreuzung).GetNewKnoten
            If Not lPunktKrz Is Nothing Then
                Try
                    SPKZ.Add(lPunktKrz.PKZ, lPunktKrz)
                Catch

                End Try

            End If
            For li = 0 To SPKZ.Count - 1
                lPunktKrz = SPKZ.GetByIndex(li)
                Err1 = CreateKnotenByPKZ(lPunktKrz.PKZ)
            Next
        Else
            Err1 = New clsErrCol("Keine kreuzenden Abschnitte vorhanden")
        End If

        DeleteAbschnitteKreuzung = Err1
    End Function

End Class
