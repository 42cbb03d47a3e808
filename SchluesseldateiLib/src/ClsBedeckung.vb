' Maps rows of table tabBedeckung onto objects that share one OleDb connection handed in through
' the constructor. List fills the public col list, optionally filtered by a case-insensitive
' substring of bezeichnung. ReadByNummer and ReadByBezeichnung use the private Read helper to run
' a query and then copy the first row into the current instance. Each method returns 0 on success,
' -1 on a database error and -2 when no row is found, and leaves the message in fehler.
Imports System.Data.OleDb

Public Class ClsBedeckung
    Public con As New OleDbConnection
    ''' <summary>
    ''' Filled by List; each call appends rows and never clears earlier ones, so calling List twice
    ''' yields duplicates unless the caller empties col first.
    ''' </summary>
    Public col As New List(Of ClsBedeckung)
    ''' <summary>
    ''' Set to the not-found message or the full exception text by a failing call; only the
    ''' constructor resets it to "".
    ''' </summary>
    Public fehler As String
    Public Nummer As Integer
    Private _bezeichnung As String

    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(ByVal value As String)
            ' Whitespace is stripped on every assignment, so " Name " is stored as "Name".
            _bezeichnung = Trim(value)
        End Set
    End Property

    ''' <summary>
    ''' Mit Hilfe dieser Konstruktorfunktion wird eine bereits bestehende
    ''' Datenbankverbindung übergeben.
    ''' </summary>
    ''' <param name="connection">Vorhandene Datenbankverbindung</param>
    Sub New(ByVal connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
    End Sub

    ''' <summary>
    ''' Liefert alle Bedeckungen in einer Liste zurück
    ''' </summary>
    ''' <returns>Datensatzliste</returns>
    Function List(Optional ByVal bezeichnung As String = "") As Integer
        ' Opens the shared connection when needed; none of these methods close it again.
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = ""
            If bezeichnung.Length = 0 Then
                sql = "SELECT * FROM tabBedeckung ORDER BY bezeichnung"
            Else
                ' Wraps the lowered search text in wildcards, so "Ab" becomes "%ab%" and matches
                ' any bezeichnung containing "ab" in any letter case, because LCASE lowers the
                ' column too.
                bezeichnung = "%" & bezeichnung.ToLower & "%"
                sql = "SELECT * FROM tabBedeckung WHERE LCASE(bezeichnung) LIKE ? ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            If bezeichnung.Length > 0 Then
                cmd.Parameters.AddWithValue("?", bezeichnung)
            End If
            dr = cmd.ExecuteReader

            Do While dr.Read
                ' Each row becomes a new instance on the same connection; its own col stays empty.
                Dim obj As New ClsBedeckung(con) With {.Nummer = dr("nummer"), .Bezeichnung = dr("bezeichnung").ToString}
                col.Add(obj)
            Loop

            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            ' Closes the reader on failure so the shared connection is not left with an open
            ' reader.
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Liest einen Bedeckung from Datenbank.
    ''' </summary>
    ''' <returns>0=Kein Fehler;-1=Datenbankfehler;-2=Datensatz nicht gefunden</returns>
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader, Optional ByVal wert As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Try
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            If wert IsNot Nothing Then
                cmd.Parameters.AddWithValue("?", wert)
            End If
            ' On success the reader is returned open and positioned before the first row; the
            ' caller must call dr.Read and close it.
            dr = cmd.ExecuteReader
            cmd.Dispose()

            ' HasRows separates "query ran but matched nothing" (-2) from an exception (-1).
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
    Function ReadByNummer(ByVal schluessel As Integer) As Integer
        Try
            ' The key is an Integer, so it is inserted as a plain number, e.g. 5 gives "... WHERE
            ' nummer=5".
            Dim sql As String = "SELECT * FROM tabBedeckung WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim rc As Integer = Read(sql, dr)
            If rc = 0 Then
                ' Only the first matching row is used even if several match.
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
            Else
                If dr IsNot Nothing Then
                    dr.Close()
                    dr.Dispose()
                End If
                Return rc
            End If

            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function
    Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer
        Try
            ' Trimming first lets " X " find a row stored as "X", matching the trimmed form the
            ' setter stores.
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabBedeckung WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr, bezeichnung) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                ' Stores the trimmed search value, which equals the column under the = comparison.
                _bezeichnung = bezeichnung
            Else
                ' A null reader means Read failed before the query returned, so -1; otherwise the
                ' result is reported as -2.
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
