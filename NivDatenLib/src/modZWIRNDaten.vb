' Treats a list of clsZWIRNAbschnitt sections as a graph of points. A scan finds the next active
' section touching a point, GetKnoten gathers those sections into a clsZWIRNKnoten, and
' GetNachbarKnoten walks from node to node, pushing each node onto a stack. BreakStreckenKnoten
' then reads that stack in order, joins the nodes' sections with Cat into new sections, and
' reports the first failure as a clsErrCol. MakeProtHeaderdaten separately builds protocol header
' lines from a clsZWIRNStrecken and clsNivSchlTab lookups. No module state is kept; all data flows
' through arguments.
Imports PelroRix

Public Module modZWIRNDaten
    ''' <summary>
    ''' Each value is the constant's name without the KEYZD_ prefix, except ZEIT(B), H/R/ABBR and
    ''' LINIE(S). None of these constants is read by the functions in this module.
    ''' </summary>
    Public Const KEYZD_VERSION As String = "VERSION"
    Public Const KEYZD_ARB_NR As String = "ARB_NR"
    Public Const KEYZD_DATUM As String = "DATUM"
    Public Const KEYZD_ZEIT_B As String = "ZEIT(B)"
    Public Const KEYZD_LA_STAND As String = "LA_STAND"
    Public Const KEYZD_LA_TEIL As String = "LA_TEIL"
    Public Const KEYZD_HRABBR As String = "H/R/ABBR"
    Public Const KEYZD_LU_TEMP As String = "LU_TEMP"
    Public Const KEYZD_ANZ_AUFST As String = "ANZ_AUFST"
    Public Const KEYZD_STRECKE As String = "STRECKE"
    Public Const KEYZD_STPKT As String = "STPKT"
    Public Const KEYZD_BEDECK As String = "BEDECK"
    Public Const KEYZD_P_ANF As String = "P_ANF"
    Public Const KEYZD_P_END As String = "P_END"
    Public Const KEYZD_LINIE_S As String = "LINIE(S)"
    Public Const KEYZD_VERKEHR As String = "VERKEHR"
    Public Const KEYZD_LA_UNTER As String = "LA_UNTER"
    Public Const KEYZD_ART_MSG As String = "ART_MSG"
    Public Const KEYZD_INSTR As String = "INSTR"
    Public Const KEYZD_LATTEN As String = "LATTEN"
    Public Const KEYZD_BEOB As String = "BEOB"
    Public Const KEYZD_GENAU As String = "GENAU"
    Public Const KEYZD_ABLFOLGE As String = "ABLFOLGE"
    Public Const KEYZD_WIND As String = "WIND"
    Public Const KEYZD_LU_FEUCHT As String = "LU_FEUCHT"
    Public Const KEYZD_BODEN As String = "BODEN"
    Public Const KEYZD_BESOND As String = "BESOND"
    Public Const KEYZD_ZW As String = "ZW"
    Public Const KEYZD_R1 As String = "R1"
    Public Const KEYZD_R2 As String = "R2"
    Public Const KEYZD_V1 As String = "V1"
    Public Const KEYZD_V2 As String = "V2"

    ''' <summary>
    ''' Follows a chain of nodes that starts at PKZNeu, entered from PKZOld. Each node built by
    ''' GetKnoten is appended to stack, GetNextPKZ(PKZOld) gives the next point, and the current
    ''' node's PKZ becomes the point just left. The walk stops when GetNextPKZ returns an empty
    ''' string or GetKnoten returns -1. If the first GetKnoten fails, nothing is added. stack is
    ''' only appended to, never cleared.
    ''' </summary>
    Public Sub GetNachbarKnoten(ByVal PKZOld As String, ByVal PKZNeu As String, ByRef stack As ArrayList, ByRef colAbschnitte As ArrayList)
        Dim pKnoten As New clsZWIRNKnoten
        If GetKnoten(PKZNeu, pKnoten, colAbschnitte) >= 0 Then
            While True
                stack.Add(pKnoten)
                PKZNeu = pKnoten.GetNextPKZ(PKZOld)
                If PKZNeu = "" Then Exit While
                PKZOld = pKnoten.PKZ
                ' A fresh node is needed for each step because the previous one is already stored
                ' in stack, and GetKnoten writes PKZ and sections into the object it is given.
                pKnoten = New clsZWIRNKnoten
                If GetKnoten(PKZNeu, pKnoten, colAbschnitte) < 0 Then Exit While
            End While
        End If
    End Sub

    '--- functions without a class
    Public Function GetKnoten(ByVal PKZ As String, ByRef Knoten As clsZWIRNKnoten, ByRef colAbschnitte As ArrayList) As Long
        ' Fills Knoten with the active sections that have PKZ as an endpoint, scanning
        ' colAbschnitte in order until the node reports IsKomplete or no match is left. The result
        ' is the value of the last AddAbschnitt call. If the node ends without pAbschnitt7, or any
        ' runtime error occurs, the caller's Knoten is set to Nothing and -1 is returned.
        Dim pos As Long
        Dim pAbschnitt As clsZWIRNAbschnitt = Nothing
        On Error GoTo L0
        Knoten.PKZ = PKZ
        For pos = 0 To colAbschnitte.Count - 1
            If Knoten.IsKomplete Then Exit For
            ' The index of the match is written back into the loop variable, so Next resumes the
            ' scan at the entry after it. Passing "" as the excluded point skips only sections
            ' that have an empty endpoint.
            pos = SuchePAbschnitt2(colAbschnitte, pos, PKZ, "", pAbschnitt)
            If pos < 0 Then Exit For
            GetKnoten = Knoten.AddAbschnitt(pAbschnitt)
        Next
        ' A node without pAbschnitt7 counts as not found: execution falls through into L0.
        If Not Knoten.pAbschnitt7 Is Nothing Then Exit Function
L0:
        Knoten = Nothing
        GetKnoten = -1
    End Function

    ''' <summary>
    ''' Returns the index of the first entry at or after posStart that is not NonAkt, has A as its
    ''' AP or EP, and has E as neither endpoint; Abschnitt then holds that entry. If there is no
    ''' match, or any error occurs, the result is -1 and Abschnitt is not reset.
    ''' </summary>
    Private Function SuchePAbschnitt2(ByVal colAbschnitte As ArrayList, ByVal posStart As Long, ByVal A As String, ByVal E As String, ByRef Abschnitt As clsZWIRNAbschnitt) As Long
        Dim ok As Boolean
        On Error GoTo L0
        If posStart <= colAbschnitte.Count Then
            For pos As Long = posStart To colAbschnitte.Count
                Abschnitt = colAbschnitte(pos)
                If Not Abschnitt.NonAkt Then
                    ' Example: with A = "P2" and E = "", a section from P1 to P2 matches. With E =
                    ' "P1" the same section is skipped, because P1 is the excluded point.
                    If Abschnitt.AP = A Or Abschnitt.EP = A Then
                        If Abschnitt.AP <> E And Abschnitt.EP <> E Then
                            SuchePAbschnitt2 = pos
                            ok = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        If ok Then Exit Function
L0:
        SuchePAbschnitt2 = -1
    End Function

    ''' <summary>
    ''' Turns the node chain in stack, such as the one filled by GetNachbarKnoten, into joined
    ''' sections appended to colNewAbschnitte. It returns Nothing on success. The first non-Nothing
    ''' clsErrCol from Cat, or one wrapping an exception, stops the work, and sections added before
    ''' that stay in colNewAbschnitte. An empty stack adds nothing and returns Nothing.
    ''' </summary>
    Public Function BreakStreckenKnoten(ByVal stack As ArrayList, ByRef colNewAbschnitte As ArrayList) As clsErrCol
        Dim p1 As clsZWIRNKnoten
        Dim pos As Long
        Dim pAbschnitt As New clsZWIRNAbschnitt

        Try
            'Nur Knotenpunkte - Keine Haltepunkte
            If stack.Count = 0 Then
                pAbschnitt = Nothing
                Exit Try
            End If

            'Immer den Oberknoten nehmen
            pos = 0
            p1 = stack.Item(pos)
            ' The first node's pAbschnitt1, if present, becomes a section of its own, with the
            ' first node's pAbschnitt7 concatenated onto it.
            If Not p1.pAbschnitt1 Is Nothing Then
                '--- der muss nach oben angebunden werden.
                pAbschnitt = p1.pAbschnitt1.Clone()
                BreakStreckenKnoten = pAbschnitt.Cat(p1.pAbschnitt7)
                If Not BreakStreckenKnoten Is Nothing Then Exit Try
                colNewAbschnitte.Add(pAbschnitt)
            End If

            '--- Abschnitt aus der fiktiven Masche anfügen?
            If Not p1.pAbschnitt11 Is Nothing Then
                pAbschnitt = p1.pAbschnitt7.Clone()
                BreakStreckenKnoten = pAbschnitt.Cat(p1.pAbschnitt11)
                If Not BreakStreckenKnoten Is Nothing Then Exit Try
                colNewAbschnitte.Add(pAbschnitt)
            Else
                '--- Verbindung erzeugen, über alle Knoten

                While Not (p1.pAbschnitt8 Is Nothing And p1.pAbschnitt81 Is Nothing) _
                        AndAlso pos < stack.Count - 1

                    ' The loop runs while the current node has pAbschnitt8 or pAbschnitt81 and
                    ' another node follows. Each pass joins the current node's pAbschnitt7, the
                    ' next node's connecting section and the next node's pAbschnitt7, so n nodes
                    ' yield at most n-1 sections here.
                    pAbschnitt = p1.pAbschnitt7.Clone()

                    ' Advancing before reading the item makes p1 the next node, and the While
                    ' condition tests that node's links on the following pass.
                    pos = pos + 1

                    p1 = stack.Item(pos)

                    ' pAbschnitt8 is used when it shares an endpoint with the section built so
                    ' far; otherwise pAbschnitt81 is used without that check. For example, a clone
                    ' from P1 to P2 and a pAbschnitt8 from P2 to P3 share P2, so pAbschnitt8 is
                    ' appended.
                    If pAbschnitt.AP = p1.pAbschnitt8.AP Or pAbschnitt.AP = p1.pAbschnitt8.EP Or _
                       pAbschnitt.EP = p1.pAbschnitt8.AP Or pAbschnitt.EP = p1.pAbschnitt8.EP Then
                        BreakStreckenKnoten = pAbschnitt.Cat(p1.pAbschnitt8)
                    Else
                        BreakStreckenKnoten = pAbschnitt.Cat(p1.pAbschnitt81)
                    End If
                    If Not BreakStreckenKnoten Is Nothing Then Exit Try

                    '--- Abschnitt anfügen
                    BreakStreckenKnoten = pAbschnitt.Cat(p1.pAbschnitt7)
                    If Not BreakStreckenKnoten Is Nothing Then Exit Try
                    colNewAbschnitte.Add(pAbschnitt)
                End While

                ' The last node reached gets its pAbschnitt7 joined with its pAbschnitt1 as one
                ' more section, matching the handling of pAbschnitt1 at the start.
                If Not p1.pAbschnitt1 Is Nothing Then
                    pAbschnitt = p1.pAbschnitt7.Clone()
                    BreakStreckenKnoten = pAbschnitt.Cat(p1.pAbschnitt1)
                    If Not BreakStreckenKnoten Is Nothing Then Exit Try
                    colNewAbschnitte.Add(pAbschnitt)
                End If

            End If

        Catch ex As Exception
            ' Any exception is returned as a clsErrCol built from its message instead of
            ' propagating to the caller.
            BreakStreckenKnoten = New clsErrCol(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the protocol header as a list of strings, with each unindented heading followed by
    ''' value lines indented by two spaces. Lists come from rStrecken, and rSchlTab turns observer,
    ''' station, instrument and rod numbers into text. The per-observer blocks follow the order of
    ''' the SortedList from GetListBeobachter and repeat the observer text on every line.
    ''' </summary>
    Public Function MakeProtHeaderdaten(ByVal rStrecken As clsZWIRNStrecken, _
                                        ByVal rSchlTab As clsNivSchlTab, ByVal FlgLinie As Boolean) As ArrayList
        Dim col As Collections.ArrayList
        Dim listBeob As Collections.SortedList
        Dim list As Collections.SortedList
        Dim i As Integer
        Dim j As Integer
        Dim str As String
        Dim str1 As String
        Dim intMin As Integer
        Dim intMax As Integer
        Dim beob As Integer
        Dim stelle As String
        Dim instr As Integer
        Dim latte As Integer
        Dim nr As String
        Dim typ As String
        Dim latte1 As String
        Dim latte2 As String
        Dim int1LatTyp As Integer
        Dim typNr As Integer
        Dim s As String
        Dim intMinDatum As Integer
        Dim intMaxDatum As Integer
        Dim intLinie As Integer
        Dim strLinie As String

        col = New ArrayList
        col.Add("Arbeitsnummer(n):")

        list = rStrecken.GetListArbeitsnummern
        str = ""
        ' Each value is followed by a space, so the line keeps a trailing blank. An empty list
        ' gives a line of just two spaces.
        For i = 0 To list.Count - 1
            str = str & list.GetByIndex(i) & " "
        Next
        col.Add("  " & str)


        col.Add("Arbeitsbereich(e):")

        'Auflistung der Messgebiete
        list = rStrecken.GetListTK
        str = ""
        For i = 0 To list.Count - 1
            s = CStr(list.GetByIndex(i))
            str = str & s.ToString & " "
        Next
        col.Add("  " & str)


        col.Add("Temperatur (Luft):")


        'Auflistung der min/max-Lufttemperaturen
        rStrecken.GetMinMaxTemp(intMin, intMax)
        ' 50 counts as no value at either end. If both are 50, "Keine Angabe" is printed; if only
        ' one is 50, the other is used for both ends. For example, min 50 and max 12 give "  12
        ' bis 12 Grad Celsius".
        If intMin = 50 And intMax = 50 Then
            col.Add("  Keine Angabe")
        Else

            Dim strt As String = "  " & intMin & " bis " & intMax & " Grad Celsius"
            If intMin = 50 Then
                strt = "  " & intMax & " bis " & intMax & " Grad Celsius"
            Else
                If intMax = 50 Then
                    strt = "  " & intMin & " bis " & intMin & " Grad Celsius"
                End If
            End If

            col.Add(strt)
        End If


        col.Add("Linien- Schleifennummer(n):")

        'Auflistung der Linien
        list = rStrecken.GetListLinieSchleife
        str = ""
        For i = 0 To list.Count - 1
            strLinie = CStr(list.GetByIndex(i))

            ' Unless FlgLinie is set, the string is reformatted: the first digit in parentheses,
            ' then characters 2 to 4. For type 3, characters 5 and 6 follow verbatim; otherwise
            ' they are read as a number n and, if n > 0, shown as the n-th letter. Example:
            ' "112302" becomes "(1)123b" and "312345" becomes "(3)12345". Strings shorter than six
            ' characters raise an uncaught exception.
            If FlgLinie = False Then
                intLinie = CInt(strLinie.Substring(0, 1))
                s = "(" & intLinie & ")"
                s = s & strLinie.Substring(1, 3)
                If intLinie = 3 Then
                    s = s & strLinie.Substring(4, 2)
                Else
                    intLinie = CInt(strLinie.Substring(4, 2))
                    If intLinie > 0 Then s = s & Chr(Asc("a") + intLinie - 1)
                End If
            Else
                s = strLinie
            End If
            str = str & s & " "
        Next
        ' Trim drops the final separator here, unlike the other joined lines.
        col.Add("  " & Trim(str))


        listBeob = rStrecken.GetListBeobachter

        '--- Vergleich der Stellen
        Dim stList As New SortedList

        col.Add("Vermessungsstelle(n):")

        For i = 0 To listBeob.Count - 1
            beob = CInt(listBeob.GetByIndex(i))
            stelle = rSchlTab.GetStelleByBeob(beob)
            ' Stations are stored as keys of stList, so each appears once and in sorted order.
            ' SortedList.Add throws on a repeated key, and the empty Catch discards that error.
            Try
                stList.Add(stelle, stelle)
            Catch

            End Try

        Next

        For i = 0 To stList.Count - 1
            str = CStr(stList.GetByIndex(i))
            col.Add("  " & str)
        Next


        col.Add("Beobachter:")

        str = ""
        For i = 0 To listBeob.Count - 1
            beob = CInt(listBeob.GetByIndex(i))
            s = rSchlTab.GetBeob(beob)
            stelle = rSchlTab.GetStelleByBeob(beob)
            ' Each line pairs the observer number formatted with "0000", the observer text and the
            ' station. The station is looked up again rather than taken from stList.
            str = Format2(beob, "0000") & " = " & s & " / " & stelle
            col.Add("  " & str)
        Next

        col.Add("Instrument(e):")

        'Instrumentennummer(n) auflisten
        For i = 0 To listBeob.Count - 1
            beob = CInt(listBeob.GetByIndex(i))
            s = rSchlTab.GetBeob(beob)
            ' One line per instrument used by this observer, showing its number, its type text
            ' resolved through GetInstrTypNr and GetInstrTyp, and its own number.
            list = rStrecken.GetListInstrByBeob(beob)
            For j = 0 To list.Count - 1
                instr = CInt(list.GetByIndex(j))
                nr = Trim(rSchlTab.GetInstrNr(instr))
                typNr = rSchlTab.GetInstrTypNr(instr)
                typ = Trim(rSchlTab.GetInstrTyp(typNr))
                str = s & " : " & Format2(instr, "0000") & " = " & typ & _
                      ", Nr." & nr
                col.Add("  " & str)
            Next
        Next


        col.Add("Lattenpaar(e):")


        'Latten auflisten
        For i = 0 To listBeob.Count - 1
            beob = CInt(listBeob.GetByIndex(i))
            s = rSchlTab.GetBeob(beob)
            list = rStrecken.GetListLpByBeob(beob)

            For j = 0 To list.Count - 1
                latte = CInt(list.GetByIndex(j))
                ' Each rod pair yields two lines. The second line replaces the observer and pair
                ' prefix with the same number of spaces, so both rod types start in the same
                ' column.
                str1 = s & " : " & Format2(latte, "0000") & " = "

                'Zu jeder Latte 2 Zeilen...
                latte1 = Trim(rSchlTab.GetLatte1Nr(latte))
                typ = Trim(rSchlTab.GetLatte1Typ(latte))
                str = str1 & typ & _
                        ", Nr." & latte1
                col.Add("  " & str)

                latte2 = Trim(rSchlTab.GetLatte2Nr(latte))
                typ = Trim(rSchlTab.GetLatte2Typ(latte))
                str = New String(" "c, str1.Length) & typ & _
                       ", Nr." & latte2
                col.Add("  " & str)
            Next
        Next

        col.Add("Ablesefolge(n):")

        'Ablesefolge(n)...
        For i = 0 To listBeob.Count - 1
            beob = CInt(listBeob.GetByIndex(i))
            s = rSchlTab.GetBeob(beob)
            list = rStrecken.GetListAblFolgeByBeob(beob)

            For j = 0 To list.Count - 1
                int1LatTyp = CInt(list.GetByIndex(j))
                ' The reading order and planned accuracy texts come from Shared lookups on
                ' clsNivSchlTab rather than the rSchlTab instance. stelle and int1LatTyp are
                ' reused here only as temporaries.
                stelle = clsNivSchlTab.GetAblFolge(int1LatTyp)
                str = s & " = " & stelle
                col.Add("  " & str)
            Next
        Next

        col.Add("Vorg. Messgenauigkeit(en):")

        'Vorgesehene Messgenauigkeit auflisten
        For i = 0 To listBeob.Count - 1
            beob = CInt(listBeob.GetByIndex(i))
            s = rSchlTab.GetBeob(beob)
            list = rStrecken.GetListGenauByBeob(beob)

            For j = 0 To list.Count - 1
                int1LatTyp = CInt(list.GetByIndex(j))
                stelle = clsNivSchlTab.GetGenau(int1LatTyp)
                str = s & " = " & stelle
                col.Add("  " & str)
            Next
        Next

        col.Add("Messzeitraum:")

        'Messzeitraum auflisten
        list = rStrecken.GetListBeobachter
        str = ""
        For i = 0 To list.Count - 1
            beob = CInt(list.GetByIndex(i))
            s = rSchlTab.GetBeob(beob)

            ' Both values are reset before each call, so if GetMinMaxDatumByBeob leaves them
            ' unchanged, 0 is formatted instead of the previous observer's dates.
            intMinDatum = 0
            intMaxDatum = 0
            rStrecken.GetMinMaxDatumByBeob(beob, intMinDatum, intMaxDatum)
            str = s & " = " & DatumJJJJMMTTToString(intMinDatum) & _
                    " bis " & DatumJJJJMMTTToString(intMaxDatum)
            col.Add("  " & str)
        Next
        Return col

    End Function

    ''' <summary>
    ''' Picks one of two rod numbers by LStand. LStand 1, 3 and 4 return the smaller number, LStand
    ''' 2 the larger, and any other LStand with different numbers returns -1. Example: with 5 and 7,
    ''' LStand 2 gives 7, LStand 1 gives 5 and LStand 0 gives -1.
    ''' </summary>
    Public Function GetBolzenlatte(ByVal LStand As Integer, ByVal Latte1 As Integer, ByVal Latte2 As Integer) As Integer
        GetBolzenlatte = -1

        ' This check comes before LStand is tested, so equal numbers are returned even when LStand
        ' is outside 1 to 4.
        If Latte1 = Latte2 Then
            '--- Ticket #275
            GetBolzenlatte = Latte1
        ElseIf LStand = 3 Then
            If Latte2 < Latte1 Then
                GetBolzenlatte = Latte2
            Else
                GetBolzenlatte = Latte1
            End If
        ElseIf LStand = 4 Then
            If Latte1 > Latte2 Then
                GetBolzenlatte = Latte2
            Else
                GetBolzenlatte = Latte1
            End If

        ElseIf LStand = 2 Then
            If Latte2 > Latte1 Then
                GetBolzenlatte = Latte2
            Else
                GetBolzenlatte = Latte1
            End If

        ElseIf LStand = 1 Then
            If Latte2 < Latte1 Then
                GetBolzenlatte = Latte2
            Else
                GetBolzenlatte = Latte1
            End If

        End If
    End Function

End Module
