' Loads rows of tabLattenmerkmal into objects that share an OleDb connection supplied by the
' constructor. List appends matching rows to col, optionally filtered by a case-insensitive
' substring of bezeichnung. ReadByNummer and ReadByBezeichnung go through the private Read helper,
' which runs the query and returns an open reader, then copy the first row's nummer, bezeichnung,
' konstante and einheit into the current instance. Results are 0 for success, -1 for a database
' error and -2 for no row, with the message left in fehler; the lookup methods add the searched
' key to that message.
Imports System.Data.OleDb

Public Class ClsLattenmerkmal
    Public con As New OleDbConnection
    ''' <summary>
    ''' List adds to this list on every call without clearing it first.
    ''' </summary>
    Public col As New List(Of ClsLattenmerkmal)
    Public fehler As String
    Public Nummer As Integer
    Private _bezeichnung As String
    ''' <summary>
    ''' Trimmed on assignment like Bezeichnung; read from column konstante.
    ''' </summary>
    Private _konstante As String
    ''' <summary>
    ''' Taken from column einheit; 0 until a lookup succeeds.
    ''' </summary>
    Public Einheit As Integer

    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(ByVal value As String)
            _bezeichnung = Trim(value)
        End Set
    End Property
    Public Property Konstante As String
        Get
            Return _konstante
        End Get
        Set(ByVal value As String)
            _konstante = Trim(value)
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
        Konstante = ""
        Einheit = 0
    End Sub

    ''' <summary>
    ''' Liefert alle Lattenmerkmal in einer Liste zurück
    ''' </summary>
    ''' <returns>Datensatzliste</returns>
    Function List(Optional ByVal bezeichnung As String = "") As Integer
        ' Opens the shared connection only if it is not open yet and never closes it.
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = ""
            If bezeichnung.Length = 0 Then
                sql = "SELECT * FROM tabLattenmerkmal ORDER BY bezeichnung"
            Else
                ' Example: "Ab" is sent as the parameter "%ab%", and LCASE on the column makes the
                ' match case-insensitive.
                bezeichnung = "%" & bezeichnung.ToLower & "%"
                sql = "SELECT * FROM tabLattenmerkmal WHERE LCASE(bezeichnung) LIKE ? ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            If bezeichnung.Length > 0 Then
                cmd.Parameters.AddWithValue("?", bezeichnung)
            End If
            dr = cmd.ExecuteReader

            Do While dr.Read
                ' List items carry only Nummer and Bezeichnung; Konstante stays "" and Einheit 0
                ' from the constructor.
                Dim obj As New ClsLattenmerkmal(con) With {.Nummer = dr("nummer"), .Bezeichnung = dr("bezeichnung").ToString}
                col.Add(obj)
            Loop

            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            ' Closing the reader here keeps the connection usable for the next command.
            If dr IsNot Nothing Then dr.Close()
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Liest einen Lattenmerkmal from Datenbank.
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
            ' On success the reader stays open and positioned before the first row, and the caller
            ' has to read and close it.
            dr = cmd.ExecuteReader
            cmd.Dispose()

            ' An empty result becomes -2 with a fixed message, unlike the -1 used for exceptions.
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
        Dim dr As OleDbDataReader = Nothing
        Try
            ' The Integer key is concatenated as a numeric literal, e.g. 7 gives "nummer=7".
            Dim sql As String = "SELECT * FROM tabLattenmerkmal WHERE nummer=" & schluessel
            Dim rc As Integer = Read(sql, dr)
            If rc = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
                Konstante = dr("konstante").ToString
                ' The einheit column value is converted implicitly to Integer; a null column would
                ' raise an exception and end in -1.
                Einheit = dr("einheit")
            Else
                ' Appends the key to the message from Read, e.g. "Schlüssel/Bezeichnung nicht
                ' gefunden. (Lattenmerkmalnummer: "7")".
                fehler &= " (Lattenmerkmalnummer: """ & schluessel & """)"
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
            ' Closes a reader that was already open when reading the row failed.
            If dr IsNot Nothing Then dr.Close()
            Return -1
        End Try
        Return 0
    End Function
    Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer
        Dim dr As OleDbDataReader = Nothing
        Try
            ' Trimmed before the query so surrounding whitespace in the argument does not prevent
            ' a match.
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabLattenmerkmal WHERE bezeichnung=?"
            Dim rc As Integer = Read(sql, dr, bezeichnung)
            If rc = 0 Then
                dr.Read()
                ' Writes the backing field directly with the trimmed search value, which equals
                ' the matched column.
                _bezeichnung = bezeichnung
                Nummer = dr("nummer")
                Konstante = dr("konstante").ToString
                Einheit = dr("einheit")
            Else
                ' Adds the searched text to fehler so the message names the missing bezeichnung.
                fehler &= " (Lattenmerkmalbezeichnung: """ & bezeichnung & """)"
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
            If dr IsNot Nothing Then dr.Close()
            Return -1
        End Try
        Return 0
    End Function


End Class
