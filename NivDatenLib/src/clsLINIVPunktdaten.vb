' Holds the points of a LINIV point file on top of clsVermPunkte and reads, edits and writes them.
' ReadFromFile looks at the first line to pick the format: either a format line followed by three
' header lines naming the position, height and gravity systems, or the old headerless format with
' fixed systems. Each data line becomes a clsLINIVPunkt keyed by PKZ until a line with PKZ -99
' ends the data. If ReadBlock was set before reading, every raw line is kept in Text; AktDaten
' then edits those lines in place and SaveBlockFile writes them back, while SaveFileAs rebuilds
' the file from the points. A second file of per-point display data (color, symbol size) is
' written by SaveInfosToFile and read back line by line through AddInfos.
Imports PelroRix
''' <summary>
''' Verwaltet die Daten in einer LINIV Punktdatei
''' </summary>
Public Class clsLINIVPunktdaten
    Inherits clsVermPunkte

    ''' <summary>
    ''' Column where the 8-character format code starts on the format line: "LINIV-Punktdateiformat"
    ''' has 22 characters, then a space in column 23, so the code begins in column 24.
    ''' </summary>
    Private Const POSLINIVFORMAT As Integer = 24

    Private Const LINIVFORMATBASE As String = "LINIV-Punktdateiformat"

    Public Const LINIVFORMATOLD As String = "LINIV_OLD"

    Public Const LINIVFORMAT_V2 As String = "20080901"

    ''' <summary>
    ''' Either the 8-character code read from the format line or LINIVFORMATOLD; it decides how
    ''' points are parsed and written and whether a header is written.
    ''' </summary>
    Private mLINIVFormat As String
    ''' <summary>
    ''' Raw lines of the last file read, in file order, so index i is zero-based line i; Nothing
    ''' unless ReadBlock was set before reading.
    ''' </summary>
    Private mText As ArrayList
    ''' <summary>
    ''' Zero-based index in mText of the -99 terminator line; AktDaten inserts new point lines at
    ''' this position.
    ''' </summary>
    Private mIdxZeile99 As Integer

    ''' <summary>
    ''' Copies this collection's three reference systems onto the point before storing it; any
    ''' exception from setting them or from the base Add is swallowed, so the caller gets no sign of
    ''' failure.
    ''' </summary>
    Public Overrides Sub Add(ByVal PKZ As Object, ByVal rPunkt As Object)
        Try
            rPunkt.SystemLage = Me.SystemLage
            rPunkt.SystemHoehe = Me.SystemHoehe
            rPunkt.SystemSchwere = Me.SystemSchwere

            MyBase.Add(PKZ, rPunkt)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Zusätzlich Prüfung auf identische YM Xm Koordinaten
    ''' </summary>
    Public Function AddPunkt(ByVal PKZ As Object, ByVal rPunkt As Object, _
                             ByVal CheckDop As Boolean) As clsErrCol
        Dim AktErr As clsErrCol
        Dim i As Integer
        Dim temp As clsLINIVPunkt

        ' Rejects the point if its plan distance to any stored point is below 0.01; e.g. stored at
        ' YM 100.000, XM 200.000 and new at 100.003, 200.004 gives 0.005 and is rejected, while
        ' 100.006, 200.008 gives exactly 0.01 and is accepted.
        If CheckDop AndAlso Count > 0 Then
            For i = 0 To Count - 1
                temp = GetByIndex(i)
                If Math.Sqrt((rPunkt.YM - temp.YM) * (rPunkt.YM - temp.YM) + (rPunkt.XM - temp.XM) * (rPunkt.XM - temp.XM)) < 0.01 Then
                    AktErr = New clsErrCol("Punkt " & PKZ.ToString & " lagemäßig schon vorhanden")
                    AddPunkt = AktErr
                    Exit Function
                End If
            Next i
        End If

        ' When the point is added, AddPunkt is never assigned and so returns Nothing; unlike Add,
        ' exceptions here come back as a message.
        Try
            rPunkt.SystemLage = SystemLage
            rPunkt.SystemHoehe = SystemHoehe
            rPunkt.SystemSchwere = SystemSchwere
            MyBase.Add(PKZ, rPunkt)
        Catch ex As Exception
            AktErr = New clsErrCol("Fehler beim Hinzufügen " & ex.Message)
            Return AktErr
        End Try
    End Function

    ''' <summary>
    ''' 1 only for the system "DHDN90", 0 for every other value; the setter ignores what is
    ''' assigned.
    ''' </summary>
    Overrides Property IdSystemlage() As Integer
        Get
            If SystemLage = "DHDN90" Then
                Return 1
            Else
                Return 0
            End If

        End Get
        Set(ByVal Value As Integer)

        End Set


    End Property


    Public ReadOnly Property Text() As ArrayList
        Get
            Return mText
        End Get
    End Property

    ''' <summary>
    ''' True whenever a line buffer exists. Assigning any value, even False, creates a new empty
    ''' buffer, so it must be set before ReadFromFile for lines to be captured, and setting it again
    ''' discards lines already captured.
    ''' </summary>
    Public Property ReadBlock() As Boolean
        Get
            If Not mText Is Nothing Then
                ReadBlock = True
            Else
                ReadBlock = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            mText = New ArrayList
        End Set
    End Property

    ''' <summary>
    ''' Enthält das Format der gelesenen LINIV-Galbase Datei;
    ''' bei MGF-Dateien Format nach "LINIV-Punktdateiformat";
    ''' bei Lesen unbekannter Format Format "LINIV_OLD"
    ''' </summary>
    Public Property LINIVFormat() As String
        Get
            Return mLINIVFormat
        End Get
        Set(ByVal Value As String)
            mLINIVFormat = Value
        End Set
    End Property


    ''' <summary>
    ''' ReadFromFile reads every line through here, so mText mirrors the file line for line;
    ''' IdxZeile and mIdxZeile99 depend on this.
    ''' </summary>
    Private Function ReadZeile(ByVal kanal As Integer) As String
        Dim strZeile As String

        strZeile = LineInput(kanal)
        If Not mText Is Nothing Then mText.Add(strZeile)
        ReadZeile = strZeile
    End Function
    ''' <summary>
    ''' Liest die Punktdatei vom LINIV-Format
    ''' </summary>
    ''' <param name="Filename">Name der Punktdatei</param>
    Public Overridable Function ReadFromFile(ByVal Filename As String) As clsErrCol
        Dim KNR As Integer
        Dim ZeileSave As String            ' Zwischenspeicherung der Zeile
        Dim ZeileInd As Integer            ' Zeilenindex
        Dim aktPunkt As clsLINIVPunkt
        Dim AktErr As clsErrCol
        Dim ErrCol As New clsErrCol
        Dim bAbbruch As Boolean

        bAbbruch = False

        ' A missing file only adds a message; the jump leads to the common close-and-return code.
        If Not IO.File.Exists(Filename) Then
            ErrCol.AddString("Punktinformationsdatei " & Filename & " nicht gefunden")
            GoTo lReadFromFileEnd
        End If


        ' Öffnen der LINIV Datei
        Try
            ' FreeFile supplies an unused file number; every exit path reaches FileClose(KNR) at
            ' lReadFromFileEnd.
            KNR = FreeFile()
            FileOpen(KNR, Filename, OpenMode.Input, OpenAccess.Read)
        Catch
            ' Fehler beim Öffnen der Datei
            ErrCol.AddString("Fehler beim Öffnen: " & Err.Description)
            GoTo lReadFromFileEnd
        End Try


        ' 1. Zeile einlesen
        Try
            ' LineInput raises at end of file, so an empty file ends up in this Catch.
            ZeileSave = ReadZeile(KNR)
        Catch
            ErrCol.AddString("Fehler beim Lesen der 1.Zeile, Datei wahrscheinlich leer")
            GoTo lReadFromFileEnd
        End Try

        ' Format festlegen
        Try
            ' ZeileInd counts the lines read so far, starting at 1, so the current line's
            ' zero-based index is always ZeileInd - 1.
            mLINIVFormat = ReadFormat(ZeileSave)
            ZeileInd = 1
            'noch 1. Zeile mit Daten
            If mLINIVFormat = clsLINIVPunktdaten.LINIVFORMATOLD Then
                SystemLage = "DHDN90"
                SystemHoehe = "DHHN92"
                SystemSchwere = "DHSN96"
                aktPunkt = CreatePunkt()
                AktErr = aktPunkt.SetData(ZeileSave, mLINIVFormat)
                If AktErr Is Nothing Then
                    If Trim(aktPunkt.PKZ) = "-99" Then
                        mIdxZeile99 = ZeileInd - 1
                        GoTo lReadFromFileEnd
                    Else
                        ' CLng raises on a non-numeric PKZ; the outer Catch then reports a general
                        ' error and stops reading.
                        If CLng(aktPunkt.PKZ) = 0 Then GoTo lReadZeileNext
                        Add(aktPunkt.PKZ, aktPunkt)
                    End If
                Else
                    AktErr.Name = "Fehler in Zeile " & ZeileInd
                    ErrCol.Add(AktErr)
                End If
                GoTo lReadZeileNext
            End If

            ' Header lines are taken by position, without checking their label: "LAGE " and "HÖHE
            ' " are 5 characters, so the value starts in column 6, and "SCHWERE " is 8, so it
            ' starts in column 9, matching what SaveFileAs writes. "LAGE ETRS89" yields "ETRS89";
            ' a shorter line yields "".
            Try
                ZeileSave = ReadZeile(KNR)
                If Len(ZeileSave) > 5 Then
                    SystemLage = Mid(ZeileSave, 6, Len(ZeileSave) - 5)
                Else
                    SystemLage = ""
                End If
                ZeileSave = ReadZeile(KNR)
                If Len(ZeileSave) > 5 Then
                    SystemHoehe = Mid(ZeileSave, 6, Len(ZeileSave) - 5)
                Else
                    SystemHoehe = ""
                End If
                ZeileSave = ReadZeile(KNR)
                If Len(ZeileSave) > 8 Then
                    SystemSchwere = Mid(ZeileSave, 9, Len(ZeileSave) - 8)
                Else
                    SystemSchwere = ""
                End If

                ' After the format line and three header lines, ZeileInd is 4.
                ZeileInd = ZeileInd + 3
            Catch
                ErrCol.AddString("Fehler beim Lesen der Headerdaten: " & Err.Description)
                GoTo lReadFromFileEnd
            End Try

lReadZeileNext:
            ' The loop reads to end of file even after the terminator (bAbbruch only stops
            ' parsing), so mText still receives every line, including any after -99.
            Do While Not EOF(KNR)
                ' 2. und folgende Zeilen einlesen
                ZeileInd = ZeileInd + 1
                ZeileSave = ReadZeile(KNR)

                If Not bAbbruch Then
                    ' Blank lines and lines starting with "*" are kept in mText but not parsed.
                    If Trim(ZeileSave) <> "" AndAlso Left(ZeileSave, 1) <> "*" Then
                        ' Eine Datenzeile gefunden
                        aktPunkt = CreatePunkt
                        ' Zero-based position of this line in mText, used by AktDaten to replace
                        ' it.
                        aktPunkt.IdxZeile = ZeileInd - 1
                        AktErr = aktPunkt.SetData(ZeileSave, mLINIVFormat)
                        If AktErr Is Nothing Then
                            ' The terminator is not stored as a point; its index is kept so that
                            ' new points can be inserted in front of it.
                            If Trim(aktPunkt.PKZ) = "-99" Then
                                mIdxZeile99 = ZeileInd - 1
                                bAbbruch = True
                                GoTo lReadZeileEndLoop
                            End If
                            ' In the old format a PKZ of 0 is skipped without a message, as for
                            ' the first line.
                            If mLINIVFormat = clsLINIVPunktdaten.LINIVFORMATOLD AndAlso CLng(aktPunkt.PKZ) = 0 Then GoTo lReadZeileEndLoop
                            ' When a PKZ appears twice, the first occurrence is kept and each
                            ' later one is reported as a duplicate.
                            If Not Me.Item(aktPunkt.PKZ) Is Nothing Then
                                AktErr = New clsErrCol
                                AktErr.AddString("PKZ " & aktPunkt.PKZ & " doppelt")
                            Else
                                Me.Add(aktPunkt.PKZ, aktPunkt)
                            End If

                        End If
                        ' SetData errors and duplicate messages are labeled with the 1-based line
                        ' number, and the rejected point is dropped.
                        If Not AktErr Is Nothing Then
                            AktErr.Name = "Zeile " & ZeileInd.ToString
                            ErrCol.Add(AktErr)
                            aktPunkt = Nothing
                        End If
                    End If
                End If
lReadZeileEndLoop:
            Loop
        Catch
            ErrCol.AddString("Allgemeiner Fehler: " & Err.Description)
            GoTo lReadFromFileEnd
        End Try

        ' Dateiname merken

        MyBase.Filename = Filename
        ' No points at all is an error. Otherwise any per-line messages get a leading count and
        ' ErrCode 0, the code this class also uses for warning-level messages, while the points
        ' that did parse remain loaded.
        If Me.Count = 0 Then
            ErrCol.AddString("Keine Punktdaten importiert")
        ElseIf ErrCol.Count > 0 Then
            ErrCol.InsertString(CStr(ErrCol.Count) & " Datensätze mit Fehlern")
            ErrCol.ErrCode = 0
        End If


lReadFromFileEnd:
        ' Datei zumachen
        FileClose(KNR)

        ' Returns Nothing when there is nothing to report; otherwise the collection is named after
        ' the file.
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Lesen der LINIV-Punktdatei " & Filename
        Else
            ErrCol = Nothing
        End If


        ReadFromFile = ErrCol

    End Function
    ''' <summary>
    ''' Schreibt die aktuellen Daten in die Datei 'Filename'--> im LINIV-Format
    ''' </summary>
    Public Overridable Function SaveFile() As clsErrCol
        ' Writes to the base class Filename, which ReadFromFile sets after a successful read.
        Return SaveFileAs(Filename)
    End Function

    ''' <summary>
    ''' Schreibt die aktuellen Daten in die Datei 'Filename' --> im LINIV-Format
    ''' </summary>
    ''' <param name="Filename">Name der Zieldatei</param>
    Public Overridable Function SaveFileAs(ByVal Filename As String) As clsErrCol

        Return SaveFileAs(Filename, False)

    End Function

    ''' <summary>
    ''' Schreibt die aktuellen Daten in die Datei 'Filename'
    ''' </summary>
    ''' <param name="Filename">Name der Zieldatei</param>
    ''' <param name="bOnlySelected">Nur markierte Punkte schreiben</param>
    Public Overridable Function SaveFileAs(ByVal Filename As String, ByVal bOnlySelected As Boolean) As clsErrCol
        Dim ErrCol As New clsErrCol
        Dim KNR As Integer
        Dim ZeileOut As String
        Dim aktPunkt As clsLINIVPunkt
        Dim i As Integer
        Dim bWrite As Boolean = True

        ' The old format has no header, and reading it assumes fixed systems, so an ETRS89
        ' position system cannot be recorded and nothing is written.
        If LINIVFormat = LINIVFORMATOLD AndAlso SystemLage = "ETRS89" Then
            ErrCol.AddString("Für das Bezugssystem ETRS89 kann das angegebene LINIV-Format nicht erzeugt werden")
            GoTo WriteEnde
        End If

        On Error GoTo WriteError
        KNR = FreeFile()
        FileOpen(KNR, Filename, OpenMode.Output, OpenAccess.Write)

        On Error GoTo WriteError2

        ' The header is written in the order ReadFromFile expects: format line, then LAGE, HÖHE
        ' and SCHWERE, with each value at the column the reader takes it from; e.g.
        ' "LINIV-Punktdateiformat 20080901" places the code at column 24.
        If LINIVFormat <> LINIVFORMATOLD Then
            ' lLINIVFormat
            ZeileOut = LINIVFORMATBASE & " " & LINIVFormat
            PrintLine(KNR, ZeileOut)

            ' LAGE
            ZeileOut = "LAGE " & SystemLage
            PrintLine(KNR, ZeileOut)
            ' HÖHE
            ZeileOut = "HÖHE " & SystemHoehe
            PrintLine(KNR, ZeileOut)

            'SCHWERE
            ZeileOut = "SCHWERE " & SystemSchwere
            PrintLine(KNR, ZeileOut)

        End If


        ' Punktdaten rausschreiben
        If Me.Count > 0 Then
            ' With no points the file gets only the header, not even the -99 terminator.
            For i = 0 To Me.Count - 1
                ' bWrite is reset for every point; with bOnlySelected only points whose Marker is
                ' set are written.
                bWrite = Not (bOnlySelected)
                aktPunkt = Me.GetByIndex(i)
                If bOnlySelected Then bWrite = aktPunkt.Marker
                If bWrite Then
                    ZeileOut = aktPunkt.WriteDataToString(LINIVFormat)
                    PrintLine(KNR, ZeileOut)
                End If

            Next

            ' Datensatz abschliessen

            Dim Abschluss As String

            ' Seven spaces followed by -99, ten characters in all; ReadFromFile recognizes it
            ' after Trim.
            Abschluss = ("       -99")
            ' In the old format, the terminator is padded to 91 characters with "%" in column
            ' 91.
            If mLINIVFormat = LINIVFORMATOLD Then
                ZeileOut = Space(91)
                Mid(ZeileOut, 1) = Abschluss
                Mid(ZeileOut, 91) = "%"
            Else
                ZeileOut = Abschluss
            End If
            PrintLine(KNR, ZeileOut)
        End If

        GoTo WriteEnde
WriteError:
        ErrCol.AddString("Fehler beim Öffnen")
        GoTo WriteEnde
WriteError2:
        ErrCol.AddString("Fehler beim Schreiben")
        GoTo WriteEnde

WriteEnde:
        FileClose(KNR)
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Schreiben der LINIV-Punktdatei " & Filename
        Else
            ErrCol = Nothing
        End If

        SaveFileAs = ErrCol


    End Function

    ''' <summary>
    ''' Schreibt das Textfeld in die gelesene Datei
    ''' ohne Veränderung
    ''' </summary>
    Public Overridable Function SaveBlockFile() As clsErrCol
        Return SaveBlockFileAs(Filename)
    End Function

    ''' <summary>
    ''' Schreibt das Textfeld in die gelesene Datei
    ''' ohne Veränderung
    ''' </summary>
    ''' <param name="Filename">Name der Zieldatei</param>
    Public Overridable Function SaveBlockFileAs(ByVal Filename As String) As clsErrCol
        ' Writes the captured lines unchanged, including comments and any edits made by AktDaten;
        ' Text must have been captured by setting ReadBlock before ReadFromFile.
        Dim ErrCol As New clsErrCol
        Dim KNR As Integer
        Dim ZeileOut As String
        Dim i As Integer

        On Error GoTo WriteError
        KNR = FreeFile()
        FileOpen(KNR, Filename, OpenMode.Output, OpenAccess.Write)

        On Error GoTo WriteError2


        ' Blockdaten rausschreiben
        For i = 0 To mText.Count - 1
            ZeileOut = mText.Item(i)
            PrintLine(KNR, ZeileOut)
        Next

        GoTo WriteEnde
WriteError:
        ErrCol.AddString("Fehler beim Öffnen")
        GoTo WriteEnde
WriteError2:
        ErrCol.AddString("Fehler beim Schreiben")
        GoTo WriteEnde

WriteEnde:
        FileClose(KNR)
        If ErrCol.Count > 0 Then
            ErrCol.Name = "Fehler beim Schreiben der LINIV-Punktdatei " & Filename
        Else
            ErrCol = Nothing
        End If

        SaveBlockFileAs = ErrCol


    End Function
    ''' <summary>
    ''' A format line needs at least 22 + 8 + 1 = 31 characters and must begin with LINIVFORMATBASE;
    ''' "LINIV-Punktdateiformat 20080901" has exactly 31 and yields "20080901". Any other first line
    ''' means the old format.
    ''' </summary>
    Private Function ReadFormat(ByVal temp As String) As String
        ReadFormat = LINIVFORMATOLD
        If Len(temp) >= Len(LINIVFORMATBASE) + 8 + 1 Then
            If Left(temp, Len(LINIVFORMATBASE)) = LINIVFORMATBASE Then
                ReadFormat = Mid(temp, POSLINIVFORMAT, 8)
            End If
        End If
    End Function


    ''' <summary>
    ''' Resets the base state and makes the default format the header-based V2, so a collection that
    ''' has not read a file writes a header.
    ''' </summary>
    Public Overrides Sub IniKlasse()
        MyBase.IniKlasse()

        mLINIVFormat = LINIVFORMAT_V2
    End Sub
    ''' <summary>
    ''' ReadFromFile and AktDaten create points only through this factory; ReadFromFile stores the
    ''' result as a clsLINIVPunkt, so an override must return that type or a subclass of it.
    ''' </summary>
    Public Overridable Function CreatePunkt() As Object
        Return New clsLINIVPunkt
    End Function

    ''' <summary>
    ''' Änderung/Anpassung der Daten vom Punktmanager
    ''' </summary>
    ''' <param name="PdNP">Punktmanager mit den neuen Punktdaten</param>
    ''' <returns>0 bei Erfolg, -1 bei Fehler</returns>
    Public Function AktDaten(ByVal PdNP As Object) As Long
        ' Merges gravity data from another point manager. Known PKZ take Schwere and SStatus and
        ' are flagged Changed, and unknown PKZ become new points with "*" in the other fields. If
        ' lines were captured, the changed lines are then rewritten in mText and the new ones are
        ' inserted before the terminator. Returns 0, the default, on success and -1 on any runtime
        ' error.
        Dim j As Long
        Dim ptmanNeu As Object
        Dim aktPunkt As Object
        Dim strNeueZeile As String
        Dim AnzTextZeilenOrg As Long
        Dim AnzPunkteOrg As Long
        Dim ColNeu As New ArrayList

        On Error GoTo lErr_AktDaten
        On Error GoTo lErr_AktDaten

        ' suchen nach neu hinzugekommenen Punkten
        AnzPunkteOrg = Count - 1
        ' New points are only collected here and added after the loop, so this pass does not
        ' change the collection it is looking up in.
        For j = 0 To PdNP.Count - 1
            ptmanNeu = PdNP.GetByIndex(j)
            aktPunkt = Item(ptmanNeu.PKZ)
            If Not aktPunkt Is Nothing Then
                aktPunkt.Schwere = ptmanNeu.Schwere
                aktPunkt.SStatus = ptmanNeu.SStatus
                aktPunkt.Changed = True
            Else
                'lege Neues Punktobjekt an
                aktPunkt = CreatePunkt()
                aktPunkt.PKZ = ptmanNeu.PKZ
                aktPunkt.Schwere = ptmanNeu.Schwere
                aktPunkt.PST = "*"
                aktPunkt.ArtHoehe = "*"
                aktPunkt.Hoehe = "*"
                aktPunkt.HStatus = "*"
                aktPunkt.Jahr = "*"
                aktPunkt.Vermarkung = "*"
                aktPunkt.Name = "*"
                aktPunkt.YStr = "*"
                aktPunkt.XStr = "*"
                aktPunkt.LStatus = "*"
                aktPunkt.AP = ""
                aktPunkt.SStatus = ptmanNeu.SStatus
                ColNeu.Add(aktPunkt)
            End If
        Next

        If Not mText Is Nothing Then
            ' The line count before any edits decides whether a point's line lies inside the
            ' original text.
            AnzTextZeilenOrg = mText.Count
            For j = 0 To Count - 1
                aktPunkt = Me.GetByIndex(j)
                If aktPunkt.Changed = True Then
                    strNeueZeile = aktPunkt.WriteDataToString(LINIVFormat)
                    ' Aktuelle Zeile löschen
                    mText.RemoveAt(aktPunkt.IdxZeile)
                    ' Removing the old line and inserting the new one at the same index keeps
                    ' every other line at its position, so the stored IdxZeile values of the other
                    ' points stay valid.
                    If aktPunkt.IdxZeile < AnzTextZeilenOrg Then
                        'alt: vor aktueller Position einfügen
                        mText.Insert(aktPunkt.IdxZeile, strNeueZeile)
                    Else
                        'neu: am Ende anfügen
                        mText.Add(strNeueZeile)
                    End If
                End If
            Next
        End If
        'neu in Col einsortieren
        For j = 0 To ColNeu.Count - 1
            ' The j-th new point goes to mIdxZeile99 + j, so new lines keep their ColNeu order and
            ' push the terminator down; with the terminator at index 50 and three new points, they
            ' land at 50, 51 and 52 and the terminator moves to 53.
            aktPunkt = ColNeu.Item(j)
            strNeueZeile = aktPunkt.WriteDataToString(LINIVFormat)
            ' Added through Add, so the new point takes this collection's reference systems.
            Me.Add(aktPunkt.PKZ, aktPunkt)
            If Not mText Is Nothing Then
                If mIdxZeile99 >= 0 Then
                    mText.Insert(mIdxZeile99 + j, strNeueZeile)
                    aktPunkt.IdxZeile = mIdxZeile99 + j
                Else
                    ' With a negative terminator index the line is appended and IdxZeile points at
                    ' the last line.
                    mText.Add(strNeueZeile)
                    aktPunkt.IdxZeile = mText.Count - 1
                End If
            End If
        Next

        Exit Function
lErr_AktDaten:
        AktDaten = -1

    End Function
    ''' <summary>
    ''' Passes the position, height and gravity systems to the base constructor.
    ''' </summary>
    Public Sub New(ByVal LS As String, ByVal HS As String, ByVal SS As String)
        MyBase.New(LS, HS, SS)
    End Sub
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Entfernt alle Punkte, die nicht in rListe sind
    ''' </summary>
    ''' <param name="rListe">Liste der zu behaltenden Punktkennzeichen</param>
    Public Sub RemoveExceptBy(ByVal rListe As clsPunktliste)
        Dim i As Integer
        Dim aktPunkt As clsLINIVPunkt

        ' Runs backwards because Remove shifts later indices down.
        For i = Me.Count - 1 To 0 Step -1
            aktPunkt = Me.GetByIndex(i)
            ' In VB a string compared with Nothing also equals "", so a PKZ whose list entry is
            ' empty is removed as well.
            If CStr(rListe.Item(aktPunkt.PKZ)) = Nothing Then
                Me.Remove(aktPunkt.PKZ)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fügt Punkte rPunkte hinzu
    ''' </summary>
    ''' <param name="rPunkte">Hinzuzufügende Punktdaten</param>
    Public Function AddPunkte(ByVal rPunkte As clsLINIVPunktdaten) As clsErrCol
        ' A non-empty collection accepts points only if all three reference systems match;
        ' otherwise nothing is added and each mismatch is reported. An empty collection adopts the
        ' systems of rPunkte.
        Dim ErrCol As New clsErrCol
        Dim i As Integer
        Dim aktPunkt As clsLINIVPunkt

        If Me.Count > 0 Then
            ' Testen ob Koordinatensysteme identisch sind
            If rPunkte.SystemLage <> SystemLage Then
                ErrCol.AddString("Lagesystem nicht identisch")
            End If
            If rPunkte.SystemHoehe <> SystemHoehe Then
                ErrCol.AddString("Höhensystem nicht identisch")
            End If
            If rPunkte.SystemSchwere <> SystemSchwere Then
                ErrCol.AddString("Schweresystem nicht identisch")
            End If
        Else
            ' Koordinatensysteme übernehmen
            SystemLage = rPunkte.SystemLage
            SystemHoehe = rPunkte.SystemHoehe
            SystemSchwere = rPunkte.SystemSchwere
        End If

        If ErrCol.Count <= 0 Then
            For i = 0 To rPunkte.Count - 1
                aktPunkt = rPunkte.GetByIndex(i)
                ' Add swallows failures, so a point rejected by the base collection is skipped
                ' without a message.
                Add(aktPunkt.PKZ, aktPunkt)
            Next
        End If

        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        Else
            ErrCol.Name = "Fehler beim Hinzufügen von Punkten zur aktuellen Punktliste"
        End If
        AddPunkte = ErrCol
    End Function

    ''' <summary>
    ''' Counts the points whose IsAP is set.
    ''' </summary>
    Public Function GetAnzAnschlusspunkte() As Integer
        Dim i As Integer
        Dim Summe As Integer
        Dim aktPunkt As clsLINIVPunkt

        Summe = 0
        For i = 0 To Me.Count - 1
            aktPunkt = Me.GetByIndex(i)
            If aktPunkt.IsAP Then Summe += 1
        Next
        Return Summe
    End Function

    ''' <summary>
    ''' Sets every point's Marker to the given value; InversMarker flips each one instead.
    ''' </summary>
    Public Sub MarkerPunkte(ByVal Marker As Boolean)
        Dim j As Long
        For j = 0 To Me.Count - 1
            CType(Me.GetByIndex(j), clsLINIVPunkt).Marker = Marker
        Next j
    End Sub
    ''' <summary>
    ''' Shifts every point by Dy and Dx through the point's own MoveDyDx.
    ''' </summary>
    Public Sub MovePunkteDyDx(ByVal Dy As Double, ByVal Dx As Double)
        Dim j As Long
        For j = 0 To Me.Count - 1
            CType(Me.GetByIndex(j), clsLINIVPunkt).MoveDyDx(Dy, Dx)
        Next j
    End Sub

    Public Sub InversMarker()
        Dim j As Long
        Dim aktPunkt As clsLINIVPunkt
        For j = 0 To Me.Count - 1
            aktPunkt = Me.GetByIndex(j)
            aktPunkt.Marker = Not aktPunkt.Marker
        Next j
    End Sub
    ''' <summary>
    ''' Sorts the two corners so any pair of opposite corners works, then marks the points inside,
    ''' bounds included; e.g. y1=10, x1=50, y2=0, x2=20 becomes y 0 to 10 and x 20 to 50.
    ''' </summary>
    Public Sub MarkerByAusschnitt(ByVal Marker As Boolean, ByVal y1 As Double, ByVal x1 As Double, ByVal y2 As Double, ByVal x2 As Double)
        Dim ErrCol As clsErrCol = New clsErrCol
        Dim aktPKZ As String
        Dim aktPunkt As clsLINIVPunkt
        Dim a As Long

        ' Koordinaten richtig aneinadner reihen
        If x1 > x2 Then
            Dim temp As Double
            temp = x1 : x1 = x2 : x2 = temp
        End If

        If y1 > y2 Then
            Dim temp As Double
            temp = y1 : y1 = y2 : y2 = temp
        End If


        For a = 0 To Me.Count - 1
            aktPunkt = Me.GetByIndex(a)
            If Not aktPunkt Is Nothing Then
                If aktPunkt.YM >= y1 And aktPunkt.YM <= y2 And aktPunkt.XM >= x1 And aktPunkt.XM <= x2 Then
                    aktPunkt.Marker = Marker
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the Marker for each PKZ in the list. PKZ not found here are collected as messages with
    ''' ErrCode 0 under a name giving their count, while the found ones are still marked.
    ''' </summary>
    Public Function MarkerPunkteByListe(ByVal rListe As clsPunktliste, ByVal Marker As Boolean) As clsErrCol

        Dim ErrCol As clsErrCol = New clsErrCol
        Dim aktPKZ As String
        Dim aktPunkt As clsLINIVPunkt
        Dim a As Long

        For a = 0 To rListe.Count - 1
            aktPKZ = rListe.GetByIndex(a)
            aktPunkt = Me.Item(aktPKZ)
            If Not aktPunkt Is Nothing Then
                aktPunkt.Marker = Marker
            Else
                ErrCol.AddString(aktPKZ)
            End If
        Next

        If ErrCol.Count > 0 Then
            ErrCol.ErrCode = 0
            ErrCol.Name = ErrCol.Count.ToString & " PKZ der Liste nicht bei Punktdaten gefunden:"
        Else
            ErrCol = Nothing
        End If

        MarkerPunkteByListe = ErrCol

    End Function
    ''' <summary>
    ''' Gives every point the same draw color.
    ''' </summary>
    Public Sub SetColorDraw(ByVal ColorDraw As Integer)
        Dim a As Long

        For a = 0 To Me.Count - 1
            CType(Me.GetByIndex(a), clsLINIVPunkt).ColorDraw = ColorDraw
        Next
    End Sub

    ''' <summary>
    ''' Schreibt die Zusatzinformationen (Farben, Markierung, ...)
    ''' in die Datei Filename
    ''' </summary>
    ''' <param name="Filename">Name der Informationsdatei</param>
    Public Function SaveInfosToFile(ByVal Filename As String) As clsErrCol
        ' Writes one line per point from WriteInfosToString; ReadInfosFromFile reads these lines
        ' back through AddInfos, which expects PKZ, color and symbol size separated by ";".
        Dim Errcol As New clsErrCol
        Dim KNR As Integer
        Dim ZeileOut As String
        Dim i As Integer

        On Error GoTo WriteError
        KNR = FreeFile()
        FileOpen(KNR, Filename, OpenMode.Output, OpenAccess.Write)

        On Error GoTo WriteError2


        ' Punktdaten rausschreiben
        If Me.Count > 0 Then
            For i = 0 To Me.Count - 1
                ZeileOut = CType(Me.GetByIndex(i), clsLINIVPunkt).WriteInfosToString
                PrintLine(KNR, ZeileOut)
            Next
        End If

        GoTo WriteEnde
WriteError:
        Errcol.AddString("Fehler beim Öffnen")
        GoTo WriteEnde
WriteError2:
        Errcol.AddString("Fehler beim Schreiben")
        GoTo WriteEnde

WriteEnde:
        FileClose(KNR)
        If Errcol.Count > 0 Then
            Errcol.Name = "Fehler beim Schreiben der Informationsdatei zu Punktdaten " & Filename
        Else
            Errcol = Nothing
        End If

        SaveInfosToFile = Errcol

    End Function

    ''' <summary>
    ''' Liest die Datei der Zusatzinformationen wieder ein
    ''' </summary>
    ''' <param name="FileInfos">Name der Informationsdatei</param>
    Public Function ReadInfosFromFile(ByVal FileInfos As String) As clsErrCol
        ' Each line is applied through AddInfos, and a failing line does not stop the rest. A
        ' message with ErrCode -1 is labeled "Fehler" and any other code "Warnung"; the overall
        ' heading follows the collection's own ErrCode in the same way.
        Dim ErrCol As New clsErrCol
        Dim AktErr As clsErrCol
        Dim KNR As Integer
        Dim ZeileSave As String
        Dim ZeileInd As Integer


        If Not IO.File.Exists(FileInfos) Then
            ErrCol.AddString("Datei nicht gefunden")
            GoTo lReadFromFileEnd
        End If

        ' Öffnen der Darstellungsdatei
        KNR = FreeFile()
        FileOpen(KNR, FileInfos, OpenMode.Input, OpenAccess.Read)

        ZeileInd = 0
        Do While Not EOF(KNR)
            ' Zeileninfo
            ZeileInd = ZeileInd + 1
            ZeileSave = LineInput(KNR)

            AktErr = AddInfos(ZeileSave)
            If Not AktErr Is Nothing Then
                Dim StrWarning As String

                ' AddInfos creates the missing-point message with code 0, so that case is labeled
                ' a warning.
                If AktErr.ErrCode = -1 Then
                    StrWarning = "Fehler"
                Else
                    StrWarning = "Warnung"
                End If
                AktErr.Name = StrWarning & " in Zeile " & ZeileInd
                ErrCol.Add(AktErr)
            End If
        Loop

lReadFromFileEnd:
        ' Datei zumachen

        FileClose(KNR)
        If ErrCol.Count > 0 Then
            Dim StrWarning As String

            If ErrCol.ErrCode = -1 Then
                StrWarning = "Fehler"
            Else
                StrWarning = "Warnung"
            End If
            ErrCol.Name = StrWarning & " beim Lesen der Datei der Zusatzinformationen " & FileInfos
        Else
            ErrCol = Nothing
        End If


        ReadInfosFromFile = ErrCol
    End Function

    ''' <summary>
    ''' Fügt zu bestimmten Punkten Zusatzinformationen hinzu
    ''' </summary>
    ''' <param name="strBeob">zu analysierender String</param>
    Public Function AddInfos(ByVal strBeob As String) As clsErrCol
        ' The line is split at ";" into PKZ, color and symbol size; tokens after the third are
        ' ignored. E.g. "A1;255;3" sets ColorDraw 255 and SymbolSize 3 on point A1. Returns
        ' Nothing when both values were applied.
        Dim ErgArray As ArrayList
        Dim strPKZ As String
        Dim strColor As String
        Dim strSymsize As String
        Dim aktpunkt As clsLINIVPunkt
        Dim ErrCol As clsErrCol


        ErrCol = Nothing

        ' kompletten String analysieren
        ErgArray = modFB712EngTools.TokensToArrayList2(strBeob, ";")
        If ErgArray.Count = 0 Then
            ErrCol = New clsErrCol("Keine Elemente gefunden")
            GoTo ReadInfosEnde
        End If
        If ErgArray.Count < 3 Then
            ErrCol = New clsErrCol("Weniger als 3 Elemente gefunden")
            GoTo ReadInfosEnde
        End If
        strPKZ = CStr(ErgArray.Item(0))
        aktpunkt = Me.Item(strPKZ)
        ' An unknown PKZ gets code 0, which ReadInfosFromFile treats as a warning rather than an
        ' error.
        If aktpunkt Is Nothing Then
            ErrCol = New clsErrCol("Punkt nicht in Liste gefunden:" & strPKZ, 0)
            GoTo ReadInfosEnde
        End If
        strColor = CStr(ErgArray.Item(1))
        If Not IsNumeric(strColor) Then
            ErrCol = New clsErrCol("Farbwert nicht numerisch: " & strColor)
            GoTo ReadInfosEnde
        Else
            ' The color is applied before the symbol size is checked, so a line with a valid color
            ' but a non-numeric size still changes the color.
            aktpunkt.ColorDraw = CLng(strColor)
        End If
        strSymsize = CStr(ErgArray.Item(2))
        If Not IsNumeric(strSymsize) Then
            ErrCol = New clsErrCol("Farbwert nicht numerisch: " & strSymsize)
            GoTo ReadInfosEnde
        End If
        aktpunkt.SymbolSize = CInt(strSymsize)

ReadInfosEnde:
        AddInfos = ErrCol

    End Function

End Class
