' Keeps clsZWIRNStrecke section objects in an ArrayList. ReadFromFile fills the list from a ZWIRN
' text file in which each VERSION line starts a new section, and SaveFileAs writes it back one
' block per section. Later steps add to the same objects: AttachPunktdaten links the endpoint
' point data, and MakeLattenpaarKalListe builds the staff-pair list keyed by each header's Latten
' value. StreckenVerbesserung then reads that pair list together with the calibrations and stores
' a clsZWIRNStrVerb on each section, so the pair list has to be built first. Most other members
' scan the list and return filtered sub-lists, sorted lists of distinct values or extreme values,
' and every error result is a clsErrCol that comes back as Nothing when it holds no entries.
Imports PelroRix


''' <summary>
''' Items are stored as Object, and every member casts them back with DirectCast or CType, so an
''' item of any other type makes those members throw InvalidCastException.
''' </summary>
Public Class clsZWIRNStrecken
    Inherits ArrayList
    ''' <summary>
    ''' Holds the path given to the last ReadFromFile call. It is set before the existence check, so
    ''' it also holds the path when the file is missing.
    ''' </summary>
    Private mFilename As String
    Private mAktStrecke As clsZWIRNStrecke

    ''' <summary>
    ''' Holds whichever section a caller sets. No member of this class reads or changes it.
    ''' </summary>
    Public Property AktStrecke() As clsZWIRNStrecke
        Get
            AktStrecke = mAktStrecke
        End Get
        Set(ByVal Value As clsZWIRNStrecke)
            mAktStrecke = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends sections to the list without clearing it, so a second call adds to the sections
    ''' already held. Each VERSION line closes the previous section and opens a new one, and the
    ''' lines that follow feed that section until the next VERSION line or the end of the file. The
    ''' result gathers open errors, per-line errors and incompleteness reports, and it is Nothing
    ''' when the file read without any of them.
    ''' </summary>
    Public Function ReadFromFile(FileIn As String) As clsErrCol
        Dim NrLine As Integer = 0       'Line in textfile, including comment lines
        Dim NrLineV As Integer = -1    'Line of last Strecke version
        Dim ErrData = New clsErrCol
        Dim SubIn As String
        Dim Tokens As ArrayList
        Dim RowType As String
        Dim ErrCol As clsErrCol = Nothing
        Dim ifi As Integer
        Dim CurrStrecke As clsZWIRNStrecke = Nothing
        ' Datei öffnen ==============================================================================================================
        Dim intFile As Integer  ' Filenummer
        Dim NrLineLast As Integer

        mFilename = FileIn
        ' A missing file jumps straight to Read_Exit, so the result carries this single entry and
        ' the list is unchanged.
        If System.IO.File.Exists(FileIn) = False Then
            ' Fehler beim Öffnen
            ErrData.AddString("Datei nicht gefunden")
            GoTo Read_Exit
        End If
        ' Uses the classic VB file-number I/O. An open failure is reported with the text of
        ' Err.Description and skips all reading.
        Try
            intFile = FreeFile()
            FileOpen(intFile, FileIn, OpenMode.Input, OpenAccess.Read)
        Catch
            ' Fehler beim Öffnen
            ErrData.AddString("Fehler beim Öffnen: " & Err.Description)
            GoTo Read_Exit
        End Try

        ' Datei einlesen
        Do While Not EOF(intFile)
            NrLine += 1
            SubIn = LineInput(intFile)
            ' Blank or whitespace-only lines are skipped but still counted, so every message
            ' quotes the physical line number, comment lines included.
            If Trim(SubIn) <> "" Then
                Tokens = TokensToArrayListD(SubIn, " ")
                ' The row type is compared trimmed and in upper case, so "version" and "Version"
                ' also start a new section.
                If Trim(CStr(Tokens(0).ToUpper)) = "VERSION" Then
                    NrLineLast = NrLineV
                    NrLineV = NrLine
                    ' The previous section is added to the list even when CheckCompl reports it
                    ' incomplete; its problems only go into the error collection.
                    If CurrStrecke IsNot Nothing Then
                        ErrCol = CurrStrecke.CheckCompl()
                        If ErrCol IsNot Nothing Then
                            ErrCol.Name = "Strecke von " & CurrStrecke.AP & " nach " & CurrStrecke.EP & " (ab Zeile " & NrLineLast.ToString & ") unvollständig"
                            ErrData.Add(ErrCol)
                        End If
                        Me.Add(CurrStrecke)
                    End If
                    ' No Continue follows, so the VERSION line itself also passes through the
                    ' dispatch below, this time against the new section.
                    CurrStrecke = New clsZWIRNStrecke
                Else
                    ' Until the first VERSION line there is no section, so each non-blank line
                    ' before it is reported and dropped.
                    If CurrStrecke Is Nothing Then
                        ErrData.AddString("Zeile " & NrLine & ": neue Strecke (Versionskennung) erwartet, andere Informationen gelesen")
                        Continue Do
                    End If
                End If
                RowType = CStr(Tokens(0))
                ErrCol = Nothing
                ' The section's own Is... tests decide the row kind. A row matching none of them
                ' is ignored without any error.
                If CurrStrecke.IsIdent(RowType) Then
                    ErrCol = CurrStrecke.AddIdent(Tokens)
                ElseIf CurrStrecke.IsHeader(RowType) Then
                    ErrCol = CurrStrecke.AddHeader(Tokens)
                ElseIf CurrStrecke.IsBeob(RowType) Then
                    ErrCol = CurrStrecke.AddAufst(Tokens)
                End If
                ' Errors from a single row are wrapped in a named sub-collection that carries that
                ' row's line number.
                If ErrCol IsNot Nothing Then
                    ErrCol.Name = "Fehler in Zeile " & NrLine
                    ErrData.Add(ErrCol)
                End If
            End If
        Loop
        ' The last section has no VERSION line after it, so it is checked and added here, and its
        ' report uses NrLineV as its start line.
        If CurrStrecke IsNot Nothing Then
            ErrCol = CurrStrecke.CheckCompl()
            If ErrCol IsNot Nothing Then
                ErrCol.Name = "Strecke von " & CurrStrecke.AP & " nach " & CurrStrecke.EP & " (ab Zeile " & NrLineV.ToString & ") unvollständig"
                ErrData.Add(ErrCol)
            End If
            Me.Add(CurrStrecke)
        End If
Read_Exit:
        FileClose(intFile)
        ' An empty collection becomes Nothing, so callers can test for errors with IsNot Nothing.
        If ErrData.Count = 0 Then
            ErrData = Nothing
        Else
            ErrData.Name = "Fehler beim Lesen der ZWIRN-Datei " & FileIn
        End If
        ReadFromFile = ErrData
    End Function


    ''' <summary>
    ''' Forwards to each section's own BerechneDHWeg in list order.
    ''' </summary>
    Public Sub BerechneDHWeg()
        Dim n As Integer
        For n = 0 To Me.Count - 1
            DirectCast(Me.Item(n), clsZWIRNStrecke).BerechneDHWeg()
        Next
    End Sub

    ''' <summary>
    ''' Returns a new collection holding the same section objects, ordered by a text key built from
    ''' AP, EP and the original index. AktStrecke is not carried over to the new collection.
    ''' </summary>
    Public Function GetStreckenSorted() As clsZWIRNStrecken
        Dim ASL As New SortedList, AlGr As New clsZWIRNStrecken, ifi As Integer
        Dim clsStrecke As clsZWIRNStrecke
        Dim Schl As String
        For ifi = 0 To Me.Count - 1
            clsStrecke = DirectCast(Me(ifi), clsZWIRNStrecke)
            ' The index suffix keeps the keys unique when several sections share AP and EP,
            ' because SortedList.Add throws on a duplicate key. The suffix is compared as text:
            ' with equal AP and EP, key "A_B_10" sorts before "A_B_2", so index 10 comes ahead of
            ' index 2.
            Schl = clsStrecke.AP & "_" & clsStrecke.EP & "_" & ifi
            ASL.Add(Schl, clsStrecke)
        Next
        For ifi = 0 To ASL.Count - 1
            clsStrecke = DirectCast(ASL.GetByIndex(ifi), clsZWIRNStrecke)
            AlGr.Add(clsStrecke)
        Next
        GetStreckenSorted = AlGr
    End Function

    ''' <summary>
    ''' Feeds the APOnly and EPOnly values of each section, in that order, into a new point list
    ''' through AddPKZ.
    ''' </summary>
    Public Function GetPunktlistePKZOnly() As clsPunktliste
        Dim n As Integer
        Dim PL As New clsPunktliste, Strecke As clsZWIRNStrecke

        For n = 0 To Me.Count - 1
            Strecke = DirectCast(Me(n), clsZWIRNStrecke)
            PL.AddPKZ(Strecke.APOnly)
            PL.AddPKZ(Strecke.EPOnly)
        Next
        GetPunktlistePKZOnly = PL
    End Function

    ''' <summary>
    ''' Same as GetPunktlistePKZOnly, except that it feeds the full AP and EP values.
    ''' </summary>
    Public Function GetPunktlisteWith() As clsPunktliste
        Dim n As Integer
        Dim PL As New clsPunktliste, Strecke As clsZWIRNStrecke

        For n = 0 To Me.Count - 1
            Strecke = DirectCast(Me(n), clsZWIRNStrecke)
            PL.AddPKZ(Strecke.AP)
            PL.AddPKZ(Strecke.EP)
        Next
        GetPunktlisteWith = PL
    End Function

    ''' <summary>
    ''' Sets the Selected flag on every section, which SaveFileAs reads when it writes only the
    ''' selected ones.
    ''' </summary>
    Public Sub SelectAllStrecken(IsSelected As Boolean)
        Dim n As Integer
        Dim PL As New clsPunktliste
        For n = 0 To Me.Count - 1
            CType(Me(n), clsZWIRNStrecke).Selected = IsSelected
        Next
    End Sub

    ''' <summary>
    ''' Looks up both endpoints of each section in Punktdaten by AP and by EP and stores the results
    ''' as PunktA and PunktE. A lookup that gives Nothing is still assigned, so a stale link is
    ''' replaced.
    ''' </summary>
    Public Function AttachPunktdaten(Punktdaten As clsZWIRNPunktdaten) As clsErrCol
        Dim PunktAZ As Integer
        Dim Strecke As clsZWIRNStrecke
        Dim Punkt As clsZWIRNPunkt
        Dim ErrData As New clsErrCol
        Try
            For PunktAZ = 0 To Me.Count - 1
                Strecke = DirectCast(Me(PunktAZ), clsZWIRNStrecke)
                'Punktdaten zu A-Punkt hinzufügen
                Punkt = DirectCast(Punktdaten(Strecke.AP), clsZWIRNPunkt)
                ' A point with no data is reported only when its APUNr (or EPUNr below) is neither
                ' "8" nor "9". These reports are added with a second argument of 0.
                If Punkt Is Nothing AndAlso (Strecke.APUNr <> "8" And Strecke.APUNr <> "9") Then
                    ErrData.AddString("Keine Punktdaten zu " & Strecke.APOnly & " gefunden", 0)
                End If
                Strecke.PunktA = Punkt
                'Punktdaten zu E-Punkt hinzufügen
                Punkt = DirectCast(Punktdaten(Strecke.EP), clsZWIRNPunkt)
                If Punkt Is Nothing AndAlso (Strecke.EPUNr <> "8" And Strecke.EPUNr <> "9") Then
                    ErrData.AddString("Keine Punktdaten zu " & Strecke.EPOnly & " gefunden", 0)
                End If
                Strecke.PunktE = Punkt
            Next
        Catch ex As Exception
            ' An exception stops the loop, so sections after the failing one keep whatever PunktA
            ' and PunktE they had before.
            ErrData.AddString("Allgemeiner Fehler: " & ex.Message)
        End Try
        If ErrData.Count = 0 Then
            ErrData = Nothing
        Else
            ' The heading depends on the collection's ErrCode and names either errors or warnings.
            ' The only entry added here without the 0 argument is the one from the catch.
            If ErrData.ErrCode = -1 Then
                ErrData.Name = "Fehler bei der Zuordnung von Punktdaten zu den Streckenendpunkten"
            Else
                ErrData.Name = "Warnungen bei der Zuordnung von Punktdaten zu den Streckenendpunkten"
            End If
        End If
        AttachPunktdaten = ErrData
    End Function

    ''' <summary>
    ''' Writes every section, whatever its Selected flag.
    ''' </summary>
    Public Overridable Function SaveFileAs(FileOut As String) As clsErrCol
        Return SaveFileAs(FileOut, False)
    End Function

    ''' <summary>
    ''' Writes each section's WriteToString text to FileOut, replacing the file. When OnlySelected
    ''' is False, WS stays True, so every section is written.
    ''' </summary>
    Public Overridable Function SaveFileAs(FileOut As String, OnlySelected As Boolean) As clsErrCol
        Dim intFile As Integer
        Dim S As String
        Dim Strecke As clsZWIRNStrecke
        Dim ErrData As New clsErrCol
        Dim N As Integer, WS As Boolean = True

        ' Two separate handlers tell a failure to open apart from a failure while writing. Both
        ' still reach Write_Exit and FileClose.
        On Error GoTo Err_Open
        intFile = FreeFile()
        FileOpen(intFile, FileOut, OpenMode.Output, OpenAccess.Write)
        On Error GoTo Err_Write

        If Me.Count > 0 Then
            For N = 0 To Me.Count - 1
                Strecke = DirectCast(Me.Item(N), clsZWIRNStrecke)
                ' WS is reassigned for each section only in selected mode, so it always reflects
                ' the current section's flag.
                If OnlySelected Then WS = Strecke.Selected
                If WS Then
                    S = Strecke.WriteToString
                    ' PrintLine adds its own line end after the appended CrLf, so every section
                    ' block is followed by an empty line.
                    S += ControlChars.CrLf
                    PrintLine(intFile, S)
                End If
            Next
        End If

        GoTo Write_Exit
Err_Open:
        ErrData.AddString("Fehler beim Öffnen")
        GoTo Write_Exit
Err_Write:
        ErrData.AddString("Fehler beim Schreiben")
Write_Exit:
        FileClose(intFile)
        If ErrData.Count > 0 Then
            ErrData.Name = "Fehler beim Schreiben der ZWIRN-Datei " & FileOut
        Else
            ErrData = Nothing
        End If
        SaveFileAs = ErrData
    End Function

    ''' <summary>
    ''' Works on the passed rStrecken, not on this list. For each section it looks up the staff pair
    ''' in rLattenUsed, settles the calibration of each staff, and then sums correction terms over
    ''' all setups into a new clsZWIRNStrVerb stored as the section's Verb. MakeLattenpaarKalListe
    ''' must have filled rLattenUsed for the same sections first. A missing calibration stops the
    ''' whole run at the current section. A La_Stand outside 1 to 4, or any exception, also stops it
    ''' and adds "Fehler bei Lattenständen".
    ''' </summary>
    Public Function StreckenVerbesserung(rStrecken As clsZWIRNStrecken, rKalslatten As clsKalsLatten, rLattenUsed As SortedList) As clsErrCol
        Dim StreckenZ As Integer, AufStZ As Integer
        Dim Strecke As clsZWIRNStrecke, AufSt As clsZWIRNAufSt
        Dim NextKal As Integer = 0
        Dim Lattenpaar As clsZWIRNKalPaar

        Dim KeyLpKal As Long, LattClass As clsKalLatte, LattClass2 As clsKalLatte

        Dim ri As Long, vi As Long, ri1 As Long, vi1 As Long, ri2 As Long, vi2 As Long
        Dim ri_2 As Long, vi_2 As Long, ri3 As Long, vi3 As Long
        Dim F2 As Integer
        Dim dTemp1 As Double, dTemp2 As Double, dTemp3 As Long, dtemp_t4 As Long
        Dim TempT0Latte1 As Double, TempT2Latte1 As Double, TempT0Latte2 As Double
        Dim TempT2Latte2 As Double, TempT4Latte1 As Double, TempT4Latte2 As Double

        Dim AusdehnLatte1 As Double, AusdehnLatte2 As Double
        Dim GesLattLatte1 As Double, GesLattLatte2 As Double
        Dim LattSDLatte1 As Double, LattSDLatte2 As Double
        Dim GesLattSDLatte1 As Double, GesLattSDLatte2 As Double
        Dim MittKlLatte1 As Double, MittKlLatte2 As Double
        Dim MittGrLatte1 As Double, MittGrLatte2 As Double
        Dim GesLattNivTKlLatte1 As Double, GesLattNivTGrLatte1 As Double
        Dim GesLattNivTKlLatte2 As Double, GesLattNivTGrLatte2 As Double
        Dim StreckenVerb As clsZWIRNStrVerb
        Dim ErrData As New clsErrCol
        Try
            For StreckenZ = 0 To rStrecken.Count - 1       'strecken
                StreckenVerb = New clsZWIRNStrVerb
                Strecke = DirectCast(rStrecken.Item(StreckenZ), clsZWIRNStrecke)    ' Item der Messungsstrecke
                ' A section with no setups skips all computation and still receives the fresh,
                ' unfilled StreckenVerb at the end of the loop.
                If Strecke.Anz_Aufst <> 0 Then
                    F2 = Strecke.Hd.La_Teil
                    KeyLpKal = Strecke.Hd.Latten
                    ' The key must match the CStr(Hd.Latten) key used by MakeLattenpaarKalListe.
                    ' SortedList.Item gives Nothing for an absent key, and the next access to
                    ' Latte1 then throws, which ends in the general error plus the La_Stand
                    ' message.
                    Lattenpaar = DirectCast(rLattenUsed.Item(CStr(KeyLpKal)), clsZWIRNKalPaar)
                    ' A KalUse of 0 fetches the latest calibration through FindLastKal, using this
                    ' section's number, type and date. Because KalUse is not changed, the lookup
                    ' runs again for each section and overwrites the KalLatte of the pair object
                    ' that all sections with this key share. rKalslatten being Nothing is an error
                    ' only when such a lookup is needed.
                    If Lattenpaar.Latte1.KalUse = 0 Then
                        If rKalslatten Is Nothing Then
                            ErrData.AddString("Es stehen keine Kalibrierungen zur Verfügung")
                            GoTo Verb_Exit
                        Else
                            Lattenpaar.Latte1.KalLatte = rKalslatten.FindLastKal(CStr(Lattenpaar.Latte1.NrLatte), Lattenpaar.Latte1.TypLatte, Strecke.Hd.Datum)
                        End If
                    End If
                    If Lattenpaar.Latte2.KalUse = 0 Then
                        If rKalslatten Is Nothing Then
                            ErrData.AddString("Es stehen keine Kalibrierungen zur Verfügung")
                            GoTo Verb_Exit
                        Else
                            Lattenpaar.Latte2.KalLatte = rKalslatten.FindLastKal(CStr(Lattenpaar.Latte2.NrLatte), Lattenpaar.Latte2.TypLatte, Strecke.Hd.Datum)
                        End If
                    End If
                    ' A KalUse of 2 clears the calibration, so that staff enters the sums below
                    ' with zero terms. Any other value must leave a calibration on the pair, which
                    ' is then marked Used.
                    If Lattenpaar.Latte1.KalUse = 2 Then
                        Lattenpaar.Latte1.KalLatte = Nothing
                    Else
                        ' Jumping to Verb_Exit leaves the section loop, so sections already
                        ' processed keep their new Verb while this one and all later ones do not
                        ' get one.
                        If Lattenpaar.Latte1.KalLatte Is Nothing Then
                            'Latte neu kalibrieren oder Kalibrierdaten angeben
                            ErrData.AddString("Keine gültige Kalibrierung zur Latte " & CStr(Lattenpaar.Latte1.NrLatte) & " vom Typ " & CStr(Lattenpaar.Latte1.TypLatte) & " und dem Datum " & Strecke.Hd.Datum)
                            GoTo Verb_Exit
                        Else
                            Lattenpaar.Latte1.KalLatte.Used = True
                        End If
                    End If
                    If Lattenpaar.Latte2.KalUse = 2 Then
                        Lattenpaar.Latte2.KalLatte = Nothing
                    Else
                        If Lattenpaar.Latte2.KalLatte Is Nothing Then
                            'Latte neu kalibrieren oder Kalibrierdaten angeben
                            ErrData.AddString("Keine gültige Kalibrierung zur Latte " & CStr(Lattenpaar.Latte2.NrLatte) & " vom Typ " & CStr(Lattenpaar.Latte2.TypLatte) & " und dem Datum " & Strecke.Hd.Datum)
                            GoTo Verb_Exit
                        Else
                            Lattenpaar.Latte2.KalLatte.Used = True
                        End If
                    End If

                    ' The offset is chosen once per section from the first setup only and then
                    ' applied to every setup.
                    AufSt = DirectCast(Strecke.BeobAufSt.Item(0), clsZWIRNAufSt)
                    dtemp_t4 = 0
                    dTemp3 = 0
                    ' For version 11, dtemp_t4 stays 0, so dTemp3 stays 0 and no offset is
                    ' subtracted.
                    If Strecke.version = 11 Then
                        dTemp3 = 0
                    Else
                        dtemp_t4 = Math.Abs(AufSt.R1 - AufSt.R2)
                    End If
                    ' Traces: a difference of 45000 gives 30150. A difference of exactly 300000 is
                    ' not above 300000, so it falls to the lower branch and, being at least 60000,
                    ' gives 60650. A difference of 450000 gives 301500. Any difference of 30000 or
                    ' less leaves the offset at 0.
                    If dtemp_t4 > 30000 Then
                        If dtemp_t4 > 300000 Then
                            If dtemp_t4 < 500000 Then
                                dTemp3 = 301500
                            ElseIf dtemp_t4 < 600000 Then
                                dTemp3 = 592500
                            Else
                                dTemp3 = 606500
                            End If
                        Else
                            If dtemp_t4 < 50000 Then
                                dTemp3 = 30150
                            ElseIf dtemp_t4 < 60000 Then
                                dTemp3 = 59250
                            Else
                                dTemp3 = 60650
                            End If
                        End If
                    End If
                    ' The offset is subtracted either from the R1 and V1 readings (ri1) or from
                    ' the R2 and V2 readings (ri_2), never both. Example: R1 = 312000 and R2 =
                    ' 12000 give a difference above 1000, so ri1 = 60650 and ri_2 = 0.
                    If AufSt.R1 - AufSt.R2 > 1000 Then         ' 1.Fall oder 2.Fall
                        ri1 = dTemp3
                        ri_2 = 0
                    Else
                        ri1 = 0
                        ri_2 = dTemp3
                    End If

                    ' Values above 50 are shifted down by 100 before the offset of 20 is removed.
                    ' Example: 95 gives -5 and then -25, while 18 gives -2. A value of exactly 50
                    ' gives 30 here, but it is overridden after the loop.
                    dTemp1 = Strecke.Hd.Lu_Temp
                    If dTemp1 > 50 Then dTemp1 = dTemp1 - 100
                    dTemp1 = dTemp1 - 20
                    TempT0Latte1 = 0
                    TempT2Latte1 = 0
                    TempT4Latte1 = 0
                    ' Without a calibration, all three temperature terms of that staff stay 0, and
                    ' the scale terms below reduce to their plain micrometre values.
                    If Not (Lattenpaar.Latte1.KalLatte Is Nothing) Then
                        TempT0Latte1 = (Lattenpaar.Latte1.KalLatte.KalTKl.DTempGrad + Lattenpaar.Latte1.KalLatte.KalTGr.DTempGrad) / 2 - 20
                        TempT2Latte1 = Lattenpaar.Latte1.KalLatte.KalTKl.TempGrad - 20
                        TempT4Latte1 = Lattenpaar.Latte1.KalLatte.KalTGr.TempGrad - 20
                    End If
                    TempT0Latte2 = 0
                    TempT2Latte2 = 0
                    TempT4Latte2 = 0
                    If Not (Lattenpaar.Latte2.KalLatte Is Nothing) Then
                        TempT0Latte2 = (Lattenpaar.Latte2.KalLatte.KalTKl.DTempGrad + Lattenpaar.Latte2.KalLatte.KalTGr.DTempGrad) / 2 - 20
                        TempT2Latte2 = Lattenpaar.Latte2.KalLatte.KalTKl.TempGrad - 20
                        TempT4Latte2 = Lattenpaar.Latte2.KalLatte.KalTGr.TempGrad - 20
                    End If


                    GesLattSDLatte1 = 0
                    GesLattSDLatte2 = 0
                    LattSDLatte1 = 0
                    LattSDLatte2 = 0
                    MittKlLatte1 = 0
                    MittKlLatte2 = 0
                    MittGrLatte1 = 0
                    MittGrLatte2 = 0
                    GesLattNivTKlLatte1 = 0
                    GesLattNivTKlLatte2 = 0
                    GesLattNivTGrLatte1 = 0
                    GesLattNivTGrLatte2 = 0
                    StreckenVerb.DurchLatte = 0
                    StreckenVerb.MittLatte1 = 0
                    StreckenVerb.MittLatte2 = 0
                    StreckenVerb.Temp = 0
                    StreckenVerb.TStrich1 = 0
                    StreckenVerb.TStrich2 = 0
                    ' This mapping replaces the La_Teil value assigned to F2 above. A La_Teil of 4
                    ' gives 20, 5 gives 10, and any value outside 2 to 5 gives 100.
                    If Strecke.Hd.La_Teil = 3 Or Strecke.Hd.La_Teil = 4 Then
                        F2 = 20
                    ElseIf Strecke.Hd.La_Teil = 2 Or Strecke.Hd.La_Teil = 5 Then
                        F2 = 10
                    Else
                        F2 = 100
                    End If
                    For AufStZ = 0 To Strecke.BeobAufSt.Count - 1
                        AufSt = DirectCast(Strecke.BeobAufSt.Item(AufStZ), clsZWIRNAufSt)
                        ri = AufSt.R1
                        vi = AufSt.V1
                        ri2 = AufSt.R2
                        vi2 = AufSt.V2
                        ' La_Stand maps to the staff used for the first and second reading kinds:
                        ' 1 gives (Latte1, Latte2), 2 gives (Latte2, Latte1), 3 gives Latte1 for
                        ' both and 4 gives Latte2 for both. Any other value aborts the whole run.
                        If Strecke.Hd.La_Stand = 1 Then
                            LattClass = Lattenpaar.Latte1.KalLatte
                            LattClass2 = Lattenpaar.Latte2.KalLatte
                        ElseIf Strecke.Hd.La_Stand = 2 Then
                            LattClass = Lattenpaar.Latte2.KalLatte
                            LattClass2 = Lattenpaar.Latte1.KalLatte
                        ElseIf Strecke.Hd.La_Stand = 3 Then
                            LattClass = Lattenpaar.Latte1.KalLatte
                            LattClass2 = Lattenpaar.Latte1.KalLatte
                        ElseIf Strecke.Hd.La_Stand = 4 Then
                            LattClass = Lattenpaar.Latte2.KalLatte
                            LattClass2 = Lattenpaar.Latte2.KalLatte
                        Else
                            GoTo LP_Stand_Err
                        End If

                        ' The condition is true for AufStZ 1, 3, 5 and so on, meaning the second,
                        ' fourth and later setups. On those, the R readings use LattClass2 and the
                        ' V readings use LattClass; odd setups swap them.
                        If (AufStZ + 1) Mod 2 = 0 Then

                            'gerade messungen
                            If Not LattClass2 Is Nothing Then
                                ' Every term has the form coefficient × (reading − offset) / F2.
                                ' Example: AusdehnungPPM10 = 8, dTemp1 = -2, ri = 12000, ri1 = 0
                                ' and F2 = 10 give 8 × -2 × 12000 / 10 = -19200.
                                AusdehnLatte1 = LattClass2.AusdehnungPPM10 * dTemp1 * (ri - ri1) / F2
                                If LattClass2.KalTKl.DLattenmeter <> "" Then
                                    ' The scale term is left at 0 when the calibration has an
                                    ' empty DLattenmeter text. The 10 ^ -7 factor adds the
                                    ' temperature-dependent part to the micrometre value before it
                                    ' is multiplied by the reading.
                                    GesLattSDLatte1 = (LattClass2.KalTKl.DLattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT0Latte2 * LattClass2.KalTKl.DLattenmeterMicroMeter * 10 ^ -7) * ((ri - ri1) / F2)
                                Else
                                    GesLattSDLatte1 = 0
                                End If
                                MittKlLatte1 = (LattClass2.KalTKl.LattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT2Latte2 * LattClass2.KalTKl.LattenmeterMicroMeter * 10 ^ -7) * ((ri - ri1) / F2)
                                ' The reading is divided only after the terms above have used the
                                ' full value. Storing the result in a Long rounds half to even, so
                                ' 12345 becomes 1234 (from 1234.5).
                                If F2 = 100 Then ri = ri / 10
                                ' The graduation table is picked by La_Stand and belongs to the
                                ' same staff that scaled the reading above.
                                If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 4 Then
                                    GesLattNivTKlLatte1 = LattClass2.GetTV(ri)
                                ElseIf Strecke.Hd.La_Stand = 3 Then
                                    GesLattNivTKlLatte1 = LattClass.GetTV(ri)
                                Else
                                    GoTo LP_Stand_Err
                                End If
                            End If
                            If Not LattClass Is Nothing Then
                                AusdehnLatte2 = LattClass.AusdehnungPPM10 * dTemp1 * (vi - ri1) / F2
                                If LattClass.KalTKl.DLattenmeter <> "" Then
                                    GesLattSDLatte2 = (LattClass.KalTKl.DLattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT0Latte1 * LattClass.KalTKl.DLattenmeterMicroMeter * 10 ^ -7) * ((vi - ri1) / F2)
                                Else
                                    GesLattSDLatte2 = 0
                                End If
                                MittKlLatte2 = (LattClass.KalTKl.LattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT2Latte1 * LattClass.KalTKl.LattenmeterMicroMeter * 10 ^ -7) * ((vi - ri1) / F2)
                                If F2 = 100 Then vi = vi / 10
                                If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 3 Then
                                    GesLattNivTKlLatte2 = LattClass.GetTV(vi)
                                ElseIf Strecke.Hd.La_Stand = 4 Then
                                    GesLattNivTKlLatte2 = LattClass2.GetTV(vi)
                                Else
                                    GoTo LP_Stand_Err
                                End If
                            End If

                            ' Version 11 has no second reading kind, so the jump skips the Gr
                            ' terms, and the label block copies the Kl results into them instead.
                            If Strecke.version = 11 Then GoTo Ana_Fehler_bei_GPS_Rechnung

                            If Not LattClass2 Is Nothing Then
                                GesLattLatte1 = LattClass2.AusdehnungPPM10 * dTemp1 * (AufSt.R2 - ri_2) / F2
                                If LattClass2.KalTGr.DLattenmeter <> "" Then
                                    LattSDLatte1 = (LattClass2.KalTGr.DLattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT0Latte2 * LattClass2.KalTGr.DLattenmeterMicroMeter * 10 ^ -7) * ((AufSt.R2 - ri_2) / F2)
                                Else
                                    LattSDLatte1 = 0
                                End If
                                MittGrLatte1 = (LattClass2.KalTGr.LattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT4Latte2 * LattClass2.KalTGr.LattenmeterMicroMeter * 10 ^ -7) * ((AufSt.R2 - ri_2) / F2)
                                If F2 = 100 Then ri2 = ri2 / 10
                                If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 4 Then
                                    GesLattNivTGrLatte1 = LattClass2.GetTV(ri2)
                                ElseIf Strecke.Hd.La_Stand = 3 Then
                                    GesLattNivTGrLatte1 = LattClass.GetTV(ri2)
                                Else
                                    GoTo LP_Stand_Err
                                End If
                            End If
                            ' With no first-kind staff, the jump also skips the Gr terms of that
                            ' staff.
                            If LattClass Is Nothing Then GoTo Ana_Fehler_bei_GPS_Rechnung
                            GesLattLatte2 = LattClass.AusdehnungPPM10 * dTemp1 * (AufSt.V2 - ri_2) / F2
                            If LattClass.KalTGr.DLattenmeter <> "" Then
                                LattSDLatte2 = (LattClass.KalTGr.DLattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT0Latte1 * LattClass.KalTGr.DLattenmeterMicroMeter * 10 ^ -7) * ((AufSt.V2 - ri_2) / F2)
                            Else
                                LattSDLatte2 = 0
                            End If
                            MittGrLatte2 = (LattClass.KalTGr.LattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT4Latte1 * LattClass.KalTGr.LattenmeterMicroMeter * 10 ^ -7) * ((AufSt.V2 - ri_2) / F2)
                            If F2 = 100 Then vi2 = vi2 / 10
                            If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 3 Then
                                GesLattNivTGrLatte2 = LattClass.GetTV(vi2)
                            ElseIf Strecke.Hd.La_Stand = 4 Then
                                GesLattNivTGrLatte2 = LattClass2.GetTV(vi2)
                            Else
                                GoTo LP_Stand_Err
                            End If
                        Else
                            'Ungerade Beob.
                            If Not LattClass Is Nothing Then
                                AusdehnLatte1 = LattClass.AusdehnungPPM10 * dTemp1 * (ri - ri1) / F2
                                If LattClass.KalTKl.DLattenmeter <> "" Then
                                    GesLattSDLatte1 = (LattClass.KalTKl.DLattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT0Latte1 * LattClass.KalTKl.DLattenmeterMicroMeter * 10 ^ -7) * ((ri - ri1) / F2)
                                Else
                                    GesLattSDLatte1 = 0
                                End If
                                MittKlLatte1 = (LattClass.KalTKl.LattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT2Latte1 * LattClass.KalTKl.LattenmeterMicroMeter * 10 ^ -7) * ((ri - ri1) / F2)
                                If F2 = 100 Then ri = ri / 10
                                If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 3 Then
                                    GesLattNivTKlLatte1 = LattClass.GetTV(ri)
                                ElseIf Strecke.Hd.La_Stand = 4 Then
                                    GesLattNivTKlLatte1 = LattClass2.GetTV(ri)
                                Else
                                    GoTo LP_Stand_Err
                                End If
                            End If
                            If Not LattClass2 Is Nothing Then
                                AusdehnLatte2 = LattClass2.AusdehnungPPM10 * dTemp1 * (vi - ri1) / F2
                                If LattClass2.KalTKl.DLattenmeter <> "" Then
                                    GesLattSDLatte2 = (LattClass2.KalTKl.DLattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT0Latte2 * LattClass2.KalTKl.DLattenmeterMicroMeter * 10 ^ -7) * ((vi - ri1) / F2)
                                Else
                                    GesLattSDLatte2 = 0
                                End If
                                MittKlLatte2 = (LattClass2.KalTKl.LattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT2Latte2 * LattClass2.KalTKl.LattenmeterMicroMeter * 10 ^ -7) * ((vi - ri1) / F2)
                                If F2 = 100 Then vi = vi / 10
                                If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 4 Then
                                    GesLattNivTKlLatte2 = LattClass2.GetTV(vi)
                                ElseIf Strecke.Hd.La_Stand = 3 Then
                                    GesLattNivTKlLatte2 = LattClass.GetTV(vi)
                                Else
                                    GoTo LP_Stand_Err
                                End If
                            End If
                            ' Odd setups apply the same version 11 rule as the jump used in the
                            ' even branch.
                            If Strecke.version <> 11 Then
                                'WENN VERSION <> 11 DANN
                                If Not LattClass Is Nothing Then
                                    GesLattLatte1 = LattClass.AusdehnungPPM10 * dTemp1 * (ri2 - ri_2) / F2
                                    If LattClass.KalTGr.DLattenmeter <> "" Then
                                        LattSDLatte1 = (LattClass.KalTGr.DLattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT0Latte1 * LattClass.KalTGr.DLattenmeterMicroMeter * 10 ^ -7) * ((ri2 - ri_2) / F2)
                                    Else
                                        LattSDLatte1 = 0
                                    End If
                                    MittGrLatte1 = (LattClass.KalTGr.LattenmeterMicroMeter + LattClass.AusdehnungPPM10 * TempT4Latte1 * LattClass.KalTGr.LattenmeterMicroMeter * 10 ^ -7) * ((ri2 - ri_2) / F2)
                                    If F2 = 100 Then ri2 = ri2 / 10
                                    If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 3 Then
                                        GesLattNivTGrLatte1 = LattClass.GetTV(ri2)
                                    ElseIf Strecke.Hd.La_Stand = 4 Then
                                        GesLattNivTGrLatte1 = LattClass2.GetTV(ri2)
                                    Else
                                        GoTo LP_Stand_Err
                                    End If
                                End If
                                If Not LattClass2 Is Nothing Then
                                    GesLattLatte2 = LattClass2.AusdehnungPPM10 * dTemp1 * (vi2 - ri_2) / F2
                                    If LattClass2.KalTGr.DLattenmeter <> "" Then
                                        LattSDLatte2 = (LattClass2.KalTGr.DLattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT0Latte2 * LattClass2.KalTGr.DLattenmeterMicroMeter * 10 ^ -7) * ((vi2 - ri_2) / F2)
                                    Else
                                        LattSDLatte2 = 0
                                    End If
                                    MittGrLatte2 = (LattClass2.KalTGr.LattenmeterMicroMeter + LattClass2.AusdehnungPPM10 * TempT4Latte2 * LattClass2.KalTGr.LattenmeterMicroMeter * 10 ^ -7) * ((vi2 - ri_2) / F2)
                                    If F2 = 100 Then vi2 = vi2 / 10
                                    If Strecke.Hd.La_Stand = 1 Or Strecke.Hd.La_Stand = 2 Or Strecke.Hd.La_Stand = 4 Then
                                        GesLattNivTGrLatte2 = LattClass2.GetTV(vi2)
                                    ElseIf Strecke.Hd.La_Stand = 3 Then
                                        GesLattNivTGrLatte2 = LattClass.GetTV(vi2)
                                    Else
                                        GoTo LP_Stand_Err
                                    End If
                                End If
                                'BIS HIER
                            End If
                        End If
' Copying the Kl results into the Gr variables makes both halves of each sum below equal for
' version 11, so the averages over the two kinds give the Kl values.
Ana_Fehler_bei_GPS_Rechnung:
                        If Strecke.version = 11 Then
                            GesLattLatte1 = AusdehnLatte1
                            GesLattLatte2 = AusdehnLatte2
                            LattSDLatte1 = GesLattSDLatte1
                            LattSDLatte2 = GesLattSDLatte2
                            MittGrLatte1 = MittKlLatte1
                            MittGrLatte2 = MittKlLatte2
                        End If

                        ' Each setup adds the difference between the two staffs, averaged over the
                        ' two reading kinds for Temp and DurchLatte, or taken per kind for
                        ' MittLatte1, MittLatte2 and the TStrich values.
                        StreckenVerb.Temp = StreckenVerb.Temp + ((AusdehnLatte1 - AusdehnLatte2 + (GesLattLatte1 - GesLattLatte2)) / 2 * 10 ^ -7)
                        StreckenVerb.DurchLatte = StreckenVerb.DurchLatte + ((GesLattSDLatte1 - GesLattSDLatte2 + (LattSDLatte1 - LattSDLatte2)) / 2 * 10 ^ -6)
                        StreckenVerb.MittLatte1 = StreckenVerb.MittLatte1 + ((MittKlLatte1 - MittKlLatte2) * 10 ^ -6)
                        StreckenVerb.MittLatte2 = StreckenVerb.MittLatte2 + ((MittGrLatte1 - MittGrLatte2) * 10 ^ -6)
                        StreckenVerb.TStrich1 = StreckenVerb.TStrich1 + (GesLattNivTKlLatte1 - GesLattNivTKlLatte2)
                        StreckenVerb.TStrich2 = StreckenVerb.TStrich2 + (GesLattNivTGrLatte1 - GesLattNivTGrLatte2)

                    Next
                    ' The scaled sums are divided by 1000 once after all setups. MittLatte12 and
                    ' TStrich12 are the means of their two kinds.
                    StreckenVerb.Temp = StreckenVerb.Temp / 1000
                    StreckenVerb.DurchLatte = StreckenVerb.DurchLatte / 1000
                    StreckenVerb.MittLatte1 = StreckenVerb.MittLatte1 / 1000
                    StreckenVerb.MittLatte2 = StreckenVerb.MittLatte2 / 1000
                    StreckenVerb.MittLatte12 = (StreckenVerb.MittLatte1 + StreckenVerb.MittLatte2) / 2
                    StreckenVerb.TStrich12 = (StreckenVerb.TStrich1 + StreckenVerb.TStrich2) / 2

                    ' The value 9.99999999 replaces Temp when Lu_Temp is 50, when either staff has
                    ' no calibration, or when either expansion coefficient is 0. The blocks that
                    ' follow apply the same replacement to the other results when their
                    ' calibration field is empty or zero.
                    If Strecke.Hd.Lu_Temp = 50 Then
                        StreckenVerb.Temp = 9.99999999
                    ElseIf Not (Lattenpaar.Latte1.KalLatte Is Nothing) And Not (Lattenpaar.Latte2.KalLatte Is Nothing) Then
                        If Lattenpaar.Latte1.KalLatte.AusdehnungPPM10 = 0 Or Lattenpaar.Latte2.KalLatte.AusdehnungPPM10 = 0 Then StreckenVerb.Temp = 9.99999999
                    Else
                        StreckenVerb.Temp = 9.99999999
                    End If

                    If Not (Lattenpaar.Latte1.KalLatte Is Nothing) And Not (Lattenpaar.Latte2.KalLatte Is Nothing) Then
                        If Lattenpaar.Latte1.KalLatte.KalTKl.DLattenmeter = "" Or Lattenpaar.Latte2.KalLatte.KalTKl.DLattenmeter = "" Then StreckenVerb.DurchLatte = 9.99999999
                    Else
                        StreckenVerb.DurchLatte = 9.99999999
                    End If

                    If Not (Lattenpaar.Latte1.KalLatte Is Nothing) And Not (Lattenpaar.Latte2.KalLatte Is Nothing) Then
                        If Lattenpaar.Latte1.KalLatte.KalTKl.Lattenmeter = "" Or Lattenpaar.Latte2.KalLatte.KalTKl.Lattenmeter = "" Then
                            StreckenVerb.MittLatte1 = 9.99999999
                            StreckenVerb.MittLatte2 = 9.99999999
                            StreckenVerb.MittLatte12 = 9.99999999
                        End If
                    Else
                        StreckenVerb.MittLatte1 = 9.99999999
                        StreckenVerb.MittLatte2 = 9.99999999
                        StreckenVerb.MittLatte12 = 9.99999999
                    End If

                    If Not (Lattenpaar.Latte1.KalLatte Is Nothing) And Not (Lattenpaar.Latte2.KalLatte Is Nothing) Then
                        If Lattenpaar.Latte1.KalLatte.AnzTeilStriche = 0 Or Lattenpaar.Latte2.KalLatte.AnzTeilStriche = 0 Then
                            StreckenVerb.TStrich1 = 9.99999999
                            StreckenVerb.TStrich2 = 9.99999999
                            StreckenVerb.TStrich12 = 9.99999999
                        End If
                    Else
                        StreckenVerb.TStrich1 = 9.99999999
                        StreckenVerb.TStrich2 = 9.99999999
                        StreckenVerb.TStrich12 = 9.99999999
                    End If

                    ' ArtAusKoeff takes the common KoeffArt when both calibrations agree, and "P"
                    ' otherwise or when either calibration is absent.
                    If Not (Lattenpaar.Latte1.KalLatte Is Nothing) And Not (Lattenpaar.Latte2.KalLatte Is Nothing) Then
                        If Lattenpaar.Latte1.KalLatte.KoeffArt = Lattenpaar.Latte2.KalLatte.KoeffArt Then
                            StreckenVerb.ArtAusKoeff = Lattenpaar.Latte1.KalLatte.KoeffArt
                        Else
                            StreckenVerb.ArtAusKoeff = "P"
                        End If
                    Else
                        StreckenVerb.ArtAusKoeff = "P"
                    End If

                End If
                ' Runs for every section reached, including those without setups, so each one gets
                ' a new object that replaces any earlier Verb.
                Strecke.Verb = StreckenVerb
            Next

        Catch Ex As Exception
            ' After an exception the jump also adds the La_Stand message, so the result always
            ' holds both entries.
            ErrData.AddString("allgemeiner Fehler in Funktion StreckenVerbesserung: " & Ex.Message)
            GoTo LP_Stand_Err
        End Try

        GoTo Verb_Exit
' Reached only by a jump from an invalid La_Stand value or from the catch block above.
LP_Stand_Err:
        ErrData.AddString("Fehler bei Lattenständen")
Verb_Exit:
        If ErrData.Count = 0 Then
            ErrData = Nothing
        Else
            ErrData.Name = "Fehler bei der Berechnung der Streckenverbesserungen"
        End If
        StreckenVerbesserung = ErrData
    End Function

    ''' <summary>
    ''' Clears rLattenUsed and refills it with one clsZWIRNKalPaar for each distinct Hd.Latten key
    ''' among the sections, filling in the staff numbers and types from rSchlTab. It is a
    ''' precondition of StreckenVerbesserung. A key that is absent from rSchlTab is reported and
    ''' skipped while the loop goes on. CInt throws on a staff number that is not numeric, and
    ''' nothing here catches that.
    ''' </summary>
    Public Function MakeLattenpaarKalListe(ByRef rLattenUsed As SortedList, ByRef rSchlTab As clsNivSchlTab) As clsErrCol
        Dim i As Integer, Lattenpaar As clsZWIRNKalPaar, forift As Integer
        Dim Exist As Boolean, NivSTabLP As clsNivSTabLattenNr
        Dim Schlussel As String
        Dim ErrData As New clsErrCol, ZWIRNStrecke As clsZWIRNStrecke

        If rLattenUsed Is Nothing Then
            ErrData.AddString("Programmfehler: Kein Objekt für verwendete Lattenpaare erstellt ")
            GoTo LattU_Exit
        End If
        ' Clearing drops pairs from earlier runs, so their calibration state is lost.
        rLattenUsed.Clear()
        ' One object is filled for each section and replaced only after it has been stored. For a
        ' key that already exists, the filled object is not stored and is simply overwritten by
        ' the next section.
        Lattenpaar = New clsZWIRNKalPaar

        For i = 0 To Me.Count - 1                           'strecken
            Exist = False
            ZWIRNStrecke = DirectCast(Me.Item(i), clsZWIRNStrecke)
            Lattenpaar.Key = ZWIRNStrecke.Hd.Latten
            NivSTabLP = rSchlTab.GetLattenpaar(Lattenpaar.Key)
            If NivSTabLP Is Nothing Then
                ErrData.AddString("Keine Lattenpaarinformationen zum Schlüssel " & Lattenpaar.Key & " in SchlTab gefunden")
            Else
                Lattenpaar.Latte1.NrLatte = CInt(NivSTabLP.Latte1)
                Lattenpaar.Latte2.NrLatte = CInt(NivSTabLP.Latte2)
                Lattenpaar.Latte1.TypLatte = NivSTabLP.TypLatte1
                Lattenpaar.Latte2.TypLatte = NivSTabLP.TypLatte2
                ' Duplicates are found by comparing the stored Key values one by one. The first
                ' section that uses a key therefore fixes that pair's staff data.
                For forift = 0 To rLattenUsed.Count - 1         'Lattenusedliste
                    If DirectCast(rLattenUsed.GetByIndex(forift), clsZWIRNKalPaar).Key = Lattenpaar.Key Then
                        Exist = True    'Lattenpaar schon definiert
                        Exit For
                    End If
                Next                                            'Lattenusedliste

                Schlussel = CStr(Lattenpaar.Key)
                If Exist = False Then
                    rLattenUsed.Add(CStr(Lattenpaar.Key), Lattenpaar)   'Lattenpaar in Lattenusedliste eintragen
                    Lattenpaar = New clsZWIRNKalPaar
                End If
            End If
        Next                    'strecken

LattU_Exit:
        If ErrData.Count = 0 Then
            ErrData = Nothing
        Else
            ErrData.Name = "Fehler bei Ermittlung der verwendeten Latten anhand von Lattenpaarinformationen"
        End If
        MakeLattenpaarKalListe = ErrData
    End Function


    ''' <summary>
    ''' Collects the distinct Arb_Nr values in sorted order. SortedList.Add throws on a duplicate or
    ''' Nothing key, and the empty Catch swallows that, so repeats and Nothing values are dropped.
    ''' </summary>
    Public Function GetListArbeitsnummern() As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            Try
                ZNew.Add(Strecke.Arb_Nr, Strecke.Arb_Nr)
            Catch
            End Try
        Next
        GetListArbeitsnummern = ZNew
    End Function

    ''' <summary>
    ''' Gathers the distinct key prefixes from both endpoints in one sorted list. Example: endpoints
    ''' "12345" and "1299" add "1234" and "1299".
    ''' </summary>
    Public Function GetListTK() As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke
        Dim Schluessel As String
        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            ' Key is the first four characters of the point number. A shorter one is used whole.
            Schluessel = Strings.Left(Strecke.AP, 4)
            Try
                ZNew.Add(Schluessel, Schluessel)
            Catch
            End Try
            Schluessel = Strings.Left(Strecke.EP, 4)
            Try
                ZNew.Add(Schluessel, Schluessel)
            Catch
            End Try
        Next
        GetListTK = ZNew
    End Function
    ''' <summary>
    ''' Distinct LinieS values, with duplicates dropped as in GetListArbeitsnummern.
    ''' </summary>
    Public Function GetListLinieSchleife() As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            Try
                ZNew.Add(Strecke.LinieS, Strecke.LinieS)
            Catch
            End Try
        Next
        GetListLinieSchleife = ZNew
    End Function

    Public Function GetListBeobachter() As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            Try
                ZNew.Add(Strecke.Beob, Strecke.Beob)
            Catch
            End Try
        Next
        GetListBeobachter = ZNew
    End Function

    ''' <summary>
    ''' This and the next three methods keep only the sections whose Beob equals KeyBeob. From
    ''' those, they gather one sorted list of distinct values for a single field.
    ''' </summary>
    Public Function GetListInstrByBeob(KeyBeob As Integer) As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            If Strecke.Beob = KeyBeob Then
                Try
                    ZNew.Add(Strecke.Instr, Strecke.Instr)
                Catch
                End Try
            End If
        Next
        GetListInstrByBeob = ZNew
    End Function

    Public Function GetListLpByBeob(KeyBeob As Integer) As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            If Strecke.Beob = KeyBeob Then
                Try
                    ZNew.Add(Strecke.Latten, Strecke.Latten)
                Catch
                End Try
            End If
        Next
        GetListLpByBeob = ZNew
    End Function

    Public Function GetListAblFolgeByBeob(KeyBeob As Integer) As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            If Strecke.Beob = KeyBeob Then
                Try
                    ZNew.Add(Strecke.AblFolge, Strecke.AblFolge)
                Catch
                End Try
            End If
        Next
        GetListAblFolgeByBeob = ZNew
    End Function
    Public Function GetListGenauByBeob(KeyBeob As Integer) As SortedList
        Dim zstrZ As Integer, ZNew As New SortedList, Strecke As clsZWIRNStrecke

        For zstrZ = 0 To Me.Count - 1
            Strecke = CType(Me.Item(zstrZ), clsZWIRNStrecke)
            If Strecke.Beob = KeyBeob Then
                Try
                    ZNew.Add(Strecke.Genau, Strecke.Genau)
                Catch
                End Try
            End If
        Next
        GetListGenauByBeob = ZNew
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object, which holds either Nothing or a
    ''' clsErrCol. The errors of each section are nested under a heading built from that section's
    ''' endpoints.
    ''' </summary>
    Public Function CheckBySchlTab(rSchlTab As clsNivSchlTab)
        Dim ifi As Integer
        Dim ClsStr As clsZWIRNStrecke, ErrCol As clsErrCol

        Dim ErrData As New clsErrCol
        For ifi = 0 To Me.Count - 1
            ClsStr = DirectCast(Me.Item(ifi), clsZWIRNStrecke)
            ErrCol = ClsStr.CheckBySchlTab(rSchlTab)
            If ErrCol IsNot Nothing Then
                ErrCol.Name = "Strecke " & ClsStr.AP & "-" & ClsStr.EP
                ErrData.Add(ErrCol)
            End If
        Next
        If ErrData.Count = 0 Then
            ErrData = Nothing
        Else
            ErrData.Name = "Fehler beim Abgleich der ZWIRN-Daten mit Schlüsseltabelle"
        End If
        CheckBySchlTab = ErrData
    End Function

    ''' <summary>
    ''' Values come from GetRealTemp applied to each section's Lu_Temp. The outputs stay untouched
    ''' when the list is empty and remain 50 when every value is 50. Example: values 50, 12 and 8
    ''' seed both limits with 50, skip the 50, then set both to 12 and finally MinT to 8.
    ''' </summary>
    Public Sub GetMinMaxTemp(ByRef MinT As Integer, ByRef MaxT As Integer)
        Dim itemp As Integer, zstrZ As Integer
        If Me.Count > 0 Then
            ' The first section seeds both limits. A seed of 50 gives way to the first other
            ' value, and values equal to 50 are left out.
            itemp = clsNivSchlTab.GetRealTemp(DirectCast(Me.Item(0), clsZWIRNStrecke).Lu_Temp)
            MinT = itemp
            MaxT = itemp
            ' The loop starts again at index 0, so the seed section is compared with itself, which
            ' changes nothing.
            For zstrZ = 0 To Me.Count - 1
                itemp = clsNivSchlTab.GetRealTemp(DirectCast(Me.Item(zstrZ), clsZWIRNStrecke).Lu_Temp)
                If itemp <> 50 Then
                    If MaxT = 50 OrElse itemp > MaxT Then MaxT = itemp
                    If MinT = 50 OrElse itemp < MinT Then MinT = itemp
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' The scan starts at the first section of KeyBeob. The outputs keep their old values when the
    ''' list holds no section of KeyBeob.
    ''' </summary>
    Public Sub GetMinMaxDatumByBeob(KeyBeob As Integer, ByRef DatFirst As Integer, ByRef DatLast As Integer)
        Dim zstrZ As Integer, zIndex As Integer = -1, Strecke As clsZWIRNStrecke

        If Me.Count > 0 Then
            For zstrZ = 0 To Me.Count - 1
                Strecke = DirectCast(Me.Item(zstrZ), clsZWIRNStrecke)
                If Strecke.Beob = KeyBeob Then
                    zIndex = zstrZ
                    Exit For
                End If
            Next
            If zIndex = -1 Then Exit Sub
            Strecke = DirectCast(Me.Item(zIndex), clsZWIRNStrecke)
            DatFirst = Strecke.DatumJJJJMMTT
            DatLast = Strecke.DatumJJJJMMTT
            ' The scan resumes at the first match, because no earlier index belongs to KeyBeob.
            For zstrZ = zIndex To Me.Count - 1
                Strecke = DirectCast(Me.Item(zstrZ), clsZWIRNStrecke)
                If Strecke.Beob = KeyBeob Then
                    If Strecke.DatumJJJJMMTT < DatFirst Then
                        DatFirst = Strecke.DatumJJJJMMTT
                    End If
                    If Strecke.DatumJJJJMMTT > DatLast Then
                        DatLast = Strecke.DatumJJJJMMTT
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the section with the smallest distance strictly below AbstandMax, or Nothing if
    ''' there is none. Negative distances are skipped, and a tie keeps the earlier section. Example:
    ''' with AbstandMax 10 and distances 12, -1, 7 and 7, the third section is returned.
    ''' </summary>
    Public Function FindNearestStrecke(Y As Double, x As Double, AbstandMax As Double) As clsZWIRNStrecke
        Dim strAbst As Double, strmin As Double = AbstandMax, strmlow As clsZWIRNStrecke = Nothing
        Dim zstrZ As Long, zstrZOut As Integer
        Dim Strecke As clsZWIRNStrecke
        If Me.Count > 0 Then
            For zstrZ = 0 To Me.Count - 1
                zstrZOut = zstrZ
                Strecke = DirectCast(Me.Item(zstrZOut), clsZWIRNStrecke)
                strAbst = Strecke.GetAbstand(Y, x)
                If strAbst >= 0 Then
                    If strAbst < strmin Then
                        strmin = strAbst
                        strmlow = Strecke
                    End If
                End If
            Next
        End If
        Return strmlow
    End Function
    ''' <summary>
    ''' Averages the midpoints of the sections that have both PunktA and PunktE linked, as set by
    ''' AttachPunktdaten. Example: midpoints with YM values 1 and 5 give ym = 3. The outputs stay
    ''' untouched when no section qualifies.
    ''' </summary>
    Public Sub GetMittelpunkt(ByRef ym As Double, ByRef xm As Double)
        Dim StreckenOut As New clsZWIRNStrecken, ZStrecke As Long, ZStreckeOu As Integer
        Dim Strecke As clsZWIRNStrecke
        Dim yms As Double = 0, xms As Double = 0, nmeas As Integer = 0
        If Me.Count > 0 Then
            For ZStrecke = 0 To Me.Count - 1
                ZStreckeOu = ZStrecke
                Strecke = DirectCast(Me.Item(ZStreckeOu), clsZWIRNStrecke)
                If Strecke.PunktA IsNot Nothing And Strecke.PunktE IsNot Nothing Then
                    yms += (Strecke.PunktA.YM + Strecke.PunktE.YM) / 2
                    xms += (Strecke.PunktA.XM + Strecke.PunktE.XM) / 2
                    nmeas += 1
                End If
            Next
            If nmeas > 0 Then
                ym = yms / nmeas
                xm = xms / nmeas
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty collection when no LinieS matches. The result shares
    ''' the section objects with this list.
    ''' </summary>
    Public Function GetStreckenByNrLinie(NrLinie As String) As clsZWIRNStrecken
        Dim StreckenOut As New clsZWIRNStrecken, ZStrecke As Integer, ZStreckeOu As Integer
        Dim Strecke As clsZWIRNStrecke

        For ZStrecke = 0 To Me.Count - 1
            ZStreckeOu = ZStrecke
            Strecke = DirectCast(Me.Item(ZStreckeOu), clsZWIRNStrecke)
            If Strecke.LinieS = NrLinie Then
                StreckenOut.Add(Strecke)
            End If
        Next
        If StreckenOut.Count = 0 Then StreckenOut = Nothing
        GetStreckenByNrLinie = StreckenOut
    End Function

    ''' <summary>
    ''' Matches a section in either direction, so AP/EP and EP/AP both count. No match gives
    ''' Nothing.
    ''' </summary>
    Public Function GetStreckenByAPEP(ByVal AP As String, ByVal EP As String) As clsZWIRNStrecken
        Dim StreckenOut As New clsZWIRNStrecken, ZStrecke As Integer, ZStreckeOu As Integer
        Dim Strecke As clsZWIRNStrecke

        For ZStrecke = 0 To Me.Count - 1
            ZStreckeOu = ZStrecke
            Strecke = DirectCast(Me.Item(ZStreckeOu), clsZWIRNStrecke)
            If (Strecke.AP = AP And Strecke.EP = EP) Or (Strecke.AP = EP And Strecke.EP = AP) Then
                StreckenOut.Add(Strecke)
            End If
        Next
        If StreckenOut.Count = 0 Then StreckenOut = Nothing
        GetStreckenByAPEP = StreckenOut
    End Function


    ''' <summary>
    ''' Takes sections where the number is either endpoint. No match gives Nothing.
    ''' </summary>
    Public Function GetStreckenByPunktNr(ByVal PKtNr As String) As clsZWIRNStrecken
        Dim StreckenOut As New clsZWIRNStrecken, ZStrecke As Integer, ZStreckeOu As Integer
        Dim Strecke As clsZWIRNStrecke

        For ZStrecke = 0 To Me.Count - 1
            ZStreckeOu = ZStrecke
            Strecke = DirectCast(Me.Item(ZStreckeOu), clsZWIRNStrecke)
            If (Strecke.AP = PKtNr Or Strecke.EP = PKtNr) Then
                StreckenOut.Add(Strecke)
            End If
        Next
        If StreckenOut.Count = 0 Then StreckenOut = Nothing
        GetStreckenByPunktNr = StreckenOut
    End Function

End Class
