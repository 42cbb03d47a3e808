' Gathers isolines (clsIso2Linie objects, each a level H with a list of clsIso2Punkt points) in
' one ArrayList, then builds them up, trims them, and reads and writes them. Grid segments enter
' through AddGitterlinien, which passes each one to AddLinie. AddLinie attaches a segment to the
' first line of matching level that accepts it, or else starts a new line. AddIsolinien is then
' called to join the resulting pieces of equal level. LimitByPolygon cuts the lines at a polygon
' using point and line markers, and the import/export methods use a semicolon-separated text
' format. Abstand is shared state: it sets the level tolerance and is stored in the file header.
Imports PelroRix.modFB712EngTools
Imports PelroRix
Imports KoordtransLib.modKoordTrans

''' <summary>
''' Liste von ISo-Linien
''' </summary>
Public Class clsIso2Linien
    ''' <summary>
    ''' Holds clsIso2Linie objects. AddIsolinien and ReadFromFile replace it with a new list, so a
    ''' reference taken earlier through colIsoL no longer reflects this object after those calls.
    ''' </summary>
    Private mColIsoL As ArrayList
    Private mcolNewIsoL As ArrayList
    ''' <summary>
    ''' Feste Linienabstände
    ''' </summary>
    Private mAbstand As Double
    Public Property Abstand() As Double
        Get
            Return mAbstand
        End Get
        Set(ByVal Abstand As Double)
            mAbstand = Abstand
        End Set
    End Property
    Public ReadOnly Property AnzIsoLinien() As Long
        Get
            Return mColIsoL.Count
        End Get
    End Property
    ''' <summary>
    ''' alle Linien
    ''' </summary>
    Public ReadOnly Property colIsoL() As ArrayList
        Get
            ' Returns the live list rather than a copy, so callers who add or remove items change
            ' this object's lines directly.
            Return mColIsoL
        End Get
    End Property
    ''' <summary>
    ''' löscht die Linienliste
    ''' </summary>
    Public Sub Clear()
        If mColIsoL.Count > 0 Then
            Dim objIso2l As clsIso2Linie
            Dim i As Integer
            Dim e As IEnumerator = mColIsoL.GetEnumerator
            While e.MoveNext
                objIso2l = CType(e.Current, clsIso2Linie)
            End While
            ' Count is read once when the loop starts, so removing index 0 that many times empties
            ' the list.
            For i = 0 To mColIsoL.Count - 1
                mColIsoL.RemoveAt(0)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Writes one row per point as flag;Y;X. The flag is 2 for the first point of each line and 0
    ''' for the following points, so the points can be split back into lines. With no lines, no file
    ''' is written and Nothing is returned.
    ''' </summary>
    Public Function ExportForDigiAtlas1(ByVal FileOut As String) As clsErrCol
        Dim i As Integer
        Dim irichtung As Integer
        Dim sOut As String
        Dim objOeb As Object
        Dim colIso2P As ArrayList
        Dim j As Integer
        Dim obji2P As clsIso2Punkt
        Dim m_UFile2 As Integer

        Dim errCol As New clsErrCol

        If mColIsoL.Count > 0 Then
            'Datei zum Export öffnen
            m_UFile2 = FreeFile()
            Try
                FileOpen(m_UFile2, FileOut, OpenMode.Output, OpenAccess.Write)
            Catch ex As Exception
                errCol.AddString("Datei " & FileOut & " konnte nicht geöffnet werden")
                errCol.AddString(ex.Message)
                ' The file was never opened here, so the jump skips both writing and closing.
                GoTo Fertig
            End Try
            Try
            For Each objOeb In mColIsoL
                irichtung = 2
                ' objOeb is typed Object, so Punkte is resolved late at run time.
                colIso2P = objOeb.Punkte
                For j = 0 To colIso2P.Count - 1
                    ' For a line with three points the flags are 2, 0, 0.
                    If j > 0 Then irichtung = 0
                    obji2P = CType(colIso2P(j), clsIso2Punkt)
                    sOut = irichtung.ToString & ";" & Format2(obji2P.Y, "#######0") & ";" & Format2(obji2P.X, "#######0")
                    PrintLine(m_UFile2, sOut)
                Next j
            Next
            Finally
                ' This closes the file even when writing throws. Such an exception is not put into
                ' errCol; it leaves the function.
                FileClose(m_UFile2)
            End Try
        End If

Fertig:
        ' Nothing signals success; otherwise the collection gets a heading name.
        If errCol.Count = 0 Then
            errCol = Nothing
        Else
            errCol.Name = "Fehler beim Schreiben der Isolinienliste für DigiAtlas"
        End If
        Return errCol
    End Function
    ''' <summary>
    ''' sammelt in der Liste alle Linien mit gleichem ya, xa, ye und xe zu einer Linie 
    ''' </summary>
    Public Function AddIsolinien() As Long
        ' Any runtime error jumps to ErrorHandler, which returns -1; otherwise the result is 0.
        On Error GoTo ErrorHandler

        Dim lErg As Long
        Dim objIso2L1 As clsIso2Linie
        Dim objIso2L2 As clsIso2Linie
        Dim i1, i2 As Long

        Dim newColIsoL As New ArrayList
        ' Takes the first line off the list and keeps trying to absorb another line of the same
        ' level. A positive result from AddIsoLinie means the two were joined. For example, with
        ' L1 first and remaining lines L2 and L3: if L2 joins L1, the scan restarts on [L3], and
        ' if L3 is rejected, L1 is finished.
        Do While mColIsoL.Count > 0
            objIso2L1 = mColIsoL.Item(0)
            mColIsoL.RemoveAt(0)
            Dim bFremde As Boolean = False
            Do While mColIsoL.Count > 0
                bFremde = False
                i2 = -1
                ' After every successful join the scan starts again from the front, because the
                ' grown line may now connect to lines it rejected before.
                Dim e As IEnumerator = mColIsoL.GetEnumerator
                While e.MoveNext
                    objIso2L2 = CType(e.Current, clsIso2Linie)
                    ' i2 counts the enumerated items so that RemoveAt hits the line just joined.
                    i2 = i2 + 1
                    If Math.Abs(objIso2L1.H - objIso2L2.H) < (mAbstand / 100) Then
                        lErg = objIso2L1.AddIsoLinie(objIso2L2)
                        If lErg > 0 Then
                            mColIsoL.RemoveAt(i2)
                            bFremde = True
                            ' Leaving the enumeration right after RemoveAt is required, because an
                            ' ArrayList enumerator throws once its list has been changed.
                            Exit While
                        End If
                    End If
                End While
                ' A full pass with no join means the line cannot grow any further.
                If Not bFremde Then Exit Do
            Loop
            newColIsoL.Add(objIso2L1)
        Loop
        mColIsoL = Nothing
        mColIsoL = newColIsoL
        AddIsolinien = 0
        Exit Function

ErrorHandler:
        AddIsolinien = -1
    End Function
    ''' <summary>
    ''' Returns the result of the last AddLinie call only, so an earlier -1 is overwritten. A
    ''' Nothing or empty list returns the default 0.
    ''' </summary>
    Public Function AddGitterlinien(ByVal colLinien As ArrayList) As Long
        On Error GoTo ErrorHandler
        If colLinien Is Nothing Then Exit Function
        Dim objGitterQLinie As clsIso2GitterQLinie
        Dim e As IEnumerator = colLinien.GetEnumerator
        While e.MoveNext
            objGitterQLinie = CType(e.Current, clsIso2GitterQLinie)
            AddGitterlinien = AddLinie(objGitterQLinie.ya, objGitterQLinie.xa, objGitterQLinie.ye, objGitterQLinie.xe, objGitterQLinie.H, objGitterQLinie.Steigung)
        End While
        Exit Function
ErrorHandler:
        AddGitterlinien = -1
    End Function
    ''' <summary>
    ''' fügt eine Linie hinzu. Suche nach Linie gleichen H, an der die Linie angefügt werden kann 
    ''' </summary>
    ''' <returns>0 ok, -1 Fehler</returns>
    ''' <remarks>Linien gleicher Höhe müssen durch AddIsolinien() verbunden werden</remarks>
    Private Function AddLinie(ByVal ya As Double, ByVal xa As Double, ByVal ye As Double, ByVal xe As Double, ByVal H As Double, ByVal Steigung As Integer) As Long
        On Error GoTo ErrorHandler
        Dim objIso2Linie As clsIso2Linie
        Dim lErg As Long
        ' Zero-length segments are rejected with -1 and not stored.
        If ya = ye And xa = xe Then AddLinie = -1 : Exit Function
        If mColIsoL.Count > 0 Then
            Dim e As IEnumerator = mColIsoL.GetEnumerator
            While e.MoveNext
                objIso2Linie = CType(e.Current, clsIso2Linie)
                ' A negative result from a candidate line means the segment does not attach there,
                ' so the search moves on to the next line.
                If Math.Abs(objIso2Linie.H - H) < (mAbstand / 100) Then
                    lErg = objIso2Linie.AddLinie(ya, xa, ye, xe, Steigung)
                    If lErg >= 0 Then
                        AddLinie = lErg
                        Exit Function
                    End If
                End If
            End While
        End If
        ' No existing line took the segment, so it starts a new line at level H.
        objIso2Linie = New clsIso2Linie
        objIso2Linie.H = H
        AddLinie = objIso2Linie.AddLinie(ya, xa, ye, xe, Steigung)
        mColIsoL.Add(objIso2Linie)
        Exit Function
ErrorHandler:
        AddLinie = -1
    End Function
    Public Sub New()
        ' Both lists must exist before any other call, since most members use mColIsoL without a
        ' Nothing check.
        mColIsoL = New ArrayList
        mcolNewIsoL = New ArrayList
    End Sub
    ''' <summary>
    ''' löscht die Isolinien außerhalb des Polygons
    ''' </summary>
    Public Sub LimitByPolygon(ByVal rPolygon As clsYXKoordinaten)
        Dim i1, i2 As Integer
        Dim objIso2Linie As clsIso2Linie
        Dim objIso2Linie2 As clsIso2Linie
        Dim objIso2Punkt As clsIso2Punkt
        Dim cUmring As New clsUmring
        ' The count is taken before pieces are appended, so the second loop visits only the
        ' original lines.
        Dim nIniAnzLinien As Integer = mColIsoL.Count
        cUmring.IniByUmringPunkte(rPolygon)
        For i1 = 0 To mColIsoL.Count - 1
            objIso2Linie = mColIsoL.Item(i1)
            For i2 = 0 To objIso2Linie.Punkte.Count - 1
                objIso2Punkt = CType(objIso2Linie.Punkte.Item(i2), clsIso2Punkt)
                ' A result of 0 is treated as outside the polygon. Such a point gets marker 1 and
                ' its line is flagged; other points get marker 0. A line's marker is only ever set
                ' to 1 here.
                If cUmring.GetLageByKoord(objIso2Punkt.Y, objIso2Punkt.X) = 0 Then
                    objIso2Punkt.Marker = 1
                    objIso2Linie.Marker = 1
                Else
                    objIso2Punkt.Marker = 0
                End If
            Next i2
        Next i1
        Dim collines As ArrayList
        For i1 = 0 To nIniAnzLinien - 1
            objIso2Linie = mColIsoL.Item(i1)
            'outside
            If objIso2Linie.Marker = 1 Then
                ' Pieces are requested from the points with marker 0 and appended at the end of
                ' the list.
                collines = objIso2Linie.GetTeillinienByMarkedPoints(0, rPolygon)
                If collines IsNot Nothing Then
                    For i2 = 0 To collines.Count - 1
                        objIso2Linie2 = CType(collines(i2), clsIso2Linie)
                        mColIsoL.Add(objIso2Linie2)
                    Next i2
                End If
            End If
        Next i1
        'remove elements outside
        nIniAnzLinien = mColIsoL.Count
        ' Running backwards keeps RemoveAt from shifting the items not yet visited. For example,
        ' three lines where the second has an outside point and yields two pieces become five
        ' items, and removing the flagged original leaves four.
        For i1 = nIniAnzLinien - 1 To 0 Step -1
            objIso2Linie = CType(mColIsoL.Item(i1), clsIso2Linie)
            'outside
            If objIso2Linie.Marker = 1 Then
                mColIsoL.RemoveAt(i1)
            End If
        Next i1
    End Sub
#Region "Import Export"
    ''' <summary>
    ''' schreibt die Isolinien in eine offene Datei
    ''' </summary>
    ''' <param name="wr">Das Stream-Write-Objekt für die Datei</param>
    ''' <returns>Fehlermeldung oder nothing</returns>
    Public Function WriteToOpenFile(ByVal wr As System.IO.StreamWriter) As clsErrCol
        Dim i, j As Integer
        Dim sLine As String
        Dim colIso2P As ArrayList
        Dim obji2P As clsIso2Punkt
        Dim objIso2Linie As clsIso2Linie
        Dim errCol As New clsErrCol

        If mColIsoL Is Nothing Then
            errCol.AddString("Kein Isolinienobjekt vorhanden")
        Else
            'Kopf schreiben
            sLine = "*Isolinieninformationen"
            ' Layout: a '*' remark line, then ISOLINIEN;Abstand;count, then for each line
            ' ISOLINIE;H;n followed by n rows of Y;X. ReadFromOpenFile relies on these counts to
            ' know how many rows follow. The stream is left open for the caller.
            wr.WriteLine(sLine)
            sLine = "ISOLINIEN;" & mAbstand.ToString & ";" & mColIsoL.Count
            wr.WriteLine(sLine)
            For Each objIso2Linie In mColIsoL
                colIso2P = objIso2Linie.Punkte
                sLine = "ISOLINIE;" & objIso2Linie.H.ToString & ";" & colIso2P.Count.ToString
                wr.WriteLine(sLine)
                For j = 0 To colIso2P.Count - 1
                    obji2P = CType(colIso2P(j), clsIso2Punkt)
                    ' Coordinates are written with the pattern #######0, whereas Abstand and H use
                    ' ToString.
                    sLine = Format2(obji2P.Y, "#######0") & ";" & Format2(obji2P.X, "#######0")
                    wr.WriteLine(sLine)
                Next j
            Next
        End If
        If errCol.Count = 0 Then
            errCol = Nothing
        Else
            errCol.Name = "Fehler beim Schreiben der Isolinien"
        End If
        Return errCol
    End Function
    ''' <summary>
    ''' Lesen von der offenen Datei FileIn
    ''' </summary>
    ''' <param name="sr">Das Stream-Read-Objekt</param>
    ''' <returns>Fehlermeldung oder nothing</returns>
    Public Function ReadFromOpenFile(ByVal sr As System.IO.StreamReader) As clsErrCol
        Dim sLine As String
        Dim strTemp() As String
        Dim i, j As Integer
        Dim AnzIso As Long
        Dim obji2P As clsIso2Punkt
        Dim objIsoLinie As clsIso2Linie
        Dim errCol As New clsErrCol

        If mColIsoL Is Nothing Then
            errCol.AddString("Kein Isolinienobjekt vorhanden")
        Else
            ' Blank lines and '*' lines are skipped. The first other line is expected to be the
            ' ISOLINIEN header; if it is not, AnzIso stays 0, nothing is read and the loop ends.
            Do While True
                sLine = sr.ReadLine
                If sLine Is Nothing Then
                    Exit Do
                End If
                If sLine.Trim = "" Then
                    Continue Do
                End If
                If sLine.Substring(0, 1) = "*" Then
                    Continue Do
                End If
                strTemp = Split(sLine, ";")
                If strTemp(0) = "ISOLINIEN" Then
                    ' These conversions use the current culture, matching the ToString calls in
                    ' WriteToOpenFile.
                    mAbstand = CType(strTemp(1), Double)
                    AnzIso = CType(strTemp(2), Integer)
                End If
                Try
                    ' Lines are appended to whatever mColIsoL already holds, which is why
                    ' ReadFromFile replaces the list first.
                    For i = 0 To AnzIso - 1
                        sLine = sr.ReadLine
                        strTemp = Split(sLine, ";")
                        If strTemp(0) = "ISOLINIE" Then
                            Dim anzPunkte As Integer = CType(strTemp(2), Integer)
                            objIsoLinie = New clsIso2Linie
                            objIsoLinie.H = CType(strTemp(1), Double)
                            For j = 0 To anzPunkte - 1
                                sLine = sr.ReadLine
                                strTemp = Split(sLine, ";")
                                obji2P = New clsIso2Punkt
                                obji2P.Y = CType(strTemp(0), Double)
                                obji2P.X = CType(strTemp(1), Double)
                                objIsoLinie.Punkte.Add(obji2P)
                            Next
                            mColIsoL.Add(objIsoLinie)
                        Else
                            errCol.AddString("Fehler beim Lesen")
                            ' A wrong record tag stops reading; the lines completed so far stay in
                            ' the list.
                            GoTo L1
                        End If
                    Next
                Catch ex As Exception
                    ' A conversion failure or a missing row throws here; its message is collected,
                    ' and the lines already added remain.
                    errCol.AddString(ex.Message)
                End Try
                ' Only one ISOLINIEN block is read per call.
                Exit Do
            Loop
        End If

L1:
        If errCol.Count = 0 Then
            errCol = Nothing
        Else
            errCol.Name = "Fehler beim Lesen der Isolinien"
        End If
        Return errCol
    End Function
    Public Function ReadFromFile(ByVal FileIn As String) As clsErrCol
        Dim errCol As New clsErrCol
        If Not IO.File.Exists(FileIn) Then
            errCol.AddString("Datei nicht gefunden")
        Else
            Try
                ' Uses the system default encoding.
                Dim sr As New System.IO.StreamReader(FileIn, System.Text.Encoding.Default)
                Try
                ' The old lines are dropped before reading, even if reading then fails.
                mColIsoL = New ArrayList
                Dim errRead As clsErrCol = ReadFromOpenFile(sr)
                ' Errors from reading replace the local collection, which still has no entries at
                ' this point.
                If errRead IsNot Nothing Then errCol = errRead
                Finally
                    sr.Close()
                End Try
            Catch ex As Exception
                errCol.AddString(ex.Message)
            End Try
        End If
        If errCol.Count = 0 Then
            errCol = Nothing
        Else
            errCol.Name = "Fehler beim Lesen der Isolinien"
        End If
        Return errCol
    End Function
#End Region
End Class
''' <summary>
''' A point from clsYXKoordinate plus a Marker, which LimitByPolygon sets to 1 for outside and 0 for
''' inside.
''' </summary>
Public Class clsIso2Punkt
    Inherits clsYXKoordinate
    Public Marker As Integer
    ''' <summary>
    ''' Copies Y, X and Marker into a new point, so marking the copy does not change the original.
    ''' </summary>
    Public Function Clone() As clsIso2Punkt
        Clone = New clsIso2Punkt
        Clone.Y = MyBase.Y
        Clone.X = MyBase.X
        Clone.Marker = Marker
        Return Clone
    End Function
    Public Sub New()
        MyBase.new()
        Marker = 0
    End Sub
End Class
