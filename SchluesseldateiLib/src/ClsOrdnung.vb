' Serves number/name lookups on tabOrdnung through an OleDb connection passed in by the caller.
' List fills col with one new ClsOrdnung per matching row, and ReadByNummer and ReadByBezeichnung
' copy one row into the current instance using the private Read helper. Instead of throwing on
' query errors, each public method returns 0, -1 after an exception or -2 for a lookup that finds
' no row, and records the message in fehler.
Imports System.Data.OleDb

Public Class ClsOrdnung
    Public con As New OleDbConnection
    Public col As New List(Of ClsOrdnung)
    ''' <summary>
    ''' Carries the exception text or the not-found message from the latest failure; the methods
    ''' only overwrite it, never clear it.
    ''' </summary>
    Public fehler As String
    Public Nummer As Integer
    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(value As String)
            ' Assignments are trimmed, so stored names never keep surrounding blanks.
            _bezeichnung = Trim(value)
        End Set
    End Property
    Private _bezeichnung As String

    '*****************************************************************************************

    Public Sub New(connection As OleDbConnection)
        con = connection

        ' Feldinhalte initialisieren:
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
    End Sub

    '*****************************************************************************************

    Public Function List(Optional bezeichnung As String = "") As Integer

        ' Opens the connection on demand; outside the Try, so an open failure reaches the caller
        ' as an exception.
        If con.State <> ConnectionState.Open Then con.Open()

        Dim sql As String
        Dim dr As OleDbDataReader = Nothing
        Try
            ' No filter lists everything sorted by name; a filter such as "Xy" becomes "%xy%"
            ' against LCASE(bezeichnung), so matching ignores case. A Nothing filter fails on
            ' .Length inside the Try and results in -1.
            If bezeichnung.Length = 0 Then
                sql = "SELECT * FROM tabOrdnung" &
                      " ORDER BY bezeichnung"
            Else
                bezeichnung = "%" & bezeichnung.ToLower & "%"
                sql = "SELECT * FROM tabOrdnung" &
                      " WHERE LCASE(bezeichnung) LIKE ?" &
                      " ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            ' Placeholders bind by position in OleDb, so the name "?" is irrelevant; the parameter
            ' exists only for the filtered query.
            If bezeichnung.Length > 0 Then cmd.Parameters.AddWithValue("?", bezeichnung)

            dr = cmd.ExecuteReader()
            While dr.Read()
                Dim _ClsOrdnung As New ClsOrdnung(con)
                ' dr("nummer") is implicitly converted to Integer; a null value throws, and List
                ' returns -1.
                _ClsOrdnung.Nummer = dr("nummer")
                _ClsOrdnung.Bezeichnung = dr("bezeichnung").ToString
                col.Add(_ClsOrdnung)
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            ' Only the reader is closed here; any rows added to col before the failure are kept.
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    '*****************************************************************************************

    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader, Optional ByVal wert As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then con.Open()

        Dim cmd As OleDbCommand

        Try
            cmd = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If wert IsNot Nothing Then cmd.Parameters.AddWithValue("?", wert)
            dr = cmd.ExecuteReader()
            cmd.Dispose()
            ' HasRows reports whether a result exists without advancing, so callers still call
            ' dr.Read() to reach the first row.
            If dr.HasRows = False Then
                fehler = "Schlüssel/Bezeichnung nicht gefunden."
                Return -2
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    '*****************************************************************************************

    Public Function ReadByNummer(ByVal schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabOrdnung" &
                                " WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr) = 0 Then
                ' Takes only the first row; Read has ensured one is there.
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
            Else
                If dr Is Nothing Then Return -1
                dr.Close()
                dr.Dispose()
                Return -2
            End If

            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0
    End Function

    '*****************************************************************************************

    Public Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer
        Try
            ' Trimmed so that blanks around the argument do not defeat the exact-equality match.
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabOrdnung" &
                         " WHERE bezeichnung=?"

            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr, bezeichnung) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                _bezeichnung = bezeichnung
            Else
                If dr Is Nothing Then Return -1
                dr.Close()
                dr.Dispose()
                Return -2
            End If

            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0
    End Function

End Class
