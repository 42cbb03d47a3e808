' Opens an Access database file through the ACE OLE DB provider, checks its structure version and
' fills this list with clsKalLatte objects from TabKalsLatten. Rows are selected by key, by
' tabLatte designation and type, or by date range. AddKalsToCol and ReadKalsFromDb query mConn, so
' DBLaden or ConnectDB must run before them, while the list-query methods replace mConn with the
' connection they are given. The filled list then serves date lookups through FindLastKal and a
' cursor, mIdxAktKal, moved by the Move methods. Errors are returned as clsErrCol, Nothing meaning
' success.
Imports System.Data.OleDb
Imports PelroRix

Public Class clsKalsLatten
    Inherits ArrayList

    Private mConn As OleDb.OleDbConnection = Nothing
    ''' <summary>
    ''' Current index for the Move methods; it is not checked against Count when it is set or when
    ''' the list changes.
    ''' </summary>
    Private mIdxAktKal As Integer

    Public Property IdxAktKal() As Integer
        Get
            Return mIdxAktKal
        End Get

        Set(ByVal Value As Integer)
            mIdxAktKal = Value
        End Set
    End Property

    Public ReadOnly Property Conn() As OleDb.OleDbConnection
        Get
            Return mConn
        End Get
    End Property

    ''' <summary>
    ''' Loads through DBLaden and returns mConn through rConn even on error. For a missing file,
    ''' rConn gets whatever mConn held before, initially Nothing.
    ''' </summary>
    Public Function ConnectDB(ByVal FileDB As String, ByRef rConn As OleDb.OleDbConnection) As PelroRix.clsErrCol
        ConnectDB = DBLaden(FileDB)
        rConn = mConn
    End Function

    Public Function DBLaden(ByVal FileDB As String) As PelroRix.clsErrCol
        Dim Version As String
        DBLaden = Nothing
        Try
            If Not IO.File.Exists(FileDB) Then
                DBLaden = New PelroRix.clsErrCol("DB-Datei " & FileDB & " nicht gefunden")
                Exit Function
            End If
            Me.SetConn(FileDB)
        Catch ex As Exception
            DBLaden = New PelroRix.clsErrCol(ex.Message)
            Exit Function
        End Try

        'Version ermitteln
        Try
            ' GetDBVersion marks a failure with a leading "@", so the rest is the exception
            ' message. Only the string "2" is accepted. GetDBVersion has already closed the
            ' connection in every case.
            Version = Me.GetDBVersion(Me.mConn)
            If Version <> "" Then
                If Version.Substring(0, 1) = "@" Then
                    DBLaden = New PelroRix.clsErrCol("DB-Version konnte nicht ermittelt werden: " & Version.Substring(1, Version.Length - 1))
                    Exit Function
                End If
                If Version <> "2" Then
                    DBLaden = New PelroRix.clsErrCol("Version wird nicht unterstützt: " & Version)
                    Exit Function
                End If
            Else
                ' ExecuteScalar yields Nothing when tabInfo has no row, and Nothing compares equal
                ' to "" in Visual Basic, so that case ends here.
                DBLaden = New PelroRix.clsErrCol("Versionangabe in DB fehlt")
            End If
        Catch ex As Exception
            DBLaden = New PelroRix.clsErrCol(ex.Message)
        End Try
    End Function

    Public Function SetConn(ByVal Filename As String) As Integer
        ' Creates the connection without opening it, with the file name placed into the connection
        ' string as given; the result is always 0.
        mConn = New OleDb.OleDbConnection("Provider= Microsoft.ACE.OLEDB.12.0; Data Source=" & Filename & ";")
        SetConn = 0
    End Function

    ''' <summary>
    ''' Returns Version_Struktur from the first row of tabInfo, or "@" plus the exception message on
    ''' failure.
    ''' </summary>
    Public Function GetDBVersion(ByVal rConn As OleDb.OleDbConnection) As String
        Dim sversion As String = ""
        Dim sSql As String = "SELECT Version_Struktur FROM tabInfo"

        Try
            ' A result that cannot be converted to String, such as DBNull, throws inside this Try
            ' and so also yields the "@" form.
            If rConn.State <> ConnectionState.Open Then rConn.Open()
            'Command erzeugen
            Dim NivCmdVers As OleDbCommand = New OleDbCommand(sSql, rConn)
            'Scalar ausführen
            sversion = NivCmdVers.ExecuteScalar
        Catch ex As Exception
            GetDBVersion = "@" & ex.Message
            Try
                rConn.Close()
            Catch
            End Try
            Exit Function
        End Try
        'Und die Verbindung abbauen
        Try
            ' This also closes a connection the caller had opened before the call. An exception
            ' above closes the connection in its Catch and returns before this step.
            rConn.Close()
        Catch
        End Try
        Return sversion
    End Function

    Public Function GetDBVersion() As String
        Return GetDBVersion(Me.mConn)
    End Function

    ''' <summary>
    ''' Finds the TabKalsLatten keys whose tabLatte has the given bezeichnung and whose tabLattentyp
    ''' has the given nummer. Each key is loaded through clsKalLatte.ReadFromConn on mConn, and only
    ''' error-free loads go into rKals. Load errors are collected and returned, while exceptions
    ''' from Fill are not caught here.
    ''' </summary>
    Public Function AddKalsToCol(ByVal lattennr As String, ByVal KeyTypSchltab As Integer, ByVal rKals As clsKalsLatten) As PelroRix.clsErrCol
        Dim sSQL As String
        sSQL = "SELECT TabKalsLatten.KeyKallatte " & _
               "FROM TabKalsLatten INNER JOIN " & _
                          "(tabLatte INNER JOIN (tabLattentyp) ON tabLattentyp.nummer = tabLatte.NR_Lattentyp) ON tabLatte.nummer = TabKalsLatten.KeyLatte " & _
               "WHERE tabLatte.bezeichnung = '" & Replace(lattennr, "'", "''") & "' AND tabLattentyp.nummer = " & KeyTypSchltab
        Dim da As New OleDbDataAdapter(sSQL, Me.mConn)
        Dim rKal As clsKalLatte
        Dim keyKal As Integer
        Dim AddKal As PelroRix.clsErrCol

        AddKalsToCol = New PelroRix.clsErrCol()
        Dim ds As New DataSet
        da.Fill(ds, "tmpTab")
        Dim dt As DataTable = ds.Tables("tmpTab")
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                keyKal = dt.Rows(i)("KeyKallatte")
                rKal = New clsKalLatte
                AddKal = rKal.ReadFromConn(keyKal, mConn)
                If Not AddKal Is Nothing Then
                    AddKalsToCol.Add(AddKal)
                Else
                    rKals.Add(rKal)
                End If
            Next
        End If
        ' An empty collection becomes Nothing so callers can test success with Is Nothing.
        If AddKalsToCol.Count = 0 Then AddKalsToCol = Nothing
    End Function
    'Aufgabe: Kals in rKals aufnehmen, die zu einer Liste von Latten gehören
    Public Function ReadKalsFromDb(ByVal rLattenUsed As SortedList) As PelroRix.clsErrCol
        Dim rP As clsZWIRNKalPaar
        Dim AddKal As PelroRix.clsErrCol
        ' Clears the list, then adds the matches of Latte1 and Latte2 of each clsZWIRNKalPaar in
        ' rLattenUsed. Per-Latte errors are named with NrLatte and collected. An exception stops
        ' the loop, keeps the items already added and adds its message.
        ReadKalsFromDb = New PelroRix.clsErrCol
        Me.Clear()
        Try
            For i As Integer = 0 To rLattenUsed.Count - 1
                rP = DirectCast(rLattenUsed.GetByIndex(i), clsZWIRNKalPaar)
                AddKal = AddKalsToCol(rP.Latte1.NrLatte, rP.Latte1.TypLatte, Me)
                If Not AddKal Is Nothing Then
                    AddKal.Name = "Fehler beim Lesen der Kalibrierdaten zur Latte " & rP.Latte1.NrLatte & " aus DB"
                    ReadKalsFromDb.Add(AddKal)
                End If
                AddKal = AddKalsToCol(rP.Latte2.NrLatte, rP.Latte2.TypLatte, Me)
                If Not AddKal Is Nothing Then
                    AddKal.Name = "Fehler beim Lesen der Kalibrierdaten zur Latte " & rP.Latte2.NrLatte & " aus DB"
                    ReadKalsFromDb.Add(AddKal)
                End If
            Next
        Catch ex As Exception
            ReadKalsFromDb.AddString(ex.Message)
        End Try
        If ReadKalsFromDb.Count = 0 Then
            ReadKalsFromDb = Nothing
        Else
            ReadKalsFromDb.Name = "Fehler beim Lesen der Kalibrierungen aus DB"
        End If
    End Function

    ''' <summary>
    ''' Returns the item matching NrLatte and KeyTypSchltab with the latest Datum not after the
    ''' given date, or Nothing. Datum is expected as DDMMYYYY digits, rebuilt as DD.MM.YYYY and
    ''' converted to Date. Any error, such as a failed conversion or an item without Latte, jumps to
    ''' L0 and returns Nothing.
    ''' </summary>
    Public Function FindLastKal(ByVal NrLatte As String, ByVal KeyTypSchltab As Integer, ByVal Datum As String) As clsKalLatte
        'Der letzte Kal vor dieser Zeitvorgabe
        On Error GoTo L0

        Dim rKal As clsKalLatte
        Dim rKalLast As clsKalLatte = Nothing
        ' A candidate must be strictly later than the current best, so among equal dates the first
        ' item in list order wins.
        Dim dtDatumLast As Date = "01.01.1900"
        Dim dtDatumAct As Date
        Dim abDatum As Date
        Dim KeyTyp As Integer

        abDatum = Left(Datum, 2) & "." & Mid(Datum, 3, 2) & "." & Mid(Datum, 5, 4)
        For Each rKal In Me
            KeyTyp = rKal.Latte.KeyTyp
            If rKal.Latte.Nr = NrLatte And KeyTyp = KeyTypSchltab Then
                dtDatumAct = rKal.Datum
                If dtDatumAct <= abDatum Then            'Letzte Launus vor aktueller Messung
                    If dtDatumAct > dtDatumLast Then
                        rKalLast = rKal
                        dtDatumLast = dtDatumAct
                    End If
                End If
            End If
        Next
        Return rKalLast
L0:
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets Used on every item; any item that is not a clsKalLatte makes DirectCast throw.
    ''' </summary>
    Public Sub SetUsed(ByVal bStatus As Boolean)
        Dim i As Integer
        For i = 0 To Me.Count - 1
            DirectCast(Me.Item(i), clsKalLatte).Used = bStatus
        Next
    End Sub

    Public Sub DupRefKalsTeilungen()
        'Für Teilungen wo alles gleichzeitig gemessen wird: Es wird keine eigene Tg-Kalibriermessung durchgeführt, sondern nur die Standard-Klb-Messung
        Dim i As Long
        Dim mKal As clsKalLatte

        ' Items whose Latte.KlGr is False get KalTKl assigned to KalTGr; items with KlGr True keep
        ' their own KalTGr.
        For i = 0 To Me.Count - 1
            mKal = DirectCast(Me.Item(i), clsKalLatte)
            If Not mKal.Latte.KlGr Then
                mKal.KalTGr = mKal.KalTKl
            End If
        Next
    End Sub

    'Alle Kals aus DB-VerbindungLadenc
    Public Function ReadFromConn(ByRef pConn As OleDb.OleDbConnection) As PelroRix.clsErrCol
        ' Appends every TabKalsLatten row in KeyKallatte order without clearing first, so repeated
        ' calls add the rows again. Add failures are swallowed and Fill exceptions propagate;
        ' otherwise the result is Nothing.
        Dim ds As DataSet
        Dim vItem As DataRow
        Dim rKal As clsKalLatte
        Dim simpleSQL As String

        simpleSQL = "SELECT * FROM TabKalsLatten"
        simpleSQL = simpleSQL & " ORDER BY KeyKallatte"

        Dim da As OleDbDataAdapter = New OleDb.OleDbDataAdapter(simpleSQL, pConn)
        ds = New DataSet
        da.Fill(ds, "tmpTab")

        Dim dt As DataTable = ds.Tables("tmpTab")

        For Each vItem In dt.Rows
            rKal = New clsKalLatte
            rKal.ReadFromRow(vItem)
            Try
                Call Me.Add(rKal)
                rKal.Conn = pConn
            Catch
            End Try
        Next
        mConn = pConn
        ds = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' A KeyAktLatte of -1 skips the tabLatte.nummer filter. An empty DatumFirst or DatumLast
    ''' leaves that side of the range open, and both bounds are inclusive. SortField "Datum" sorts
    ''' newest first, any other unlisted non-empty value sorts by key, and an empty value adds no
    ''' ORDER BY. Items are appended to the list.
    ''' </summary>
    Public Function ReadSelectedKalsForListe(ByRef rConn As OleDb.OleDbConnection, ByVal KeyAktLatte As Integer, ByVal DatumFirst As String, ByVal DatumLast As String, ByVal SortField As String) As PelroRix.clsErrCol
        Dim ds As New DataSet
        Dim simpleSQL As String = clsKalLatte.GetSQLForListe
        Dim SQLWhere As String = ""

        If KeyAktLatte <> -1 Then
            AddWHERE1(SQLWhere)
            SQLWhere = SQLWhere & "((tabLatte.nummer) = " & KeyAktLatte & ")"
        End If
        If DatumFirst <> "" Or DatumLast <> "" Then
            AddWHERE1(SQLWhere)
            If DatumFirst <> "" And DatumLast <> "" Then
                SQLWhere = SQLWhere & "(TabKalsLatten.Datum >= " & DBDatum(DatumFirst) & ") and (TabKalsLatten.Datum <= " & DBDatum(DatumLast) & ")"
            ElseIf DatumFirst <> "" Then
                SQLWhere = SQLWhere & "TabKalsLatten.Datum >= " & DBDatum(DatumFirst)
            Else
                SQLWhere = SQLWhere & "TabKalsLatten.Datum <= " & DBDatum(DatumLast)
            End If
        End If
        If SQLWhere <> "" Then
            simpleSQL = simpleSQL & " WHERE " & SQLWhere
        End If

        If SortField <> "" Then
            simpleSQL = simpleSQL & " ORDER BY "
            If SortField = "Datum" Then
                simpleSQL = simpleSQL & "TabKalsLatten.Datum DESC"
            ElseIf SortField = "bezeichnung" Then
                simpleSQL = simpleSQL & "tabLattentyp.bezeichnung"
            ElseIf SortField = "tabLatte.bezeichnung" Then
                simpleSQL = simpleSQL & "tabLatte.bezeichnung"
            Else
                simpleSQL = simpleSQL & "TabKalsLatten.KeyKallatte"
            End If
        End If

        Try
            Dim da As OleDbDataAdapter = New OleDb.OleDbDataAdapter(simpleSQL, rConn)
            da.Fill(ds, "tmpTab")
            ' Set before SetDSToListe because each new item receives Me.Conn there.
            mConn = rConn
            ReadSelectedKalsForListe = SetDSToListe(ds)
        Catch ex As Exception
            ReadSelectedKalsForListe = New clsErrCol(ex.Message)
        End Try
        ds = Nothing
    End Function

    Public Function ReadSelForListeFromConn(ByRef rConn As OleDb.OleDbConnection, ByVal SortField As String, ByVal bSortASC As Boolean, ByVal NrLatte As String, ByVal KeyTyp As Integer, ByVal DatumFirst As String, ByVal DatumLast As String, ByVal bOnlyWithStrichVerb As Boolean) As PelroRix.clsErrCol
        Dim ds As New DataSet
        ' Uses the same filter scheme, with NrLatte matched against tabLatte.bezeichnung and
        ' KeyTyp applied only above 0. Each sort adds tie-breakers; for example "bezeichnung"
        ' orders by type, then tabLatte designation, then newest date.
        Dim simpleSQL As String = clsKalLatte.GetSQLForListe(bOnlyWithStrichVerb)

        Dim SQLWhere As String = ""

        If NrLatte <> "" Then
            AddWHERE1(SQLWhere)
            SQLWhere = SQLWhere & "((tabLatte.bezeichnung) = '" & Replace(NrLatte, "'", "''") & "')"
        End If
        If KeyTyp > 0 Then
            AddWHERE1(SQLWhere)
            SQLWhere = SQLWhere & "((tabLattentyp.nummer) = " & KeyTyp & ")"
        End If
        If DatumFirst <> "" Or DatumLast <> "" Then
            AddWHERE1(SQLWhere)
            If DatumFirst <> "" And DatumLast <> "" Then
                SQLWhere = SQLWhere & "(TabKalsLatten.Datum >= " & DBDatum(DatumFirst) & ") and (TabKalsLatten.Datum <= " & DBDatum(DatumLast) & ")"
            ElseIf DatumFirst <> "" Then
                SQLWhere = SQLWhere & "TabKalsLatten.Datum >= " & DBDatum(DatumFirst)
            Else
                SQLWhere = SQLWhere & "TabKalsLatten.Datum <= " & DBDatum(DatumLast)
            End If
        End If
        If SQLWhere <> "" Then
            simpleSQL = simpleSQL & " WHERE " & SQLWhere
        End If

        If SortField <> "" Then
            simpleSQL = simpleSQL & " ORDER BY "
            If SortField = "Datum" Then
                simpleSQL = simpleSQL & "TabKalsLatten.Datum DESC,tabLattentyp.bezeichnung,tabLatte.bezeichnung"
            ElseIf SortField = "bezeichnung" Then
                simpleSQL = simpleSQL & "tabLattentyp.bezeichnung,tabLatte.bezeichnung,TabKalsLatten.Datum DESC"
            ElseIf SortField = "tabLatte.bezeichnung" Then
                simpleSQL = simpleSQL & "tabLatte.bezeichnung,TabKalsLatten.Datum DESC"
            Else
                simpleSQL = simpleSQL & "TabKalsLatten.KeyKallatte"
            End If
        End If

        Try
            Dim da As OleDbDataAdapter = New OleDb.OleDbDataAdapter(simpleSQL, rConn)
            da.Fill(ds, "tmpTab")
            mConn = rConn
            ReadSelForListeFromConn = SetDSToListe(ds)
        Catch ex As Exception
            ReadSelForListeFromConn = New clsErrCol(ex.Message)
        End Try
        ds = Nothing
    End Function

    'Existiert die Kalibrierdaten zu dieser Latte bereits?
    Public Shared Function IsKalExists(ByRef rConn As OleDb.OleDbConnection, ByVal KeyLatte As Integer, ByVal Datum As String) As Boolean
        ' Shared, so it works only on rConn. Returns True when at least one row matches the
        ' tabLatte.nummer and the exact Datum. With no rows it reaches End Function and returns
        ' False, and after an error it shows a message box and also returns False.
        Dim ds As New DataSet
        Dim simpleSQL As String = clsKalLatte.GetSQLForListe
        Dim SQLWhere As String = ""

        'Where bestimmen
        AddWHERE1(SQLWhere)
        SQLWhere = SQLWhere & "((tabLatte.nummer) = " & KeyLatte & ")"

        AddWHERE1(SQLWhere)

        SQLWhere = SQLWhere & "TabKalsLatten.Datum = " & DBDatum(Datum)

        If SQLWhere <> "" Then
            simpleSQL = simpleSQL & " WHERE " & SQLWhere
        End If

        Try
            Dim da As OleDbDataAdapter = New OleDb.OleDbDataAdapter(simpleSQL, rConn)
            da.Fill(ds, "tmpTab")
            If Not ds.Tables Is Nothing Then
                If ds.Tables.Count > 0 Then
                    If ds.Tables(0).Rows.Count > 0 Then Return True   'Es gibt mind. 1 Kal
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in Funktion IsKalExists: " & ex.Message)
            Return False
        End Try
        ds = Nothing
    End Function

    ''' <summary>
    ''' Adds rows until the first one whose ReadRowForListe returns an error; earlier items stay,
    ''' and the error, or Nothing, is returned.
    ''' </summary>
    Private Function SetDSToListe(ByVal ds As DataSet) As clsErrCol
        Dim dt As DataTable = Nothing
        Dim rErrs As clsErrCol = Nothing
        Dim rKal As clsKalLatte = Nothing

        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            For Each vItem As Object In dt.Rows
                rKal = New clsKalLatte
                rErrs = rKal.ReadRowForListe(vItem)
                If Not rErrs Is Nothing Then Exit For
                rKal.Conn = Me.Conn
                Me.Add(rKal)
            Next
        End If
        Return rErrs
    End Function

    'für ausgewählten Messatz als aktuell markieren
    Public Function MoveNextKal() As Integer
        ' On an empty list each Move method returns -1 and leaves mIdxAktKal unchanged. Otherwise
        ' it moves or clamps the index and returns that item's Key through late binding. With
        ' three items and index 2, MoveNextKal stays at 2 and returns the third Key again.
        MoveNextKal = -1
        If Me.Count > 0 Then
            If mIdxAktKal < Me.Count - 1 Then mIdxAktKal += 1
            MoveNextKal = Me.Item(mIdxAktKal).Key
        End If
    End Function

    'für ausgewählten Messatz als aktuell markieren
    Public Function MovePrevKal() As Integer
        MovePrevKal = -1
        If Me.Count > 0 Then
            If mIdxAktKal > 0 Then mIdxAktKal -= 1
            MovePrevKal = Me.Item(mIdxAktKal).Key
        End If
    End Function

    'für ausgewählten Messatz als aktuell markieren
    Public Function MoveLastKal() As Integer
        ' MoveLastKal and MoveFirstKal assign the index directly, so an index left out of range by
        ' earlier list changes is reset.
        MoveLastKal = -1
        If Me.Count > 0 Then
            mIdxAktKal = Me.Count - 1
            MoveLastKal = Me.Item(mIdxAktKal).Key
        End If
    End Function

    'für ausgewählten Messatz als aktuell markieren
    Public Function MoveFirstKal() As Integer
        MoveFirstKal = -1
        If Me.Count > 0 Then
            mIdxAktKal = 0
            MoveFirstKal = Me.Item(mIdxAktKal).Key
        End If
    End Function

    ''' <summary>
    ''' Writes items in index order through one command and returns the first error. Items already
    ''' written are not removed, and an empty list returns Nothing.
    ''' </summary>
    Public Function WriteAllByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim i As Integer

        For i = 0 To Me.Count - 1
            WriteAllByCmd = CType(Me.Item(i), clsKalLatte).AddByCmd(rCmd)
            If Not WriteAllByCmd Is Nothing Then Exit Function
        Next
    End Function
End Class
