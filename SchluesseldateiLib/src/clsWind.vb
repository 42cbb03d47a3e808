''' <summary>
''' Represents tabWind rows as ClsWind objects, each with a nummer key and a trimmed bezeichnung,
''' sharing the connection handed to the constructor. List appends all rows, or those whose
''' bezeichnung contains a given term ignoring case, to col as new objects. The two single-row reads
''' go through the private Read, which runs the SQL, reports an empty result as -2 and returns the
''' open reader for them to consume and close. Results are 0, -1 or -2 with the message in fehler;
''' the connection is opened when closed and stays open.
''' </summary>
Public Class ClsWind
    Public con As New OleDb.OleDbConnection
    ''' <summary>
    ''' Filled only by List and never reset, so each further call appends more objects.
    ''' </summary>
    Public col As New List(Of ClsWind)
    ''' <summary>
    ''' Overwritten on failure but not cleared on success, so it is only meaningful after a nonzero
    ''' return.
    ''' </summary>
    Public fehler As String
    Public Nummer As Integer
    Private _bezeichnung As String
    Public Property Bezeichnung As String
        Get
            Return _bezeichnung
        End Get
        Set(value As String)
            ' Trim removes surrounding spaces and turns Nothing into an empty string.
            _bezeichnung = Trim(value)
        End Set
    End Property
    Public Sub New(connection As OleDb.OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Bezeichnung = ""
    End Sub

    'Liefere Liste aller Windstärken
    Public Function List(Optional bezeichnung As String = "") As Integer
        ' Verbindungsaufbau 
        If con.State <> ConnectionState.Open Then
            ' Not covered by the Try, so an exception from Open propagates to the caller.
            con.Open() 'Öffne Verbindung
        End If
        'Prüfen Verbindung
        Dim cmd As New OleDb.OleDbCommand
        ' cmd exists before the Try, so the Catch can dispose it without a Nothing check.
        Dim dr As OleDb.OleDbDataReader = Nothing
        Try
            'SQL vorbereiten
            Dim sql As String = ""
            'Bezeichnung übergeben
            If bezeichnung.Length = 0 Then
                ' An empty term lists all rows sorted; a Nothing term throws on .Length and
                ' returns -1.
                sql = "SELECT * FROM tabWind ORDER BY bezeichnung"
            Else
                'suchbegriff enthalten Wildcards
                bezeichnung = "%" & bezeichnung.ToLower & "%"
                'Kriterium nach Bezeichnung
                sql = "SELECT * FROM tabWind WHERE LCASE(bezeichnung) LIKE ? ORDER BY bezeichnung"
            End If
            ' The term "nord" becomes "%nord%", and LCASE(bezeichnung) LIKE matches "Nordwind" or
            ' "NORD" equally.
            cmd.Connection = con 'aktive Verbindung zuordnen
            cmd.CommandText = sql 'SELECT-Anweisung
            If bezeichnung.Length > 0 Then
                cmd.Parameters.AddWithValue("?", bezeichnung)
            End If
            dr = cmd.ExecuteReader() 'Execute Select-Anweisung
            While dr.Read
                Dim newObj As New ClsWind(con)
                ' Implicit conversion to Integer; a NULL key throws, returning -1 with the earlier
                ' rows already in col.
                newObj.Nummer = dr.Item("nummer") 'Key
                newObj.Bezeichnung = dr.Item("bezeichnung").ToString
                col.Add(newObj) 'zur Collection hinzufügen
            End While
            dr.Close() 'Reader wieder freigeben
            dr.Dispose()
            cmd.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            If dr IsNot Nothing Then
                dr.Close()
                dr.Dispose()
            End If
            cmd.Dispose()
            Return -1
        End Try
        Return 0
    End Function

    'Lese Recordset
    Private Function Read(sql As String, ByRef dr As OleDb.OleDbDataReader, Optional wert As String = Nothing) As Integer
        'Rückgabewert -2 = nicht gefunden
        'Rückgabewert -1 = kein Zugriff?
        'Verbindungsaufbau 
        If con.State <> ConnectionState.Open Then
            con.Open() 'Öffne Verbindung
        End If
        ' The reader goes back to the caller open in dr; the caller closes it after a 0 or a -2.
        Try
            Dim cmd As New OleDb.OleDbCommand
            cmd.Connection = con 'aktive Verbindung zuordnen
            cmd.CommandText = sql 'SELECT-Anweisung
            If wert IsNot Nothing Then
                cmd.Parameters.AddWithValue("?", wert)
            End If
            dr = cmd.ExecuteReader() 'Execute Select-Anweisung
            cmd.Dispose() 'Kommando wieder freigeben
            'Prüfen, ob ein Treffer gefunden wurde
            If dr.HasRows = False Then
                ' Reporting no rows as -2 lets callers that get 0 call dr.Read once without
                ' checking it.
                fehler = "Schlüssel/Bezeichnung nicht gefunden."
                Return -2
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    'Lese Datensatz
    'Funktionsrückgabewert 0 = okay
    'Funktionsrückgabewert -1 = Fehler
    'Funktionsrückgabewert -2 = nicht gefunden
    Public Function ReadByNummer(schluessel As Integer) As Integer
        ' Declared outside the Try so the Catch can close a reader opened before an exception.
        Dim dr As OleDb.OleDbDataReader = Nothing
        Try
            'SQL
            Dim sql As String = "SELECT * FROM tabWind WHERE nummer=" & schluessel
            'Record lesen
            If Read(sql, dr) = 0 Then
                'Wert übertragen
                dr.Read()
                ' Reads only the first row; after -2 the existing Nummer and Bezeichnung are left
                ' untouched.
                Nummer = dr.Item("nummer") 'Schlüssel
                Bezeichnung = dr.Item("bezeichnung").ToString
            Else
                If dr IsNot Nothing Then
                    dr.Close() 'Reader wieder freigeben
                    dr.Dispose()
                End If
                ' A -1 from Read is also passed on as -2; fehler contains the difference.
                Return -2
            End If
            'Reader wieder freigeben
            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

    'Lese Datensatz über Bezeichnung
    'Funktionsrückgabewert 0 = okay
    'Funktionsrückgabewert -1 = Fehler
    'Funktionsrückgabewert -2 = nicht gefunden
    Public Function ReadByBezeichnung(bezeichnung As String) As Integer
        Try
            ' Trimming first makes " Nord " search for "Nord", the form the property stores.
            bezeichnung = Trim(bezeichnung)
            'SQL
            Dim sql As String = "SELECT * FROM tabWind WHERE bezeichnung=?"
            'Record lesen
            Dim dr As OleDb.OleDbDataReader = Nothing
            If Read(sql, dr, bezeichnung) = 0 Then
                'Wert übertragen
                dr.Read()
                Nummer = dr.Item("nummer") 'Schlüssel
                ' Bezeichnung comes from the trimmed argument, not the column; the field is set
                ' directly because it is already trimmed.
                _bezeichnung = bezeichnung
            Else
                If dr IsNot Nothing Then
                    dr.Close()
                    dr.Dispose()
                End If
                Return -2
            End If
            'Reader wieder freigeben
            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function

End Class
