' Loads, lists, saves and deletes observer records in tabBeobachter through one OleDb connection.
' Each method returns an integer code and puts exception or message text into fehler. An instance
' is both one record (Nummer, Bezeichnung and the linked Vermessungsstelle) and a collector,
' because List fills col with new instances that share the same connection. ReadByNummer,
' ReadByBezeichnung and Information all go through the private Read helper, which hands back an
' open reader that the caller must close. Each database method opens the connection itself when it
' is not open.
Imports System.Data.OleDb
Public Class ClsBeobachter
    'Datenbankverbindung
    Public con As OleDbConnection = New OleDbConnection
    'Die Sammlung
    Public col As List(Of ClsBeobachter) = New List(Of ClsBeobachter)
    ''' <summary>
    ''' Only the constructor clears this field. Afterwards it keeps the last exception text or fixed
    ''' message until another failure overwrites it.
    ''' </summary>
    Public fehler As String 'Fehlerstring wird im Fehlerfall gefüllt
    ''' <summary>
    ''' Default property, so obj(code) turns a return code into text, e.g. obj(-302) gives
    ''' "Schlüsseltext fehlt". Codes not listed here, such as a non-negative number from NextNummer,
    ''' fall back to the current fehler.
    ''' </summary>
    Default Public ReadOnly Property Fehlertext(nummer As Integer) As String
        Get
            Select Case nummer
                Case Is = 0
                    Return "OK"
                Case Is = -1
                    Return "Datenbankfehler"
                Case Is = -2
                    Return "Schlüsselnummer nicht gefunden"
                Case Is = -3
                    Return "Schlüsseltext nicht gefunden"
                Case Is = -5
                    Return "Keine Schlüsselnummer frei"
                Case Is = -301
                    Return "Schlüsselnummer falsch"
                Case Is = -302
                    Return "Schlüsseltext fehlt"
                Case Else
                    Return fehler
            End Select
        End Get
    End Property
    Public Nummer As Integer
    Private _bezeichnung As String
    ''' <summary>
    ''' The setter trims, so "  abc " is stored as "abc". Save's empty check therefore also rejects
    ''' text made only of spaces.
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
    ''' The field initializer builds this while con is still the placeholder connection created
    ''' above.
    ''' </summary>
    Public Vermessungsstelle As ClsVermessungsstelle = New ClsVermessungsstelle(con)
    Public Sub New(connection As OleDbConnection)
        con = connection
        fehler = ""
        'Eigenschaften
        Nummer = 0
        Bezeichnung = ""
        'Zugehoerige Klassen:
        Vermessungsstelle.con = con
        Vermessungsstelle.Bereich.con = con
    End Sub
    ''' <summary>
    ''' ClsNivSchl searches tabBeobachter for a free key up to 9999. Any negative answer becomes -5
    ''' and replaces fehler. A non-negative result is returned unchanged.
    ''' </summary>
    Public Function NextNummer() As Integer
        Try
            If con.State <> ConnectionState.Open Then con.Open()
            Dim x As ClsNivSchl = New ClsNivSchl
            Dim nr As Integer = x.NextNummer(con, "tabBeobachter", 9999, fehler)
            If nr < 0 Then
                fehler = "Keine Schlüsselnummer frei."
                Return -5
            End If
            Return nr
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 whether or not a row matched. Opening the connection happens before the Try, so a
    ''' failure there is thrown, not returned as -1.
    ''' </summary>
    Public Function DeleteByNummer(schluessel As Integer) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim sql As String = "DELETE FROM tabBeobachter WHERE nummer=" & schluessel
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Appends to col without clearing it, so repeated calls accumulate entries. A negative
    ''' location number disables that filter. Example: List("ab", 3) builds "SELECT * FROM
    ''' tabBeobachter WHERE LCASE(bezeichnung) LIKE ? AND NR_vermessungsstelle=3 ORDER BY
    ''' bezeichnung,nummer".
    ''' </summary>
    Public Function List(Optional bezeichnung As String = "", Optional nr_vermessungsstelle As Integer = -1) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = "SELECT * FROM tabBeobachter"
            If bezeichnung.Trim.Length > 0 Then
                sql = sql & " WHERE LCASE(bezeichnung) LIKE ?"
                If nr_vermessungsstelle >= 0 Then
                    sql = sql & " AND NR_vermessungsstelle=" & nr_vermessungsstelle
                End If
            ElseIf nr_vermessungsstelle >= 0 Then
                sql = sql & " WHERE NR_vermessungsstelle=" & nr_vermessungsstelle
            End If
            sql = sql & " ORDER BY bezeichnung,nummer"
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            ' Both sides are lowercased and no wildcards are added, so without % from the caller
            ' this is a case-insensitive exact match.
            If bezeichnung.Trim.Length > 0 Then cmd.Parameters.AddWithValue("?", bezeichnung.ToLower)
            dr = cmd.ExecuteReader
            Do While dr.Read()
                ' Each entry gets only Nummer and Bezeichnung. Its Vermessungsstelle keeps the
                ' constructor defaults.
                Dim x As ClsBeobachter = New ClsBeobachter(con)
                x.Nummer = dr.Item("nummer")
                x.Bezeichnung = dr.Item("bezeichnung").ToString
                col.Add(x)
            Loop
            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' First failing check decides: -301 for a key outside 0..9999, then -302 for empty text. After
    ''' that, the existence of a row with this key chooses UPDATE or INSERT.
    ''' </summary>
    Public Function Save() As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            If Nummer < 0 Or Nummer > 9999 Then
                fehler = "Schlüsselnummer falsch"
                Return -301
            End If
            If Bezeichnung.Length = 0 Then
                fehler = "Schlüsseltext fehlt"
                Return -302
            End If
            'Datensatz vorhanden?
            Dim sql As String = "SELECT * FROM tabBeobachter WHERE nummer=" & Nummer
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            If dr.HasRows Then
                'Daten updaten!
                sql = "UPDATE tabBeobachter SET"
                sql = sql & " bezeichnung=?"
                sql = sql & ",nr_vermessungsstelle=" & Vermessungsstelle.Nummer
                sql = sql & " WHERE nummer=" & Nummer
            Else
                'Neuen Datensatz aufnehmen:
                sql = "INSERT INTO tabBeobachter (nummer, bezeichnung, nr_vermessungsstelle) VALUES("
                sql = sql & Nummer
                sql = sql & ",?"
                sql = sql & "," & Vermessungsstelle.Nummer & ")"
            End If
            ' The existence reader is closed before the same command runs the write statement.
            dr.Close()
            dr.Dispose()
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("?", Bezeichnung)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Returns 0 with dr before its first row, -2 with dr open but empty, or -1 with fehler set. In
    ''' the 0 and -2 cases the caller owns dr and must close it.
    ''' </summary>
    Private Function Read(sql As String,
                          ByRef dr As OleDbDataReader,
                          Optional parameter As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If parameter IsNot Nothing Then cmd.Parameters.AddWithValue("?", parameter)
            dr = cmd.ExecuteReader 'ACHTUNG: Datareader MUSS geschlossen werden!
            cmd.Dispose()
            If Not dr.HasRows Then
                Return -2 'Schlüsselnummer nicht gefunden
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Datenbankfehler
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' On 0 the first row fills this instance, and the linked Vermessungsstelle is loaded by its
    ''' key. The return code of that lookup is ignored. On -1 it returns without touching dr.
    ''' </summary>
    Public Function ReadByNummer(schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabBeobachter WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim result As Integer = Read(sql, dr)
            If result = 0 Then
                dr.Read()
                Nummer = schluessel
                Bezeichnung = dr.Item("bezeichnung").ToString
                Vermessungsstelle.ReadByNummer(dr.Item("nr_vermessungsstelle"))
            End If
            If result = -1 Then
                Return -1 'Datenbankfehler
            End If
            If result = -2 Then
                '-2 = Kein Datensatz gefunden:
                dr.Close()
                dr.Dispose()
                fehler = "Schlüsselnummer nicht gefunden"
                Return -2
            End If
            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Datenbankfehler
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Exact lookup on the trimmed text. Returns -3 rather than -2 when nothing matches, in line
    ''' with Fehlertext. _bezeichnung takes the stored value directly, bypassing the trimming
    ''' setter.
    ''' </summary>
    Public Function ReadByBezeichnung(bezeichnung As String) As Integer
        Try
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabBeobachter WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            Dim result As Integer = Read(sql, dr, bezeichnung)
            If result = 0 Then
                dr.Read()
                _bezeichnung = dr.Item("bezeichnung").ToString
                Nummer = dr.Item("nummer")
                Vermessungsstelle.ReadByNummer(dr.Item("nr_vermessungsstelle"))
            End If
            If result = -1 Then
                Return -1 'Datenbankfehler
            End If
            If result = -2 Then
                '-2 = Kein Datensatz gefunden:
                dr.Close()
                dr.Dispose()
                fehler = "Schlüsseltext nicht gefunden"
                Return -3
            End If
            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Datenbankfehler
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Follows keys from the observer to Vermessungsstelle (nr_vermessungsstelle) to Bereich
    ''' (nr_bereich). Each level appears only if the previous one was found, giving e.g.
    ''' "Beobachterinformationen", "Beobachter: 12 = &lt;text&gt;", "Vermessungsstelle: 3 =
    ''' &lt;text&gt;", "Bereich: 1 = &lt;text&gt;".
    ''' </summary>
    Public Function Information(schluessel As Integer, liste As List(Of String)) As Integer
        Try
            liste.Clear()
            liste.Add("Beobachterinformationen")
            'Beobachter anzeigen:
            Dim sql As String = "SELECT * FROM tabBeobachter WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim nr_schluessel As Integer = -1
            If Read(sql, dr) = 0 Then
                dr.Read()
                nr_schluessel = dr.Item("nr_vermessungsstelle")
                liste.Add("Beobachter: " & dr.Item("nummer").ToString & " = " & dr.Item("bezeichnung").ToString)
                dr.Close()
                'Vermessungsstelle anzeigen:
                sql = "SELECT * FROM tabVermessungsstelle WHERE nummer=" & nr_schluessel
                If Read(sql, dr) = 0 Then
                    dr.Read()
                    nr_schluessel = dr.Item("nr_bereich")
                    liste.Add("Vermessungsstelle: " & dr.Item("nummer").ToString & " = " & dr.Item("bezeichnung").ToString)
                    dr.Close()
                    'Bereich anzeigen:
                    sql = "SELECT * FROM tabBereich WHERE nummer=" & nr_schluessel
                    If Read(sql, dr) = 0 Then
                        dr.Read()
                        liste.Add("Bereich: " & dr.Item("nummer").ToString & " = " & dr.Item("bezeichnung").ToString)
                    End If
                End If
            Else
                'Beobachter nicht gefunden!
                If dr Is Nothing Then Return -1
                ' dr is still Nothing only when Read threw before assigning it, and that case
                ' returned -1 above. Reaching this line means the key was not found.
                fehler = "Schlüsselnummer nicht gefunden."
                dr.Close()
                dr.Dispose()
                Return (-3)
            End If

            ' Closes whichever reader the last lookup left open.
            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
End Class
