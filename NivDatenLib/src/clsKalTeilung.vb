' Holds one calibration record for a graduation of a levelling staff and moves it between memory
' and the TabKalsTeilungen table through OLE DB. A record is loaded from a DataRow, together with
' its ordered list of line entries (clsKalStrichVerb) from TabStrichVerb and its tracks
' (clsKalSpuren) from TabSpuren. When saving, CheckData runs first, then a key is allocated if
' needed, then an INSERT or UPDATE is chosen from EditStatus, and then the line entries are
' written under the same key. The *ToConn wrappers open the connection if needed, wrap the *ByCmd
' work in a transaction and restore the previous connection state. Line entries can also be built
' from text with AddTeilstriche and SetStrichFirstLast, and then numbered with
' AktLfdNrTeilstriche.
Option Strict Off
Option Explicit On
' Tabelle TabKalsTeilungen
Imports System.Data.OleDb
Imports PelroRix
Imports PelroRix.modFB712EngTools
''' <summary>
''' Measurement values are kept as strings exactly as read or entered, and numeric views of them are
''' computed on demand. EditStatus decides between INSERT and UPDATE.
''' </summary>
Public Class clsKalTeilung
    ''' <summary>
    ''' Primary key KeyKalTeilung; -1 means no key has been allocated yet, and the write methods
    ''' replace it with max+1.
    ''' </summary>
    Private mKey As Integer
    Private mKeyLatte As Integer
    Private mTeilung As String
    ''' <summary>
    ''' Set to "n" by the constructor and to "o" once a row has been read.
    ''' </summary>
    Private mAkt As String
    Private mTemperatur As String
    Private mDTemperatur As String
    ''' <summary>
    ''' Ordered clsKalStrichVerb items; an entry whose Verb is empty stands for a "NaN" token and
    ''' still occupies a position.
    ''' </summary>
    Private mStrichVerb As ArrayList
    Private mSpuren As clsKalSpuren
    Private mConn As OleDbConnection

    Private mDatum As Date
    Private mNullpunktsfehler As String
    Private mSigmaNullpunktsfehler As String
    Private mLattenart As String
    Private mLattentyp As String
    Private mLattennummer As String
    Private mAuftraggeber As String
    Private mLattenmeter As String
    Private mDLattenmeter As String
    Private mSigmaLattenmeter As String
    ''' <summary>
    ''' Number of the first line with a value; -1 until it is read or parsed. AktLfdNrTeilstriche
    ''' uses it as the anchor when numbering.
    ''' </summary>
    Private mStrichNrFirst As Integer
    Private mStrichNrLast As Integer
    Private mEditStatus As Integer

    Public Property Conn() As OleDbConnection
        Get
            Return mConn
        End Get
        Set(ByVal Value As OleDbConnection)
            mConn = Value
        End Set
    End Property
    Public Property EditStatus() As Integer
        Get
            Return mEditStatus
        End Get
        Set(ByVal Value As Integer)
            mEditStatus = Value
        End Set
    End Property

    Public ReadOnly Property Key() As Integer
        Get
            Return mKey
        End Get
    End Property
    Public ReadOnly Property Spuren() As clsKalSpuren
        Get
            Return mSpuren
        End Get
    End Property

    Public Property KeyLatte() As Integer
        Get
            Return mKeyLatte
        End Get
        Set(ByVal Value As Integer)
            mKeyLatte = Value
        End Set
    End Property

    Public Property Lattenart() As String
        Get
            Return mLattenart
        End Get
        Set(ByVal Value As String)
            mLattenart = Value
        End Set
    End Property

    Public Property LattenTyp() As String
        Get
            Return mLattentyp
        End Get
        Set(ByVal Value As String)
            mLattentyp = Value
        End Set
    End Property

    Public Property Nullpunktsfehler() As String
        Get
            Return mNullpunktsfehler
        End Get
        Set(ByVal Value As String)
            mNullpunktsfehler = Value
        End Set
    End Property
    Public Property SigmaNullpunktsfehler() As String
        Get
            Return mSigmaNullpunktsfehler
        End Get
        Set(ByVal Value As String)
            mSigmaNullpunktsfehler = Value
        End Set
    End Property

    Public ReadOnly Property StrichNrFirst() As Integer
        Get
            Return mStrichNrFirst
        End Get
    End Property
    Public ReadOnly Property StrichNrLast() As Integer
        Get
            Return mStrichNrLast
        End Get
    End Property
    Public Property StrichVerb() As ArrayList
        Get
            Return mStrichVerb
        End Get
        Set(ByVal Value As ArrayList)
            mStrichVerb = Value
        End Set
    End Property
    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
    Public Property Teilung() As String
        Get
            Return mTeilung
        End Get
        Set(ByVal Value As String)
            mTeilung = Value
        End Set
    End Property
    Public Property Temperatur() As String
        Get
            Return mTemperatur
        End Get
        Set(ByVal Value As String)
            mTemperatur = Value
        End Set
    End Property
    Public Property DTemperatur() As String
        Get
            Return mDTemperatur
        End Get
        Set(ByVal Value As String)
            mDTemperatur = Value
        End Set
    End Property

    Public Property Lattennummer() As String
        Get
            Return mLattennummer
        End Get
        Set(ByVal Value As String)
            mLattennummer = Value
        End Set
    End Property
    Public Property Lattenmeter() As String
        Get
            Return mLattenmeter
        End Get
        Set(ByVal Value As String)
            mLattenmeter = Value
        End Set
    End Property
    Public Property SigmaLattenmeter() As String
        Get
            Return mSigmaLattenmeter
        End Get
        Set(ByVal Value As String)
            mSigmaLattenmeter = Value
        End Set
    End Property

    Public Property DLattenmeter() As String
        Get
            Return mDLattenmeter
        End Get
        Set(ByVal Value As String)
            mDLattenmeter = Value
        End Set
    End Property
    Public Property Auftraggeber() As String
        Get
            Return mAuftraggeber
        End Get
        Set(ByVal Value As String)
            mAuftraggeber = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 for an empty string and otherwise converts through ChangePunktToKomma; the
    ''' implicit conversion to Double is allowed by Option Strict Off. The three properties below
    ''' follow the same pattern.
    ''' </summary>
    Public ReadOnly Property DTempGrad() As Double
        Get
            If mDTemperatur = "" Then
                Return 0.0#
            Else
                Return ChangePunktToKomma(mDTemperatur)
            End If
        End Get
    End Property
    Public ReadOnly Property TempGrad() As Double
        Get
            If mTemperatur = "" Then
                Return 0.0#
            Else
                Return ChangePunktToKomma(mTemperatur)
            End If
        End Get
    End Property
    Public ReadOnly Property LattenmeterMicroMeter() As Double
        Get
            If mLattenmeter = "" Then
                Return 0.0#
            Else
                Return ChangePunktToKomma(mLattenmeter)
            End If
        End Get
    End Property
    Public ReadOnly Property DLattenmeterMicroMeter() As Double
        Get
            If mDLattenmeter = "" Then
                Return 0.0#
            Else
                Return ChangePunktToKomma(mDLattenmeter)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Defaults give a new, unsaved record of graduation kind "e" with no key, no staff key and no
    ''' line range, so it passes the Teilung check in CheckData straight away.
    ''' </summary>
    Public Sub New()
        mEditStatus = EDITSTATUS_NEW
        mKeyLatte = -1
        mTeilung = "e"
        mAkt = "n"
        mKey = -1
        mStrichNrFirst = -1
        mStrichNrLast = mStrichNrFirst
        mStrichVerb = New System.Collections.ArrayList
        mSpuren = New clsKalSpuren
    End Sub
    ''' <summary>
    ''' Loads only the main row, not the line entries or tracks. Any failure, including an empty
    ''' result where Rows(0) throws, is caught and returned as a clsErrCol, and ReadFromRow is
    ''' skipped. Fill opens and closes a closed connection by itself.
    ''' </summary>
    Public Function ReadBaseByKey(ByVal KeyKal As Integer, ByVal rConn As OleDbConnection) As clsErrCol

        Dim mRow As DataRow = Nothing
        Dim sqlstr As String
        Dim mDataAdapter As OleDbDataAdapter = Nothing
        Dim mDataSet As DataSet = Nothing
        Dim err As clsErrCol = Nothing

        mKey = Me.Key
        ' The connection is kept so that callers can reach it later through Conn.
        mConn = rConn
        Try
            sqlstr = "SELECT * FROM TabKalsTeilungen WHERE KeyKalTeilung=" & KeyKal & ";"
            mDataAdapter = New OleDbDataAdapter(sqlstr, rConn)
            mDataSet = New DataSet
            mDataAdapter.Fill(mDataSet, "tmpTab")
            mRow = mDataSet.Tables("tmpTab").Rows(0)
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
        If err Is Nothing Then
            Call ReadFromRow(mRow)
        End If

        If Not (mDataSet Is Nothing) Then
            mDataSet.Dispose()
        End If
        If Not (mDataAdapter Is Nothing) Then
            mDataAdapter.Dispose()
        End If
        Return err
    End Function
    ''' <summary>
    ''' Runs three independent reads: the main row, then the line entries, then the tracks. A failed
    ''' step adds its error and the remaining steps still run. The result is Nothing only when no
    ''' step reported an error.
    ''' </summary>
    Public Function ReadFromConn(ByVal KeyKal As Integer, ByVal rConn As OleDbConnection) As clsErrCol

        Dim mRow As DataRow = Nothing
        Dim mTab As DataTable = Nothing
        Dim err As New clsErrCol
        Dim mErr As clsErrCol

        Try
            ' TabZeileToRow returns its error object and hands back the matching row through the
            ' ByRef mRow.
            mErr = TabZeileToRow("TabKalsTeilungen", "KeyKalTeilung", KeyKal, mRow, rConn)
            If Not (mErr Is Nothing) Then
                err.Add(mErr)
            Else
                Call ReadFromRow(mRow)
            End If

            ' KeyKal is an Integer passed to a String parameter; Option Strict Off converts it
            ' implicitly. The table comes back through the ByRef mTab.
            mErr = Me.ReadStrichVerbFromConn(KeyKal, rConn, mTab)
            If Not (mErr Is Nothing) Then
                err.Add(mErr)
            Else
                Call Me.ReadStrichVerbFromTable(mTab)
            End If

            mErr = Me.ReadSpurenFromConn(KeyKal, rConn, mTab)
            If Not (mErr Is Nothing) Then
                err.Add(mErr)
            Else
                Call Me.ReadSpurenFromTable(mTab)
            End If
        Catch ex As Exception
            Call err.AddString(ex.Message)
        End Try

        If err.Count = 0 Then
            err = Nothing
        End If

        Return err
    End Function
    ''' <summary>
    ''' Integer and date columns are assigned directly, so a DBNull in any of them throws an
    ''' InvalidCastException. Text columns go through NulltoStr instead. Afterwards the object
    ''' counts as already stored, so the next write issues an UPDATE.
    ''' </summary>
    Public Sub ReadFromRow(ByVal rRow As DataRow)
        mKey = rRow.Item("KeyKalTeilung")
        mDatum = rRow.Item("Datum")
        mKeyLatte = rRow.Item("KeyLatte")
        mLattenmeter = NulltoStr(rRow.Item("Lattenmeter"))
        mDLattenmeter = NulltoStr(rRow.Item("DLattenmeter"))
        mSigmaLattenmeter = NulltoStr(rRow.Item("SigmaLattenmeter"))
        mNullpunktsfehler = NulltoStr(rRow.Item("Nullpunktsfehler"))
        mSigmaNullpunktsfehler = NulltoStr(rRow.Item("SigmaNullpunktsfehler"))
        mTemperatur = NulltoStr(rRow.Item("Temp"))
        mDTemperatur = NulltoStr(rRow.Item("DTemp"))
        mTeilung = NulltoStr(rRow.Item("ArtTeilung"))
        mStrichNrFirst = rRow.Item("StrichNrFirst")
        mStrichNrLast = rRow.Item("StrichNrLast")

        mAkt = "o"
        mEditStatus = EDITSTATUS_OLD
    End Sub
    ''' <summary>
    ''' Returns the rows already sorted by Strichnummer, so the list order matches line order. On
    ''' failure rTable is left untouched and the error is returned.
    ''' </summary>
    Private Function ReadStrichVerbFromConn(ByVal wert As String, ByVal rConn As OleDbConnection, ByRef rTable As DataTable) As clsErrCol
        Dim sqlstr As String
        Dim mDataAdapter As OleDbDataAdapter
        Dim mDataSet As DataSet
        Dim err As clsErrCol = Nothing

        Try
            sqlstr = "SELECT * FROM TabStrichVerb WHERE KeyKal=" & wert & " ORDER BY Strichnummer;"
            mDataAdapter = New OleDbDataAdapter(sqlstr, rConn)
            mDataSet = New DataSet
            mDataAdapter.Fill(mDataSet, "tmpTab")
            rTable = mDataSet.Tables("tmpTab")
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try

        Return err
    End Function
    ''' <summary>
    ''' Same pattern as ReadStrichVerbFromConn, but reads TabSpuren sorted by Nr.
    ''' </summary>
    Private Function ReadSpurenFromConn(ByVal wert As String, ByVal rConn As OleDbConnection, ByRef rTable As DataTable) As clsErrCol
        Dim sqlstr As String
        Dim mDataAdapter As OleDbDataAdapter
        Dim mDataSet As DataSet
        Dim err As clsErrCol = Nothing

        Try
            sqlstr = "SELECT * FROM TabSpuren WHERE KeyKal=" & wert & " ORDER BY Nr;"
            mDataAdapter = New OleDbDataAdapter(sqlstr, rConn)
            mDataSet = New DataSet
            mDataAdapter.Fill(mDataSet, "tmpTab")
            rTable = mDataSet.Tables("tmpTab")
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try

        Return err
    End Function
    ''' <summary>
    ''' Clears the list first, so reloading replaces the entries instead of appending to them. The
    ''' local variable hides the field of the same name, which is why the field is reached through
    ''' Me.
    ''' </summary>
    Private Sub ReadStrichVerbFromTable(ByVal rTable As DataTable)
        Dim i As Integer
        Dim mStrichVerb As clsKalStrichVerb
        Dim mRow As DataRow

        Me.mStrichVerb.Clear()

        For i = 0 To rTable.Rows.Count - 1
            mStrichVerb = New clsKalStrichVerb
            mRow = rTable.Rows(i)

            mStrichVerb.ReadFromRow(mRow)
            Me.mStrichVerb.Add(mStrichVerb)
        Next i
    End Sub
    Private Sub ReadSpurenFromTable(ByVal rTable As DataTable)
        Dim i As Integer
        Dim mSpur As clsKalSpur
        Dim mRow As DataRow

        ' Clearing first makes a repeated load replace the tracks rather than duplicate them.
        mSpuren.Clear()

        For i = 0 To rTable.Rows.Count - 1
            mRow = rTable.Rows(i)
            mSpur = New clsKalSpur
            mSpur.ReadFromRow(mRow)
            mSpuren.Add(mSpur)
        Next i
    End Sub
    ''' <summary>
    ''' Doubles each apostrophe so that a value stays inside its quoted SQL literal; for example, a
    ''' value a'b becomes a''b.
    ''' </summary>
    Private Shared Function SqlText(ByVal wert As String) As String
        Return Replace(wert, "'", "''")
    End Function
    ''' <summary>
    ''' With bAdd True it builds an INSERT and appends KeyKalTeilung as the last column; otherwise
    ''' it builds an UPDATE of every column for the row that has the current Key. Text fields are
    ''' quoted through SqlText, while the line numbers are inserted as raw integers.
    ''' </summary>
    Private Function MakeSqlString(ByVal bAdd As Boolean) As String
        Dim mSqlString As String
        If bAdd = True Then
            mSqlString = "INSERT INTO TabKalsTeilungen(KeyLatte,Datum,Temp,DTemp,Lattenmeter,DLattenmeter,SigmaLattenmeter,Nullpunktsfehler,SigmaNullpunktsfehler,ArtTeilung,StrichNrFirst,StrichNrLast"

            mSqlString = mSqlString & ", KeyKalTeilung"

            mSqlString = mSqlString & ")values(" & IntToDBIntStr(mKeyLatte) & "," & DBDatum(mDatum) & ",'" & SqlText(mTemperatur) & "','" & SqlText(mDTemperatur) & "','" & SqlText(mLattenmeter) & "','" & SqlText(mDLattenmeter) & "','" & SqlText(mSigmaLattenmeter) & "','" & SqlText(mNullpunktsfehler) & "','" & SqlText(mSigmaNullpunktsfehler) & "','" & SqlText(mTeilung) & "'," & mStrichNrFirst & "," & mStrichNrLast

            mSqlString = mSqlString & ", " & IntToDBIntStr(mKey)

            mSqlString = mSqlString & ")"
        Else
            mSqlString = "UPDATE TabKalsTeilungen SET KeyLatte=" & IntToDBIntStr(mKeyLatte) & ",Datum=" & DBDatum(mDatum) & ",Temp='" & SqlText(mTemperatur) & "',DTemp='" & SqlText(mDTemperatur) & "',Lattenmeter='" & SqlText(mLattenmeter) & "',DLattenmeter='" & SqlText(mDLattenmeter) & "',SigmaLattenmeter='" & SqlText(mSigmaLattenmeter) & "',Nullpunktsfehler='" & SqlText(mNullpunktsfehler) & "',SigmaNullpunktsfehler='" & SqlText(mSigmaNullpunktsfehler) & "',ArtTeilung='" & SqlText(mTeilung) & "',StrichNrFirst=" & mStrichNrFirst & ",StrichNrLast=" & mStrichNrLast
            mSqlString = mSqlString & " WHERE KeyKalTeilung = " & Me.Key
        End If
        Return mSqlString
    End Function
    ''' <summary>
    ''' Same INSERT as MakeSqlString(True), with the key column placed first.
    ''' </summary>
    Private Function MakeSqlStringAdd() As String
        Dim mSqlString As String
        mSqlString = "INSERT INTO TabKalsTeilungen(KeyKalTeilung,KeyLatte,Datum,Temp,DTemp,Lattenmeter,DLattenmeter,SigmaLattenmeter,Nullpunktsfehler,SigmaNullpunktsfehler,ArtTeilung,StrichNrFirst,StrichNrLast)values(" & IntToDBIntStr(mKey) & "," & IntToDBIntStr(mKeyLatte) & "," & DBDatum(mDatum) & ",'" & SqlText(mTemperatur) & "','" & SqlText(mDTemperatur) & "','" & SqlText(mLattenmeter) & "','" & SqlText(mDLattenmeter) & "','" & SqlText(mSigmaLattenmeter) & "','" & SqlText(mNullpunktsfehler) & "','" & SqlText(mSigmaNullpunktsfehler) & "','" & SqlText(mTeilung) & "'," & mStrichNrFirst & "," & mStrichNrLast & ")"
        Return mSqlString
    End Function
    ''' <summary>
    ''' Writes only the main row. If CheckData fails, the jump to Fehler skips every database
    ''' action. A new record with a negative key gets max(KeyKalTeilung)+1; for example, with a
    ''' maximum of 57 the key becomes 58. EditStatus switches to old only after the statement
    ''' succeeds.
    ''' </summary>
    Public Function WriteBaseByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim mSqlString As String
        Dim bAdd As Boolean
        Dim err As clsErrCol = Nothing
        bAdd = False

        Try
            err = CheckData()
            If Not (err Is Nothing) Then
                GoTo Fehler
            End If

            If mEditStatus = EDITSTATUS_NEW Then
                bAdd = True
                ' A key that was already allocated is kept, so if the statement fails the key is
                ' reused on the next attempt instead of being recomputed.
                If mKey < 0 Then
                    mKey = GetMaxValueByCmd(rCmd, "TabKalsTeilungen", "KeyKalTeilung")
                    mKey += 1
                End If

            End If
            mSqlString = MakeSqlString(bAdd)
            rCmd.CommandText = mSqlString
            rCmd.ExecuteNonQuery()
            mEditStatus = EDITSTATUS_OLD
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
Fehler:
        If Not (err Is Nothing) Then
            err.Name = "Fehler beim Eintrag der Kalibrierung einer Teilung in DB"
        End If
        Return err
    End Function
    ''' <summary>
    ''' Like WriteBaseByCmd, but after the main row it writes every non-null line entry, stamped
    ''' with this record's key. The first failing entry stops the loop and EditStatus stays new.
    ''' Rolling back the rows already written is left to the caller's transaction, as WriteToConn
    ''' does.
    ''' </summary>
    Public Function WriteByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim mSqlString As String
        Dim bAdd As Boolean
        Dim err As clsErrCol = Nothing
        Dim strVerb As clsKalStrichVerb

        bAdd = False
        Try
            err = Me.CheckData
            If Not (err Is Nothing) Then
                GoTo Fehler
            End If

            If mEditStatus = EDITSTATUS_NEW Then
                bAdd = True
                If mKey < 0 Then
                    mKey = GetMaxValueByCmd(rCmd, "TabKalsTeilungen", "KeyKalTeilung")
                    mKey += 1
                End If
            End If
            mSqlString = MakeSqlString(bAdd)
            rCmd.CommandText = mSqlString
            rCmd.ExecuteNonQuery()

            If mStrichVerb.Count > 0 Then
                Dim i As Integer = 0
                For i = 0 To mStrichVerb.Count - 1
                    strVerb = mStrichVerb.Item(i)
                    If Not (strVerb Is Nothing) Then
                        ' The key has to be set here because it may have been allocated in this
                        ' same call.
                        strVerb.KeyKal = mKey
                        err = strVerb.WriteByCmd(rCmd)
                        If Not (err Is Nothing) Then
                            GoTo Fehler
                        End If
                    End If
                Next i
            End If

            mEditStatus = EDITSTATUS_OLD
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
Fehler:
        If Not (err Is Nothing) Then
            err.Name = "Fehler beim Eintrag der Kalibrierung einer Teilung in DB"
        End If
        Return err
    End Function
    ''' <summary>
    ''' Follows exactly the same steps as WriteByCmd: validation, key allocation, the main row, then
    ''' the line entries.
    ''' </summary>
    Public Function WriteShortByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim mSqlString As String
        Dim bAdd As Boolean
        Dim err As clsErrCol = Nothing
        Dim strVerb As clsKalStrichVerb
        bAdd = False
        Try
            err = CheckData()
            If Not (err Is Nothing) Then
                GoTo Fehler
            End If

            If mEditStatus = EDITSTATUS_NEW Then
                bAdd = True
                If mKey < 0 Then
                    mKey = GetMaxValueByCmd(rCmd, "TabKalsTeilungen", "KeyKalTeilung")
                    mKey += 1
                End If
            End If
            mSqlString = MakeSqlString(bAdd)
            rCmd.CommandText = mSqlString
            rCmd.ExecuteNonQuery()
            If mStrichVerb.Count > 0 Then
                Dim i As Integer = 0
                For i = 0 To mStrichVerb.Count - 1
                    strVerb = mStrichVerb.Item(i)
                    If Not (strVerb Is Nothing) Then
                        strVerb.KeyKal = mKey
                        err = strVerb.WriteByCmd(rCmd)
                        If Not (err Is Nothing) Then
                            GoTo Fehler
                        End If
                    End If
                Next i
            End If
            mEditStatus = EDITSTATUS_OLD
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
Fehler:
        If Not (err Is Nothing) Then
            err.Name = "Fehler beim Eintrag der Kalibrierung einer Teilung in DB"
        End If
        Return err
    End Function
    ''' <summary>
    ''' Collects every problem rather than stopping at the first one. A date still at the default
    ''' Date value counts as missing. The graduation kind must be exactly "e", "k" or "g";
    ''' comparisons are case-sensitive, so "E" is rejected.
    ''' </summary>
    Public Function CheckData() As clsErrCol
        Dim err As New clsErrCol

        If mDatum = #12:00:00 AM# Then
            err.AddString("Kalibrierdatum fehlt")
        End If
        If Teilung <> "e" And Teilung <> "k" And Teilung <> "g" Then
            err.AddString("nur Teilungen e=Einzelne,k=Kleine,g=Grosse zugelassen")
        End If
        If err.Count = 0 Then
            err = Nothing
        End If
        Return err
    End Function
    ''' <summary>
    ''' Gives each non-null entry a running number so that the first entry with a value gets
    ''' StrichNrFirst. For example, with five entries, the first value at index 2 and StrichNrFirst
    ''' 10, the numbering starts at 10-2=8 and the entries get 8, 9, 10, 11 and 12. If no entry has
    ''' a value, nothing is renumbered.
    ''' </summary>
    Public Sub AktLfdNrTeilstriche()
        Dim i As Integer
        Dim mStrichVerb As clsKalStrichVerb
        Dim lfdNr As Integer
        Dim firstStrichindex As Integer
        lfdNr = 0
        firstStrichindex = -1
        For i = 0 To Me.mStrichVerb.Count - 1
            mStrichVerb = Me.mStrichVerb.Item(i)
            If Not (mStrichVerb Is Nothing) Then
                If mStrichVerb.Verb <> "" Then
                    firstStrichindex = i
                    Exit For
                End If
            End If
        Next i
        If firstStrichindex <> -1 Then
            lfdNr = mStrichNrFirst - firstStrichindex
            For i = 0 To Me.mStrichVerb.Count - 1
                mStrichVerb = Me.mStrichVerb.Item(i)
                If Not (mStrichVerb Is Nothing) Then
                    ' Null entries are skipped without using up a number.
                    mStrichVerb.LfdNr = lfdNr
                    lfdNr = lfdNr + 1
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Splits the line on spaces and appends one entry for each non-empty token. A "NaN" token
    ''' becomes an entry with an empty Verb, so the positions still line up with line numbers. It
    ''' always returns Nothing.
    ''' </summary>
    Public Function AddTeilstriche(ByVal zeile As String) As clsErrCol
        Dim tArr As ArrayList
        Dim i As Integer
        Dim mStrichVerb As clsKalStrichVerb
        Dim word As String

        tArr = TokensToArrayListD(zeile, " ")
        If Not (tArr Is Nothing) Then
            For i = 0 To tArr.Count - 1
                word = Trim(tArr.Item(i))
                mStrichVerb = New clsKalStrichVerb
                If word <> "" Then
                    If word <> "NaN" Then
                        mStrichVerb.Verb = word
                    Else
                        mStrichVerb.Verb = ""
                    End If
                    Me.mStrichVerb.Add(mStrichVerb)
                End If
            Next i
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses a range such as "12-40" into first=12 and last=40 by implicit string-to-Integer
    ''' conversion. A non-numeric part throws an InvalidCastException. With fewer than two tokens
    ''' both values stay unchanged. It always returns Nothing.
    ''' </summary>
    Public Function SetStrichFirstLast(ByVal zeile As String) As clsErrCol
        Dim tArr As ArrayList

        tArr = TokensToArrayList2(zeile, "-")
        If Not (tArr Is Nothing) Then
            If tArr.Count > 1 Then
                mStrichNrFirst = Trim(tArr.Item(0))
                mStrichNrLast = Trim(tArr.Item(1))
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes only the main row; no other table is touched here.
    ''' </summary>
    Public Shared Function DeleteByCmd(ByVal rCmd As OleDbCommand, ByVal KeyKalTeilung As Integer) As clsErrCol
        Dim sqlString As String
        Dim err As clsErrCol = Nothing
        Try
            sqlString = "DELETE FROM TabKalsTeilungen WHERE KeyKalTeilung =" & KeyKalTeilung

            rCmd.CommandText = sqlString
            rCmd.ExecuteNonQuery()
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
            err.Name = "Fehler beim Löschen des Lattenkalibrierung mit der Kennung " & KeyKalTeilung
        End Try
        Return err
    End Function
    ''' <summary>
    ''' Remembers the original connection state so that a connection opened here is closed again,
    ''' while one that was already open stays open. The whole WriteByCmd run is committed or rolled
    ''' back as one unit.
    ''' </summary>
    Public Function WriteToConn(ByVal rConn As OleDbConnection) As clsErrCol
        Dim status As ConnectionState
        Dim err As clsErrCol = Nothing
        Dim mCmd As OleDbCommand
        Dim mTrans As OleDbTransaction = Nothing
        mCmd = New OleDbCommand
        Try
            status = rConn.State
            If rConn.State <> ConnectionState.Open Then
                rConn.Open()
            End If

            mCmd.Connection = rConn
            mTrans = rConn.BeginTransaction
            mCmd.Transaction = mTrans

            err = Me.WriteByCmd(mCmd)
            If Not (err Is Nothing) Then
                GoTo Fehler
            End If

            mTrans.Commit()
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
Fehler:
        If Not (err Is Nothing) Then
            ' If Open or BeginTransaction failed, mTrans is still Nothing, and the exception
            ' thrown by Rollback is swallowed here.
            Try
                mTrans.Rollback()
            Catch
            End Try
        End If
        Try
            If status = ConnectionState.Closed Then
                rConn.Close()
            End If
        Catch
        End Try
        Return err
    End Function

    ''' <summary>
    ''' Changes only the KeyLatte column of the stored row, with no validation or transaction; the
    ''' row is chosen by the current Key.
    ''' </summary>
    Public Function UpdateKeyLatte(ByVal rConn As OleDbConnection) As clsErrCol
        Dim err As clsErrCol = Nothing
        Dim sqlstr As String
        Dim mCmd As New OleDbCommand
        Dim status As ConnectionState
        Try
            status = rConn.State
            sqlstr = "UPDATE TabKalsTeilungen SET KeyLatte=" & IntToDBIntStr(mKeyLatte)
            sqlstr = sqlstr & " WHERE KeyKalTeilung = " & Me.Key
            If rConn.State <> ConnectionState.Open Then
                rConn.Open()
            End If
            mCmd.Connection = rConn
            mCmd.CommandText = sqlstr
            mCmd.ExecuteNonQuery()
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
        Try
            If status = ConnectionState.Closed Then
                rConn.Close()
            End If
        Catch
        End Try
        Return err
    End Function
    ''' <summary>
    ''' Same connection and transaction handling as WriteToConn, but it saves only the main row
    ''' through WriteBaseByCmd.
    ''' </summary>
    Public Function WriteBaseToConn(ByVal rConn As OleDbConnection) As clsErrCol
        Dim status As ConnectionState
        Dim err As clsErrCol = Nothing
        Dim mCmd As OleDbCommand
        Dim mTrans As OleDbTransaction = Nothing
        mCmd = New OleDbCommand
        Try
            status = rConn.State
            If rConn.State <> ConnectionState.Open Then
                rConn.Open()
            End If

            mCmd.Connection = rConn
            mTrans = rConn.BeginTransaction
            mCmd.Transaction = mTrans

            err = Me.WriteBaseByCmd(mCmd)
            If Not (err Is Nothing) Then
                GoTo Fehler
            End If

            mTrans.Commit()
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
Fehler:
        If Not (err Is Nothing) Then
            Try
                mTrans.Rollback()
            Catch
            End Try
        End If
        Try
            If status = ConnectionState.Closed Then
                rConn.Close()
            End If
        Catch
        End Try
        Return err
    End Function

    ''' <summary>
    ''' Inserts with whatever mKey currently holds. Unlike the Write methods, it skips CheckData,
    ''' does no key allocation and does not look at EditStatus.
    ''' </summary>
    Public Function AddByCmd(ByVal rCmd As OleDbCommand) As clsErrCol

        Dim err As clsErrCol
        Dim mSqlString As String

        err = Nothing

        Try
            mSqlString = MakeSqlStringAdd()
            rCmd.CommandText = mSqlString
            rCmd.ExecuteNonQuery()

            mEditStatus = EDITSTATUS_OLD
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
        If Not (err Is Nothing) Then
            err.Name = "Fehler beim Eintrag der Kalibrierung einer Teilung in DB"
        End If

        AddByCmd = err
    End Function

    ''' <summary>
    ''' A record counts as existing when any row has the same staff key, date and graduation kind;
    ''' its own Key is not used.
    ''' </summary>
    Public Function Exists(ByVal rConn As OleDbConnection) As Boolean
        If GetKey(rConn, Me.KeyLatte, Me.Datum, Me.Teilung) = -1 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the key of the first row matching staff, date and graduation kind, or -1.
    ''' ExecuteScalar yields Nothing when there are no rows, and any exception also leaves the
    ''' result at -1.
    ''' </summary>
    Public Shared Function GetKey(ByRef rConn As OleDbConnection, ByVal KeyLatte As Integer, ByVal Datum As Date, ByVal ArtTeilung As String) As Integer
        Dim sqlstr As String
        Dim mCmd As OleDbCommand
        Dim key As Integer = -1
        Dim status As ConnectionState
        Dim res As Object
        sqlstr = ""
        sqlstr = "SELECT KeyKalTeilung FROM TabKalsTeilungen WHERE KeyLatte = " & IntToDBIntStr(KeyLatte) & " AND Datum = " & DBDatum(Datum) & " AND ArtTeilung = '" & SqlText(ArtTeilung) & "'"
        mCmd = New OleDbCommand
        Try
            status = rConn.State
            If rConn.State <> ConnectionState.Open Then
                rConn.Open()
            End If
            mCmd.Connection = rConn
            mCmd.CommandText = sqlstr
            res = mCmd.ExecuteScalar
            If Not (res Is Nothing OrElse IsDBNull(res)) Then
                key = res
            End If
            Try
                rConn.Close()
            Catch
            End Try
        Catch
            ' On failure, the connection is closed only if it was closed before the call.
            If status = ConnectionState.Closed Then
                Try
                    rConn.Close()
                Catch
                End Try
            End If
        End Try

        Return key
    End Function

End Class
