' Reads and writes rows of tabInstrumententyp, each a number key with a trimmed text, through the
' OleDbConnection held in con. That connection is shared with every instance that List creates.
' NextNummer proposes a key, Save inserts or updates the current Nummer and Bezeichnung, and
' ReadByNummer and ReadByBezeichnung load them back. Each method returns 0 or a negative code and
' leaves details in fehler, which Fehlertext turns into a message. Each method opens the
' connection on demand and leaves it open.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class ClsInstrumententyp

    Public con As New OleDbConnection
    Public col As New List(Of ClsInstrumententyp)
    Public fehler As String
    Public Nummer As Integer
    Private _bezeichnung As String

    ''' <summary>
    ''' Any code not listed, including a positive key returned by NextNummer, yields whatever text
    ''' was last stored in fehler, such as the exception dump behind a -1.
    ''' </summary>
    Public ReadOnly Property Fehlertext(ByVal nummer As Integer) As String
        Get
            Select Case nummer
                Case 0
                    Return "OK"
                '---------------------------------------------------------------------
                Case -1
                    Return "Datenbankfehler"
                Case -2
                    Return "Schlüsselnummer nicht gefunden"
                '---------------------------------------------------------------------
                Case -3
                    Return "Schlüsseltext nicht gefunden"
                '---------------------------------------------------------------------
                Case -5
                    Return "Keine Schlüsselnummer frei"
                Case -501
                    Return "Schlüsselnummer falsch"
                '---------------------------------------------------------------------
                Case -502
                    Return "Schlüsseltext fehlt"
                Case Else
                    Return fehler
            End Select
        End Get
    End Property

    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(value As String)
            ' Trimming here means Save's empty check and both read methods see the text without
            ' surrounding blanks: "  Flöte " is held as "Flöte", and a value of only blanks
            ' becomes empty, which Save rejects with -502.
            _bezeichnung = Microsoft.VisualBasic.Trim(value)

        End Set
    End Property


    'Konstruktor
    Public Sub New(connection As OleDbConnection)
        ' The caller's connection object itself is kept, so an Open done by any method leaves it
        ' open for the caller and for every instance sharing it.
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
    End Sub

    'Nächste freie Schlüsselnummer bereitstellen
    Public Function NextNummer() As Integer
        Dim n As Integer

        Try
            'Datanbank öffnen
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If

            Dim nivSchl As New ClsNivSchl
            ' 99 is the same upper bound that Save enforces on Nummer; any negative result is
            ' reported as -5 with its own message.
            n = nivSchl.NextNummer(con, "tabInstrumententyp", 99, fehler)
            If n < 0 Then
                fehler = "Keine Schlüsselnummer frei"
                Return -5
            Else
                Return n
            End If

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

    End Function

    'Alle Instrumententypen auflisten
    Public Function List(Optional ByVal bezeichnung As String = "") As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            ' Open runs before the Try, so a failure to open reaches the caller as an exception
            ' rather than as code -1.
            con.Open()
        End If

        Dim dr As OleDbDataReader = Nothing
        Try
            'SELECT-Anweisung zusammenstellen
            Dim sql As String = ""
            ' An empty argument lists every row. Otherwise the argument is bound as given, with no
            ' wildcards or lowercasing added here, against the lowercased column.
            If bezeichnung.Length = 0 Then
                sql = "Select * FROM tabInstrumententyp ORDER BY bezeichnung"
            Else
                sql = "Select * FROM tabInstrumententyp WHERE LCASE(bezeichnung) Like ? ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If bezeichnung.Length > 0 Then
                cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung)
            End If

            dr = cmd.ExecuteReader
            While dr.Read
                ' Each row becomes a new instance on the same connection and is appended to col,
                ' which is never cleared, so calling List twice yields every row twice.
                Dim inst As New ClsInstrumententyp(con)
                inst.Nummer = CInt(dr("nummer"))
                inst.Bezeichnung = dr("bezeichnung").ToString
                col.Add(inst)
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            ' Closing a reader left open by a failure midway frees the shared connection for the
            ' next command.
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lösche Instrumententyp nach Nummer
    Public Function DeleteByNummer(ByVal schluessel As Integer) As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Try
            ' A key with no row still returns 0, since the affected row count is not checked.
            Dim sql As String = "DELETE FROM tabInstrumententyp WHERE nummer=" & schluessel

            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Schreibe Daten
    Public Function Save() As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Try
            'Check
            If Nummer < 0 Or Nummer > 99 Then
                fehler = "Schlüsselnummer falsch"
                Return -501
            End If

            If Bezeichnung.Length = 0 Then
                fehler = "Schlüsseltext fehlt"
                Return -502
            End If

            'SELECT-Anweisung zusammenstellen
            Dim sql As String = "Select * FROM tabInstrumententyp WHERE nummer=" & Nummer

            'SELECT-Command instanzieren
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql

            'SELECT-Kommando ausführen
            Dim dr As OleDbDataReader
            dr = cmd.ExecuteReader

            ' Whether a row with this key exists decides the statement. For Nummer 7 with a row
            ' present it becomes UPDATE tabInstrumententyp Set bezeichnung=? WHERE nummer=7,
            ' otherwise INSERT ... VALUES(7,?).
            If dr.HasRows Then
                sql = "UPDATE tabInstrumententyp Set"
                sql &= " bezeichnung=?"
                sql &= " WHERE nummer=" & Nummer
            Else
                sql = "INSERT INTO tabInstrumententyp (nummer, bezeichnung) VALUES("
                sql &= Nummer
                sql &= ",?)"
            End If

            ' The reader must be closed before the same command runs the write on this connection.
            dr.Close()
            dr.Dispose()

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@bezeichnung", Bezeichnung)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lese Daten
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader, Optional ByVal wert As String = Nothing) As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        ' The open reader is handed back through dr, and the caller must read and close it. 0
        ' means at least one row, -2 means none with the reader still open, and -1 means an error
        ' whose text is in fehler.
        Try
            'Command instanzieren
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If wert IsNot Nothing Then
                cmd.Parameters.AddWithValue("@wert", wert)
            End If

            'Kommando ausführen
            dr = cmd.ExecuteReader
            cmd.Dispose()

            If dr.HasRows = False Then Return -2

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lese Daten nach Nummer
    Public Function ReadByNummer(ByVal schluessel As Integer) As Integer

        Try
            'SELECT String zusammensetzen
            Dim sql = "Select * FROM tabInstrumententyp WHERE nummer=" & schluessel

            'Daten lesen
            Dim dr As OleDbDataReader = Nothing
            ' On success only the first matching row is read, and its text passes through the
            ' trimming setter.
            Dim res As Integer = Read(sql, dr)
            Select Case res
                Case 0
                    'Daten wurden gefunden
                    dr.Read()
                    Nummer = CInt(dr("nummer"))
                    Bezeichnung = dr("bezeichnung").ToString
                Case -1
                    Return -1
                Case -2
                    'Daten wurden nicht gefunden
                    dr.Close()
                    dr.Dispose()
                    fehler = "Schlüsselnummer nicht gefunden."
                    Return -2
            End Select
            dr.Close()
            dr.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lese Daten nach Bezeichnung
    Public Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer

        Try
            ' Trimming the search value lets it equal the trimmed texts written by Save; the first
            ' row with exactly that text supplies Nummer.
            bezeichnung = Microsoft.VisualBasic.Trim(bezeichnung)

            'SELECT String zusammensetzen
            Dim sql = "Select * FROM tabInstrumententyp WHERE bezeichnung=?"

            'Daten lesen
            Dim dr As OleDbDataReader = Nothing
            Select Case Read(sql, dr, bezeichnung)
                Case 0
                    'Daten wurden gefunden
                    dr.Read()
                    Nummer = CInt(dr("nummer"))
                    ' The field is set directly, bypassing the trimming setter.
                    _bezeichnung = dr("bezeichnung").ToString
                Case -1
                    Return -1
                Case -2
                    'Daten wurden nicht gefunden
                    dr.Close()
                    dr.Dispose()
                    fehler = "Schlüsseltext nicht gefunden."
                    ' A missing text is reported as -3, distinct from the -2 for a missing number,
                    ' so Fehlertext can tell them apart.
                    Return -3
            End Select
            dr.Close()
            dr.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

End Class
