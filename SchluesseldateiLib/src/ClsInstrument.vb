' Manages instrument records in tabInstrument: validated saving, lookup by key or name, filtered
' listing into col, deletion, and text reports that add magnetic field measurements from
' tabMagnetfeldmessungen. An instance stands for one instrument with linked Typ and
' Vermessungsstelle objects, all using the caller's OleDb connection. Results are integer codes
' that the default Fehlertext property explains, with details in fehler. Lookups go through the
' private Read helper, which returns an open reader that the caller closes. Each public method
' opens the connection when needed.
Imports System.Data.OleDb
Public Class ClsInstrument
    ''' <summary>
    ''' Upper bound for instrument and Vermessungsstelle keys and for NextNummer's search. Save
    ''' limits the instrument type key to 99 instead.
    ''' </summary>
    Const max As Integer = 9999
    'Datenbankverbindung
    Public con As OleDbConnection = New OleDbConnection
    'Die Sammlung
    Public col As List(Of ClsInstrument) = New List(Of ClsInstrument)
    Public fehler As String 'Fehlerstring wird im Fehlerfall gefüllt
    ''' <summary>
    ''' obj(code) gives text for a return code, where -401 to -404 are Save's validation codes.
    ''' Unlisted codes, e.g. a number from NextNummer, return the current fehler.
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
                Case Is = -401
                    Return "Schlüsselnummer falsch"
                Case Is = -402
                    Return "Schlüsseltext fehlt"
                Case Is = -403
                    Return "Schlüsselnummer (Instrumenttyp) falsch"
                Case Is = -404
                    Return "Schlüsselnummer (Vermessungsstelle) falsch"
                Case Else
                    Return fehler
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
    ''' Both objects are built while con is still the placeholder connection. The constructor
    ''' therefore reassigns their connections, including the nested Bereich.
    ''' </summary>
    Public Typ As ClsInstrumententyp = New ClsInstrumententyp(con)
    Public Vermessungsstelle As ClsVermessungsstelle = New ClsVermessungsstelle(con)
    Private _bemerkung As String
    Public Property Bemerkung As String
        Get
            Return _bemerkung
        End Get
        Set(value As String)
            _bemerkung = Trim(value)
        End Set
    End Property
    ''' <summary>
    ''' Gives Bezeichnung alone when the type has no name, otherwise joins the two with a comma,
    ''' e.g. "A1" and "Typ B" give "A1, Typ B".
    ''' </summary>
    Public ReadOnly Property BezTyp As String
        Get
            If Typ.Bezeichnung.Length = 0 Then Return Bezeichnung
            Return (Bezeichnung & ", " & Typ.Bezeichnung)
        End Get
    End Property
    Public Sub New(connection As OleDbConnection)
        con = connection
        fehler = ""
        'Eigenschaften
        Nummer = 0
        Bezeichnung = ""
        Bemerkung = ""
        'Zugehoerige Klassen:
        Typ.con = con
        Vermessungsstelle.con = con
        Vermessungsstelle.Bereich.con = con
    End Sub
    ''' <summary>
    ''' ClsNivSchl searches tabInstrument for a free key up to max. A negative answer becomes -5 and
    ''' replaces fehler.
    ''' </summary>
    Public Function NextNummer() As Integer
        Try
            If con.State <> ConnectionState.Open Then con.Open()
            Dim x As ClsNivSchl = New ClsNivSchl
            Dim nr As Integer = x.NextNummer(con, "tabInstrument", max, fehler)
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
    ''' Appends to col without clearing it. The text, type and location filters combine with AND,
    ''' and a negative number disables a numeric filter. Example without text, nr_typ=2 and
    ''' nr_vermessungsstelle=5 gives "SELECT * FROM tabInstrument WHERE NR_instrumententyp=2 AND
    ''' NR_vermessungsstelle=5 ORDER BY bezeichnung,nr_instrumententyp,nr_vermessungsstelle".
    ''' </summary>
    Public Function List(Optional bezeichnung As String = "",
                         Optional nr_typ As Integer = -1,
                         Optional nr_vermessungsstelle As Integer = -1,
                         Optional out_typbezeichnung As Boolean = False,
                         Optional out_vermessungsstellebezeichnung As Boolean = False) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sql As String = "SELECT * FROM tabInstrument"
            If bezeichnung.Trim.Length > 0 Then
                sql = sql & " WHERE LCASE(bezeichnung) LIKE ?"
                If nr_typ >= 0 Then
                    sql = sql & " AND NR_instrumententyp=" & nr_typ
                End If
                If nr_vermessungsstelle >= 0 Then
                    sql = sql & " AND NR_vermessungsstelle=" & nr_vermessungsstelle
                End If
            ElseIf nr_typ >= 0 Then
                ' In this branch nr_typ is already non-negative, so WHERE always comes from the
                ' type and the location filter is appended with AND.
                If nr_typ >= 0 Then
                    sql = sql & " WHERE NR_instrumententyp=" & nr_typ
                End If
                If nr_vermessungsstelle >= 0 Then
                    sql = sql & " AND NR_vermessungsstelle=" & nr_vermessungsstelle
                End If
            ElseIf nr_vermessungsstelle >= 0 Then
                sql = sql & " WHERE NR_vermessungsstelle=" & nr_vermessungsstelle
            End If
            sql = sql & " ORDER BY bezeichnung,nr_instrumententyp,nr_vermessungsstelle"
            cmd = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            ' The lowercased text gets no wildcards added. Callers supply % themselves for partial
            ' matches.
            If bezeichnung.Trim.Length > 0 Then cmd.Parameters.AddWithValue("?", bezeichnung.ToLower)
            dr = cmd.ExecuteReader
            Do While dr.Read()
                Dim x As ClsInstrument = New ClsInstrument(con)
                x.Nummer = dr.Item("nummer")
                x.Bezeichnung = dr.Item("bezeichnung").ToString
                ' Keys are set directly. Names are loaded only when the out_ flags ask for them,
                ' which costs one extra lookup per row. Bemerkung is not loaded here.
                x.Typ.Nummer = dr.Item("NR_instrumententyp")
                x.Vermessungsstelle.Nummer = dr.Item("NR_vermessungsstelle")
                If out_typbezeichnung Then x.Typ.ReadByNummer(x.Typ.Nummer)
                If out_vermessungsstellebezeichnung Then x.Vermessungsstelle.ReadByNummer(x.Vermessungsstelle.Nummer)
                col.Add(x)
            Loop
            dr.Close()
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            If dr IsNot Nothing Then dr.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Returns 0 whether or not a row existed. An exception while opening the connection occurs
    ''' before the Try and is not turned into -1.
    ''' </summary>
    Public Function DeleteByNummer(schluessel As Integer) As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            Dim sql As String = "DELETE FROM tabInstrument WHERE nummer=" & schluessel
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
    ''' Checks run in order: key in 0..max (-401), non-empty text (-402), type key in 0..99 (-403),
    ''' location key in 0..max (-404). The first failure decides, e.g. Nummer 5 with empty text and
    ''' type 120 returns -402.
    ''' </summary>
    Public Function Save() As Integer
        If con.State <> ConnectionState.Open Then con.Open()
        Try
            If Nummer < 0 Or Nummer > max Then
                fehler = "Schlüsselnummer falsch"
                Return -401
            End If
            If Bezeichnung.Length = 0 Then
                fehler = "Schlüsselbezeichnung fehlt"
                Return -402
            End If
            If Typ.Nummer < 0 Or Typ.Nummer > 99 Then
                fehler = "Schlüsselnummer (Instrumenttyp) falsch"
                Return -403
            End If
            If Vermessungsstelle.Nummer < 0 Or Vermessungsstelle.Nummer > max Then
                fehler = "Schlüsselnummer (Vermessungsstelle) falsch"
                Return -404
            End If
            'Datensatz vorhanden?
            Dim sql As String = "SELECT * FROM tabInstrument WHERE nummer=" & Nummer
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            If dr.HasRows Then
                'Daten updaten!
                sql = "UPDATE tabInstrument SET"
                sql = sql & " bezeichnung=?"
                sql = sql & ",nr_vermessungsstelle=" & Vermessungsstelle.Nummer
                sql = sql & ",nr_instrumententyp=" & Typ.Nummer
                sql = sql & ",bemerkung=?"
                sql = sql & " WHERE nummer=" & Nummer
            Else
                'Neuen Datensatz aufnehmen:
                sql = "INSERT INTO tabInstrument (nummer, bezeichnung, nr_instrumententyp, nr_vermessungsstelle, bemerkung) VALUES("
                sql = sql & Nummer
                sql = sql & ",?"
                sql = sql & "," & Typ.Nummer
                sql = sql & "," & Vermessungsstelle.Nummer
                sql = sql & ",?)"
            End If
            ' The existence reader is closed before the same command executes the write.
            dr.Close()
            dr.Dispose()
            cmd.CommandText = sql
            ' OleDb binds ? placeholders by position. Bezeichnung must be added first and
            ' Bemerkung second, matching their order in both the UPDATE and the INSERT text.
            cmd.Parameters.AddWithValue("?", Bezeichnung)
            cmd.Parameters.AddWithValue("?", Bemerkung)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Returns 0 with an open reader before its first row, -2 with an open empty reader, or -1 with
    ''' fehler set. On 0 and -2 the caller must close dr.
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
    ''' Nummer comes from the row rather than the argument. Type and location are loaded through
    ''' their own ReadByNummer, whose return codes are ignored.
    ''' </summary>
    Public Function ReadByNummer(schluessel As Integer) As Integer
        Try
            Dim sql As String = "SELECT * FROM tabInstrument WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim result As Integer = Read(sql, dr)
            If result = -1 Then Return -1 'Datenbankfehler
            If result = 0 Then
                dr.Read()
                Nummer = dr.Item("nummer")
                Bezeichnung = dr.Item("bezeichnung").ToString
                Typ.ReadByNummer(dr.Item("nr_instrumententyp"))
                Vermessungsstelle.ReadByNummer(dr.Item("nr_vermessungsstelle"))
                Bemerkung = dr.Item("bemerkung").ToString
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
    ''' Exact lookup on the trimmed name, returning -3 when absent. _bezeichnung takes the trimmed
    ''' argument rather than the stored text.
    ''' </summary>
    Public Function ReadByBezeichnung(bezeichnung As String) As Integer
        Try
            bezeichnung = Trim(bezeichnung)
            Dim sql As String = "SELECT * FROM tabInstrument WHERE bezeichnung=?"
            Dim dr As OleDbDataReader = Nothing
            Dim result As Integer = Read(sql, dr, bezeichnung)
            If result = -1 Then Return -1 'Datenbankfehler
            If result = 0 Then
                dr.Read()
                _bezeichnung = bezeichnung
                Nummer = dr.Item("nummer")
                Typ.ReadByNummer(dr.Item("nr_instrumententyp"))
                Vermessungsstelle.ReadByNummer(dr.Item("nr_vermessungsstelle"))
                Bemerkung = dr.Item("bemerkung").ToString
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
    ''' Lists the instrument, its Bemerkung, its type, its location and every magnetic field
    ''' measurement in date order. Type and location lookups are independent, so a missing type does
    ''' not hide the location. Returns -2 for an unknown instrument key.
    ''' </summary>
    Public Function Information(schluessel As Integer, liste As List(Of String)) As Integer
        Try
            liste.Clear()
            liste.Add("Instrumentinformationen")
            Dim feldart As String = ""
            Dim ergebnis As String = ""
            'Instrument anzeigen:
            Dim sql As String = "SELECT * FROM tabInstrument WHERE nummer=" & schluessel
            Dim dr As OleDbDataReader = Nothing
            Dim t_nummer As Integer = -1
            Dim v_nummer As Integer = -1
            If Read(sql, dr) = 0 Then
                dr.Read()
                t_nummer = dr.Item("nr_instrumententyp")
                v_nummer = dr.Item("nr_vermessungsstelle")
                liste.Add("Instrument: " & dr.Item("nummer").ToString & " = " & dr.Item("bezeichnung").ToString)
                liste.Add("Bemerkung: " & dr.Item("bemerkung").ToString)
                dr.Close()
                'Instrumenttyp anzeigen:
                sql = "SELECT * FROM tabInstrumententyp WHERE nummer=" & t_nummer
                If Read(sql, dr) = 0 Then
                    dr.Read()
                    liste.Add("Instrumenttyp: " & dr.Item("nummer").ToString & " = " & dr.Item("bezeichnung").ToString)
                End If
                dr.Close()
                'Vermessungsstelle anzeigen:
                sql = "SELECT * FROM tabVermessungsstelle WHERE nummer=" & v_nummer
                If Read(sql, dr) = 0 Then
                    dr.Read()
                    liste.Add("Vermessungsstelle: " & dr.Item("nummer").ToString & " = " & dr.Item("bezeichnung").ToString)
                End If
                dr.Close()
                'Magnetfeldmessung:
                sql = "SELECT * FROM tabMagnetfeldmessungen WHERE NR_instrument=" & schluessel & " ORDER BY datum"
                If Read(sql, dr) = -1 Then Return -1 'Datenbankfehler
                Do While dr.Read()
                    ' Codes are translated: feldart G/W to Gleichfeld/Wechselfeld, and ergebnis
                    ' 0/1 to Nicht bestanden/Bestanden. Other values stay unchanged, so "W" with
                    ' "1" gives "Magnetfeldmessung am: <datum> (Wechselfeld = Bestanden)".
                    feldart = dr.Item("feldart").ToString.Trim
                    If feldart = "G" Then feldart = "Gleichfeld"
                    If feldart = "W" Then feldart = "Wechselfeld"
                    ergebnis = dr.Item("ergebnis").ToString.Trim
                    If ergebnis = "0" Then ergebnis = "Nicht bestanden"
                    If ergebnis = "1" Then ergebnis = "Bestanden"
                    liste.Add("Magnetfeldmessung am: " & dr.Item("datum").ToString & " (" & feldart & " = " & ergebnis & ")")
                Loop
            Else
                'Instrument nicht gefunden!
                If dr Is Nothing Then Return -1
                ' dr is Nothing only when Read threw before assigning it. Reaching this line means
                ' the result was empty.
                dr.Close()
                dr.Dispose()
                fehler = "Schlüsselnummer nicht gefunden."
                Return -2
            End If

            ' Closes the measurement reader, which is the last one opened.
            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
    ''' <summary>
    ''' Fills txt1 with the newest Gleichfeld measurement and txt2 with the newest Wechselfeld one,
    ''' each taken from the first row of a date-descending query. A text stays empty when no
    ''' measurement of its kind exists, and the method still returns 0.
    ''' </summary>
    Public Function ReadLastMagDatum(schluessel As Integer,
                                     ByRef txt1 As String,
                                     ByRef txt2 As String) As Integer
        Try
            txt1 = "" : txt2 = ""
            Dim sql As String
            Dim ergebnis As String = ""
            Dim dr As OleDbDataReader = Nothing
            ' The doubled quotes put "G" into the SQL text as a quoted literal.
            sql = "SELECT * FROM tabMagnetfeldmessungen WHERE NR_instrument=" & schluessel & " AND feldart=""G"" ORDER BY datum DESC"
            If Read(sql, dr) = 0 Then
                dr.Read()
                ergebnis = dr.Item("ergebnis").ToString
                ' Any ergebnis other than "1", including an empty one, is reported as Nicht
                ' bestanden. Information, by contrast, shows unknown codes unchanged.
                If ergebnis = "1" Then
                    ergebnis = "Bestanden"
                Else
                    ergebnis = "Nicht bestanden"
                End If
                txt1 = dr.Item("datum").ToString & " (Gleichfeld = " & ergebnis & ")"
            End If
            ' Closed before the second query reuses dr.
            If dr IsNot Nothing Then dr.Close()
            sql = "Select * FROM tabMagnetfeldmessungen WHERE NR_instrument=" & schluessel & " And feldart=""W"" ORDER BY datum DESC"
            If Read(sql, dr) = 0 Then
                dr.Read()
                ergebnis = dr.Item("ergebnis").ToString
                If ergebnis = "1" Then
                    ergebnis = "Bestanden"
                Else
                    ergebnis = "Nicht bestanden"
                End If
                txt2 = dr.Item("datum").ToString & " (Wechselfeld = " & ergebnis & ")"
            End If
            If dr IsNot Nothing Then dr.Close()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1 'Fehler Datenbankzugriff
        End Try
        Return 0 'OK
    End Function
End Class
