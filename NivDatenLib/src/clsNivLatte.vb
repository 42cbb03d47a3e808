' Represents one staff record built from a joined query over tabLatte, tabLattentyp,
' tabLattenhersteller and tabVermessungsstelle, with an optional calibration list. The SELECT text
' from GetSqlForEdit feeds single-record reads, the Find methods and the list class.
' ReadFromRowForEdit is the one place that maps its columns onto fields. GetNextKey, GetPrevKey,
' GetFirstKey, GetLastKey and GetNextNr each run one query and return a key, -4 when no row
' matches, or -5 when the query throws. Loading a row switches EditStatus from new to old.
Imports PelroRix
Imports NivDatenLib.modNivLattenDB
Imports System.Math
Imports System.Data.OleDb

Public Class clsNivLatte
    ''' <summary>
    ''' Stays -1 until a row is loaded; CheckData does not test it.
    ''' </summary>
    Private mKey As Integer = -1 'Key Latte
    ''' <summary>
    ''' A negative value means no type is chosen; CheckData reports "Typ fehlt" while it is below
    ''' zero.
    ''' </summary>
    Private mKeyTyp As Integer = -1
    Private mIdxCCDArtTeilung As Integer
    Private mIdxCCDArtLatte As Integer
    Private mTyp As String
    Private mHersteller As String
    Private mNr As String
    Private mEigentuemer As String
    Private mAkt As String
    Public IsAnalog As Boolean
    Private mKlGr As Boolean
    ''' <summary>
    ''' Filled only by ReadForEdit, which replaces it with a fresh list on each call; the other
    ''' reads leave it Nothing.
    ''' </summary>
    Private mKals As clsKalsLatten = Nothing
    Private mConn As OleDbConnection
    ''' <summary>
    ''' New objects start as EDITSTATUS_NEW; ReadFromRowForEdit switches this to EDITSTATUS_OLD.
    ''' </summary>
    Private mEditStatus As Integer = EDITSTATUS_NEW

    Public Property EditStatus As Integer
        Get
            Return mEditStatus
        End Get
        Set(value As Integer)
            mEditStatus = value
        End Set
    End Property
    ReadOnly Property Kals As clsKalsLatten
        Get
            Return mKals
        End Get
    End Property

    Property Conn As OleDbConnection
        Get
            Return mConn
        End Get
        Set(value As OleDbConnection)
            mConn = value
        End Set
    End Property
    Property Key As Integer
        Get
            Return mKey
        End Get
        Set(ByVal value As Integer)
            mKey = value
        End Set
    End Property
    Property KeyTyp As Integer
        Get
            Return mKeyTyp
        End Get
        Set(ByVal value As Integer)
            mKeyTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Joins number and type text: Nr "123" with Typ "A" gives "123, A". A Typ of Nothing compares
    ''' equal to "" in VB, so it adds no suffix.
    ''' </summary>
    ReadOnly Property NrTyp As String
        Get
            Dim s As String = mNr
            If mTyp <> "" Then s &= ", " & mTyp
            Return s
        End Get
    End Property

    Property KlGr As Boolean
        Get
            Return mKlGr
        End Get
        Set(ByVal value As Boolean)
            mKlGr = value
        End Set
    End Property

    Property Nr As String
        Get
            Return mNr
        End Get
        Set(ByVal value As String)
            mNr = value
        End Set
    End Property
    Property Typ As String
        Get
            Return mTyp
        End Get
        Set(ByVal value As String)
            mTyp = value
        End Set
    End Property
    Property Eigentuemer As String
        Get
            Return mEigentuemer
        End Get
        Set(ByVal value As String)
            mEigentuemer = value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so callers get an Object; only ReadFromRowForEdit sets the field.
    ''' </summary>
    ReadOnly Property Hersteller
        Get
            Return mHersteller
        End Get
    End Property

    ''' <summary>
    ''' Loads the record without its calibration list. The connection is stored even when the read
    ''' fails, and on failure the fields keep their previous values.
    ''' </summary>
    Public Function ReadFromConn(ByVal KeyLatte As Integer, ByRef rConn As Object) As clsErrCol
        Dim r As clsErrCol
        Dim cRow As DataRow = Nothing
        r = ReadFromConnToRowForEdit(KeyLatte, rConn, cRow)
        If r Is Nothing Then ReadFromRowForEdit(cRow)
        mConn = rConn
        Return r
    End Function

    ''' <summary>
    ''' Runs three steps, each only if the one before returned Nothing: fetch the row, copy it into
    ''' the fields, then load this staff's calibrations sorted by Datum into a new clsKalsLatten.
    ''' The first error collection met is returned.
    ''' </summary>
    Public Function ReadForEdit(ByVal KeyLatte As Integer, ByRef rConn As Object) As clsErrCol
        Dim r As clsErrCol = Nothing
        Dim cRow As DataRow = Nothing

        r = ReadFromConnToRowForEdit(KeyLatte, rConn, cRow)
        If r Is Nothing Then
            r = ReadFromRowForEdit(cRow)
            If r Is Nothing Then
                mKals = New clsKalsLatten
                r = mKals.ReadSelectedKalsForListe(rConn, KeyLatte, "", "", "Datum")
            End If
        End If
        Return r
    End Function


    ''' <summary>
    ''' Returns the shared SELECT without WHERE or ORDER BY so that callers can append their own.
    ''' The nested INNER JOINs drop any tabLatte row whose type, maker or office row is missing.
    ''' Several bezeichnung columns share a name, so ReadFromRowForEdit reads them by
    ''' table-qualified names.
    ''' </summary>
    Overloads Shared Function GetSqlForEdit() As String

        GetSqlForEdit = "SELECT tabLatte.nummer, " &
                "tabLattentyp.bezeichnung, " &
                "tabLattenhersteller.bezeichnung, " &
                "tabLattentyp.isAnalog, " &
                "tabLattentyp.isKlGr, " &
                "tabLattentyp.CCDArtTeilung, " &
                "tabLattentyp.CCDArtLatte, " &
                "tabLatte.bezeichnung, " &
                "tabVermessungsstelle.Bezeichnung, " &
                "tabLatte.NR_Lattentyp " &
            "FROM (tabLattenhersteller " &
                "INNER JOIN (tabLattentyp " &
                    "INNER JOIN (tabLatte " &
                        "INNER JOIN (tabVermessungsstelle) ON tabVermessungsstelle.Nummer = tabLatte.NR_Vermessungsstelle) " &
                "ON tabLattentyp.nummer = tabLatte.NR_Lattentyp) " &
            "ON tabLattenhersteller.nummer = tabLattentyp.NR_hersteller)"
    End Function

    ''' <summary>
    ''' Uses the edit query, so list rows carry the same columns and ReadRowForListe can reuse
    ''' ReadFromRowForEdit.
    ''' </summary>
    Overloads Shared Function GetSQLForListe() As String
        Return GetSqlForEdit()
    End Function

    ''' <summary>
    ''' A KeyLatte of zero or more selects that key. A negative key reads all rows and hands back
    ''' the first by name, then type. Any failure, including an empty result, is caught and returned
    ''' as an error collection carrying the exception message.
    ''' </summary>
    Friend Function ReadFromConnToRowForEdit(ByVal KeyLatte As Integer, ByRef rConn As OleDbConnection, ByRef cRow As DataRow) As clsErrCol
        Dim sql As String
        Dim r As clsErrCol = Nothing
        Dim DataAdapter As OleDbDataAdapter = Nothing
        Dim ds As DataSet = Nothing
        Try
            sql = GetSqlForEdit()
            If KeyLatte >= 0 Then sql &= " WHERE tabLatte.nummer = " & KeyLatte
            sql &= " ORDER BY tabLatte.bezeichnung,tabLattentyp.bezeichnung;"
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            ds = New DataSet
            DataAdapter.Fill(ds, "tmpTab")
            Dim tmpTab As DataTable = ds.Tables("tmpTab")
            ' When nothing matches, Rows(0) throws, so cRow stays as passed in and the catch below
            ' supplies the error.
            cRow = tmpTab.Rows(0)
            mConn = rConn
        Catch ex As Exception
            r = New clsErrCol(ex.Message)
        End Try
        ' Cleanup runs on both the success and the error path.
        If ds IsNot Nothing Then ds.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        Return r
    End Function

    ''' <summary>
    ''' Integer fields are assigned straight from the row, so a DBNull in nummer, NR_Lattentyp,
    ''' CCDArtTeilung or CCDArtLatte throws a cast error to the caller. Text and flag columns go
    ''' through NulltoStr and NulltoBool. Returns Nothing once it finishes.
    ''' </summary>
    Function ReadFromRowForEdit(ByVal cRow As DataRow) As clsErrCol
        mKey = cRow("nummer")
        mTyp = NulltoStr(cRow("tabLattentyp.bezeichnung"))
        mEigentuemer = NulltoStr(cRow("tabVermessungsstelle.Bezeichnung"))
        mHersteller = NulltoStr(cRow("tabLattenhersteller.bezeichnung"))
        mKeyTyp = cRow("NR_Lattentyp")
        mIdxCCDArtTeilung = cRow("CCDArtTeilung")
        mIdxCCDArtLatte = cRow("CCDArtLatte")
        mNr = NulltoStr(cRow("tabLatte.bezeichnung"))
        IsAnalog = NulltoBool(cRow("isAnalog"))
        mKlGr = NulltoBool(cRow("isKlGr"))
        mAkt = "o"
        mEditStatus = EDITSTATUS_OLD
        Return Nothing
    End Function

    Function ReadRowForListe(ByVal cRow As DataRow) As clsErrCol
        ReadFromRowForEdit(cRow)
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects every missing field instead of stopping at the first: KeyTyp -1 and an empty Nr
    ''' give two messages. An Nr of Nothing equals "" in VB and is reported too. Nothing means the
    ''' data passed.
    ''' </summary>
    Function CheckData() As clsErrCol
        Dim dc As New clsErrCol

        If mKeyTyp < 0 Then dc.AddString("Typ fehlt")
        If mNr = "" Then dc.AddString("Nr fehlt")
        If mEigentuemer = "" Then dc.AddString("Eigentümer fehlt")
        If dc.Count = 0 Then dc = Nothing
        Return dc
    End Function

    ''' <summary>
    ''' Finds the smallest key above KeyLatte: with keys 3, 7 and 9, a KeyLatte of 7 gives 9, and 9
    ''' gives -4. The adapter opens and closes a closed connection itself during Fill.
    ''' </summary>
    Overloads Shared Function GetNextKey(ByRef rConn As OleDbConnection, ByVal KeyLatte As Integer) As Integer
        Dim NewKey As Integer = -5
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter = Nothing

        Try
            sql = "SELECT TOP 1 tabLatte.nummer FROM tabLatte WHERE tabLatte.nummer > " & KeyLatte & " ORDER BY tabLatte.nummer ASC"
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            ds = New DataSet
            DataAdapter.Fill(ds, "tmpTab")
            Dim DataTable As DataTable = ds.Tables("tmpTab")
            If DataTable.Rows.Count = 0 Then
                NewKey = -4
                ' Skips the assignment so that the -4 survives to the return.
                GoTo endproc
            End If
            NewKey = DataTable.Rows(0).Item(0)

endproc:

        Catch ex As Exception
            NewKey = -5
        End Try

        If ds IsNot Nothing Then ds.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        DataAdapter = Nothing
        ds = Nothing

        Return NewKey
    End Function

    ''' <summary>
    ''' MAX always yields one row, so an empty match arrives as DBNull rather than as zero rows,
    ''' hence the IsDBNull test. With keys 3, 7 and 9, a KeyLatte of 9 gives 7, and 3 gives -4.
    ''' </summary>
    Overloads Shared Function GetPrevKey(ByRef rConn As OleDbConnection, ByVal KeyLatte As Integer) As Integer
        Dim NewKey As Integer = -5
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter = Nothing

        Try
            sql = "SELECT MAX( tabLatte.nummer) FROM tabLatte WHERE tabLatte.nummer < " & KeyLatte
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            ds = New DataSet
            DataAdapter.Fill(ds, "tmpTab")
            Dim DataTable As DataTable = ds.Tables("tmpTab")
            If DataTable.Rows.Count = 0 OrElse IsDBNull(DataTable.Rows(0).Item(0)) Then
                NewKey = -4
                GoTo endproc
            End If
            NewKey = DataTable.Rows(0).Item(0)
endproc:

        Catch ex As Exception
            NewKey = -5
        End Try

        If ds IsNot Nothing Then ds.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        DataAdapter = Nothing
        ds = Nothing

        Return NewKey
    End Function

    ''' <summary>
    ''' Returns the smallest key in tabLatte, or -4 for an empty table.
    ''' </summary>
    Overloads Shared Function GetFirstKey(ByRef rConn As OleDbConnection) As Integer
        Dim NewKey As Integer = -5
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter = Nothing

        Try
            sql = "SELECT TOP 1 tabLatte.nummer FROM tabLatte ORDER BY tabLatte.nummer ASC"
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            ds = New DataSet
            DataAdapter.Fill(ds, "tmpTab")
            Dim DataTable As DataTable = ds.Tables("tmpTab")
            If DataTable.Rows.Count = 0 Then
                NewKey = -4
                GoTo endproc
            End If
            NewKey = DataTable.Rows(0).Item(0)

endproc:

        Catch ex As Exception
            NewKey = -5
        End Try

        If ds IsNot Nothing Then ds.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        DataAdapter = Nothing
        ds = Nothing

        Return NewKey
    End Function

    ''' <summary>
    ''' Returns the largest key by sorting descending and taking the top row, or -4 for an empty
    ''' table.
    ''' </summary>
    Overloads Shared Function GetLastKey(ByRef rConn As OleDbConnection) As Integer
        Dim NewKey As Integer = -5
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter = Nothing

        Try
            sql = "SELECT TOP 1 tabLatte.nummer FROM tabLatte ORDER BY tabLatte.nummer DESC"
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            ds = New DataSet
            DataAdapter.Fill(ds, "tmpTab")
            Dim DataTable As DataTable = ds.Tables("tmpTab")
            If DataTable.Rows.Count = 0 Then
                NewKey = -4
                GoTo endproc
            End If
            NewKey = DataTable.Rows(0).Item(0)
endproc:

        Catch ex As Exception
            NewKey = -5
        End Try

        If ds IsNot Nothing Then ds.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        DataAdapter = Nothing
        ds = Nothing

        Return NewKey
    End Function

    ''' <summary>
    ''' Compares bezeichnung as text but returns the nummer key of the row found. Text order means
    ''' "10" sorts before "9". A Nothing NrLatte is sent as "", which yields the first name above
    ''' the empty string.
    ''' </summary>
    Overloads Shared Function GetNextNr(ByRef rConn As OleDbConnection, ByVal NrLatte As String) As Integer
        Dim NewKey As Integer = -5
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter = Nothing

        Try
            sql = "SELECT TOP 1 tabLatte.nummer FROM tabLatte WHERE tabLatte.bezeichnung > ? ORDER BY tabLatte.bezeichnung ASC"
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            DataAdapter.SelectCommand.Parameters.AddWithValue("?", If(NrLatte, ""))
            ds = New DataSet
            DataAdapter.Fill(ds, "tmpTab")
            Dim DataTable As DataTable = ds.Tables("tmpTab")
            If DataTable.Rows.Count = 0 Then
                NewKey = -4
                GoTo endproc
            End If
            NewKey = DataTable.Rows(0).Item(0)
endproc:

        Catch ex As Exception
            NewKey = -5
        End Try

        If ds IsNot Nothing Then ds.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        DataAdapter = Nothing
        ds = Nothing

        Return NewKey
    End Function

    ''' <summary>
    ''' A Nothing argument drops that condition; with both Nothing, the first row of the unfiltered,
    ''' unordered result is used. OLE DB parameters bind by position, so they are added in the same
    ''' order as the ? placeholders. Fill errors reach the caller, and Nothing means no row matched.
    ''' </summary>
    Overloads Shared Function FindLatte(ByVal rConn As OleDbConnection, ByVal Lattentyp As String, ByVal Nr As String) As clsNivLatte
        Dim sql As String
        Dim sqlLatte As String
        Dim sqlTyp As String
        Dim sqlNr As String
        Dim rLatte As clsNivLatte = Nothing

        sql = GetSqlForEdit()
        sqlLatte = ""
        If Lattentyp IsNot Nothing Then
            sqlTyp = "tabLattentyp.bezeichnung = ?"
            If sqlTyp <> "" Then sqlLatte = " WHERE " & sqlTyp
        End If
        If Nr IsNot Nothing Then
            sqlNr = "tabLatte.bezeichnung = ?"
            If sqlLatte <> "" Then
                sqlLatte &= " AND "
            Else
                sqlLatte = " WHERE "
            End If
            sqlLatte &= sqlNr
        End If
        sql &= sqlLatte
        Dim DataAdapter As New OleDbDataAdapter(sql, rConn)
        If Lattentyp IsNot Nothing Then DataAdapter.SelectCommand.Parameters.AddWithValue("?", Lattentyp)
        If Nr IsNot Nothing Then DataAdapter.SelectCommand.Parameters.AddWithValue("?", Nr)
        Dim ds As New DataSet
        DataAdapter.Fill(ds, "tmpTab")
        Dim DataTable As DataTable = ds.Tables("tmpTab")
        If DataTable.Rows.Count > 0 Then
            Dim DataRow As DataRow = DataTable.Rows(0)
            rLatte = New clsNivLatte
            rLatte.Conn = rConn
            If rLatte.ReadFromRowForEdit(DataRow) Is Nothing Then
                Return rLatte
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The type filter applies only when KeyLattentypSchlTab is above zero, so 0 or a negative key
    ''' searches all types. Query errors are shown in a message box and return Nothing, as does no
    ''' match.
    ''' </summary>
    Overloads Shared Function FindLatteByKeySchlTab(ByVal rConn As OleDbConnection, ByVal KeyLattentypSchlTab As Integer, ByVal Nr As String) As clsNivLatte
        Dim sql As String
        Dim sqlLatte As String
        Dim sqlTyp As String
        Dim sqlNr As String
        Dim rLatte As clsNivLatte = Nothing

        sql = GetSqlForEdit()
        sqlLatte = ""
        If KeyLattentypSchlTab > 0 Then
            sqlTyp = "tabLattentyp.nummer = " & KeyLattentypSchlTab
            If sqlTyp <> "" Then sqlLatte = " WHERE " & sqlTyp
        End If
        If Nr IsNot Nothing Then
            sqlNr = "tabLatte.bezeichnung = ?"
            If sqlLatte <> "" Then
                sqlLatte &= " AND "
            Else
                sqlLatte = " WHERE "
            End If
            sqlLatte &= sqlNr
        End If
        sql &= sqlLatte
        Dim DataAdapter As New OleDbDataAdapter(sql, rConn)
        If Nr IsNot Nothing Then DataAdapter.SelectCommand.Parameters.AddWithValue("?", Nr)
        Dim ds As New DataSet
        Try
            DataAdapter.Fill(ds, "tmpTab")
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
        Dim DataTable As DataTable = ds.Tables("tmpTab")
        If DataTable.Rows.Count > 0 Then
            Dim DataRow As DataRow = DataTable.Rows(0)
            rLatte = New clsNivLatte
            rLatte.Conn = rConn
            If rLatte.ReadFromRowForEdit(DataRow) Is Nothing Then
                Return rLatte
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the key of the staff with this number, or -1 when none has it or the query fails. An unopened
    ''' connection is opened here. After a successful query the connection is closed, whether or
    ''' not it was open on entry.
    ''' </summary>
    Public Shared Function GetKeyByNr(ByRef rConn As OleDbConnection, ByVal StrNr As String) As Integer
        Dim sql As String = ""
        Dim nr As Integer = -1
        Dim status As ConnectionState

        sql = "SELECT nummer FROM tabLatte WHERE bezeichnung = ?"
        Dim cmd As New OleDbCommand
        Try
            ' The state is taken before opening so that the error path can tell whether this
            ' method opened the connection.
            status = rConn.State
            If rConn.State <> ConnectionState.Open Then rConn.Open()
            cmd.Connection = rConn
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("?", If(StrNr, ""))
            Dim o As Object = cmd.ExecuteScalar
            ' ExecuteScalar gives Nothing for no row and DBNull for a null value; both leave the
            ' -1.
            If o IsNot Nothing AndAlso Not IsDBNull(o) Then nr = o
            Try
                rConn.Close()
            Catch
            End Try
        Catch
            ' On failure, a connection that was open on entry is left open.
            If status = ConnectionState.Closed Then
                Try
                    rConn.Close()
                Catch
                End Try
            End If
        End Try
        Return nr


    End Function

End Class
