' Loads, lists, inserts and deletes rows of tabBereich, each a named numbering range with a Nummer
' and inclusive Min and Max bounds, using an OleDbConnection supplied by the caller. Every public
' method opens that connection if it is not already open and leaves it open. Each method reports
' its outcome as an integer code: 0 for success, negative for failure, with the detail kept in
' fehler and readable through the default Fehlertext property. The read methods go through the
' private Read helper, which returns an open reader for them to consume and close.
Imports System.Data.OleDb

Public Class ClsBereich
    ''' <summary>
    ''' The connection created here is replaced by the constructor argument, so every instance,
    ''' including those List adds to col, works on the caller's connection.
    ''' </summary>
    Public con As New OleDbConnection
    ''' <summary>
    ''' Results of List are appended here, and nothing clears the list between calls.
    ''' </summary>
    Public col As New List(Of ClsBereich)
    ''' <summary>
    ''' Holds the last error text; for database errors it is the full exception text from
    ''' ex.ToString.
    ''' </summary>
    Public fehler As String

    Public Sub New(connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
        Min = 0
        Max = 0
    End Sub

    ''' <summary>
    ''' Turns a return code into a message; codes other than 0 to -4 fall through to fehler, so
    ''' their text is whatever the last failing call stored.
    ''' </summary>
    Default Public ReadOnly Property Fehlertext(nummer As Integer) As String
        Get
            Select Case nummer
                Case 0 : Return "OK"
                Case -1 : Return "Datenbankfehler"
                Case -2 : Return "Schlüsselnummer nicht gefunden"
                Case -3 : Return "Schlüsseltext nicht gefunden"
                Case -4 : Return "Schlüsselnummer existiert bereits"
                Case Else : Return fehler
            End Select
        End Get
    End Property

    Public Nummer As Integer

    Private _bezeichnung As String
    ''' <summary>
    ''' Values are stored trimmed, so " Nord " becomes "Nord"; ReadByBezeichnung writes the backing
    ''' field directly and keeps the database text as it is.
    ''' </summary>
    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(value As String)
            _bezeichnung = Trim(value)
        End Set
    End Property

    ''' <summary>
    ''' Min and Max bound the range inclusively; ClsVermessungsstelle.NextNummer tries every number
    ''' from Min to Max.
    ''' </summary>
    Public Min As Integer
    Public Max As Integer

    Public Function List(Optional bezeichnung As String = "") As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = "SELECT * FROM tabBereich"
            ' A blank or whitespace-only filter lists every row. Otherwise the lowercased value,
            ' not trimmed, is matched with LIKE against the lowercased column. Wildcards must
            ' therefore come from the caller, and without them only an exact case-insensitive
            ' match is returned.
            If bezeichnung.Trim.Length > 0 Then
                sql &= " WHERE LCASE(bezeichnung) LIKE ?"
            End If
            sql &= " ORDER BY bezeichnung,nummer"
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            ' OleDb binds parameters by position, so this value fills the single ? whatever its
            ' name.
            If bezeichnung.Trim.Length > 0 Then cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung.ToLower)
            dr = cmd.ExecuteReader
            While dr.Read
                Dim cls As New ClsBereich(con)
                cls.Nummer = dr("nummer")
                cls.Bezeichnung = dr("bezeichnung").ToString
                cls.Min = dr("min")
                cls.Max = dr("max")
                col.Add(cls)
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    Public Function DeleteByNummer(schluessel As Integer) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim sql As String = "DELETE FROM tabBereich WHERE nummer=" & schluessel
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            ' Deleting a number that has no row still returns 0.
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    Public Function Save() As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim sql As String = "SELECT * FROM tabBereich WHERE nummer=" & Nummer
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            ' Save only inserts: an existing row with the same Nummer yields -4 and is left
            ' unchanged.
            If dr.HasRows Then
                dr.Close()
                dr.Dispose()
                fehler = "Bereich existiert bereits."
                Return -4
            End If

            sql = "INSERT INTO tabBereich (nummer, bezeichnung, min, max) VALUES("
            sql &= Nummer
            sql &= ",?"
            sql &= "," & Min
            sql &= "," & Max & ")"
            dr.Close()
            dr.Dispose()
            ' The same command is reused for the INSERT, with Bezeichnung bound to the ? while
            ' Nummer, Min and Max are written into the text.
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

    ''' <summary>
    ''' Returns the reader through dr: 0 when rows exist, -2 when there are none, and -1 on an
    ''' exception. With -2 the reader is still open and the caller must close it. The optional wert
    ''' binds to a single ? placeholder.
    ''' </summary>
    Private Function Read(sql As String, ByRef dr As OleDbDataReader, Optional wert As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            If wert IsNot Nothing Then cmd.Parameters.AddWithValue("@wert", wert)
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.HasRows = False Then Return -2
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    Public Function ReadByNummer(schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabBereich WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim x As Integer = Read(sql, dr)
            If x = -1 Then Return -1
            ' Only the first matching row is copied into this instance's fields.
            If x = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
                Min = dr("min")
                Max = dr("max")
            End If
            ' When no row matches, the fields keep their previous values.
            If x = -2 Then
                dr.Close()
                dr.Dispose()
                fehler = "Schlüsselnummer nicht gefunden"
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

    Public Function ReadByBezeichnung(bezeichnung As String) As Integer
        Try
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabBereich WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            ' The trimmed text must equal the stored bezeichnung exactly; a miss is reported as -3
            ' rather than Read's -2, matching the Fehlertext entry for a missing text.
            Dim x As Integer = Read(sql, dr, bezeichnung)
            If x = -1 Then Return -1
            If x = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                _bezeichnung = dr("bezeichnung").ToString
                Min = dr("min")
                Max = dr("max")
            End If
            If x = -2 Then
                dr.Close()
                dr.Dispose()
                fehler = "Schlüsseltext nicht gefunden"
                Return -3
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
