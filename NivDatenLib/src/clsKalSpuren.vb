' Maps rows of the TabSpuren table to clsKalSpur objects, and clsKalSpuren collects them into a
' list. Reading fills a DataSet through an OleDbDataAdapter and hands each row to ReadFromRow.
' Writing passes one shared OleDbCommand to each item's AddByCmd in list order. Errors come back
' as clsErrCol values, with Nothing meaning success, and are not thrown.
Imports System.Data.OleDb
Imports PelroRix

Public Class clsKalSpur
    Private mKey As Integer
    Private mNr As Integer
    Private mLattenmeter As String
    Private mSigma As String
    Private mAkt As String = "n"
    Private mConn As OleDbConnection
    Private mKeyKal As Integer

    Public Property Conn() As OleDbConnection
        Get
            Return mConn
        End Get

        Set(ByVal Value As OleDbConnection)
            mConn = Value
        End Set
    End Property

    Public ReadOnly Property Lattenmeter() As String
        Get
            Return mLattenmeter
        End Get
    End Property

    Public ReadOnly Property Sigma() As String
        Get
            Return mSigma

        End Get
    End Property

    Public ReadOnly Property Nr() As Integer
        Get
            Return mNr
        End Get
    End Property

    ''' <summary>
    ''' Column values are converted implicitly to the field types, so a DBNull or non-numeric value
    ''' in any of the five columns throws, and this method does not catch it.
    ''' </summary>
    Public Sub ReadFromRow(ByVal rRow As DataRow)
        mKey = rRow("KeySpur")
        mLattenmeter = rRow("Lattenmeter")
        mNr = rRow("Nr")
        mSigma = rRow("Sigma")
        mKeyKal = rRow("KeyKal")
    End Sub

    ''' <summary>
    ''' Always returns Nothing, so SetDSToListe never stops early on a track; exceptions from
    ''' ReadFromRow reach the caller's Try.
    ''' </summary>
    Public Function ReadRowForListe(ByVal cRow As DataRow) As clsErrCol
        ReadRowForListe = Nothing
        Me.ReadFromRow(cRow)
    End Function

    Public Sub New()
    End Sub

    Public Shared Function GetSqlForListe() As String
        GetSqlForListe = "SELECT * FROM TabSpuren"
    End Function

    ''' <summary>
    ''' Overwrites the caller's CommandText and runs the INSERT on that command. Returns Nothing on
    ''' success; otherwise it returns the exception message with a fixed Name.
    ''' </summary>
    Public Function AddByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        AddByCmd = Nothing
        Try
            Dim simpleSQL As String = Me.MakeSqlStringAdd()

            rCmd.CommandText = simpleSQL
            rCmd.ExecuteNonQuery()
        Catch ex As Exception
            AddByCmd = New clsErrCol(ex.Message)
        End Try
        If Not AddByCmd Is Nothing Then AddByCmd.Name = "Fehler beim Eintrag einer Spur in DB"
    End Function

    Private Function MakeSqlStringAdd() As String
        ' Text values are wrapped in single quotes with embedded quotes doubled, so a Lattenmeter
        ' of O'x is written as 'O''x'; the integer keys go through IntToDBIntStr.
        MakeSqlStringAdd = "INSERT INTO TabSpuren(KeySpur,KeyKal,Nr,Lattenmeter,Sigma)values(" & _
                            IntToDBIntStr(mKey) & "," & _
                            IntToDBIntStr(mKeyKal) & "," & _
                            IntToDBIntStr(mNr) & "," & _
                             "'" & Replace(mLattenmeter, "'", "''") & "'" & "," & "'" & Replace(mSigma, "'", "''") & "')"
    End Function

    ''' <summary>
    ''' Removes every track of the given calibration key in one statement; matching zero rows is not
    ''' an error.
    ''' </summary>
    Public Shared Function DeleteByCmd(ByVal rCmd As OleDbCommand, ByVal KeyKalLatte As Integer) As clsErrCol
        Dim simpleSQL As String
        DeleteByCmd = Nothing
        Try
            simpleSQL = "DELETE FROM TabSpuren WHERE KeyKal =" & KeyKalLatte
            rCmd.CommandText = simpleSQL
            rCmd.ExecuteNonQuery()
        Catch ex As Exception
            DeleteByCmd = New clsErrCol(ex.Message)
            DeleteByCmd.Name = "Fehler beim Löschen der Spuren zur Lattenkalibrierung mit der Kennung " & KeyKalLatte
        End Try
    End Function
End Class

Public Class clsKalSpuren
    Inherits ArrayList
    Private mConn As OleDbConnection = Nothing
    Public Property Conn() As OleDbConnection
        Get
            Return mConn
        End Get

        Set(ByVal Value As OleDbConnection)
            mConn = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends all tracks in KeySpur order without clearing the list first, so a second call adds
    ''' them again. Exceptions from Fill propagate; otherwise the result is Nothing.
    ''' </summary>
    Public Function ReadFromConn(ByRef pConn As OleDbConnection) As clsErrCol
        Dim ds As DataSet
        Dim vItem As DataRow
        Dim rSpur As clsKalSpur
        Dim simpleSQL As String

        simpleSQL = "SELECT * FROM TabSpuren"
        simpleSQL = simpleSQL & " ORDER BY KeySpur"

        Dim da As OleDbDataAdapter = New OleDb.OleDbDataAdapter(simpleSQL, pConn)
        ds = New DataSet
        da.Fill(ds, "tmpTab")

        Dim dt As DataTable = ds.Tables("tmpTab")

        For Each vItem In dt.Rows
            rSpur = New clsKalSpur
            rSpur.ReadFromRow(vItem)
            Try
                ' If Add throws, the row is skipped silently and Conn is not set on it.
                Call Me.Add(rSpur)
                rSpur.Conn = pConn
            Catch
            End Try
        Next
        mConn = pConn
        ds = Nothing
        Return Nothing
    End Function

    Public Function ReadSelectedForListe(ByRef rConn As OleDb.OleDbConnection, ByVal KeyAktLatte As Integer, ByVal SortField As String) As clsErrCol
        Dim ds As New DataSet
        Dim simpleSQL As String = clsKalSpur.GetSqlForListe

        Dim SQLWhere As String = ""

        ' A key of -1 means no filter. The subquery's "?" placeholder is filled by position from
        ' the parameter added below, so both are added under the same condition.
        If KeyAktLatte <> -1 Then
            AddWHERE1(SQLWhere)
            SQLWhere = SQLWhere & "(TabSpuren.KeyKal IN (SELECT KeyKalTeilung FROM TabKalsTeilungen WHERE KeyLatte = ?))"
        End If

        If SQLWhere <> "" Then
            simpleSQL = simpleSQL & " WHERE " & SQLWhere
        End If

        Try
            Dim da As OleDbDataAdapter = New OleDb.OleDbDataAdapter(simpleSQL, rConn)
            If KeyAktLatte <> -1 Then da.SelectCommand.Parameters.AddWithValue("@KeyLatte", KeyAktLatte)
            da.Fill(ds, "tmpTab")
            ' mConn is set before SetDSToListe because that method gives Me.Conn to each new item;
            ' after a failed Fill it keeps its old value.
            mConn = rConn
            ReadSelectedForListe = SetDSToListe(ds)
        Catch ex As Exception
            ReadSelectedForListe = New clsErrCol(ex.Message)
        End Try
        ds = Nothing
    End Function

    Private Function SetDSToListe(ByVal ds As DataSet) As clsErrCol
        Dim dt As DataTable = Nothing
        Dim rErrs As clsErrCol = Nothing
        Dim rKal As clsKalSpur = Nothing

        ' Adds rows until the first one whose ReadRowForListe returns an error. Rows added before
        ' it stay in the list, and that error is returned.
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            For Each vItem As Object In dt.Rows
                rKal = New clsKalSpur
                rErrs = rKal.ReadRowForListe(vItem)
                If Not rErrs Is Nothing Then Exit For
                rKal.Conn = Me.Conn
                Me.Add(rKal)
            Next
        End If
        Return rErrs
    End Function

    ''' <summary>
    ''' Inserts items in index order and returns the first error. Items inserted before it are not
    ''' removed, and an empty list returns Nothing.
    ''' </summary>
    Public Function WriteAllByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim i As Integer

        For i = 0 To Me.Count - 1
            WriteAllByCmd = CType(Me.Item(i), clsKalSpur).AddByCmd(rCmd)
            If Not WriteAllByCmd Is Nothing Then Exit Function
        Next
    End Function
End Class
