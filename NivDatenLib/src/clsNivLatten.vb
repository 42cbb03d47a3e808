' Holds clsNivLatte entries built from the shared list query, plus a cursor index for stepping
' through them. Both read methods build the SQL, fill a DataSet and store the connection, then let
' SetDSToListe turn each row into an entry. Reads append to the list and never clear it. The Move
' functions shift the cursor within bounds and return the key of the entry under it, or -1 when
' the list is empty.
Imports PelroRix
Imports System.Math
Imports System.Data.OleDb

Public Class clsNivLatten
    Inherits ArrayList


    ''' <summary>
    ''' Holds a position in the list, not a staff key. Reads do not reset it and the setter does no
    ''' range check, so the Move functions need it below Count.
    ''' </summary>
    Private mIdxAktLatte As Integer = 0
    Private mConn As OleDbConnection

    Property Conn As OleDbConnection
        Get
            Return mConn
        End Get
        Set(value As OleDbConnection)
            mConn = value
        End Set
    End Property

    Property IdxAktLatte As Integer
        Get
            Return mIdxAktLatte
        End Get
        Set(value As Integer)
            mIdxAktLatte = value
        End Set
    End Property

    ''' <summary>
    ''' An empty SortField gives no ORDER BY, and any value other than the two named ones sorts by
    ''' tabLatte.nummer. Sorting here is always ascending.
    ''' </summary>
    Public Function ReadForListe(ByRef rConn As OleDbConnection, ByVal SortField As String) As clsErrCol
        Dim dc As clsErrCol = Nothing
        Dim ds As New DataSet
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter


        sql = clsNivLatte.GetSQLForListe()
        If SortField <> "" Then
            sql &= " ORDER BY "
            If SortField = "bezeichnung" Then
                sql &= "tabLatte.bezeichnung"
            ElseIf SortField = "tabLattentyp.bezeichnung" Then
                sql &= "tabLattentyp.bezeichnung"
            Else
                sql &= "tabLatte.nummer"
            End If
        End If
        Try
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            DataAdapter.Fill(ds, "tmpTab")
            ' Must be set before SetDSToListe, which copies Me.Conn onto each new entry.
            mConn = rConn
            dc = Me.SetDSToListe(ds)
        Catch ex As Exception
            dc = New clsErrCol(ex.Message)
        End Try
        ds = Nothing
        Return dc

    End Function

    ''' <summary>
    ''' A negative KeySelTyp means no filter; a KeySelTyp of 4 adds WHERE tabLatte.NR_Lattentyp=4.
    ''' </summary>
    Public Function ReadSelForListeFromConn(ByRef rConn As OleDbConnection, ByVal SortField As String, ByVal bSortAsc As Boolean, ByVal KeySelTyp As Integer) As clsErrCol
        Dim dc As clsErrCol = Nothing
        Dim ds As New DataSet
        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter
        Dim sqlTemp As String = ""

        sql = clsNivLatte.GetSQLForListe()

        If KeySelTyp >= 0 Then
            If sqlTemp <> "" Then sqlTemp &= " AND "
            sqlTemp &= "tabLatte.NR_Lattentyp=" & KeySelTyp
        End If
        If sqlTemp <> "" Then sql &= " WHERE " & sqlTemp
        sql &= " " & GetSQLOrderForListe(SortField, bSortAsc)
        Try
            DataAdapter = New OleDbDataAdapter(sql, rConn)
            DataAdapter.Fill(ds, "tmpTab")
            mConn = rConn
            dc = Me.SetDSToListe(ds)
        Catch ex As Exception
            dc = New clsErrCol(ex.Message)
        End Try
        ds = Nothing
        Return dc
    End Function

    ''' <summary>
    ''' The direction is appended once at the end, so it governs only the last sort column:
    ''' tabLattentyp.bezeichnung with bSortASC False gives ORDER BY
    ''' tabLattentyp.bezeichnung,tabLatte.bezeichnung DESC. An empty SortField returns "".
    ''' </summary>
    Private Function GetSQLOrderForListe(ByVal SortField As String, ByVal bSortASC As Boolean) As String
        GetSQLOrderForListe = ""
        If SortField <> "" Then
            Dim sAddSort As String
            If bSortASC Then
                sAddSort = " ASC"
            Else
                sAddSort = " DESC"
            End If

            Dim sqlSort As String = ""
            If SortField <> "" Then
                sqlSort &= "ORDER BY "
                If SortField = "bezeichnung" Then
                    sqlSort &= "tabLatte.bezeichnung,tabLattentyp.bezeichnung"
                ElseIf SortField = "tabLattentyp.bezeichnung" Then
                    sqlSort &= SortField & ",tabLatte.bezeichnung"
                ElseIf SortField = "tabVermessungsstelle.Bezeichnung" Then
                    sqlSort &= SortField & ",tabLattentyp.bezeichnung,tabLatte.bezeichnung"
                Else
                    sqlSort &= "tabLatte.nummer"
                End If
            End If
            sqlSort &= sAddSort
            GetSQLOrderForListe = sqlSort
        End If
    End Function

    ''' <summary>
    ''' Stops at the first row whose read returns an error; entries added before it stay in the
    ''' list.
    ''' </summary>
    Private Function SetDSToListe(ByVal ds As DataSet) As clsErrCol
        Dim DataTable As DataTable = Nothing
        Dim DataRow As Object
        Dim dc As clsErrCol = Nothing
        Dim rLatte As clsNivLatte = Nothing

        If ds.Tables.Count > 0 Then
            DataTable = ds.Tables.Item(0)
            For Each DataRow In DataTable.Rows
                rLatte = New clsNivLatte
                dc = rLatte.ReadRowForListe(DataRow)
                If dc IsNot Nothing Then Exit For
                rLatte.Conn = Me.Conn
                Me.Add(rLatte)
            Next
        End If
        Return dc
    End Function

    ''' <summary>
    ''' Stays on the last entry instead of wrapping: with three entries and index 2, it returns the
    ''' key at index 2 again.
    ''' </summary>
    Function MoveNextLatte() As Integer
        MoveNextLatte = -1
        If Me.Count > 0 Then
            If mIdxAktLatte < Me.Count - 1 Then
                mIdxAktLatte += 1
            End If
            MoveNextLatte = Me.Item(mIdxAktLatte).Key
        End If
    End Function

    ''' <summary>
    ''' Stays on index 0 at the start and returns the first key again.
    ''' </summary>
    Function MovePrevLatte() As Integer
        MovePrevLatte = -1
        If Me.Count > 0 Then
            If mIdxAktLatte > 0 Then
                mIdxAktLatte -= 1
            End If
            MovePrevLatte = Me.Item(mIdxAktLatte).Key
        End If
    End Function

    Function MoveLastLatte() As Integer
        MoveLastLatte = -1
        If Me.Count > 0 Then
            mIdxAktLatte = Me.Count - 1
            MoveLastLatte = Me.Item(mIdxAktLatte).Key
        End If
    End Function

    Function MoveFirstLatte() As Integer
        MoveFirstLatte = -1
        If Me.Count > 0 Then
            mIdxAktLatte = 0
            MoveFirstLatte = Me.Item(mIdxAktLatte).Key
        End If
    End Function
End Class
