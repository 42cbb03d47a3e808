' Maps three key tables of an OLE DB database (tabLattentyp, tabLattenhersteller, tabAblesefolge)
' onto classes that each hold one row's Nummer and trimmed Bezeichnung, collect rows into col
' through List, and read rows by number or by text. All objects of one graph share the
' OleDbConnection handed to the constructor; each method opens it if needed and none closes it.
' Methods report through integer codes (0 success, -1 exception, other negatives for not found or
' invalid input) and leave the detail text in fehler. ClsLattentyp composes a ClsLattenhersteller
' and a ClsLattenmerkmal, loads them through their own ReadByNummer from the row's nr_hersteller
' and nr_merkmal columns, and writes their Nummer back on Save.
Imports System.Data.OleDb

''' <summary>
''' One row of tabLattentyp, with its manufacturer and feature rows loaded as sub-objects and four
''' plain attribute columns.
''' </summary>
Public Class ClsLattentyp
    ''' <summary>
    ''' Replaced by the constructor argument, so every command of this object and of its sub-objects
    ''' runs on the caller's connection.
    ''' </summary>
    Public con As New OleDbConnection
    ''' <summary>
    ''' List appends to this collection and nothing here clears it, so calling List twice holds
    ''' every row twice.
    ''' </summary>
    Public col As New List(Of ClsLattentyp)
    ''' <summary>
    ''' Detail text of the last failure; either a fixed message or the full exception text from
    ''' ex.ToString.
    ''' </summary>
    Public fehler As String
    Public Nummer As Integer

    ''' <summary>
    ''' Interne Variable für Bezeichnung als Propery
    ''' </summary>
    Private _bezeichnung As String

    ''' <summary>
    ''' Field initializers run before the constructor body, so Hersteller and Merkmal first receive
    ''' the placeholder connection created for con; the constructor then rebinds their con to the
    ''' real one.
    ''' </summary>
    Public Hersteller As New ClsLattenhersteller(con)
    Public Merkmal As New ClsLattenmerkmal(con)

    ''' <summary>
    ''' Copied as read from ccdArtLatte and ccdArtTeilung; Save checks no range for these two values
    ''' or for the two flags.
    ''' </summary>
    Public CcdArtLatte As Integer
    Public CcdArtTeilung As Integer
    Public IsAnalog As Boolean
    Public IsKlGr As Boolean

    ''' <summary>
    ''' Default property, so obj(-801) yields the message for a code returned by this class; the
    ''' codes -801 to -804 come only from Save.
    ''' </summary>
    Default Public ReadOnly Property Fehlertext(ByVal nummer As Integer) As String
        Get
            Select Case nummer
                Case 0
                    Return "OK"
                Case -1
                    Return "Datenbankfehler"
                Case -2
                    Return "Schlüsselnummer nicht gefunden"
                Case -3
                    Return "Schlüsseltext nicht gefunden"
                Case -5
                    Return "Keine Schlüsselnummer frei"
                Case -801
                    Return "Schlüsselnummer falsch"
                Case -802
                    Return "Schlüsseltext fehlt"
                Case -803
                    Return "Schlüsselnummer (Lattenhersteller) falsch"
                Case -804
                    Return "Schlüsselnummer (Lattenmerkmale) falsch"
                ' Any unmapped code, including one passed on from another class, returns whatever
                ' fehler currently holds.
                Case Else
                    Return fehler
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Trims on assignment, so " Invar " is stored as "Invar", and a text of only blanks becomes
    ''' empty and is rejected by Save with -802.
    ''' </summary>
    Public Property Bezeichnung() As String
        Set(ByVal value As String)
            _bezeichnung = Trim(value)
        End Set
        Get
            Return _bezeichnung
        End Get
    End Property

    ''' <summary>
    ''' Resets all values to zero, empty or False; Nummer 0 is a valid key for Save, so a new object
    ''' must get its real number before saving.
    ''' </summary>
    Public Sub New(ByRef connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""

        ' Needed because the sub-objects were built from the placeholder connection during field
        ' initialization.
        Hersteller.con = con
        Merkmal.con = con
        CcdArtLatte = 0
        CcdArtTeilung = 0
        IsAnalog = False
        IsKlGr = False
    End Sub

    ''' <summary>
    ''' Asks ClsNivSchl for a free key in tabLattentyp up to 99, the same upper bound that Save
    ''' enforces for Nummer.
    ''' </summary>
    Public Function NextNummer() As Integer
        Try
            If con.State <> ConnectionState.Open Then con.Open()
            Dim sch As New ClsNivSchl
            Dim nr As Integer = sch.NextNummer(con, "tabLattentyp", 99, fehler)
            ' Any negative answer is reported as -5 with its own message, replacing whatever text
            ' the helper left in fehler.
            If nr < 0 Then
                fehler = "Keine Schlüsselnummer frei."
                Return -5
            Else
                Return nr
            End If
        Catch ex As Exception
            ' The exception also covers a failure to open the connection, which here sits inside
            ' the Try.
            fehler = ex.ToString
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Fills col with every row, or only rows whose bezeichnung contains the given text, sorted by
    ''' bezeichnung; returns 0 or -1.
    ''' </summary>
    Public Function List(Optional ByVal bezeichnung As String = "") As Integer
        ' Opened outside the Try, so a connection failure reaches the caller as an exception
        ' instead of -1.
        If con.State <> ConnectionState.Open Then con.Open()

        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = ""
            If bezeichnung.Length = 0 Then
                sql = "SELECT * FROM tabLattentyp ORDER BY bezeichnung"
            Else
                ' Wraps the filter in wildcards, e.g. "Inv" becomes "%Inv%"; unlike the other two
                ' classes the text is not lowercased, so case handling is left to the database.
                bezeichnung = "%" & bezeichnung & "%"
                sql = "SELECT * FROM tabLattentyp WHERE bezeichnung LIKE ? ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            ' OLE DB binds "?" by position, so the name given here does not matter; the parameter
            ' is added only in the filtered branch, where the SQL holds the placeholder.
            If bezeichnung.Length > 0 Then cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung)
            dr = cmd.ExecuteReader

            While dr.Read
                Dim tmp As ClsLattentyp
                tmp = New ClsLattentyp(con)
                ' Relies on implicit conversion; a NULL in any read column throws, the Catch
                ' returns -1, and col keeps the rows added before it.
                tmp.Nummer = dr("nummer")
                tmp.Bezeichnung = dr("bezeichnung").ToString

                ' Each row runs two further queries on the same connection while this reader is
                ' still open; their return codes are not checked, so a missing referenced row
                ' leaves that sub-object at Nummer 0 with its own fehler set.
                tmp.Hersteller.ReadByNummer(dr("nr_hersteller"))
                tmp.Merkmal.ReadByNummer(dr("nr_merkmal"))
                tmp.CcdArtLatte = dr("ccdArtLatte")
                tmp.CcdArtTeilung = dr("ccdArtTeilung")
                tmp.IsAnalog = dr("isAnalog")
                tmp.IsKlGr = dr("isKlGr")

                col.Add(tmp)
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()

        Catch ex As Exception
            ' Closes the reader on failure so the shared connection can run later commands.
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Deletes by key and returns 0 whether or not a row matched, since the affected-row count is
    ''' ignored.
    ''' </summary>
    Public Function DeleteByNummer(ByVal schluessel As Integer) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim sql As String = "DELETE FROM tabLattentyp WHERE nummer=" & schluessel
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

    ''' <summary>
    ''' Validates the values, then updates the row with this Nummer if it exists or inserts it
    ''' otherwise; returns 0, -1 or one of -801 to -804.
    ''' </summary>
    Public Function Save() As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            ' Checks run in this order and the first failure returns, e.g. Nummer 100 gives -801
            ' even when Bezeichnung is also empty.
            If Nummer < 0 Or Nummer > 99 Then
                fehler = "Schlüsselnummer falsch"
                Return -801
            End If

            If Bezeichnung.Length = 0 Then
                fehler = "Schlüsseltext fehlt"
                Return -802
            End If

            ' The 0 to 9999 range matches what ClsLattenhersteller.Save accepts for its own key.
            If Hersteller.Nummer < 0 Or Hersteller.Nummer > 9999 Then
                fehler = "Schlüsselnummer (Lattenhersteller) falsch"
                Return -803
            End If

            If Merkmal.Nummer < 0 Or Merkmal.Nummer > 9999 Then
                fehler = "Schlüsselnummer (Lattenmerkmale) falsch"
                Return -804
            End If

            ' This existence check is what chooses between UPDATE and INSERT, so saving an object
            ' read from the table rewrites its row rather than adding a second one.
            Dim sql As String = "SELECT * FROM tabLattentyp WHERE nummer=" & Nummer
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            Dim dr As OleDbDataReader = cmd.ExecuteReader

            If dr.HasRows Then
                'Verarbeitung
                sql = "UPDATE tabLattentyp SET"
                sql = sql & " bezeichnung=?"
                ' Numbers are concatenated into the SQL text, and the two Booleans are
                ' concatenated as their text True or False; only bezeichnung goes through a
                ' parameter.
                sql = sql & ",nr_hersteller=" & Hersteller.Nummer
                sql = sql & ",nr_merkmal=" & Merkmal.Nummer
                sql = sql & ",ccdArtLatte=" & CcdArtLatte
                sql = sql & ",ccdArtTeilung=" & CcdArtTeilung
                sql = sql & ",isAnalog=" & IsAnalog
                sql = sql & ",isKlGr=" & IsKlGr
                sql = sql & " WHERE nummer=" & Nummer
            Else
                'Verarbeitung
                sql = "INSERT INTO tabLattentyp (nummer, bezeichnung, nr_hersteller, nr_merkmal, ccdartlatte, ccdartteilung, isAnalog, isKlGr) VALUES("
                sql = sql & Nummer
                sql = sql & ",?"
                sql = sql & "," & Hersteller.Nummer
                sql = sql & "," & Merkmal.Nummer
                sql = sql & "," & CcdArtLatte
                sql = sql & "," & CcdArtTeilung
                sql = sql & "," & IsAnalog
                sql = sql & "," & IsKlGr
                sql = sql & ")"
            End If

            ' The reader must be closed before the same command and connection can run another
            ' statement.
            dr.Close()
            cmd.CommandText = sql
            ' Both SQL variants contain exactly one "?", so this single positional parameter fits
            ' either branch; the SELECT added none, so the collection holds only this one.
            cmd.Parameters.AddWithValue("@bezeichnung", Bezeichnung)
            cmd.ExecuteNonQuery()
            dr.Dispose()
            cmd.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Shared lookup: runs the query, optionally with one positional parameter, and hands back an
    ''' open reader through dr; returns 0 with rows, -2 without, -1 on exception.
    ''' </summary>
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader, Optional ByVal wert As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If wert IsNot Nothing Then cmd.Parameters.AddWithValue("@wert", wert)
            ' The reader stays open past this method; the caller must read and close it, including
            ' in the -2 case.
            dr = cmd.ExecuteReader
            cmd.Dispose()
            ' HasRows is tested without moving the reader, so the caller's first Read still
            ' returns the first row.
            If Not dr.HasRows Then
                fehler = "Schlüssel/Bezeichnung nicht gefunden."
                Return -2
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Loads this object and both sub-objects from the row with the given key; returns 0, -2 when
    ''' absent or -1 on error.
    ''' </summary>
    Public Function ReadByNummer(ByVal schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabLattentyp WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr) = 0 Then
                ' Only the first row is used; the key is expected to be unique.
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString

                ' The nested lookups run while dr is still open on the same connection, as in
                ' List.
                Hersteller.ReadByNummer(dr("nr_hersteller"))
                Merkmal.ReadByNummer(dr("nr_merkmal"))
                CcdArtLatte = dr("ccdartlatte")
                CcdArtTeilung = dr("ccdartteilung")
                IsAnalog = dr("isAnalog")
                IsKlGr = dr("isKlGr")
            Else
                ' Adds context to the helper's text, e.g. Schlüssel/Bezeichnung nicht gefunden.
                ' (Lattentypnummer: "7").
                fehler &= " (Lattentypnummer: """ & schluessel & """)"
                ' A reader that was never created means the helper failed with an exception, so -1
                ' is returned instead of -2.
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

    ''' <summary>
    ''' Looks up by exact, trimmed text, then loads like ReadByNummer; a miss returns -3 rather than
    ''' -2.
    ''' </summary>
    Public Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer
        Try
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabLattentyp WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr, bezeichnung) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                ' Stores the trimmed search text itself, not the column value, bypassing the
                ' setter because it is already trimmed.
                _bezeichnung = bezeichnung
                Hersteller.ReadByNummer(dr("nr_hersteller"))
                Merkmal.ReadByNummer(dr("nr_merkmal"))
                CcdArtLatte = dr("ccdartlatte")
                CcdArtTeilung = dr("ccdartteilung")
                IsAnalog = dr("isAnalog")
                IsKlGr = dr("isKlGr")
            Else
                fehler &= " (Lattentypbezeichnung: """ & bezeichnung & """)"
                If dr Is Nothing Then Return -1
                dr.Close()
                dr.Dispose()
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
''' <summary>
''' One row of tabLattenhersteller: key from 0 to 9999 and a text, with the same read, list, save
''' and delete pattern as ClsLattentyp.
''' </summary>
Public Class ClsLattenhersteller
    Public con As New OleDbConnection
    Public col As New List(Of ClsLattenhersteller)
    Public fehler As String
    Public Nummer As Integer

    ''' <summary>
    ''' Interne Variable für Bezeichnung als Propery
    ''' </summary>
    Private _bezeichnung As String

    ''' <summary>
    ''' The validation codes -901 and -902 come only from Save in this class.
    ''' </summary>
    Default Public ReadOnly Property Fehlertext(ByVal nummer As Integer) As String
        Get
            Select Case nummer
                Case 0
                    Return "OK"
                Case -1
                    Return "Datenbankfehler"
                Case -2
                    Return "Schlüsselnummer nicht gefunden"
                Case -3
                    Return "Schlüsseltext nicht gefunden"
                Case -5
                    Return "Keine Schlüsselnummer frei"
                Case -901
                    Return "Schlüsselnummer falsch"
                Case -902
                    Return "Schlüsseltext fehlt"
                Case Else
                    Return fehler
            End Select
        End Get
    End Property

    Public Property Bezeichnung() As String
        Set(ByVal value As String)
            _bezeichnung = Trim(value)
        End Set
        Get
            Return _bezeichnung
        End Get
    End Property

    Public Sub New(ByRef connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
    End Sub

    ''' <summary>
    ''' Returns the ClsNivSchl result unchanged and has no Try, so negative answers and exceptions
    ''' both reach the caller as they are.
    ''' </summary>
    Public Function NextNummer() As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Dim sch As New ClsNivSchl
        Return sch.NextNummer(con, "tabLattenhersteller", 9999, fehler)
    End Function

    Public Function List(Optional ByVal bezeichnung As String = "") As Integer
        If con.State <> ConnectionState.Open Then con.Open()

        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = ""
            If bezeichnung.Length = 0 Then
                sql = "SELECT * FROM tabLattenhersteller ORDER BY bezeichnung"
            Else
                ' Lowercases the filter and compares with LCASE(bezeichnung), making the match
                ' case-insensitive, e.g. "ABC" becomes "%abc%".
                bezeichnung = "%" & bezeichnung.ToLower & "%"
                sql = "SELECT * FROM tabLattenhersteller WHERE LCASE(bezeichnung) LIKE ? ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If bezeichnung.Length > 0 Then cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung)
            dr = cmd.ExecuteReader

            While dr.Read
                ' Each listed item shares this object's connection but has an empty col of its
                ' own.
                Dim tmp As New ClsLattenhersteller(con)
                tmp.Nummer = dr("nummer")
                tmp.Bezeichnung = dr("bezeichnung").ToString

                col.Add(tmp)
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

    ''' <summary>
    ''' Returns 0 even when no row had this key.
    ''' </summary>
    Public Function DeleteByNummer(ByVal schluessel As Integer) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim sql As String = "DELETE FROM tabLattenhersteller WHERE nummer=" & schluessel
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

    ''' <summary>
    ''' Same upsert as ClsLattentyp.Save with only Nummer and Bezeichnung; returns 0, -1, -901 or
    ''' -902.
    ''' </summary>
    Public Function Save() As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            If Nummer < 0 Or Nummer > 9999 Then
                fehler = "Schlüsselnummer falsch"
                Return -901
            End If

            If Bezeichnung.Length = 0 Then
                fehler = "Schlüsseltext fehlt"
                Return -902
            End If

            Dim sql As String = "SELECT * FROM tabLattenhersteller WHERE nummer=" & Nummer
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            Dim dr As OleDbDataReader = cmd.ExecuteReader

            ' An existing row with this key is updated; otherwise a new row is inserted under the
            ' given number.
            If dr.HasRows Then
                'Verarbeitung
                sql = "UPDATE tabLattenhersteller SET"
                sql = sql & " bezeichnung=?"
                sql = sql & " WHERE nummer=" & Nummer
            Else
                'Verarbeitung
                sql = "INSERT INTO tabLattenhersteller (nummer, bezeichnung) VALUES("
                sql = sql & Nummer
                sql = sql & ",?"
                sql = sql & ")"
            End If

            ' Closed before the command is reused for the write.
            dr.Close()
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@bezeichnung", Bezeichnung)
            cmd.ExecuteNonQuery()
            dr.Dispose()
            cmd.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Same helper as in ClsLattentyp: the reader is returned open and must be closed by the
    ''' caller.
    ''' </summary>
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader, Optional ByVal wert As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If wert IsNot Nothing Then cmd.Parameters.AddWithValue("@wert", wert)
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If Not dr.HasRows Then
                fehler = "Schlüssel/Bezeichnung nicht gefunden."
                Return -2
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Loads Nummer and Bezeichnung for the key; ClsLattentyp calls this for its Hersteller and
    ''' does not check the result.
    ''' </summary>
    Public Function ReadByNummer(ByVal schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabLattenhersteller WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
            Else
                ' On a miss, Nummer and Bezeichnung keep their previous values, which for a new
                ' sub-object are 0 and empty.
                fehler &= " (Lattenherstellernummer: """ & schluessel & """)"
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

    ''' <summary>
    ''' Exact match on the trimmed text; a miss returns -3 and appends the searched text to fehler.
    ''' </summary>
    Public Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer
        Try
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabLattenhersteller WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr, bezeichnung) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                _bezeichnung = bezeichnung
            Else
                fehler &= " (Lattenherstellerbezeichnung: """ & bezeichnung & """)"
                If dr Is Nothing Then Return -1
                dr.Close()
                dr.Dispose()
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
''' <summary>
''' One row of tabAblesefolge with an extra Liniv value; it offers only listing and reading, with no
''' Save, Delete, NextNummer or Fehlertext.
''' </summary>
Public Class ClsAblesefolge
    Public con As New OleDbConnection
    Public col As New List(Of ClsAblesefolge)
    Public fehler As String
    Public Nummer As Integer

    ''' <summary>
    ''' Interne Variable für Bezeichnung als Propery
    ''' </summary>
    Private _bezeichnung As String

    Public Property Bezeichnung() As String
        Set(ByVal value As String)
            _bezeichnung = Trim(value)
        End Set
        Get
            Return _bezeichnung
        End Get
    End Property

    ''' <summary>
    ''' Filled from the linivkennung column by the two Read methods only.
    ''' </summary>
    Public Liniv As Integer

    Public Sub New(ByVal connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
        Liniv = 0
    End Sub

    ''' <summary>
    ''' Listed items get Nummer and Bezeichnung only, so their Liniv stays 0 until read
    ''' individually.
    ''' </summary>
    Public Function List(Optional ByVal bezeichnung As String = "") As Integer
        If con.State <> ConnectionState.Open Then con.Open()

        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = ""
            If bezeichnung.Length = 0 Then
                sql = "SELECT * FROM tabAblesefolge ORDER BY bezeichnung"
            Else
                ' Case-insensitive containment match, as in ClsLattenhersteller.List.
                bezeichnung = "%" & bezeichnung.ToLower & "%"
                sql = "SELECT * FROM tabAblesefolge WHERE LCASE(bezeichnung) LIKE ? ORDER BY bezeichnung"
            End If
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If bezeichnung.Length > 0 Then cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung)
            dr = cmd.ExecuteReader

            While dr.Read
                Dim tmp As New ClsAblesefolge(con)
                tmp.Nummer = dr("nummer")
                tmp.Bezeichnung = dr("bezeichnung").ToString

                col.Add(tmp)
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

    ''' <summary>
    ''' Same helper as in the other classes; the caller owns the returned reader.
    ''' </summary>
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader, Optional ByVal wert As String = Nothing) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If wert IsNot Nothing Then cmd.Parameters.AddWithValue("@wert", wert)
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If Not dr.HasRows Then
                fehler = "Schlüssel/Bezeichnung nicht gefunden."
                Return -2
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Unlike the other classes, a miss adds no context, so fehler holds only the helper's message.
    ''' </summary>
    Public Function ReadByNummer(ByVal schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabAblesefolge WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
                Liniv = dr("linivkennung")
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

    ''' <summary>
    ''' Returns -2 on a miss, not -3, so callers cannot tell this case apart from a missing number.
    ''' </summary>
    Public Function ReadByBezeichnung(ByVal bezeichnung As String) As Integer
        Try
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabAblesefolge WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            If Read(sql, dr, bezeichnung) = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                ' Keeps the trimmed search text rather than the column value.
                _bezeichnung = bezeichnung
                Liniv = dr("linivkennung")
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
