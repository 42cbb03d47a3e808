' Keeps entries read from TabKalsTeilungen in key order and writes them back through a caller's
' command; ReadFromConn fills the list and records the connection on the list and on each entry.
Imports PelroRix
Imports System.Data.OleDb

Public Class clsKalTeilungen
    Inherits ArrayList

    Private mConn As OleDbConnection

    Public Sub New()
        mConn = Nothing
    End Sub

    Public ReadOnly Property Conn As OleDbConnection
        Get
            Return mConn
        End Get
    End Property

    ''' <summary>
    ''' Stops at the first entry whose AddByCmd returns an error collection and returns that
    ''' collection; Nothing means every entry was written or the list was empty.
    ''' </summary>
    Public Function WriteAllByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim i As Integer
        Dim dc As clsErrCol = Nothing

        For i = 0 To Me.Count - 1
            dc = CType(Me.Item(i), clsKalTeilung).AddByCmd(rCmd)
            If dc IsNot Nothing Then Exit For
        Next
        Return dc
    End Function

    Public Function ReadFromConn(ByRef pConn As OleDbConnection) As clsErrCol

        Dim sql As String
        Dim DataAdapter As OleDbDataAdapter
        Dim ds As DataSet

        sql = "SELECT * FROM TabKalsTeilungen"
        sql &= " ORDER BY KeyKalTeilung"
        DataAdapter = New OleDbDataAdapter(sql, pConn)
        ds = New DataSet
        ' Fill errors are not caught here and reach the caller.
        DataAdapter.Fill(ds, "tmpTab")
        Dim tmpTab As DataTable = ds.Tables("tmpTab")
        Dim tmpRow As DataRow
        Dim rKal As clsKalTeilung
        For Each tmpRow In tmpTab.Rows
            rKal = New clsKalTeilung
            rKal.ReadFromRow(tmpRow)
            Try
                Me.Add(rKal)
                rKal.Conn = pConn
            Catch
            End Try
        Next
        mConn = pConn
        ds = Nothing
        Return Nothing
    End Function

End Class
