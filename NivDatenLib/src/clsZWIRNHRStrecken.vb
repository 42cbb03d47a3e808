' Pairs forward and return levelling measurements into combined entries, then flags which of those
' entries stay usable. It groups entries whose end point IDs end in 8 or 9 into chains of list
' indices, and fills in coordinates for points that have none. The entries are held in list order,
' and that order matters: the chains store positions in this list, so the list must not be
' reordered while chains exist. The steps share state through each entry's NonAkt flag, so the
' usual order is AddStrecken, EndAufbereitung, SelectStreckenWithoutHP, SelectHPStrecken, and then
' AttachPunktdaten or BerechneHPKoordinaten.
Imports PelroRix
Imports PelroRix.Konstanten
Imports PelroRix.modFB712EngTools
Imports KoordtransLib.modTransFunktionen
Imports System.Math

''' <summary>
''' Each element is a clsZWIRNHRStrecke. Chain objects refer to elements by their position in this
''' list, and BerechneWeg and BerechneHPKoordinaten look up entries by those positions.
''' </summary>
Public Class clsZWIRNHRStrecken
    Inherits ArrayList


    ''' <summary>
    ''' Only stored and returned by the property; no method in this class reads it.
    ''' </summary>
    Private mAktStrecke As clsZWIRNHRStrecke
    Property AktStrecke() As clsZWIRNHRStrecke
        Set(ByVal Value As clsZWIRNHRStrecke)
            mAktStrecke = Value
        End Set
        Get
            AktStrecke = mAktStrecke
        End Get
    End Property

    ''' <summary>
    ''' Merges one raw measurement into the list. It either starts a new forward entry (hr 1) or
    ''' becomes the return half of an existing entry measured in the opposite direction, which
    ''' completes that entry (hr 2).
    ''' </summary>
    Private Function AddStrecke(ByVal rStrecke As clsZWIRNStrecke) As clsErrCol

        Dim pStrHR As clsZWIRNHRStrecke = Nothing

        With rStrecke
            ' Measurements with HRAbbr 9 are dropped and never enter the list.
            If .HRAbbr = 9 Then Exit Function 'wenn Hilfsstrecke, dann nicht berechnen

            ' Genau 8 measurements always get their own entry. SucheStreckeHin2 also never picks
            ' such an entry as a partner, so they stay unpaired.
            If .Genau = 8 Then 'wenn Messung genau =8 (ungesichert)
                AddHinmessung(rStrecke)
                Exit Function
            End If

            ' The search looks for the reversed direction. A forward entry 101→202 can only be
            ' completed by a later measurement 202→101 with the same Art_Msg.
            If Me.Count > 0 Then pStrHR = SucheStreckeHin2(.AP, .EP, .Art_Msg)
            If pStrHR Is Nothing Then
                '********* keine Hinstrecke gefunden *********
                AddHinmessung(rStrecke) 'rStrecke als Hinstrecke übernehmen
            Else
                '********* Hinstrecke gefunden *********
                With pStrHR
                    If .Hin.Art_Msg <> rStrecke.Art_Msg Then
                        AddHinmessung(rStrecke) 'rStrecke als (erste) Hinmessung übernehmen
                    Else
                        ' The return is cloned, so the sign changes and DreheVerb below act on the
                        ' copy and not on the caller's measurement object.
                        .Rueck = rStrecke.Clone
                        ' When the return runs from the forward EP back to its AP, its Dh keeps
                        ' its sign and RichtR is 1. Otherwise Dh and the correction values are
                        ' negated and RichtR is -1.
                        If .AP = rStrecke.EP Then
                            .Rueck.Dh = rStrecke.Dh  'Hinstrecke im Uhrzeigersinn (AP->EP)
                            .RichtR = 1
                        Else
                            .RichtR = -1
                            .Rueck.Dh = rStrecke.Dh * -1  'Hinstrecke gegen den Uhrzeigersinn (EP->AP)
                            DreheVerb(.Rueck.Verb)
                        End If
                        ' This must run before the next line. At this point .Dh still holds the
                        ' forward value copied in AddHinmessung, and the next line overwrites it.
                        .Rueck.dhV = .Dh

                        ' Forward and return have opposite signs, so the mean is half their
                        ' difference. Example: Hin.Dh 1.2340 and Rueck.Dh -1.2336 give Dh 1.2338,
                        ' and the next lines give DiffDh (1.2340 - 1.2336) * 10000 = 4.
                        .Dh = (.Hin.Dh - .Rueck.Dh) / 2
                        ' CInt rounds half to even, so Weg values of 401 and 402 average to 401.5,
                        ' which becomes 402.
                        .Weg = CInt((.Hin.Weg + .Rueck.Weg) / 2)
                        .DiffDh = (.Hin.Dh + .Rueck.Dh) * 10000
                        ' hr 2 marks the entry as complete. SucheStreckeHin2 skips complete
                        ' entries, so a third measurement of the same line starts a new entry, and
                        ' EndAufbereitung later flags the duplicates.
                        .hr = 2
                    End If
                End With

            End If

        End With

    End Function
    ''' <summary>
    ''' Flips the sign of every correction value except those exactly equal to 9.99999999, which are
    ''' left untouched. ByRef is not needed for this, because only the object's fields change.
    ''' </summary>
    Private Sub DreheVerb(ByRef Verb As clsZWIRNStrVerb)

        With Verb

            If .DurchLatte <> 9.99999999 Then .DurchLatte = .DurchLatte * -1
            If .MittLatte1 <> 9.99999999 Then .MittLatte1 = .MittLatte1 * -1
            If .MittLatte2 <> 9.99999999 Then .MittLatte2 = .MittLatte2 * -1
            If .MittLatte12 <> 9.99999999 Then .MittLatte12 = .MittLatte12 * -1
            If .Temp <> 9.99999999 Then .Temp = .Temp * -1
            If .TStrich1 <> 9.99999999 Then .TStrich1 = .TStrich1 * -1
            If .TStrich2 <> 9.99999999 Then .TStrich2 = .TStrich2 * -1
            If .TStrich12 <> 9.99999999 Then .TStrich12 = .TStrich12 * -1


        End With

    End Sub
    ''' <summary>
    ''' Works in two passes. First all measurements with Art_Msg other than 5 are added, then all
    ''' Art_Msg 5 measurements, so the Art_Msg 5 entries always end up after the others in the list.
    ''' Pairing needs an equal Art_Msg, so the two groups only pair within themselves.
    ''' </summary>
    Overloads Function AddStrecken(ByVal rStrecken As System.Collections.ArrayList) As clsErrCol

        Dim i As Integer
        Dim rStr As clsZWIRNStrecke
        Dim colNivm As New ArrayList
        Dim colSN As New clsErrCol
        Dim pErrCol As clsErrCol

        For i = 0 To rStrecken.Count - 1
            rStr = rStrecken(i)

            If rStr.Art_Msg = 5 Then
                colNivm.Add(rStr)
            Else
                pErrCol = AddStrecke(rStr)
                If Not pErrCol Is Nothing Then colSN.Add(pErrCol)
            End If

        Next i

        If colNivm.Count > 0 Then
            For i = 0 To colNivm.Count - 1
                rStr = colNivm(i)
                pErrCol = AddStrecke(rStr)
                If Not pErrCol Is Nothing Then colSN.Add(pErrCol)
            Next i
        End If

        ' An empty collection becomes Nothing, so callers only need to test Is Nothing.
        If colSN.Count = 0 Then colSN = Nothing
        AddStrecken = colSN

    End Function
    ''' <summary>
    ''' Returns the first active entry stored as E→A (the reverse of the new measurement) whose
    ''' forward half is not Genau 8, has the requested Art_Msg and has no return yet. When nothing
    ''' matches, the unassigned result is Nothing.
    ''' </summary>
    Private Function SucheStreckeHin2(ByVal A As String, ByVal E As String, ByVal ArtMessung As Integer) As clsZWIRNHRStrecke
        'sucht in der Streckenliste ob die Strecke vom AP nach EP bereits als Hin-Messung angelegt ist
        Dim i As Integer
        Dim pStr As clsZWIRNHRStrecke

        For i = 0 To Me.Count - 1
            pStr = Me.Item(i)
            With pStr
                If .AP = E And .EP = A And Not .NonAkt Then
                    If Not .Hin.Genau = 8 And .Hin.Art_Msg = ArtMessung Then
                        If .hr <> 2 Then 'und keine Rückmessung vorhanden ist
                            Return pStr
                        End If
                    End If
                End If
            End With
        Next i

    End Function
    ''' <summary>
    ''' Creates an hr 1 entry. Dh and Weg are taken straight from the measurement, and Hin is a
    ''' clone of it.
    ''' </summary>
    Private Sub AddHinmessung(ByVal rStrecke As clsZWIRNStrecke)

        Dim pStrHR As New clsZWIRNHRStrecke
        With pStrHR
            .AP = rStrecke.AP
            .EP = rStrecke.EP
            .Dh = rStrecke.Dh
            .Weg = rStrecke.Weg
            .hr = 1
            .Hin = rStrecke.Clone
            Me.Add(pStrHR)
        End With

    End Sub
    ''' <summary>
    ''' Phase one keeps only two kinds of entry active: complete pairs whose halves agree in Genau,
    ''' Art_Msg and LinieS, and unpaired Genau 8 entries. Phase two deactivates every copy of a line
    ''' that occurs more than once with the same forward Art_Msg. Every message is added with code
    ''' 0.
    ''' </summary>
    Function EndAufbereitung() As clsErrCol

        Dim i, j As Integer
        Dim pAP, pEP As String
        Dim HabMehrfache As Boolean
        Dim pStr1, pStr2 As clsZWIRNHRStrecke
        EndAufbereitung = New clsErrCol(-2)

        'Zusammenführen von Hin- Rückmessung nur wenn Art der Messung gleich ist 
        For i = 0 To Me.Count - 1
            pStr1 = Me.Item(i)
            With pStr1
                If pStr1.hr = 2 Then
                    If Not .Hin.Genau = .Rueck.Genau _
                    Or Not .Hin.Art_Msg = .Rueck.Art_Msg _
                    Or Not .Hin.LinieS = .Rueck.LinieS Then
                        .NonAkt = True
                    End If
                End If
                ' Example: an unpaired entry with Genau 3 becomes NonAkt here, while an unpaired
                ' entry with Genau 8 stays active.
                If Not pStr1.hr = 2 And Not .Hin.Genau = 8 Then
                    .NonAkt = True
                End If
            End With
        Next i

        ' Each entry is compared with every later one, in either direction: 101→202 matches both
        ' 101→202 and 202→101. The outer entry is compared even when it is already NonAkt, but
        ' only active later entries are flagged.
        If Me.Count > 1 Then
            For i = 0 To Me.Count - 2
                pStr1 = Me.Item(i)
                HabMehrfache = False
                pAP = pStr1.AP
                pEP = pStr1.EP
                For j = i + 1 To Me.Count - 1
                    pStr2 = Me.Item(j)
                    If ((pStr2.AP = pAP And pStr2.EP = pEP) Or (pStr2.EP = pAP And pStr2.AP = pEP)) Then
                        If Not pStr2.NonAkt Then
                            If pStr1.Hin.Art_Msg = pStr2.Hin.Art_Msg Then
                                pStr2.NonAkt = True
                                HabMehrfache = True
                                EndAufbereitung.AddString("Strecke " & InsertSlash(pStr2.AP) & " nach " & InsertSlash(pStr2.EP) & " bleibt unberücksichtigt, da mehrfach vorkommend", 0)
                            End If
                        End If
                    End If
                Next j
                ' When any duplicate was found, the first occurrence is flagged as well, so no
                ' copy of the line is used, and each flagged copy gets its own warning.
                If HabMehrfache Then
                    pStr1.NonAkt = True
                    EndAufbereitung.AddString("Strecke " & InsertSlash(pAP) & " nach " & InsertSlash(pEP) & " bleibt unberücksichtigt, da mehrfach vorkommend", 0)
                End If

            Next i
        End If

        If EndAufbereitung.Count = 0 Then
            EndAufbereitung = Nothing
        Else
            Dim Typ As String = "Fehler"
            ' The title depends on the collection's ErrCode: 0 gives "Warnungen", any other value
            ' gives "Fehler".
            If EndAufbereitung.ErrCode = 0 Then Typ = "Warnungen"
            EndAufbereitung.Name = Typ & " bei Endaufbereitung der zusammengeführten Streckenmessungen (aus Hin/Rück)"
        End If

    End Function
    ''' <summary>
    ''' Moves active entries whose two end IDs do not end in 8 or 9 into a new collection, which
    ''' shares the same entry objects. It marks them NonAkt here, so SelectHPStrecken only sees the
    ''' rest. Example: 1001→1009 is not moved because its EP ends in 9.
    ''' </summary>
    Function SelectStreckenWithoutHP() As clsZWIRNHRStrecken

        Dim i As Integer
        Dim pStr As clsZWIRNHRStrecke
        Dim APU, EPU As String
        SelectStreckenWithoutHP = New clsZWIRNHRStrecken

        For i = 0 To Me.Count - 1
            pStr = Me.Item(i)
            With pStr
                APU = Right(.AP, 1)
                EPU = Right(.EP, 1)
                ' APU and EPU are one-character strings that are compared with the numbers 9 and
                ' 8.
                If Not APU = 9 And Not APU = 8 _
                    And Not EPU = 9 And Not EPU = 8 _
                    And Not pStr.NonAkt Then
                    SelectStreckenWithoutHP.Add(pStr)
                    pStr.NonAkt = True
                End If
            End With
        Next

    End Function
    ''' <summary>
    ''' Builds the chain for entry idx with GetHPStrAbschnitt. The chain's end points and indices
    ''' are copied into A only when the result is Nothing or has ErrCode 0. An empty index list
    ''' becomes an error message.
    ''' </summary>
    Private Function GetStrAbschnitt2(ByVal idx As Long, ByRef A As clsZWIRNAbschnitt) As clsErrCol

        Dim Abschnitt2 As New clsZWIRNHPStrecke
        Dim i As Integer

        GetStrAbschnitt2 = Nothing
        GetStrAbschnitt2 = GetHPStrAbschnitt(idx, Abschnitt2)

        If GetStrAbschnitt2 Is Nothing OrElse GetStrAbschnitt2.ErrCode = 0 Then
            With Abschnitt2
                If .StrIdx.Count > 0 Then
                    A.AP = .AP
                    A.EP = .EP
                    For i = 0 To .StrIdx.Count - 1
                        A.AddStr(.StrIdx.Item(i))
                    Next
                Else
                    GetStrAbschnitt2 = New clsErrCol("Fehler bei Ermittlung des zugehörigen Abschnittes zu Strecke mit dem Idx " & idx.ToString)
                End If
            End With
        End If

    End Function
    ''' <summary>
    ''' Pass one builds one chain per entry that is still active and adds it to colAbschnitte.
    ''' Unless Col1 reports ErrCode -1, pass two does three things: chains with no end of type 8
    ''' become clsZWIRNHPStrecke directly, the rest are resolved through their nodes by
    ''' SelectHPStrecke, and whatever is still active is reported as unusable.
    ''' </summary>
    Overloads Function SelectHPStrecken(ByRef colAbschnitte As ArrayList,
                              ByRef rHPStr As ArrayList) As clsErrCol

        Dim i As Long
        Dim pHPAbschnitt As clsZWIRNAbschnitt
        Dim pHPStr As clsZWIRNHPStrecke
        Dim pStr As clsZWIRNHRStrecke
        Dim pErrCol, Col1 As clsErrCol
        SelectHPStrecken = Nothing
        Col1 = New clsErrCol(-2)

        For i = 0 To Me.Count - 1
            pStr = Me.Item(i)
            With pStr
                If Not pStr.NonAkt Then
                    pHPAbschnitt = New clsZWIRNAbschnitt
                    ' The chain's Art_Msg comes from the forward measurement's Hd, the same field
                    ' the chain walk filters on.
                    pHPAbschnitt.Art_Msg = pStr.Hin.Hd.Art_Msg

                    pErrCol = GetStrAbschnitt2(i, pHPAbschnitt)
                    If Not pErrCol Is Nothing Then Col1.Add(pErrCol)

                    'im Abschnitt enthaltene Strecken als nicht aktiv kennzeichnen
                    InAktivStrAbschnitt2(pHPAbschnitt)
                    colAbschnitte.Add(pHPAbschnitt)
                End If
            End With
        Next

        ' The second phase is skipped only when errors with code -1 were collected. Warnings alone
        ' do not stop it.
        If Col1.Count <= 0 OrElse Col1.ErrCode <> -1 Then

            'Übertragung von Abschnitten mit zwei Knotenpunkten (i.e. AbschnittTyp 8 xx 8) 
            For Each pHPAbschnitt In colAbschnitte
                With pHPAbschnitt
                    ' Chains where neither end is of type 8 are converted as they are and marked
                    ' NonAkt, so the next two loops leave them alone.
                    If Not .APU = 8 And Not .EPU = 8 Then
                        pHPStr = New clsZWIRNHPStrecke
                        AbschnittToHPSTRECKE(pHPAbschnitt, pHPStr)
                        rHPStr.Add(pHPStr)
                        .NonAkt = True
                    End If
                End With
            Next

            For Each pHPAbschnitt In colAbschnitte
                With pHPAbschnitt
                    ' The NonAkt flag is read afresh for each chain in this loop.
                    If Not .NonAkt Then
                        pErrCol = SelectHPStrecke(pHPAbschnitt, colAbschnitte, rHPStr)
                        If Not pErrCol Is Nothing Then
                            pErrCol.Name = "Fehler beim Zusammenfügen des Hilfspunktabschnittes " & .AP & "-" & .EP & " zu einer Gesamtstrecke"
                            Col1.Add(pErrCol)
                        End If
                    End If

                End With
            Next

            ' Any chain still active after both steps is reported by its slashed end IDs.
            For Each pHPAbschnitt In colAbschnitte
                With pHPAbschnitt
                    If Not .NonAkt Then Col1.AddString("Abschnitt nicht verwertbar: " & InsertSlash(.AP) & " - " & InsertSlash(.EP))
                End With
            Next

        End If


        If Col1.Count = 0 Then
            Col1 = Nothing
        Else
            Dim Typ As String = "Fehler"
            If Col1.ErrCode = 0 Then Typ = "Warnung"
            Col1.Name = Typ & " bei Auflösung der Hilfspunkstrecken."
        End If

        SelectHPStrecken = Col1

    End Function
    ''' <summary>
    ''' Walks forward from entry idx through every point whose ID ends in "9". Each step takes the
    ''' first active entry with the same Art_Msg that touches the current point but not the previous
    ''' one. If the start AP also ends in "9", the same walk runs backwards from AP. Example: with 0
    ''' = 101→209 and 1 = 209→301, starting at 0 gives indices [0,1], AP 101 and EP 301.
    ''' </summary>
    Private Function GetHPStrAbschnitt(ByVal idx As Integer,
                                       ByRef AbschnittAE As clsZWIRNHPStrecke) As clsErrCol
        'liefert von Index idx des Objektes (der Strecke)
        'einen Abschnitt mit Anfangs- und Endpunkt (AbschnittAE)
        Dim i, n, IdxAP As Integer
        Dim AbschnittAP, AbschnittEP As String
        Dim AltPunktAP, AltPunktEP As String
        Dim APU As String = ""
        Dim EPU As String = ""
        Dim pAbschnitt As New clsZWIRNHPStrecke
        Dim Abschnitt2 As clsZWIRNHPStrecke = Nothing
        Dim pStr As clsZWIRNHRStrecke
        GetHPStrAbschnitt = New clsErrCol(-2)

        '*** Suchen des Abschnitts in Rückrichtung
        With Me
            IdxAP = idx
            AltPunktAP = .Item(idx).AP
            AltPunktEP = .Item(idx).EP
            AbschnittAP = AltPunktAP
            AbschnittEP = AltPunktEP
            EPU = Right(AltPunktEP, 1)
            ' The start entry is always the first forward index, and n counts the forward entries.
            pAbschnitt.AddStr(idx)
            n = 1

            Try
                While EPU = "9"
                    pStr = .Item(idx)
                    ' SucheExStrecke rejects any entry touching the previous point, so the walk
                    ' never steps straight back along the entry it just used.
                    idx = SucheExStrecke(AltPunktEP, AltPunktAP, pStr.Hin.Hd.Art_Msg)
                    If idx >= 0 Then
                        pAbschnitt.AddStr(idx)
                        AltPunktAP = AltPunktEP
                        ' Entries may be stored in either direction, so the next point is
                        ' whichever end is not the shared point.
                        If .Item(idx).AP = AltPunktAP Then
                            AltPunktEP = .Item(idx).EP
                        Else
                            AltPunktEP = .Item(idx).AP
                        End If
                        EPU = Right(AltPunktEP, 1)
                        n = n + 1
                    Else
                        ' A gap is only a warning (code 0), and the chain then ends at the last
                        ' point reached.
                        GetHPStrAbschnitt.AddString("unvollständige Streckenverbindung: " & InsertSlash(AbschnittAP) & " - " & InsertSlash(AltPunktEP), 0)
                        Exit While
                    End If
                End While
            Catch ex As Exception
                GetHPStrAbschnitt.AddString("Fehler beim Suchen vom Anfangspunkt " & AbschnittAP & " aus: " & ex.Message, -1)
            End Try


            ' A chain with "7" at both ends is still built but produces a warning.
            If EPU = "7" And Right(AbschnittAP, 1) = "7" Then
                GetHPStrAbschnitt.AddString("unerlaubte Streckenverbindung: " & InsertSlash(AbschnittAP) & " - " & InsertSlash(AltPunktEP), 0)
            End If


            '*** Suchen des Abschnitts in Hinrichtung (am Anfangspunkt)

            Dim i2 As Integer = n
            ' The forward count has been saved in i2, so n can now count the backward steps.
            n = 0
            Dim AbschnittEP2 As String = AltPunktEP
            Dim AbschnittAP2 As String = AbschnittAP
            APU = Right(AbschnittAP, 1)
            pAbschnitt.AP = AbschnittAP2
            pAbschnitt.EP = AbschnittEP2
            idx = IdxAP

            ' The backward walk starts with the roles swapped: the current point is the original
            ' AP and the previous point is the original EP.
            If APU = "9" Then
                Abschnitt2 = New clsZWIRNHPStrecke
                pStr = Me.Item(idx)
                AltPunktAP = AbschnittEP
                AltPunktEP = AbschnittAP
                EPU = Right(AltPunktEP, 1)
                Try
                    While EPU = "9"
                        pStr = Me.Item(idx)
                        idx = Me.SucheExStrecke(AltPunktEP, AltPunktAP, pStr.Hin.Hd.Art_Msg)
                        If idx >= 0 Then
                            Abschnitt2.AddStr(idx)
                            AltPunktAP = AltPunktEP
                            If Me.Item(idx).AP = AltPunktAP Then
                                AltPunktEP = Me.Item(idx).EP
                            Else
                                AltPunktEP = Me.Item(idx).AP
                            End If
                            EPU = Right(AltPunktEP, 1)
                            n = n + 1
                        Else
                            GetHPStrAbschnitt.AddString("unvollständige Streckenverbindung: " & InsertSlash(pAbschnitt.AP) & " - " & InsertSlash(pAbschnitt.EP), 0)
                            Exit While
                        End If
                    End While
                Catch ex As Exception
                    GetHPStrAbschnitt.AddString("Fehler beim Suchen vom Endpunktpunkt " & AbschnittEP & " aus: " & ex.Message, -1)
                End Try
            End If

            ' Backward indices are added in reverse before the forward ones, so the list runs from
            ' the new start point to the end. Example: backward [5,4] and forward [0,1] give
            ' StrIdx [4,5,0,1].
            If n > 0 Then
                '**** Aufbau des Abschnittes ****
                For i = 0 To n - 1
                    AbschnittAE.StrIdx.Add(Abschnitt2.StrIdx.Item(n - 1 - i))
                Next i
                For i = 0 To i2 - 1
                    AbschnittAE.StrIdx.Add(pAbschnitt.StrIdx.Item(i))
                Next i
                ' After the backward walk, AltPunktEP holds the last point it reached, which
                ' becomes the chain start.
                AbschnittAE.AP = AltPunktEP
                AbschnittAE.EP = pAbschnitt.EP
            Else
                For i = 0 To i2 - 1
                    AbschnittAE.StrIdx.Add(pAbschnitt.StrIdx.Item(i))
                Next i
                AbschnittAE.AP = pAbschnitt.AP
                AbschnittAE.EP = pAbschnitt.EP
            End If
            ' The type of each end is the last character of its ID.
            AbschnittAE.APU = Right(AbschnittAE.AP, 1)
            AbschnittAE.EPU = Right(AbschnittAE.EP, 1)

            If GetHPStrAbschnitt.Count = 0 Then
                GetHPStrAbschnitt = Nothing
            Else
                Dim Typ As String = "Fehler"
                If GetHPStrAbschnitt.ErrCode = 0 Then Typ = "Warnung"
                GetHPStrAbschnitt.Name = Typ & " bei Ermittlung von Streckenabschnitten"
            End If
        End With

    End Function
    ''' <summary>
    ''' Returns the index of the first active entry touching A with no end at E, of any Art_Msg, or
    ''' -1 if there is none.
    ''' </summary>
    Private Function SucheExStrecke(ByVal A As String, ByVal E As String) As Integer
        'Suche nach einer Streckenauszurückgewiesen
        'APU, EPU enthält die PunktartIdentifikation
        'punktverbindung (AP->EP, EP->AP) = E - APU + A - EPU
        'wobei bei gefundener Verbindung Index der Strecke zurückgeliefert wird
        'sonst -1
        Dim i As Integer
        Dim pStr As clsZWIRNHRStrecke

        SucheExStrecke = -1
        For i = 0 To Me.Count - 1
            pStr = Me.Item(i)
            With pStr
                If (.AP = A Or .EP = A) And Not .NonAkt Then
                    If .AP <> E And .EP <> E Then
                        SucheExStrecke = i
                        Exit For
                    End If
                End If
            End With
        Next

    End Function
    ''' <summary>
    ''' Same search as the two-argument version, but it also requires Hin.Hd.Art_Msg to equal
    ''' ArtMess. Any entry with an end at E is rejected, not only the direct A–E entry.
    ''' </summary>
    Private Function SucheExStrecke(ByVal A As String, ByVal E As String, ByVal ArtMess As Integer) As Integer
        'Suche nach einer Strecke mit der AT ArtMess

        '*** Streckenverbindung (AP->EP, EP->AP) = E - APU + A - EPU ist zurückgewiesen
        'APU, EPU enthält die PunktartIdentifikation
        'wobei bei gefundener Verbindung Index der Strecke zurückgeliefert wird
        'sonst -1
        Dim i As Integer
        Dim pStr As clsZWIRNHRStrecke

        SucheExStrecke = -1

        For i = 0 To Me.Count - 1
            pStr = Me.Item(i)
            With pStr
                If .Hin.Hd.Art_Msg = ArtMess Then
                    If (.AP = A Or .EP = A) And Not .NonAkt Then
                        If .AP <> E And .EP <> E Then
                            SucheExStrecke = i
                            Exit For
                        End If
                    End If
                End If
            End With
        Next

    End Function
    ''' <summary>
    ''' Copies the end points, end types and index list into s. s.StrIdx is cleared first, so
    ''' earlier contents of s do not remain.
    ''' </summary>
    Private Sub AbschnittToHPSTRECKE(ByVal pAbschnitt As clsZWIRNAbschnitt,
                                     ByRef s As clsZWIRNHPStrecke)

        Dim i As Integer
        With pAbschnitt
            s.AP = .AP
            s.EP = .EP
            s.APU = .APU
            s.EPU = .EPU
            s.StrIdx.Clear()
            For i = 0 To .StrIdx.Count - 1
                s.StrIdx.Add(.StrIdx.Item(i))
            Next
        End With

    End Sub
    ''' <summary>
    ''' Marks every entry in the chain NonAkt. If an index fails, On Error jumps to the end, and
    ''' only the entries before that index stay marked.
    ''' </summary>
    Private Sub InAktivStrAbschnitt2(ByVal Abschnitt As clsZWIRNAbschnitt)
        'Strecken auf der gegebenen Linie aus den Streckenwerten ausblenden

        Dim i As Long
        Dim pStr As clsZWIRNHRStrecke

        On Error GoTo l0
        For i = 0 To Abschnitt.StrIdx.Count - 1
            pStr = Me.Item(Abschnitt.StrIdx.Item(i))
            pStr.NonAkt = True
        Next

l0:
    End Sub
    ''' <summary>
    ''' Resolves a chain that has an end of type 8 through node objects. The start node is AP if APU
    ''' is 8, otherwise EP. Neighbour nodes are collected in one or both directions, all nodes get
    ''' SetNonAkt, and BreakStreckenKnoten turns them into sections that are appended to
    ''' rHPStrecken.
    ''' </summary>
    Private Function SelectHPStrecke(ByVal Abschnitt1 As clsZWIRNAbschnitt,
                                     ByRef colAbschnitte As ArrayList,
                                     ByRef rHPStrecken As ArrayList) As clsErrCol

        Dim pKnoten As clsZWIRNKnoten
        Dim pAbschnitt As clsZWIRNAbschnitt
        Dim AbschnittNonAkt As String
        Dim PNonAkt2 As String
        Dim ColKnoten2 As New ArrayList
        Dim colAbschnitte2 As New ArrayList
        Dim pHpstrecke As clsZWIRNHPStrecke

        SelectHPStrecke = Nothing

        On Error GoTo l0
        pKnoten = New clsZWIRNKnoten

        'Aufsammeln von angrenzenden Abschnitten in Hin- und Rückrichtung
        If Abschnitt1.APU = 8 Then
            AbschnittNonAkt = Abschnitt1.AP
        Else
            AbschnittNonAkt = Abschnitt1.EP
        End If
        If GetKnoten(AbschnittNonAkt, pKnoten, colAbschnitte) < 0 Then
            SelectHPStrecke = New clsErrCol("Zum Knotenpunkt " & AbschnittNonAkt & " kann kein (weiterer) Abschnitt ermittelt werden")
            Exit Function
        ElseIf Not pKnoten.pAbschnitt81 Is Nothing Then
            Dim Knotenliste1 As New ArrayList
            Dim Knotenliste2 As New ArrayList
            Knotenliste1.Add(pKnoten)
            ' The other end of the attached section is the point where the neighbour walk
            ' continues.
            If CType(pKnoten.pAbschnitt8, clsZWIRNAbschnitt).AP = AbschnittNonAkt Then
                PNonAkt2 = CType(pKnoten.pAbschnitt8, clsZWIRNAbschnitt).EP
            Else
                PNonAkt2 = CType(pKnoten.pAbschnitt8, clsZWIRNAbschnitt).AP
            End If
            GetNachbarKnoten(AbschnittNonAkt, PNonAkt2, Knotenliste1, colAbschnitte)

            If CType(pKnoten.pAbschnitt81, clsZWIRNAbschnitt).AP = AbschnittNonAkt Then
                PNonAkt2 = CType(pKnoten.pAbschnitt81, clsZWIRNAbschnitt).EP
            Else
                PNonAkt2 = CType(pKnoten.pAbschnitt81, clsZWIRNAbschnitt).AP
            End If
            GetNachbarKnoten(AbschnittNonAkt, PNonAkt2, Knotenliste2, colAbschnitte)
            ' The first list is added in reverse. With Knotenliste1 = [K0,K1,K2] and Knotenliste2
            ' = [K3,K4], ColKnoten2 becomes [K2,K1,K0,K3,K4], with the start node K0 in the
            ' middle.
            Dim idx1 As Integer = Knotenliste1.Count
            For i As Integer = 0 To Knotenliste1.Count - 1
                pKnoten = Knotenliste1.Item(idx1 - 1 - i)
                ColKnoten2.Add(pKnoten)
            Next
            For Each pKnoten In Knotenliste2
                ColKnoten2.Add(pKnoten)
            Next

        ElseIf Not pKnoten.pAbschnitt8 Is Nothing Then
            ColKnoten2.Add(pKnoten)
            If CType(pKnoten.pAbschnitt8, clsZWIRNAbschnitt).AP = AbschnittNonAkt Then
                PNonAkt2 = CType(pKnoten.pAbschnitt8, clsZWIRNAbschnitt).EP
            Else
                PNonAkt2 = CType(pKnoten.pAbschnitt8, clsZWIRNAbschnitt).AP
            End If
            GetNachbarKnoten(AbschnittNonAkt, PNonAkt2, ColKnoten2, colAbschnitte)

        Else
            '*** EP oder AP ist ein Knotenpunkt ***
            ColKnoten2.Add(pKnoten)

        End If

        If ColKnoten2.Count > 0 Then
            'Nachbarstrecken als nichtakt kennzeichnen
            For Each pKnoten In ColKnoten2
                pKnoten.SetNonAkt()
            Next

            'gefundene Knotendaten zu Abschnitt auflösen
            SelectHPStrecke = BreakStreckenKnoten(ColKnoten2, colAbschnitte2)
            If SelectHPStrecke Is Nothing Then
                If colAbschnitte2.Count > 0 Then
                    'neue Hilfspunktstrecke anlegen
                    For Each pAbschnitt In colAbschnitte2
                        pHpstrecke = New clsZWIRNHPStrecke
                        AbschnittToHPSTRECKE(pAbschnitt, pHpstrecke)
                        rHPStrecken.Add(pHpstrecke)
                    Next
                Else
                    SelectHPStrecke = New clsErrCol("Es konnten keine vollständigen Abschnitte zu den Knotenpunkten gebildet werden")
                End If
            End If
            ' This exit keeps the normal path from falling into the l0 handler, which would
            ' replace the result with the generic error.
            Exit Function
        End If

l0:
        SelectHPStrecke = New clsErrCol("Allgemeiner Fehler in Funktion SelectHPStrecke")

    End Function
    ''' <summary>
    ''' Sorts by the string key AP_EP_index. The index suffix keeps keys unique, so equal AP/EP
    ''' pairs do not make SortedList.Add throw. Keys compare as strings, so for one pair the entry
    ''' at index 10 sorts before the one at index 2. The result shares the same entry objects.
    ''' </summary>
    Function GetStreckenSorted() As clsZWIRNHRStrecken

        Dim i As Integer
        Dim ColLi As New SortedList
        Dim Str1 As clsZWIRNHRStrecke
        GetStreckenSorted = New clsZWIRNHRStrecken

        For i = 0 To Me.Count - 1
            Str1 = Me.Item(i)
            ColLi.Add(Str1.AP & "_" & Str1.EP & "_" & CStr(i), Str1)
        Next

        For i = 0 To ColLi.Count - 1
            Str1 = ColLi.GetByIndex(i)
            GetStreckenSorted.Add(Str1)
        Next

    End Function
    ''' <summary>
    ''' Selects by the forward measurement's LinieS and returns Nothing rather than an empty
    ''' collection when none match.
    ''' </summary>
    Function GetStreckenByNrLinie(ByVal NrLinie As String) As clsZWIRNHRStrecken

        Dim pStr As clsZWIRNHRStrecke
        Dim i As Integer

        GetStreckenByNrLinie = New clsZWIRNHRStrecken
        With Me
            For i = 0 To .Count - 1
                pStr = .Item(i)
                If pStr.Hin.LinieS = NrLinie Then GetStreckenByNrLinie.Add(pStr)
            Next
        End With

        If GetStreckenByNrLinie.Count = 0 Then GetStreckenByNrLinie = Nothing

    End Function
    ''' <summary>
    ''' Collects only the forward halves and returns Nothing for an empty list.
    ''' </summary>
    Function GetStreckenHin() As clsZWIRNStrecken

        Dim pStr As clsZWIRNHRStrecke
        Dim i As Integer

        GetStreckenHin = New clsZWIRNStrecken
        With Me
            For i = 0 To .Count - 1
                pStr = .Item(i)
                GetStreckenHin.Add(pStr.Hin)
            Next
        End With

        If GetStreckenHin.Count = 0 Then GetStreckenHin = Nothing

    End Function
    ''' <summary>
    ''' Averages the midpoints of the entries whose Hin.GetMittelpunkt returns True. When none do,
    ''' ym and xm keep their incoming values.
    ''' </summary>
    Sub GetMittelpunkt(ByRef ym As Double, ByRef xm As Double)

        Dim col As New clsZWIRNHRStrecken
        Dim i As Integer
        Dim ysum, xsum As Double
        Dim anz As Integer = 0
        Dim ym1, xm1 As Double

        If Me.Count > 0 Then
            For i = 0 To Me.Count - 1
                If CType(Me.Item(i), clsZWIRNHRStrecke).Hin.GetMittelpunkt(ym1, xm1) Then
                    ysum = ysum + ym1
                    xsum = xsum + xm1
                    anz = anz + 1
                End If
            Next
            If anz > 0 Then
                ym = ysum / anz
                xm = xsum / anz
            End If
        End If

    End Sub
    ''' <summary>
    ''' Uses IdxOrdFehlergrenze for every entry when it is 0 or more, otherwise each forward
    ''' measurement's Genau. Weg is passed divided by 1000, and both results are stored multiplied
    ''' by 10.
    ''' </summary>
    Sub BerechneZulWidersprueche(ByVal Land As Long, ByVal IdxOrdFehlergrenze As Integer)
        Dim i, j As Integer
        Dim pStr As clsZWIRNHRStrecke
        Dim ZulUngH, ZulUngV As Double
        Dim ZulRundSollNo As Integer

        For i = 0 To Me.Count - 1
            pStr = Me.Item(i)
            If IdxOrdFehlergrenze >= 0 Then
                j = IdxOrdFehlergrenze
            Else
                j = pStr.Hin.Genau
            End If
            ZulWiderspruchStrecke(Land, j, pStr.Weg / 1000, ZulUngV, _
                                       ZulUngH, ZulRundSollNo)
            pStr.ErlDiffdHO = ZulUngH * 10
            pStr.ErlDiffdHU = ZulUngV * 10
            ' Any nonzero ZulRundSollNo sets ErlDiffNo to True.
            If ZulRundSollNo = 0 Then
                pStr.ErlDiffNo = False
            Else
                pStr.ErlDiffNo = True
            End If
        Next

    End Sub
    ''' <summary>
    ''' Delegates to each entry in list order. An exception ends the loop; entries before it keep
    ''' their new values, and the message is not passed to the caller.
    ''' </summary>
    Sub BerechneDHmitVerb(ByVal rKorrStaende As clsNivKorrstaende, _
                          ByVal IdxKorrStandUr As Integer)

        Dim i As Integer
        Dim pStrecke As clsZWIRNHRStrecke

        Try
            For i = 0 To Count - 1
                pStrecke = Me.Item(i)
                pStrecke.BerechneDHmitVerb(rKorrStaende, IdxKorrStandUr)
            Next
        Catch ex As Exception
            Dim s As String = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' Links both end points of every forward and return half to rows in Punktdaten. A missing
    ''' point gives a code 0 warning, and the property is still set to the lookup result. The title
    ''' is "Fehler" only when ErrCode is -1.
    ''' </summary>
    Function AttachPunktdaten(ByVal Punktdaten As clsZWIRNPunktdaten) As clsErrCol

        Dim i As Integer
        Dim pStrHR As clsZWIRNHRStrecke
        Dim pStrHin, pStrRueck As clsZWIRNStrecke

        Dim pPunkt As clsZWIRNPunkt
        AttachPunktdaten = New clsErrCol
        Try
            For i = 0 To Me.Count - 1
                pStrHR = Me.Item(i)
                pStrHin = pStrHR.Hin
                pPunkt = Punktdaten(pStrHin.AP)
                If pPunkt Is Nothing Then
                    AttachPunktdaten.AddString("Keine Punktdaten zu " & pStrHin.AP & " gefunden", 0)
                End If
                pStrHin.PunktA = pPunkt
                pPunkt = Punktdaten(pStrHin.EP)
                If pPunkt Is Nothing Then
                    AttachPunktdaten.AddString("Keine Punktdaten zu " & pStrHin.EP & " gefunden", 0)
                End If
                pStrHin.PunktE = pPunkt

                pStrRueck = pStrHR.Rueck
                If Not pStrRueck Is Nothing Then
                    pPunkt = Punktdaten(pStrRueck.AP)
                    If pPunkt Is Nothing Then
                        AttachPunktdaten.AddString("Keine Punktdaten zu " & pStrRueck.AP & " gefunden", 0)
                    End If
                    pStrRueck.PunktA = pPunkt
                    pPunkt = Punktdaten(pStrRueck.EP)
                    If pPunkt Is Nothing Then
                        AttachPunktdaten.AddString("Keine Punktdaten zu " & pStrRueck.EP & " gefunden", 0)
                    End If
                    pStrRueck.PunktE = pPunkt
                End If


            Next
        Catch ex As Exception
            AttachPunktdaten.AddString("Allgemeiner Fehler: " & ex.Message)
        End Try

        If AttachPunktdaten.Count = 0 Then
            AttachPunktdaten = Nothing
        ElseIf AttachPunktdaten.ErrCode = -1 Then
            AttachPunktdaten.Name = "Fehler bei der Zuordnung von Punktdaten zu den HR-Streckenendpunkten"
        Else 's_Warn
            AttachPunktdaten.Name = "Warnungen bei der Zuordnung von Punktdaten zu den HR-Streckenendpunkten"
        End If


    End Function

    ''' <summary>
    ''' Sums Weg over the list entries named by the chain's indices; an empty chain gives 0.
    ''' </summary>
    Function BerechneWeg(ByVal rAbschnitt As clsZWIRNAbschnitt) As Double

        Dim i, j As Integer
        Dim pStr As clsZWIRNHRStrecke

        For i = 0 To rAbschnitt.StrIdx.Count - 1
            j = rAbschnitt.StrIdx(i)
            pStr = Me.Item(j)
            BerechneWeg += pStr.Weg
        Next

        Return BerechneWeg

    End Function
    ''' <summary>
    ''' Sums the chain totals of all sections in the line.
    ''' </summary>
    Function BerechneWeg(ByVal rAbschnitte As clsZWIRNLinienabschnitte) As Double

        Dim i As Integer
        Dim pAbschnitt As clsZWIRNAbschnitt

        For i = 0 To rAbschnitte.Count - 1
            pAbschnitt = rAbschnitte.Item(i)
            BerechneWeg += BerechneWeg(pAbschnitt)
        Next

        Return BerechneWeg

    End Function
    ''' <summary>
    ''' Sections with an end of type "7" are left out. In the first pass, for each line with no end
    ''' of type 8 and more than one section, missing section end points are placed on the straight
    ''' line between the line's known end points. In the second pass, missing inner points of each
    ''' multi-entry section are placed along the section's own direction. New points go into
    ''' rPunktdaten, so later lookups, including the second pass, find them.
    ''' </summary>
    Function BerechneHPKoordinaten(ByVal rHPAbschnitte As clsZWIRNAbschnitte, _
                                   ByVal rPunktdaten As clsZWIRNPunktdaten) As clsErrCol

        Dim i, j, k As Integer
        Dim rE As clsZWIRNPunkt
        Dim PunktA, PunktE As clsZWIRNPunkt
        Dim ColLinAbschnitte As ArrayList
        Dim ColHPAbschnitte As clsZWIRNLinienabschnitte
        Dim Richtung As Double
        Dim deltaYx, deltaXx As Double
        Dim deltaY, Faktor As Double
        Dim Wegy, Wegx As Double
        Dim Abschnitt As clsZWIRNAbschnitt
        Dim pStr As clsZWIRNHRStrecke
        Dim rAP, rEP, rBez1 As String
        Dim sPunkt As clsZWIRNPunkt
        Dim FatError As Boolean = False
        BerechneHPKoordinaten = Nothing

        BerechneHPKoordinaten = New clsErrCol

        If rPunktdaten Is Nothing Then
            BerechneHPKoordinaten.AddString("Keine Punktdaten für die Berechnung von Hilfspunkten vorhanden", 0)
            GoTo untBerechneHPKoor
        End If

        Try
            Dim colAb As New clsZWIRNAbschnitte
            For i = 0 To rHPAbschnitte.Count - 1
                Abschnitt = rHPAbschnitte.Item(i)
                If Not Abschnitt.APU = "7" And Not Abschnitt.EPU = "7" Then
                    colAb.Add(Abschnitt)
                End If
            Next

            ColLinAbschnitte = colAb.GetLinienabschnitte
        Catch ex As Exception
            BerechneHPKoordinaten.AddString("allgemeiner Fehler bei der Ermittlung der Linienabschnitte: " & ex.Message)
            GoTo untBerechneHPKoor
        End Try

        Try
            'Punktknoten bei HP-Abschnitten vom Typ 8xy8
            For i = 0 To ColLinAbschnitte.Count - 1
                ColHPAbschnitte = ColLinAbschnitte.Item(i)
                FatError = False
                If Not ColHPAbschnitte.APU = 8 And Not ColHPAbschnitte.EPU = 8 Then
                    If ColHPAbschnitte.Count > 1 Then
                        PunktA = rPunktdaten(ColHPAbschnitte.AP)
                        If PunktA Is Nothing Then
                            BerechneHPKoordinaten.AddString("Anfangspunkt " & ColHPAbschnitte.AP & " der Teillinie ohne Koordinaten", 0)
                            FatError = True
                        End If
                        PunktE = rPunktdaten(ColHPAbschnitte.EP)
                        If PunktE Is Nothing Then
                            BerechneHPKoordinaten.AddString("Endpunkt " & ColHPAbschnitte.EP & " der Teillinie ohne Koordinaten", 0)
                            FatError = True
                        End If
                        If Not FatError Then
                            Richtung = GetRichtung(PunktA.YM, PunktA.XM, PunktE.YM, PunktE.XM)
                            deltaYx = PunktE.YM - PunktA.YM
                            deltaXx = PunktE.XM - PunktA.XM
                            Wegx = Sqrt(deltaYx * deltaYx + deltaXx * deltaXx)

                            ' Faktor is the measured length divided by the straight distance.
                            ' Example: 330 measured over a 300 straight distance gives 1.1, so a
                            ' section with Weg 110 moves 100 along the line.
                            Faktor = Me.BerechneWeg(ColHPAbschnitte) / Wegx
                            ' Dividing by 180/π turns the direction into radians for Sin and Cos.
                            Richtung = Richtung / 57.29577951308232
                            sPunkt = PunktA
                            rAP = ColHPAbschnitte.AP
                            For k = 0 To ColHPAbschnitte.Count - 1
                                Abschnitt = ColHPAbschnitte.Item(k)
                                ' Sections may be stored in either direction, so the far end is
                                ' whichever end is not the current point.
                                If Abschnitt.AP = rAP Then
                                    rEP = Abschnitt.EP
                                    rBez1 = Abschnitt.EPU
                                    rE = rPunktdaten(rEP)
                                Else
                                    rEP = Abschnitt.AP
                                    rBez1 = Abschnitt.APU
                                    rE = rPunktdaten(rEP)
                                End If

                                ' Existing points are kept, and the walk continues from them, so
                                ' offsets restart at each known point. The direction always stays
                                ' the one from A to E.
                                If rE Is Nothing Then
                                    deltaY = Me.BerechneWeg(Abschnitt) / Faktor
                                    deltaYx = deltaY * Sin(Richtung)
                                    deltaXx = deltaY * Cos(Richtung)
                                    ' Wegx receives the new Y value and Wegy the new X value.
                                    Wegx = sPunkt.YM + deltaYx
                                    Wegy = sPunkt.XM + deltaXx

                                    rE = New clsZWIRNPunkt
                                    rE.YStr = Format2(Wegx, "#######0")
                                    rE.XStr = Format2(Wegy, "######0")
                                    rE.Name = "Hilfspunkt Typ " & rBez1
                                    rE.PKZ = rEP

                                    ' Adding the point here makes it the start point for the next
                                    ' step and visible to the second pass.
                                    rPunktdaten.Add(rEP, rE)
                                End If
                                rAP = rEP
                                sPunkt = rE
                            Next k
                        End If

                    End If

                End If


            Next i

        Catch ex As Exception
            BerechneHPKoordinaten.AddString("allgemeiner Fehler bei der Berechnung der Knotenhilfspunkte (8er): " & ex.Message)
        End Try

        Try


            For i = 0 To ColLinAbschnitte.Count - 1
                ColHPAbschnitte = ColLinAbschnitte.Item(i)
                For j = 0 To ColHPAbschnitte.Count - 1
                    Abschnitt = ColHPAbschnitte.Item(j)
                    ' Only sections of more than one entry have inner points to place.
                    If Abschnitt.StrIdx.Count > 1 Then
                        FatError = False
                        PunktA = rPunktdaten(Abschnitt.AP)
                        If PunktA Is Nothing Then
                            BerechneHPKoordinaten.AddString("Anfangspunkt " & Abschnitt.AP & " des Abschnittes ohne Koordinaten", 0)
                            FatError = True
                        End If
                        PunktE = rPunktdaten(Abschnitt.EP)
                        If PunktE Is Nothing Then
                            BerechneHPKoordinaten.AddString("Endpunkt " & Abschnitt.EP & " des Abschnittes ohne Koordinaten", 0)
                            FatError = True
                        End If
                        ' A missing end coordinate skips only this section.
                        If FatError Then Continue For 'zum nächsten Abschnitt gehen 
                        Richtung = GetRichtung(PunktA.YM, PunktA.XM, PunktE.YM, PunktE.XM) / 57.29577951308232
                        sPunkt = PunktA
                        rAP = Abschnitt.AP
                        For k = 0 To Abschnitt.StrIdx.Count - 1
                            pStr = Me.Item(Abschnitt.StrIdx(k))
                            If pStr.AP = rAP Then
                                rEP = pStr.EP
                                rBez1 = pStr.EPU
                                rE = rPunktdaten(pStr.EP)
                            Else
                                rEP = pStr.AP
                                rBez1 = pStr.APU
                                rE = rPunktdaten(pStr.AP)
                            End If

                            If rE Is Nothing Then
                                'neuer Hilfspunkt
                                deltaY = pStr.Weg
                                deltaYx = deltaY * Sin(Richtung)
                                deltaXx = deltaY * Cos(Richtung)
                                Wegx = sPunkt.YM + deltaYx
                                Wegy = sPunkt.XM + deltaXx

                                rE = New clsZWIRNPunkt
                                rE.YStr = Format2(Wegx, "#######0")
                                rE.XStr = Format2(Wegy, "######0")
                                rE.Name = "Hilfspunkt Typ " & rBez1
                                rE.PKZ = rEP

                                rPunktdaten.Add(rEP, rE)

                            End If
                            sPunkt = rE
                            rAP = rEP 'für nächste iteration
                        Next k

                    End If
                Next j
            Next i
        Catch ex As Exception
            BerechneHPKoordinaten.AddString("allgemeiner Fehler bei der Berechnung der Knotenhilfspunkte (8er): " & ex.Message)
        End Try

' Reached both through the GoTo jumps and by normal flow. The title is "Fehler" only when ErrCode
' is -1.
untBerechneHPKoor:
        If BerechneHPKoordinaten.Count = 0 Then
            BerechneHPKoordinaten = Nothing
        ElseIf BerechneHPKoordinaten.ErrCode = -1 Then
            BerechneHPKoordinaten.Name = "Fehler bei der Berechnung von Hilfspunktkoordinaten"
        Else 's_Warn
            BerechneHPKoordinaten.Name = "Warnungen bei der Berechnung von Hilfspunktkoordinaten"
        End If
    End Function
    ''' <summary>
    ''' Puts "/" before the last character: "12345679" becomes "1234567/9". Strings of length 0 or 1
    ''' are returned unchanged.
    ''' </summary>
    Private Function InsertSlash(ByVal str As String) As String

        Dim n As Integer
        On Error GoTo l0

        n = Len(str)
        If n > 1 Then
            InsertSlash = Left(str, n - 1) & "/" & Right(str, 1)
        Else
            InsertSlash = str
        End If
l0:

    End Function
    ''' <summary>
    ''' Returns the entry whose forward measurement has the smallest GetAbstand value that is 0 or
    ''' more and strictly below AbstandMax. Negative distances are ignored, and on a tie the earlier
    ''' entry is kept. Returns Nothing when no entry qualifies or the list is empty.
    ''' </summary>
    Function FindNearestStrecke(ByVal Y As Double, ByVal x As Double, ByVal AbstandMax As Double) As clsZWIRNHRStrecke

        Dim i As Long
        Dim pStr As clsZWIRNHRStrecke
        Dim Abstand As Double
        Dim AbstandN As Double
        Dim pStrN As clsZWIRNHRStrecke = Nothing
        AbstandN = AbstandMax

        If Me.Count > 0 Then

            For i = 0 To Me.Count - 1
                pStr = Me.Item(i)
                Abstand = pStr.Hin.GetAbstand(Y, x)
                If Abstand >= 0 AndAlso Abstand < AbstandN Then
                    AbstandN = Abstand
                    pStrN = pStr
                End If
            Next

            Return pStrN
        End If

    End Function
End Class
