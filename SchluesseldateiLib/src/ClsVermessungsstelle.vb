' Manages rows of tabVermessungsstelle, each with a Nummer, a Bezeichnung and the number of its
' numbering range, which is held as a nested ClsBereich in Bereich. It follows the same
' conventions as ClsBereich: the caller's OleDbConnection is opened on demand and left open,
' methods return 0 or a negative code with details in fehler, and reads go through the private
' Read helper. NextNummer uses a tabBereich row to find the lowest unused number in that range,
' and Save inserts or updates. Information gathers a text summary of the station and of the
' tabBeobachter, tabInstrument, tabLatte and tabLattenpaar rows that reference it.
Imports System.Data.OleDb

Public Class ClsVermessungsstelle
    Public con As New OleDbConnection
    Public col As New List(Of ClsVermessungsstelle)
    Public fehler As String

    Public Sub New(connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
        ' Field initializers run before this body, so Bereich was built with the connection
        ' created at con's declaration; this line points it at the caller's connection instead.
        Bereich.con = con
    End Sub

    ''' <summary>
    ''' Besides the shared codes, -5 and -6 come from NextNummer and -201 to -203 come from Save's
    ''' validation; -4 is absent because Save here updates instead of refusing an existing number.
    ''' </summary>
    Default Public ReadOnly Property Fehlertext(nummer As Integer) As String
        Get
            Select Case nummer
                Case 0 : Return "OK"
                Case -1 : Return "Datenbankfehler"
                Case -2 : Return "Schlüsselnummer nicht gefunden"
                Case -3 : Return "Schlüsseltext nicht gefunden"
                Case -5 : Return "Keine Schlüsselnummer im Nummerierungsbereich frei"
                Case -6 : Return "Nummerierungsbereich nicht gefunden"
                Case -201 : Return "Schlüsselnummer falsch"
                Case -202 : Return "Schlüsseltext fehlt"
                Case -203 : Return "Schlüsselnummer (Bereich) falsch"
                Case Else : Return fehler
            End Select
        End Get
    End Property

    Private _nummer As Integer
    Public Property Nummer As Integer
        Get
            Return _nummer
        End Get
        Set(value As Integer)
            _nummer = value
        End Set
    End Property

    Private _bezeichnung As String
    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(value As String)
            _bezeichnung = Trim(value)
        End Set
    End Property

    ''' <summary>
    ''' Holds the station's range; List fills only its Nummer, while ReadByNummer and
    ''' ReadByBezeichnung load the whole tabBereich row into it.
    ''' </summary>
    Public Bereich As New ClsBereich(con)

    ''' <summary>
    ''' Returns the lowest number from the range's Min to Max that no tabVermessungsstelle row uses,
    ''' or a negative code. Example: Min 100, Max 105 and existing rows 100, 101 and 103 give 102.
    ''' If all six numbers are taken the result is -5, and it is also -5 when Min exceeds Max and
    ''' the loop never runs.
    ''' </summary>
    Public Function NextNummer(nr_bereich As Integer) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim bereich As New ClsBereich(con)
            ' Any failure of the range lookup, a database error included, is reported as -6.
            If bereich.ReadByNummer(nr_bereich) < 0 Then
                fehler = "Nummerierungsbereich nicht gefunden."
                Return -6
            End If

            ' BETWEEN is inclusive, matching the bounds of the For loop below.
            Dim sql As String = "SELECT * FROM tabVermessungsstelle WHERE nummer BETWEEN " & bereich.Min & " AND " & bereich.Max & " ORDER BY nummer"
            Dim cmd As New OleDbCommand With {.Connection = con,
                .CommandText = sql}
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            Dim ltemp As New List(Of Integer)
            While dr.Read
                ltemp.Add(dr("nummer"))
            End While
            For n As Integer = bereich.Min To bereich.Max
                If ltemp.IndexOf(n) < 0 Then
                    dr.Close()
                    dr.Dispose()
                    cmd.Dispose()
                    Return n
                End If
            Next
            dr.Close()
            dr.Dispose()
            cmd.Dispose()

            fehler = "Keine Schlüsselnummer im Nummerierungsbereich frei."
            Return -5
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
    End Function


    Public Function List(Optional bezeichnung As String = "", Optional nr_bereich As Integer = -1) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = "SELECT * FROM tabVermessungsstelle"
            ' The text filter and nr_bereich combine with AND; the default -1, or any negative
            ' value, turns off the range filter.
            If bezeichnung.Trim.Length > 0 Then
                sql &= " WHERE LCASE(bezeichnung) LIKE ?"
                If nr_bereich >= 0 Then sql &= " AND NR_bereich=" & nr_bereich
            Else
                If nr_bereich >= 0 Then sql &= " WHERE NR_bereich=" & nr_bereich
            End If
            sql &= " ORDER BY bezeichnung,nummer"
            Dim cmd As New OleDbCommand With {.Connection = con,
                .CommandText = sql}
            ' As in ClsBereich.List, the lowercased text is matched with LIKE, so wildcards come
            ' from the caller.
            If bezeichnung.Trim.Length > 0 Then cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung.ToLower)
            dr = cmd.ExecuteReader
            While dr.Read
                Dim cls As New ClsVermessungsstelle(con)
                cls.Nummer = dr("nummer")
                cls.Bezeichnung = dr("bezeichnung").ToString
                ' Only the range number is copied; for listed entries, Bereich's Bezeichnung, Min
                ' and Max stay at their constructor defaults.
                cls.Bereich.Nummer = dr("nr_bereich")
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
            ' Only the station row is removed; rows in other tables that reference this number are
            ' not touched here, and a missing number still returns 0.
            Dim sql As String = "DELETE FROM tabVermessungsstelle WHERE nummer=" & schluessel
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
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
            ' Both numbers must lie in 0..9999. Because the setter trims Bezeichnung, a blank or
            ' whitespace-only text fails the -202 check. The range number is only checked against
            ' these bounds and is not looked up in tabBereich.
            If Nummer < 0 Or Nummer > 9999 Then
                fehler = "Schlüsselnummer falsch"
                Return -201
            End If
            If Bezeichnung.Length = 0 Then
                fehler = "Schlüsseltext fehlt"
                Return -202
            End If
            If Bereich.Nummer < 0 Or Bereich.Nummer > 9999 Then
                fehler = "Schlüsselnummer (Bereich) falsch"
                Return -203
            End If

            Dim sql As String = "SELECT * FROM tabVermessungsstelle WHERE nummer=" & Nummer
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            ' An existing row is updated in place, otherwise a new one is inserted; both
            ' statements carry exactly one ?, so the single parameter added below serves either.
            If dr.HasRows Then
                sql = "UPDATE tabVermessungsstelle SET"
                sql &= " bezeichnung=?"
                sql &= ",nr_bereich=" & Bereich.Nummer
                sql &= " WHERE nummer=" & Nummer
            Else
                sql = "INSERT INTO tabVermessungsstelle (nummer, bezeichnung, nr_bereich) VALUES("
                sql &= Nummer
                sql &= ",?"
                sql &= "," & Bereich.Nummer & ")"
            End If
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

    ''' <summary>
    ''' Same contract as ClsBereich.Read: 0 with rows, -2 with an empty but open reader that the
    ''' caller must close, and -1 on an exception.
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
            Dim sql As String = "SELECT * FROM tabVermessungsstelle WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim x As Integer = Read(sql, dr)
            If x = -1 Then Return -1
            If x = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                Bezeichnung = dr("bezeichnung").ToString
                ' The range row is loaded into Bereich while this reader is still open. Its return
                ' code is not passed on, so if no tabBereich row matches, Bereich keeps its
                ' previous values and its own fehler holds the message.
                Bereich.ReadByNummer(dr("nr_bereich"))
            End If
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
            Dim sql As String = "SELECT * FROM tabVermessungsstelle WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            ' The trimmed text must match the stored value exactly; a miss becomes -3.
            Dim x As Integer = Read(sql, dr, bezeichnung)
            If x = -1 Then Return -1
            If x = 0 Then
                dr.Read()
                _bezeichnung = dr("bezeichnung").ToString
                Nummer = dr("nummer")
                Bereich.ReadByNummer(dr("nr_bereich"))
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

    ''' <summary>
    ''' Fills liste with a header line followed by one line per related record, such as "Bereich: 5
    ''' = Nord" or "Instrument: 12 = name = type name". The list is cleared first, so after an error
    ''' it holds only the lines gathered up to that point.
    ''' </summary>
    Public Function Information(schluessel As Integer, liste As List(Of String)) As Integer
        Try
            liste.Clear()
            liste.Add("Vermessungsstelleninformationen")
            Dim sql As String = "SELECT * FROM tabVermessungsstelle WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim x As Integer = Read(sql, dr)
            If x = 0 Then
                dr.Read()
                liste.Add("Vermessungsstelle: " & dr("nummer").ToString & " = " & dr("bezeichnung").ToString)
                ' The nr_bereich value is built into the next query before the reader is closed,
                ' because the row's values can no longer be read after Close.
                sql = "SELECT * FROM tabBereich WHERE nummer=" & dr("nr_bereich").ToString
                dr.Close()
                ' Only -1 aborts; an empty result (-2) just makes the loop below add nothing, so a
                ' station without Beobachter, Instrument, Latte or Lattenpaar rows still returns
                ' 0.
                If Read(sql, dr) = -1 Then Return -1
                While dr.Read
                    liste.Add("Bereich: " & dr("nummer").ToString & " = " & dr("bezeichnung").ToString)
                End While
                'BEOBACHTER
                sql = "SELECT * FROM tabBeobachter WHERE nr_vermessungsstelle=" & schluessel
                dr.Close()
                If Read(sql, dr) = -1 Then Return -1
                While dr.Read
                    liste.Add("Beobachter: " & dr("nummer").ToString & " = " & dr("bezeichnung").ToString)
                End While
                'INSTRUMENTE
                sql = "SELECT * FROM tabInstrument WHERE nr_vermessungsstelle=" & schluessel
                dr.Close()
                If Read(sql, dr) = -1 Then Return -1
                ' One ClsInstrumententyp instance is reused for every row, and its Bezeichnung
                ' after ReadByNummer supplies the third part of each line.
                Dim instTypeCls As New ClsInstrumententyp(con)
                While dr.Read
                    instTypeCls.ReadByNummer(dr("nr_instrumententyp"))
                    liste.Add("Instrument: " & dr("nummer").ToString & " = " & dr("bezeichnung").ToString & " = " & instTypeCls.Bezeichnung)
                End While
                'LATTEN
                sql = "SELECT * FROM tabLatte WHERE nr_vermessungsstelle=" & schluessel
                dr.Close()
                If Read(sql, dr) = -1 Then Return -1
                ' Likewise, one ClsLattentyp instance supplies the type text for every Latte line.
                Dim latteTypeCls As New ClsLattentyp(con)
                While dr.Read
                    latteTypeCls.ReadByNummer(dr("nr_lattentyp"))
                    liste.Add("Latte: " & dr("nummer").ToString & " = " & dr("bezeichnung").ToString & " = " & latteTypeCls.Bezeichnung)
                End While
                'LATTENPAARE
                sql = "SELECT * FROM tabLattenpaar WHERE nr_vermessungsstelle=" & schluessel
                dr.Close()
                If Read(sql, dr) = -1 Then Return -1
                While dr.Read
                    liste.Add("Lattenpaar: " & dr("nummer").ToString)
                End While
            Else
                ' A database error in the first lookup returns -1 with fehler already set by Read;
                ' only a missing station gets -2.
                If x = -1 Then Return -1
                fehler = "Schlüsselnummer nicht gefunden."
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
