' Holds a list of ClsLINIVStrecke records that are read from and written to a fixed-column LINIV
' text file. It also keeps a separate list of control records, two optional header lines, and Land
' and Ordnung values. OpenFile fills both lists by reading the code field in columns 51 to 55.
' WriteToFile and WriteSortedByOrdLiVerlaufToFile write them back in the same layout: header
' lines, main records, a "-88" line, control records, then a "-99" line. Other members set or
' toggle record markers, attach point data, check for duplicates and missing points, average
' repeated measurements, and hand the records to the line-section and loop builders. Methods that
' can fail return a clsErrCol, or Nothing when there are no errors.
Option Strict Off
Option Explicit On

Imports PelroRix
Imports PelroRix.modFB712EngTools
Imports PelroRix.clsErrCol
Imports System.IO


''' <summary>
''' The class itself is the main record list, an ArrayList of ClsLINIVStrecke, and the inherited
''' Add, Remove, Clear and Item are used on it directly throughout.
''' </summary>
Public Class clsLINIVStrecken
    Inherits ArrayList

    ''' <summary>
    ''' First header line. OpenFile reads it verbatim and the writers write it verbatim; when it is
    ''' empty they write a blank line ending in "%" instead.
    ''' </summary>
    Private mSteuerzeile1 As String
    Private mSteuerzeile2 As String
    ''' <summary>
    ''' Records that follow the "-88" line in the file. They are not in the main list, so checks,
    ''' sorting and marking skip them, and the writers always emit all of them after the "-88" line.
    ''' </summary>
    Private mKontrollStrecken As ArrayList
    ''' <summary>
    ''' When True, OpenFile treats the first line as data and the writers emit no header lines.
    ''' </summary>
    Private mWithoutSteuerzeilen As Boolean
    ''' <summary>
    ''' Land and Ordnung start at -1 from the constructor and are handed on to loop building in
    ''' BildeSchleifen.
    ''' </summary>
    Private mLand As Integer
    Private mOrdnung As Integer
    ''' <summary>
    ''' Within this class it is only stored and returned by the AktStrecke property.
    ''' </summary>
    Private mAktStrecke As Object

    ReadOnly Property FormatStrecken() As String
        Get
            ' Uses the first record's format as the format of the whole list; an empty list yields
            ' an empty string.
            If Me.Count > 0 Then
                FormatStrecken = CType(Me.Item(0), ClsLINIVStrecke).FormatStrecke
            Else
                FormatStrecken = ""
            End If
        End Get
    End Property

    Property Land() As Integer
        Get
            Land = mLand
        End Get
        Set(ByVal Value As Integer)
            mLand = Value
        End Set
    End Property

    Property Ordnung() As Integer
        Get
            Ordnung = mOrdnung
        End Get
        Set(ByVal Value As Integer)
            mOrdnung = Value
        End Set
    End Property

    Property AktStrecke() As Object
        Get
            AktStrecke = mAktStrecke
        End Get
        Set(ByVal Value As Object)
            mAktStrecke = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds to the control list only, so the record is written after the "-88" line and ignored by
    ''' the checks on the main list.
    ''' </summary>
    Public Sub AddKontrollStrecke(ByVal rStrecke As ClsLINIVStrecke)
        mKontrollStrecken.Add(rStrecke)
    End Sub

    Property WithOutSteuerzeilen() As Boolean
        Get
            WithOutSteuerzeilen = mWithoutSteuerzeilen
        End Get
        Set(ByVal Value As Boolean)
            mWithoutSteuerzeilen = Value
        End Set
    End Property

    Property Steuerzeile1() As String
        Get
            Steuerzeile1 = mSteuerzeile1
        End Get
        Set(ByVal Value As String)
            mSteuerzeile1 = Value
        End Set
    End Property


    Property Steuerzeile2() As String
        Get
            Steuerzeile2 = mSteuerzeile2
        End Get
        Set(ByVal Value As String)
            mSteuerzeile2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the same flag on every main record. Several methods call this with False before they
    ''' run, so that only markings made during that run remain.
    ''' </summary>
    Public Sub MarkerStrecken(ByVal Marker As Boolean)
        Dim i As Long

        For i = 0 To Me.Count - 1
            CType(Me.Item(i), ClsLINIVStrecke).Marker = Marker
        Next
    End Sub

    ''' <summary>
    ''' Flips each main record's flag, so selected and unselected records swap.
    ''' </summary>
    Public Sub InversMarker()
        Dim i As Long
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To Me.Count - 1
            rStrecke = Me.Item(i)
            rStrecke.Marker = Not rStrecke.Marker
        Next
    End Sub

    Public Sub SetColorDraw(ByVal ColorDraw As Integer)
        Dim i As Long

        For i = 0 To Me.Count - 1
            CType(Me.Item(i), ClsLINIVStrecke).ColorDraw = ColorDraw
        Next
    End Sub

    ''' <summary>
    ''' Marks records with at least one endpoint inside the rectangle, edges included. Records
    ''' outside keep their current flag, and the order in which the two corners are given does not
    ''' matter.
    ''' </summary>
    Public Function MarkerByAusschnitt(ByVal Marker As Boolean, ByVal y1 As Double, ByVal x1 As Double,
                        ByVal y2 As Double, ByVal x2 As Double) As clsErrCol
        Dim i As Long
        Dim rStrecke As ClsLINIVStrecke
        Dim rPunktA As clsLINIVPunkt
        Dim rPunktE As clsLINIVPunkt
        Dim ErrCol As New clsErrCol
        Dim Dummy As Double

        ' Swapping puts the smaller value first, e.g. x1=50, x2=20 becomes x1=20, x2=50, so the
        ' range tests below work for any two opposite corners.
        If x1 > x2 Then
            Dummy = x1
            x1 = x2
            x2 = Dummy
        End If
        If y1 > y2 Then
            Dummy = y1
            y1 = y2
            y2 = Dummy
        End If

        For i = 0 To Me.Count - 1
            rStrecke = CType(Me.Item(i), ClsLINIVStrecke)
            rPunktA = CType(rStrecke.PunktA, clsLINIVPunkt)
            rPunktE = CType(rStrecke.PunktE, clsLINIVPunkt)
            ' A record without point data from AttachPunktInfos cannot be placed. Each missing end
            ' is reported and the record's flag is left unchanged.
            If rPunktA Is Nothing Or rPunktE Is Nothing Then
                If rPunktA Is Nothing Then
                    ErrCol.AddString("Keine Daten zum Punkt " & rStrecke.AP & " vorhanden")
                End If
                If rPunktE Is Nothing Then
                    ErrCol.AddString("Keine Daten zum Punkt " & rStrecke.EP & " vorhanden")
                End If
            Else
                ' The end point is tested only when the start point is outside, since one endpoint
                ' inside is enough.
                If rPunktA.YM >= y1 And rPunktA.YM <= y2 And
                    rPunktA.XM >= x1 And rPunktA.XM <= x2 Then
                    rStrecke.Marker = Marker
                ElseIf rPunktE.YM >= y1 And rPunktE.YM <= y2 And
                    rPunktE.XM >= x1 And rPunktE.XM <= x2 Then
                    rStrecke.Marker = Marker
                End If
            End If
        Next

        ' Returning Nothing instead of an empty collection lets callers test for success with Is
        ' Nothing.
        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        End If
        MarkerByAusschnitt = ErrCol
    End Function

    ''' <summary>
    ''' Delegates to each main record's own BerechneNOK with the same arguments.
    ''' </summary>
    Public Sub BerechneNOK(ByVal NOR As Boolean, ByVal SystemLage As String)
        Dim i As Integer

        For i = 0 To Me.Count - 1
            CType(Me.Item(i), ClsLINIVStrecke).BerechneNOK(NOR, SystemLage)
        Next
    End Sub

    Public Sub BerechneGewicht()
        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To Me.Count - 1
            rStrecke = CType(Me.Item(i), ClsLINIVStrecke)

            ' The weight is the inverse square of WegKM, e.g. WegKM 2 gives 1/4 = 0.25.
            rStrecke.Gewicht = 1 / (rStrecke.WegKM * rStrecke.WegKM)
        Next
    End Sub

    ''' <summary>
    ''' Reads records into the main list until the "-99" line or end of file; lines after "-88" go
    ''' to the control list instead. A record that fails InputData is left out and its errors are
    ''' added under its line number, while open or read failures give a single message.
    ''' </summary>
    Public Overridable Function OpenFile(ByVal Filename As String) As clsErrCol
        Dim ErrCol As New clsErrCol
        Dim Fnr As Integer
        Dim Zeile As String
        Dim rStrecke As ClsLINIVStrecke
        Dim Code As String
        Dim AktZeile As Long, i As Long
        Dim KontrollStr As Boolean = False
        Dim ErrColInput As clsErrCol

        If File.Exists(Filename) Then
            ' This handler covers only opening. After FileOpen it is switched, so a later failure
            ' is reported as a read error rather than an open error.
            On Error GoTo OpenErr
            Fnr = FreeFile()
            FileOpen(Fnr, Filename, OpenMode.Input, OpenAccess.Read)
            On Error GoTo ReadErr
            ' Header lines are kept verbatim so they can be written back unchanged.
            If Not mWithoutSteuerzeilen Then
                mSteuerzeile1 = LineInput(Fnr)
                mSteuerzeile2 = LineInput(Fnr)
                AktZeile = AktZeile + 2
            End If
            Zeile = LineInput(Fnr)
            ' The record code is taken from columns 51 to 55 and trimmed. The writers put the
            ' "-88" and "-99" markers at column 51, or at column 53 in format "8", both inside
            ' this window.
            Code = Trim(Mid(Zeile, 51, 5))

            Do While Not EOF(Fnr)
                AktZeile = AktZeile + 1
                ' "-88" switches all following records to the control list, and nothing resets the
                ' switch during this read.
                If Code = "-88" Then
                    KontrollStr = True
                ElseIf Code = "-99" Then
                    Exit Do
                ElseIf Not Code = "" Then
                    rStrecke = New ClsLINIVStrecke
                    ErrColInput = rStrecke.InputData(Zeile)
                    If Not ErrColInput Is Nothing Then
                        ' The line number goes into the sub-collection's name, so each group of
                        ' parse errors can be located in the file.
                        ErrColInput.Name = "Fehler in Zeile " & AktZeile & ": "
                        ErrCol.Add(ErrColInput)
                    Else
                        If KontrollStr Then
                            mKontrollStrecken.Add(rStrecke)
                        Else
                            Me.Add(rStrecke)
                        End If
                    End If
                End If

                i = i + 1

                ' The next line is read at the end of the loop, so the EOF test at the top decides
                ' whether another pass follows.
                Zeile = LineInput(Fnr)
                Code = Trim(Mid(Zeile, 51, 5))

            Loop
            GoTo OK
OpenErr:
            ErrCol.AddString("Fehler beim Öffnen")
            GoTo OK
ReadErr:
            ErrCol.AddString("Fehler beim Lesen")
OK:
        Else
            ErrCol.AddString("Datei nicht gefunden")
        End If
        ' All paths through the open and read handling arrive here before returning.
        FileClose(Fnr)
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Lesen der Streckendatei " & Filename
        Else
            ErrCol = Nothing
        End If
        OpenFile = ErrCol
    End Function

    ''' <summary>
    ''' Builds line sections from the main records into rAbschnitte, which is cleared first. It does
    ''' this by handing the list and its per-point connection counts to a clsLINIVLinienabschnitt.
    ''' </summary>
    Public Function GetLinienabschnitte(ByRef rAbschnitte As clsLinienabschnitte) As clsErrCol

        Dim rLinienabschnitt As New clsLINIVLinienabschnitt
        Dim ErrCol As New clsErrCol
        Dim Err As clsErrCol
        Dim PunktVerb As SortedList

        rAbschnitte.Clear()
        ' All markers are reset before the sections are built.
        Me.MarkerStrecken(False)
        PunktVerb = Me.GetPunktVerb()
        rLinienabschnitt.PunktVerb = PunktVerb
        rLinienabschnitt.Strecken = Me
        Err = rLinienabschnitt.GetStrAbschnitte(rAbschnitte)
        If Not Err Is Nothing Then
            ErrCol.Add(Err)
        End If
        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        Else
            ErrCol.Name = "Fehler bei der Ermittlung von Linienabschnitten"
        End If
        GetLinienabschnitte = ErrCol

    End Function

    ''' <summary>
    ''' Checks the main records, then passes a copy of the list to rSchleifen.CreateSchleifen
    ''' together with this list's Land and Ordnung. Check results are returned alongside
    ''' loop-building errors, and only a check result with ErrCode -1 stops before loops are built.
    ''' </summary>
    Public Function BildeSchleifen(ByVal rPunktinformationen As clsLINIVPunktdaten, _
                                   ByRef rSchleifen As clsNIVMultiSchleifen) As clsErrCol
        Dim Err As clsErrCol
        Dim ErrCol As New clsErrCol
        Dim rStrecke As ClsLINIVStrecke
        Dim rStrecken As clsLINIVStrecken
        Dim Schleifen As New SortedList
        Dim i As Integer

        ' Markers are reset so that after the check only duplicated records remain marked.
        MarkerStrecken(False)

        'Prüfen, ob alle angaben vollständig und kein Stichpunkt vorhanden ist
        Err = CheckForSchleifen()
        If Not Err Is Nothing Then
            ErrCol.Add(Err)
            ' Any other check result is kept as a warning and loop building continues.
            If Err.ErrCode = -1 Then
                GoTo ENDE
            End If
        End If

        ' CreateSchleifen gets a new list holding the same main records, so adding or removing
        ' entries there leaves this list's membership untouched. Header lines and control records
        ' are not carried over.
        rStrecken = New clsLINIVStrecken
        For i = 0 To Me.Count - 1
            rStrecke = Me.Item(i)
            rStrecken.Add(rStrecke)
        Next
        'Schleifen bilden
        rSchleifen.Land = mLand
        rSchleifen.Ordnung = mOrdnung
        Err = rSchleifen.CreateSchleifen(rPunktinformationen, rStrecken)
        If Not Err Is Nothing Then
            ErrCol.Add(Err)
        End If

ENDE:
        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        Else
            ErrCol.Name = "Fehler bzw. Warnungen bei der Bildung von Schleifen aus LINIV-Streckendaten"
        End If
        BildeSchleifen = ErrCol
    End Function

    ''' <summary>
    ''' Removes each given record from the main list with ArrayList.Remove, which drops the first
    ''' equal entry and ignores records that are not in the list.
    ''' </summary>
    Public Sub RemoveStrecken(ByVal rStrecken As ArrayList)

        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To rStrecken.Count - 1
            rStrecke = rStrecken.Item(i)
            Me.Remove(rStrecke)
        Next

    End Sub

    ''' <summary>
    ''' Runs two checks: duplicated point pairs, whose records are marked and listed, and records
    ''' without attached point data.
    ''' </summary>
    Private Function CheckForSchleifen() As clsErrCol
        Dim ErrCol As New clsErrCol
        Dim Err As clsErrCol, i As Integer
        Dim rStrecke As ClsLINIVStrecke
        Dim rStrecken As ArrayList

        'Prüfen, ob Strecken doppelt vorhanden sind
        rStrecken = GetStreckenMulti()
        If Not rStrecken Is Nothing Then
            Err = New clsErrCol
            ' Only records after the first one for a pair are counted, e.g. three records between
            ' A and B give "2 Strecken mehrfach vorhanden".
            Err.Name = rStrecken.Count.ToString & " Strecken mehrfach vorhanden"
            Err.ErrCode = False
            For i = 0 To rStrecken.Count - 1
                rStrecke = rStrecken.Item(i)
                rStrecke.Marker = True
                Err.AddString(" Strecke " & rStrecke.AP & "-" & rStrecke.EP)
            Next
            ErrCol.Add(Err)
        End If

        'Prüfen, ob für alle Punkte Beobachtungen vorhanden sind
        Err = IsExistsPunktdaten()
        If Not Err Is Nothing Then
            ErrCol.Add(Err)
        End If

        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        End If
        CheckForSchleifen = ErrCol
    End Function


    ''' <summary>
    ''' Returns the records whose unordered point pair already occurred earlier in the list, or
    ''' Nothing when there are none. The first record for each pair is not included.
    ''' </summary>
    Public Function GetStreckenMulti() As ArrayList
        Dim PolyKur As SortedList = New SortedList
        Dim rStreckenMulti As ArrayList = New ArrayList
        Dim i As Integer
        Dim Key As String
        Dim AP As String
        Dim EP As String
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To Me.Count - 1
            rStrecke = Me.Item(i)
            AP = rStrecke.AP
            EP = rStrecke.EP
            ' Ordering the two identifiers makes A-B and B-A the same key, so a measurement in the
            ' opposite direction counts as a duplicate.
            If EP < AP Then
                AP = rStrecke.EP
                EP = rStrecke.AP
            End If
            Key = AP & "_" & EP
            Try
                ' SortedList.Add throws on an existing key, and the Catch turns that into a
                ' duplicate entry.
                PolyKur.Add(Key, rStrecke)
            Catch
                rStreckenMulti.Add(rStrecke)
            End Try
        Next
        PolyKur = Nothing

        If rStreckenMulti.Count = 0 Then
            rStreckenMulti = Nothing
        End If
        Return rStreckenMulti
    End Function

    ''' <summary>
    ''' Looks up both endpoints of each main record in rPunkte and stores the results on the record;
    ''' control records get no point data here.
    ''' </summary>
    Public Sub AttachPunktInfos(ByVal rPunkte As clsLINIVPunktdaten)
        Dim rStrecke As ClsLINIVStrecke
        Dim i As Long

        For i = 0 To Me.Count - 1
            rStrecke = Me.Item(i)
            ' Records whose lookup yields Nothing are later reported by IsExistsPunktdaten,
            ' IsExistsPunkthoehen and MarkerByAusschnitt.
            rStrecke.PunktA = rPunkte(rStrecke.AP)
            rStrecke.PunktE = rPunkte(rStrecke.EP)
        Next
    End Sub


    ''' <summary>
    ''' Returns the main records in a new list ordered by the key built from start point and then
    ''' end point; the list itself is not reordered.
    ''' </summary>
    Public Function GetStreckenSorted() As ArrayList
        Dim UniquList As New SortedList
        Dim ArrList As New ArrayList
        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke

        'Strecken neu sortieren
        For i = 0 To Me.Count - 1
            rStrecke = Me.Item(i)
            ' The index suffix keeps keys unique, so several records with the same start and end
            ' point do not make Add throw.
            UniquList.Add(rStrecke.AP & "_" & rStrecke.EP & "_" & CStr(i), rStrecke)
        Next
        'Alle Werte der Liste in ein Array übertragen
        For i = 0 To UniquList.Count - 1
            rStrecke = UniquList.GetByIndex(i)
            ArrList.Add(rStrecke)
        Next
        Return ArrList
    End Function

    ''' <summary>
    ''' Streckeneinträge sortieren und in Datei schreiben
    ''' </summary>
    ''' <param name="Filename">Dateiname</param>
    ''' <remarks>
    '''   Streckeneinträge sind linienverbunden (werden zu Linienabschnitten zusammengefasst), 
    '''   Sortierung: Ordnung, Liniengruppe, Linie, Reihenfolge der Linienabschnitte (LiAbKo); 
    '''   in Liniengruppe - nach Linienschlüsseln sortiert mit dem „kleineren“ beginnend; 
    '''   in Linie - im strengen Sinne sortierte Strecken ab dem anfänglichen Endpunkt der Strecke; 
    '''   bei mehreren Linien mit gleichem anfänglichen oder auch festen Punkt wird als erste Linie 
    '''   diejenige ausgewählt, welche die „kleinere“ Liniengruppe besitzt.
    ''' </remarks>
    Public Function WriteSortedByOrdLiVerlaufToFile(ByVal Filename As String, _
                                                    ByVal strLINIVFormat As String, ByVal flgLinie As Boolean) As clsErrCol
        ' Stays Nothing on success. The first section error is returned at once, and in that case
        ' no file is written.
        Dim ErrCol As clsErrCol = Nothing
        Dim i As Integer, j As Integer, k As Integer
        Dim rStrecke As ClsLINIVStrecke
        Dim rLinienabschnitt As clsLinienabschnitt
        Dim rLinien As SortedList
        Dim rLinie As clsLINIVLinie
        Dim rLinienabschnitte As New ArrayList
        Dim rLinienabschnitt1 As clsLinienabschnitte
        Dim rTeillinien As ArrayList
        Dim BezOrdnung As String
        Dim BezLinie As String

        Me.MarkerStrecken(False)
        Dim rLinienOrdn As New SortedList
        'Strecken nach Linien sortieren
        For i = 0 To Me.Count - 1
            rStrecke = Me.Item(i)
            BezOrdnung = rStrecke.OrdnungLinie
            BezLinie = rStrecke.NrLiSchl
            ' With flgLinie set, all records fall into the single order group "0", so grouping is
            ' by line key only.
            If flgLinie Then
                BezOrdnung = 0
            End If
            ' Builds a two-level map from order group to line key, each entry holding a
            ' clsLINIVLinie with that line's records. Both levels are SortedLists, so the loops
            ' below follow key order.
            Me.AddStreckeToSortedList(rStrecke, rLinienOrdn, BezOrdnung, BezLinie)
        Next
        For j = 0 To rLinienOrdn.Count - 1
            rLinien = rLinienOrdn.GetByIndex(j)
            For i = 0 To rLinien.Count - 1
                rLinie = rLinien.GetByIndex(i)
                'Strecken einer Linie in Linienabschnitte bringen und p.r.t. sortieren
                Dim rLAbKo As New clsLINIVLinienabschnitt
                rLAbKo.Strecken = rLinie
                rLinienabschnitt1 = New clsLinienabschnitte

                ErrCol = rLAbKo.GetStrAbschnitte(rLinienabschnitt1)
                If Not ErrCol Is Nothing Then
                    GoTo ENDE
                End If

                rTeillinien = New ArrayList
                ' The sections are split into partial lines and rebuilt into a fresh
                ' clsLinienabschnitte before AktDir and SortByAPEP are applied.
                rLinienabschnitt1.GetTeillinien(rTeillinien, False)
                rLinienabschnitt1 = New clsLinienabschnitte
                For k = 0 To rTeillinien.Count - 1
                    rLinienabschnitt = rTeillinien.Item(k)
                    rLinienabschnitt1.Add(rLinienabschnitt)
                Next
                rLinienabschnitt1.AktDir()
                rLinienabschnitt1 = rLinienabschnitt1.SortByAPEP()
                ' One ordered section list per line; the writer keeps this order.
                rLinienabschnitte.Add(rLinienabschnitt1)
            Next
        Next

        ErrCol = WriteGrpAbschnitteToLINIVFile(rLinienabschnitte, Filename, strLINIVFormat)
ENDE:
        WriteSortedByOrdLiVerlaufToFile = ErrCol
    End Function


    ''' <summary>
    ''' Writes the header lines, then each section's records followed by one separator line, then a
    ''' "-88" line, all control records, and a "-99" line.
    ''' </summary>
    Private Function WriteGrpAbschnitteToLINIVFile(ByVal AbschnitteAll As ArrayList, ByVal Filename As String, _
                                                   ByVal strLINIVFormat As String) As clsErrCol
        Dim rStrecke As ClsLINIVStrecke = Nothing
        Dim rAbschnitte As clsLinienabschnitte
        Dim rAbschnitt As clsLinienabschnitt
        Dim strZeile As String
        Dim ErrCol As New clsErrCol
        Dim Fnr As Integer
        Dim i As Integer, j As Integer, k As Integer
        Dim Length As Integer, BezTSt1 As Integer, Length2 As Integer

        ' Format "8" uses 84-character lines with the code at column 53; any other value uses 81
        ' characters with the code at column 51. Each generated header or marker line ends with
        ' "%" in its last column.
        If strLINIVFormat = "8" Then
            Length = 84
            BezTSt1 = 53
            Length2 = 84
        Else
            Length = 81
            BezTSt1 = 51
            Length2 = 81
        End If

        ' Any runtime error from here on skips the remaining writes and is reported as one general
        ' message, after which the file is closed at OK.
        On Error GoTo WriteErr
        Fnr = FreeFile()
        'Nivdatei Overwrite: True
        FileOpen(Fnr, Filename, OpenMode.Output, OpenAccess.Write)
        If Not mWithoutSteuerzeilen Then
            ' A default header is spaces with "%" in the last column, e.g. 80 spaces and "%" for
            ' the 81-character format; a stored header line replaces it unchanged.
            strZeile = New String(" ", Length2)
            Mid(strZeile, Length, 1) = "%"
            If Not mSteuerzeile1 = "" Then
                strZeile = mSteuerzeile1
            End If
            PrintLine(Fnr, strZeile)
            strZeile = New String(" ", Length2)
            Mid(strZeile, Length, 1) = "%"
            If Not mSteuerzeile2 = "" Then
                strZeile = mSteuerzeile2
            End If
            PrintLine(Fnr, strZeile)
            strZeile = Nothing
        End If

        For j = 0 To AbschnitteAll.Count - 1
            rAbschnitte = AbschnitteAll.Item(j)
            For i = 0 To rAbschnitte.Count - 1
                rAbschnitt = rAbschnitte.Item(i)
                For k = 0 To rAbschnitt.Strecken.Count - 1
                    rStrecke = rAbschnitt.Strecken.Item(k)
                    strZeile = rStrecke.WriteToString(strLINIVFormat)
                    PrintLine(Fnr, strZeile)
                Next
                ' The separator line is produced by the section's last written record for the
                ' requested format.
                strZeile = rStrecke.WriteLeerzeileToString(strLINIVFormat)
                PrintLine(Fnr, strZeile)
            Next
        Next

        strZeile = New String(" ", Length2)
        ' Mid used as a statement overwrites characters in place, here columns 51 to 53, or 53 to
        ' 55 in format "8", with the marker.
        Mid(strZeile, BezTSt1, 3) = "-88"
        Mid(strZeile, Length, 1) = "%"
        PrintLine(Fnr, strZeile)
        strZeile = Nothing

        ' Control records are written unsorted, in the order they were read or added.
        If mKontrollStrecken.Count > 0 Then
            For j = 0 To mKontrollStrecken.Count - 1
                rStrecke = mKontrollStrecken.Item(j)
                strZeile = rStrecke.WriteToString(strLINIVFormat)
                PrintLine(Fnr, strZeile)
            Next
        End If

        strZeile = New String(" ", Length2)
        Mid(strZeile, BezTSt1, 3) = "-99"
        Mid(strZeile, Length, 1) = "%"
        PrintLine(Fnr, strZeile)
        strZeile = Nothing

        GoTo OK
WriteErr:
        ErrCol.AddString("allgemeinder Fehler")
OK:
        FileClose(Fnr)
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Schreiben der Streckendatei " & Filename
        Else
            ErrCol = Nothing
        End If
        WriteGrpAbschnitteToLINIVFile = ErrCol
    End Function
    ''' <summary>
    ''' Takes the order group's line map from rSortList, creating it on first use, and adds the
    ''' record to the line with key BezLinie.
    ''' </summary>
    Private Sub AddStreckeToSortedList(ByVal rStrecke As ClsLINIVStrecke, ByVal rSortList As SortedList, _
                                        ByVal BezOrdnung As String, ByVal BezLinie As String)
        ' The SortedList indexer yields Nothing for a missing key, which signals a new group.
        Dim rLinien As SortedList = rSortList(BezOrdnung)

        If rLinien Is Nothing Then
            rLinien = New SortedList
            rSortList.Add(BezOrdnung, rLinien)
        End If

        Me.AddStreckeToLinieByLiSchl(rLinien, rStrecke, BezLinie)
    End Sub

    ''' <summary>
    ''' The first record for a key creates the clsLINIVLinie and gives it that key as its name.
    ''' </summary>
    Private Sub AddStreckeToLinieByLiSchl(ByVal rLinien As SortedList, ByVal rStrecke As ClsLINIVStrecke, ByVal BezLinie As String)
        Dim rLinie As clsLINIVLinie = rLinien(BezLinie)

        If rLinie Is Nothing Then
            rLinie = New clsLINIVLinie
            rLinie.BezLinie = BezLinie
            rLinie.Add(rStrecke)
            rLinien.Add(BezLinie, rLinie)
        Else
            rLinie.Add(rStrecke)
        End If
    End Sub

    ''' <summary>
    ''' Writes every main record.
    ''' </summary>
    Public Function WriteToFile(ByVal Filename As String, ByVal strLINIVFormat As String) As clsErrCol
        Return WriteToFile(Filename, strLINIVFormat, False)
    End Function

    ''' <summary>
    ''' Uses the same layout as the sorted writer, but records come in list order with no separator
    ''' lines. With bOnlySelected only records whose Marker is set are written, while control
    ''' records are always written in full.
    ''' </summary>
    Public Function WriteToFile(ByVal Filename As String, ByVal strLINIVFormat As String, ByVal bOnlySelected As Boolean) As clsErrCol
        Dim rStrecke As ClsLINIVStrecke
        Dim strZeile As String
        Dim ErrCol As New clsErrCol
        Dim Fnr As Integer, i As Integer
        Dim Length As Integer, BezTSt1 As Integer, Length2 As Integer
        Dim write As Boolean = True

        If strLINIVFormat = "8" Then
            Length = 84
            BezTSt1 = 53
            Length2 = 84
        Else
            Length = 81
            BezTSt1 = 51
            Length2 = 81
        End If

        On Error GoTo WriteErr
        Fnr = FreeFile()
        'Nivdatei Overwrite: True
        FileOpen(Fnr, Filename, OpenMode.Output, OpenAccess.Write)
        If Not mWithoutSteuerzeilen Then
            strZeile = New String(" ", Length2)
            Mid(strZeile, Length, 1) = "%"
            If Not mSteuerzeile1 = "" Then
                strZeile = mSteuerzeile1
            End If
            PrintLine(Fnr, strZeile)
            strZeile = New String(" ", Length2)
            Mid(strZeile, Length, 1) = "%"
            If Not mSteuerzeile2 = "" Then
                strZeile = mSteuerzeile2
            End If
            PrintLine(Fnr, strZeile)
            strZeile = Nothing
        End If

        For i = 0 To Me.Count - 1
            ' write is True when all records are wanted and is replaced by the record's flag
            ' otherwise.
            write = Not bOnlySelected
            rStrecke = Me.Item(i)
            If bOnlySelected Then write = rStrecke.Marker
            If write Then
                strZeile = rStrecke.WriteToString(strLINIVFormat)
                PrintLine(Fnr, strZeile)
            End If
        Next

        strZeile = New String(" ", Length2)
        Mid(strZeile, BezTSt1, 3) = "-88"
        Mid(strZeile, Length, 1) = "%"
        PrintLine(Fnr, strZeile)
        strZeile = Nothing

        If mKontrollStrecken.Count > 0 Then
            For i = 0 To mKontrollStrecken.Count - 1
                rStrecke = CType(mKontrollStrecken.Item(i), ClsLINIVStrecke)
                strZeile = rStrecke.WriteToString(strLINIVFormat)
                PrintLine(Fnr, strZeile)
            Next
        End If

        strZeile = New String(" ", Length2)
        Mid(strZeile, BezTSt1, 3) = "-99"
        Mid(strZeile, Length, 1) = "%"
        PrintLine(Fnr, strZeile)
        strZeile = Nothing

        GoTo OK
WriteErr:
        ErrCol.AddString("allgemeinder Fehler")
OK:
        FileClose(Fnr)
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Schreiben der Streckendatei " & Filename
        Else
            ErrCol = Nothing
        End If
        WriteToFile = ErrCol
    End Function

    ''' <summary>
    ''' Collects the start and end point identifiers of all main records through AddPKZ.
    ''' </summary>
    Public Function GetPunktliste() As clsPunktliste
        Dim Punkte As New clsPunktliste
        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To Me.Count - 1
            rStrecke = CType(Me.Item(i), ClsLINIVStrecke)
            Punkte.AddPKZ(rStrecke.AP)
            Punkte.AddPKZ(rStrecke.EP)
        Next

        Return Punkte
    End Function

    ''' <summary>
    ''' Maps each point identifier to how many main records touch it, e.g. records A-B and B-C give
    ''' A=1, B=2, C=1. A record from a point to itself counts twice.
    ''' </summary>
    Public Function GetPunktVerb() As SortedList
        Dim i As Integer
        Dim PKZ As String
        Dim rPunktverb As clsPunktVerb
        Dim PunktVerb As New SortedList
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To Me.Count - 1
            rStrecke = CType(Me.Item(i), ClsLINIVStrecke)
            PKZ = rStrecke.AP
            rPunktverb = PunktVerb(PKZ)
            If rPunktverb Is Nothing Then
                rPunktverb = New clsPunktVerb
                rPunktverb.PKZ = PKZ
                rPunktverb.AnzahlVerb = 1
                PunktVerb.Add(PKZ, rPunktverb)
            Else
                rPunktverb.AnzahlVerb = rPunktverb.AnzahlVerb + 1
            End If
            PKZ = rStrecke.EP
            rPunktverb = PunktVerb(PKZ)

            If rPunktverb Is Nothing Then
                rPunktverb = New clsPunktVerb
                rPunktverb.PKZ = PKZ
                rPunktverb.AnzahlVerb = 1
                PunktVerb.Add(PKZ, rPunktverb)
            Else
                rPunktverb.AnzahlVerb = rPunktverb.AnzahlVerb + 1
            End If
        Next
        Return PunktVerb
    End Function

    ''' <summary>
    ''' Lists the identifiers of endpoints with no attached point data and returns Nothing when all
    ''' are present; the count in the name is the size of that list.
    ''' </summary>
    Public Function IsExistsPunktdaten() As clsErrCol
        Dim ErrCol As clsErrCol = Nothing
        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke
        Dim rPunktliste As New clsPunktliste

        For i = 0 To Me.Count - 1
            rStrecke = CType(Me.Item(i), ClsLINIVStrecke)
            If rStrecke.PunktA Is Nothing Then
                rPunktliste.AddPKZ(rStrecke.AP)
            End If
            If rStrecke.PunktE Is Nothing Then
                rPunktliste.AddPKZ(rStrecke.EP)
            End If
        Next

        If rPunktliste.Count > 0 Then
            ErrCol = New clsErrCol
            For i = 0 To rPunktliste.Count - 1
                ErrCol.AddString(CStr(rPunktliste.GetByIndex(i)))
            Next
            ErrCol.Name = "Keine Daten zu " & CStr(rPunktliste.Count) & " Punkten vorhanden"
        End If

        IsExistsPunktdaten = ErrCol
    End Function

    ''' <summary>
    ''' Works like IsExistsPunktdaten, but also lists an attached point whose Hoehe is empty.
    ''' </summary>
    Public Function IsExistsPunkthoehen() As clsErrCol
        Dim ErrCol As clsErrCol = Nothing
        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke
        Dim rPunktliste As New clsPunktliste

        For i = 0 To Me.Count - 1
            rStrecke = CType(Me.Item(i), ClsLINIVStrecke)
            If rStrecke.PunktA Is Nothing Then
                rPunktliste.AddPKZ(rStrecke.AP)
            Else
                If rStrecke.PunktA.Hoehe = "" Then
                    rPunktliste.AddPKZ(rStrecke.AP)
                End If
            End If
            If rStrecke.PunktE Is Nothing Then
                rPunktliste.AddPKZ(rStrecke.EP)
            Else
                If rStrecke.PunktE.Hoehe = "" Then
                    rPunktliste.AddPKZ(rStrecke.EP)
                End If
            End If
        Next

        If rPunktliste.Count > 0 Then
            ErrCol = New clsErrCol
            For i = 0 To rPunktliste.Count - 1
                ErrCol.AddString(CStr(rPunktliste.GetByIndex(i)))
            Next
            ErrCol.Name = "Bei den Streckenbeobachtungen fehlen Höhen oder Punktdaten zu " & CStr(rPunktliste.Count) & " Punkten"
        End If

        IsExistsPunkthoehen = ErrCol
    End Function

    ''' <summary>
    ''' Land and Ordnung start at -1 and both header lines are empty, so a new list writes the
    ''' default padded header lines.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mKontrollStrecken = New ArrayList
        mLand = -1
        mOrdnung = -1
        mAktStrecke = Nothing
        mSteuerzeile1 = ""
        mSteuerzeile2 = ""
    End Sub

    ''' <summary>
    ''' Appends every main record of rStrecken; its headers and control records are not taken over.
    ''' </summary>
    Public Sub AddStrecken(ByVal rStrecken As clsLINIVStrecken)
        Dim i As Integer, rStrecke As ClsLINIVStrecke

        For i = 0 To rStrecken.Count - 1
            rStrecke = CType(rStrecken.Item(i), ClsLINIVStrecke)
            Me.Add(rStrecke)
        Next
    End Sub

    ''' <summary>
    ''' Derives the new point identifier by replacing the sixth character of the existing one with
    ''' "5", e.g. "ABCDE1FGHI" gives "ABCDE5FGHI". Identifiers of any other length than 10 are
    ''' rejected.
    ''' </summary>
    Public Function AddStichstreckeTempByPKZ(ByVal rPunktdaten As clsLINIVPunktdaten, ByVal PKZExist As String) As clsErrCol
        Dim PKZNeu As String
        Dim Err As clsErrCol

        If PKZExist.Length = 10 Then
            PKZNeu = PKZExist.Substring(0, 5) & "5" & PKZExist.Substring(6, 4)
        Else
            Err = New clsErrCol("Punktkennzeichen muss 10 Zeichen lang sein")
            GoTo ENDE
        End If
        Err = AddStichstreckeTempByPKZ(rPunktdaten, PKZExist, PKZNeu)
ENDE:
        AddStichstreckeTempByPKZ = Err
    End Function

    ''' <summary>
    ''' Adds a temporary spur: a copy of the existing point with YStr set to its YM minus 100,
    ''' stored under PKZNeu in rPunktdaten, plus a record from PKZExist to PKZNeu. It fails when the
    ''' existing point is missing or PKZNeu is already taken.
    ''' </summary>
    Public Function AddStichstreckeTempByPKZ(ByVal rPunktdaten As clsLINIVPunktdaten, ByVal PKZExist As String, ByVal PKZNeu As String) As clsErrCol
        Dim rPunktA As clsLINIVPunkt
        Dim rPunktE As clsLINIVPunkt
        Dim Err As clsErrCol = Nothing

        rPunktA = rPunktdaten.Item(PKZExist)
        If rPunktA Is Nothing Then
            Err = New clsErrCol("Punkt " & PKZExist & " ist nicht vorhanden")
        Else
            rPunktE = rPunktdaten.Item(PKZNeu)
            If Not rPunktE Is Nothing Then
                Err = New clsErrCol("Stichstreckenendpunkt " & PKZNeu & " ist bereits vorhanden")
            Else
                rPunktE = rPunktA.CloneMe
                rPunktE.PKZ = PKZNeu
                rPunktE.YStr = CStr(rPunktE.YM - 100)

                rPunktdaten.Add(rPunktE.PKZ, rPunktE)

                Dim rStrecke As ClsLINIVStrecke
                ' The new record takes its remaining fields from a copy of the first main record,
                ' so the list must not be empty.
                rStrecke = CType(Me.Item(0), ClsLINIVStrecke).CloneMe
                rStrecke.AP = PKZExist
                rStrecke.EP = PKZNeu
                rStrecke.PunktA = rPunktA
                rStrecke.PunktE = rPunktE
                ' Height difference 0.0 and distance 100.0, both formatted through Format2.
                rStrecke.DH = Format2(0, "0.0")
                rStrecke.Weg = Format2(100, "0.0")
                Me.Add(rStrecke)
            End If
        End If
        AddStichstreckeTempByPKZ = Err
    End Function

    ''' <summary>
    ''' Copies the header lines, the header flag, Land and Ordnung onto rStrecken; records are not
    ''' copied.
    ''' </summary>
    Public Sub CopyHeader(ByVal rStrecken As clsLINIVStrecken)

        CopyHeaderT1(rStrecken)
        rStrecken.WithOutSteuerzeilen = mWithoutSteuerzeilen
        rStrecken.Land = mLand
        rStrecken.Ordnung = mOrdnung
    End Sub


    Public Sub CopyHeaderT1(ByVal rStrecken As clsLINIVStrecken)

        rStrecken.Steuerzeile1 = mSteuerzeile1
        rStrecken.Steuerzeile2 = mSteuerzeile2
    End Sub


    ''' <summary>
    ''' Adds this list's control records to rStrecken's control list.
    ''' </summary>
    Public Sub CopyKontrollstrecken(ByVal rStrecken As clsLINIVStrecken)
        Dim i As Integer
        Dim rStrecke As ClsLINIVStrecke

        For i = 0 To Me.mKontrollStrecken.Count - 1
            rStrecke = Me.mKontrollStrecken.Item(i)
            rStrecken.AddKontrollStrecke(rStrecke)
        Next
    End Sub

    ''' <summary>
    ''' Averages repeated measurements of each point pair into one record and replaces the main list
    ''' with one record per pair, in pair-key order. Any pair with more than two records stops the
    ''' method before anything changes.
    ''' </summary>
    Public Function MittleStrecken() As clsErrCol
        Dim ArrList As SortedList = New SortedList
        Dim Liste As ArrayList
        Dim Key As String
        Dim rStrecke As ClsLINIVStrecke
        Dim rStrecke1 As ClsLINIVStrecke
        Dim i As Integer
        Dim AP As String
        Dim EP As String
        Dim ErrCol As New clsErrCol
        Dim DHM As Double
        Dim DHStr As String
        Dim DiffM As Double

        Try
            For i = 0 To Me.Count - 1
                rStrecke = Me.Item(i)
                AP = rStrecke.AP
                EP = rStrecke.EP
                ' As in GetStreckenMulti, the two identifiers are ordered so that both directions
                ' share a key; here they are joined without a separator.
                If rStrecke.EP < AP Then
                    EP = AP
                    AP = rStrecke.EP
                End If
                Key = AP & EP
                Liste = CType(ArrList(Key), ArrayList)
                If Liste Is Nothing Then
                    Liste = New ArrayList
                    ArrList.Add(Key, Liste)
                End If
                Liste.Add(rStrecke)
            Next

            For i = 0 To ArrList.Count - 1
                Liste = CType(ArrList.GetByIndex(i), ArrayList)
                ' Every pair is checked before averaging, so the list is left untouched when any
                ' pair occurs three or more times.
                If Liste.Count > 2 Then
                    rStrecke = CType(Liste.Item(0), ClsLINIVStrecke)
                    ErrCol.AddString("Strecke " & rStrecke.AP & " nach " &
                                rStrecke.EP & " mehr als 2x vorhanden")
                End If
            Next
            If ErrCol.Count > 0 Then
                GoTo ENDE
            End If

            'Mitteln
            For i = 0 To ArrList.Count - 1
                Liste = CType(ArrList.GetByIndex(i), ArrayList)
                If Liste.Count > 1 Then
                    rStrecke = CType(Liste.Item(0), ClsLINIVStrecke)
                    DHM = rStrecke.DHM
                    AP = rStrecke.AP
                    rStrecke1 = CType(Liste.Item(1), ClsLINIVStrecke)
                    ' Records in the same direction add their height differences, while the
                    ' opposite direction subtracts the second. Example: A-B 1.2345 and B-A -1.2343
                    ' give DHM (1.2345+1.2343)/2 = 1.2344 and DiffM 0.0002, which becomes 2 after
                    ' scaling by 10000.
                    If rStrecke1.AP = AP Then
                        DHM = DHM + rStrecke1.DHM
                        DiffM = rStrecke.DHM - rStrecke1.DHM
                    Else
                        DiffM = rStrecke.DHM + rStrecke1.DHM
                        DHM = DHM - rStrecke1.DHM
                    End If

                    ' Liste.Count is 2 here, since larger groups were rejected above.
                    DHM = DHM / Liste.Count
                    DHStr = Format2(DHM, "###0.00000")
                    'Punkt und Komma aus SträngenTauscehn
                    DHStr = ChangePunktToKomma(DHStr)
                    rStrecke.DH = DHStr
                    'Aktuelle Streckendifferenzen eingeführt wegen Anforderung
                    '1.3.1.19 zur formalen Kennzeichnung der Differenz zwischen
                    'der Stammlinianschluss-, Anschlusspunkt-, oder TP/FB-Strecke und
                    'der entsprechenden Streckenbeobachtung automatisch errechnet und in
                    'das Feld "Diff" eingetragen
                    DiffM = DiffM * 10000

                    DHStr = Format2(DiffM, "##0")
                    rStrecke.Diff = DHStr
                    ' The distance becomes the mean of both WegM values divided by 10, e.g. 1200
                    ' and 1210 give 605.5 before formatting with "###0".
                    DHStr = Format2((rStrecke.WegM + rStrecke1.WegM) / 2.0# / 10.0#, "###0")
                    rStrecke.Weg = DHStr

                End If
            Next

            ' Only the first record of each group survives, carrying the averaged values; the
            ' second record of a pair is dropped, and single records stay unchanged.
            Me.Clear()
            For i = 0 To ArrList.Count - 1
                Liste = CType(ArrList.GetByIndex(i), ArrayList)
                rStrecke = CType(Liste.Item(0), ClsLINIVStrecke)
                Me.Add(rStrecke)
            Next
        Catch ex As Exception
            ' An exception leaves the list in whatever state it had reached and is returned as an
            ' error message.
            ErrCol.Add(ex.Message)
        End Try
ENDE:
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Mitteln von Streckenmessungen"
        Else
            ErrCol = Nothing
        End If
        MittleStrecken = ErrCol
    End Function

End Class
