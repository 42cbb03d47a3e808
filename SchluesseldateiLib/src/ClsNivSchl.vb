' Reads an Access database through OLE DB and turns its key tables into text: a fixed header form,
' a per-station listing written to a file, and a fixed-column key file whose sections are
' separated by " -99" lines. Connect stores the file, provider and password, builds the public
' connection con and hands over to Open, and Open, Close and DB_Version all work on that field.
' The report methods and NextNummer take their own connection and error parameters, which hide the
' fields of the same name, yet the Open they call opens the field con and writes the field fehler.
' Connect, Open and LinivSchluesseldatei report 0 for success and negative codes for failure, and
' the error text lands in a fehler variable.
Imports System.IO
Imports System.Data.OleDb

''' <summary>
''' Holds one connection and the last error text, and builds text lists by walking the data classes
''' through their List, col and ReadByNummer members, treating a ReadByNummer result of 0 as a
''' successful read.
''' </summary>
Public Class ClsNivSchl
#Region "Fehlerwerte"
    ''' <summary>
    ''' Return codes of Connect and Open: istFehlerDB when the file is missing or opening throws,
    ''' istFehlerDBProvider when building the connection throws, istFehlerDBOpen when the state is
    ''' not Open after opening. NextNummer also returns istFehlerDB on an exception, and its literal
    ''' -2 has the same value as istFehlerDBProvider.
    ''' </summary>
    Public Const istFehlerDB As Integer = -1
    Public Const istFehlerDBProvider As Integer = -2
    Public Const istFehlerDBOpen As Integer = -3
#End Region
    ''' <summary>
    ''' Starts with no connection string, so calling Open before Connect makes OleDbConnection.Open
    ''' throw, and Open then returns istFehlerDB. Connect replaces this object, and Open, Close and
    ''' DB_Version always act on whatever object the field holds at that moment.
    ''' </summary>
    Public con As New System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Default database path in the application base directory. LinivSchluesseldatei compares its
    ''' target file name against this value even when Connect was never called.
    ''' </summary>
    Private _datei As String = AppDomain.CurrentDomain.BaseDirectory + "SchlTab.accdb"
    Private _provider As String = "Microsoft.ACE.OLEDB.12.0"
    Private _passwort As String
    ''' <summary>
    ''' Last error text written by Connect, Open and NextNummer's callers' Open calls; the report
    ''' methods write their errors into their own ByRef parameter of the same name instead.
    ''' </summary>
    Public fehler As String = ""
    ''' <summary>
    ''' Private, so it is only set through Connect; the getter returns either an existing file path
    ''' or Nothing.
    ''' </summary>
    Private Property Datei As String
        Get
            Return _datei
        End Get
        Set(value As String)
            ' A path that does not exist at the moment of the call is stored as Nothing rather
            ' than kept, so Connect can detect it with a second File.Exists check.
            If File.Exists(value) Then
                _datei = value
            Else
                _datei = Nothing
            End If
        End Set
    End Property
    Private Property Provider As String
        Get
            Return _provider
        End Get
        Set(ByVal Value As String)
            ' An empty provider name is stored as Nothing, which then yields "Provider=" with
            ' nothing after it in the connection string.
            If Value.Length > 0 Then
                _provider = Value
            Else
                _provider = Nothing
            End If
        End Set
    End Property
    Private Property Passwort As String
        Get
            Return _passwort
        End Get
        Set(ByVal Value As String)
            ' An empty password becomes Nothing, which makes Connect leave the Password part out
            ' of the connection string; Connect's default argument "" takes this path.
            If Value.Length > 0 Then
                _passwort = Value
            Else
                _passwort = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Datum der Erstellung der Dll
    ''' </summary>
    Public ReadOnly Property DLL_Datum As String
        Get
            Return "29.03.2019"
        End Get
    End Property
    ''' <summary>
    ''' Version der Dll
    ''' </summary>
    Public ReadOnly Property DLL_Version As String
        Get
            Return "17"
        End Get
    End Property
    ''' <summary>
    '''  Copyright-Angabe
    ''' </summary>
    Public ReadOnly Property DLL_Copyright As String
        Get
            Return "Landesamt Musterstadt, Abteilung 7"
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when the database opens, istFehlerDB (-1) when the file is missing or opening
    ''' throws, istFehlerDBProvider (-2) when creating the connection object throws, and
    ''' istFehlerDBOpen (-3) when the state is not Open afterwards.
    ''' </summary>
    Public Function Connect(strDatei As String, strProvider As String, Optional strPasswort As String = "") As Integer
        Dim lcon As OleDbConnection
        ' The three setters run first and normalise their input, so every later check reads the
        ' stored values, not the arguments.
        Datei = strDatei
        Provider = strProvider
        Passwort = strPasswort
        ' After the Datei setter a missing file is Nothing, and File.Exists(Nothing) returns
        ' False, so this branch catches both a wrong path and a file deleted in between.
        If File.Exists(Datei) Then
            Try
                ' In Visual Basic a string compared with = Nothing is also True for "", so an
                ' empty password takes the first branch either way.
                If Passwort = Nothing Then
                    ' Produces text such as "Provider=P; Data Source=D" with the values inserted
                    ' unquoted; the OleDbConnection constructor parses it and throws on a
                    ' malformed string, which lands in the Catch below.
                    lcon = New OleDbConnection("Provider=" + Provider + "; Data Source=" + Datei)
                Else
                    lcon = New OleDbConnection("Provider=" + Provider + "; Data Source=" + Datei + ";Password=" + Passwort)
                End If
                ' Only a successfully constructed connection replaces the field, so a constructor
                ' failure leaves the previous con in place.
                con = lcon
                ' Open's own code becomes Connect's result, so -1 here can mean either a missing
                ' file or a failed open; fehler tells them apart.
                Return Open()
            Catch ex As Exception
                ' The full exception text, including the stack trace, is kept for the caller to
                ' show.
                fehler = ex.ToString
                Return istFehlerDBProvider
            End Try
        Else
            fehler = "Datenbank nicht gefunden"
            Return istFehlerDB
        End If
    End Function
    ''' <summary>
    ''' Fills liste with a fixed text form of numbered blocks, each with a title, column heads, two
    ''' empty entry rows and, for most blocks, a legend of allowed codes. strDatei is not used and
    ''' nothing is read from the database.
    ''' </summary>
    Public Sub Headerheft(con As System.Data.OleDb.OleDbConnection, ByRef fehler As String, liste As List(Of String), strDatei As String)

        ' The parameter con hides the field, so this checks the caller's connection, but Open()
        ' opens the field con; when they are different objects the passed one stays closed. The
        ' form does not need the database anyway.
        If con.State <> ConnectionState.Open Then
            Open()
        End If
        ' fehler is the ByRef parameter here, so the caller's variable is reset, not the class
        ' field.
        fehler = ""

        ' Clearing first means repeated calls replace the form instead of appending a second copy.
        liste.Clear()

        ' Every line is a fixed-width row framed by "|" characters, so text changes must keep the
        ' same length or the frame no longer lines up.
        liste.Add("|==============================================================================|")
        liste.Add("|        Headerheft der Landesamt Musterstadt                                  |")
        liste.Add("|==============================================================================|")
        ' Each block follows the same pattern: title row, separator, column heads, separator, then
        ' two empty rows of six cells for handwritten entries.
        liste.Add("|  01  | Arbeitsnummer (wird von der Landesamt Musterstadt vergeben            |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Jahr (wird ergänzt)   | Nummer                | Unternummer           |")
        liste.Add("|      |-----------------------|-----------------------|-----------------------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|==============================================================================|")
        liste.Add("|  02  | Datum                                                                 |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Tag                   | Monat                 | Jahr (wird ergänzt)   |")
        liste.Add("|      |-----------------------|-----------------------|-----------------------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|==============================================================================|")
        liste.Add("|  03  | Linien- / Schleifennummer                                             |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Ordnung   | Liniennummer oder Schleifennummer | Unternummer           |")
        liste.Add("|      |-----------|-----------------------------------|-----------------------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|==============================================================================|")
        liste.Add("|  04  | Instrument                                                            |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Schlüsselnummer                               | Besonder- | Latten-   |")
        liste.Add("|      | (wird von der Landesamt Musterstadt vergeben) | heiten    | untersatz |")
        liste.Add("|      |-----------------------------------------------|-----------|-----------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        ' A single-dash rule separates a block's entry rows from its code legend, and a rule of
        ' "=" closes the block.
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Besonderheit:                       Lattenuntersatz (Wechselpunkte):   |")
        liste.Add("|       1=keine Angabe                      1=leicht                           |")
        liste.Add("|       2=starkes Flimmern                  2=schwer                           |")
        liste.Add("|       3=zeitweise Schauer                 3=fahrbar                          |")
        liste.Add("|       4=Baustelle                         4=fest vermarkt                    |")
        liste.Add("|       5=zeitweise Bodenschwingungen       5=Sonstiges                        |")
        liste.Add("|                                           6=Schweizer Art                    |")
        liste.Add("|==============================================================================|")
        liste.Add("|  05  | Latten                                                                |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Standpunkt| Merkmal   | Schlüsselnummer                               |")
        liste.Add("|      |           |           | (wird von der Landesamt Musterstadt vergeben) |")
        liste.Add("|      |-----------|-----------|-----------------------------------------------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Standpunkt:                         Merkmal:                           |")
        liste.Add("|       1=Bolzenlatte=kleinere Nummer       1=Strichcode, keine, 1/100 mm      |")
        liste.Add("|       2=Bolzenlatte=größere Nummer        2=Strichcode, keine, 1/10 mm       |")
        liste.Add("|       3=Nur mit kleinerer Nummer          3=1/2 cm, 60650, 1/20 mm           |")
        liste.Add("|       4=Nur mit größerer Nummer           4=1/2 cm, 59250, 1/20 mm           |")
        liste.Add("|                                           5=1 cm, 30150, 1/10 mm             |")
        liste.Add("|                                           6=1 cm, 301500, 1/100 mm           |")
        liste.Add("|==============================================================================|")
        liste.Add("|  06  |                                                                       |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Messge-   | Ablese-   | Schlüsselnummer des Beobachters               |")
        liste.Add("|      | nauigkeit | folge     | (wird von der Landesamt Musterstadt vergeben) |")
        liste.Add("|      |-----------|-----------|-----------------------------------------------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Messgenauigkeit:                    Ablesefolge:                       |")
        liste.Add("|       1=1.Ordnung, Doppelmessung          1=RV   RV                          |")
        liste.Add("|       2=2.Ordnung, Doppelmessung          2=RV   VR                          |")
        liste.Add("|       3=3.Ordnung, Doppelmessung          3=RVVR RVVR                        |")
        liste.Add("|       8=Einfachmessung                    4=RVVR VRRV                        |")
        liste.Add("|                                           5=RRVV RRVV                        |")
        liste.Add("|                                           6=RRVV VVRR                        |")
        liste.Add("|                                           7=RVRV RVRV                        |")
        liste.Add("|                                           8=RVRV VRVR                        |")
        liste.Add("|==============================================================================|")
        liste.Add("|  07  | Meteorologie                                                          |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Lattentemperatur °C   | Bedeckungsgrad        | Wind      | Feuchte   |")
        liste.Add("|      |-----------------------|-----------------------|-----------|-----------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Bedeckungsgrad:         Wind:                   Luftfeuchte:           |")
        liste.Add("|       in 1/10 wobei           1=windstill             1=trocken              |")
        liste.Add("|       01=keine Bedeckung      2=schwach               2=feucht               |")
        liste.Add("|       10=volle Bedeckung      3=mittel                3=Nebel                |")
        liste.Add("|                               4=stark                 4=Regen                |")
        liste.Add("|==============================================================================|")
        liste.Add("|  08  |                                                                       |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | TK25 Anfangspunkt                             | Punktart  | Verkehr   |")
        liste.Add("|      |-----------------------------------------------|-----------|-----------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Punktart:                           Verkehr:                           |")
        liste.Add("|       0=Trigonometrischer Punkt           1=kein Verkehr                     |")
        liste.Add("|       8=Schwerefestpunkt                  2=schwach                          |")
        liste.Add("|       9=Nivellementpunkt                  3=mittel                           |")
        liste.Add("|                                           4=stark                            |")
        liste.Add("|==============================================================================|")
        liste.Add("|  09  |                                                                       |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | TK25 Endpunkt                                 | Punktart  | Boden     |")
        liste.Add("|      |-----------------------------------------------|-----------|-----------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Punktart:                           Boden:                             |")
        liste.Add("|       0=Trigonometrischer Punkt           1=Asphalt weich                    |")
        liste.Add("|       8=Schwerefestpunkt                  2=Asphalt hart                     |")
        liste.Add("|       9=Nivellementpunkt                  3=Beton                            |")
        liste.Add("|                                           4=Plattenbelag                     |")
        liste.Add("|                                           5=Kopfsteinpflaster                |")
        liste.Add("|                                           6=Splittbelag                      |")
        liste.Add("|                                           7=gewachsener Boden                |")
        liste.Add("|                                           8=Sonstiges                        |")
        liste.Add("|==============================================================================|")
        liste.Add("|  10  |                                                                       |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Punktnummer Anfangspunkt                                  | Unternr.  |")
        liste.Add("|      |-----------------------------------------------------------|-----------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Punktnummer:                        Unternummer:                       |")
        liste.Add("|       00125=NivP im amtlichen Nachweis    1=NivP 1.Ordnung                   |")
        liste.Add("|       10821=NivP Kommune                  2=NivP 2.Ordnung                   |")
        liste.Add("|       70821=NivP im Bergbau               3=NivP 3.Ordnung                   |")
        liste.Add("|       90001=Hilfspunktnummer (Nägel)      7=Punkt der vom 8er HP angemessen  |")
        liste.Add("|                                           8=Fuß(hilfs)punkt (seitlich)       |")
        liste.Add("|                                           9=Hilfspunkt zwischen Punkten      |")
        liste.Add("|==============================================================================|")
        liste.Add("|  11  |                                                                       |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Punktnummer Endpunkt                                      | Unternr.  |")
        liste.Add("|      |-----------------------------------------------------------|-----------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        ' Block 11 has no legend of its own and points back to block 10, whose point-number and
        ' sub-number codes apply unchanged.
        liste.Add("|       Erklärungen siehe bei Header 10                                        |")
        liste.Add("|==============================================================================|")
        liste.Add("|  12  |                                                                       |")
        liste.Add("|      |-----------------------------------------------------------------------|")
        liste.Add("|      | Kennung 1 | Kennung 2 | Uhrzeit (Messungsbeginn MESZ bzw. MEZ, HHMM)  |")
        liste.Add("|      |-----------|-----------|-----------------------------------------------|")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|      |           |           |           |           |           |           |")
        liste.Add("|------------------------------------------------------------------------------|")
        liste.Add("|       Kennung 1:                          Kennung 2:                         |")
        liste.Add("|       1=Hinmessung                        1=Wiederholungsmessung             |")
        liste.Add("|       2=Rückmessung                       2=Neumessung                       |")
        liste.Add("|       9=Messungsabbruch                   3=Überschlagsmessung               |")
        liste.Add("|                                           5=Kontrollmessung                  |")
        liste.Add("|                                           6=wie 1 im Nachbarland             |")
        liste.Add("|                                           7=wie 2 im Nachbarland             |")
        liste.Add("|                                           8=Kontrollmessung im Nachbarland   |")
        liste.Add("|                                           9=Sonstige Messung                 |")
        liste.Add("|==============================================================================|")

    End Sub

    ''' <summary>
    ''' Schlüssel einer bestimmten Vermessungsstelle anzeigen
    ''' </summary>
    ''' <param name="con">Verbindung zur Access-Datenbank</param>
    ''' <param name="fehler">Fehlermeldung bei negativem Ergebnis des Aufrufes</param>
    ''' <param name="intStelle">Stelle, deren Schlüssel ausgegeben werden sollen, -1 = alle Stellen</param>
    ''' <param name="liste">Liste der Schlüsseldatei-Inhalte mit der Vermessungsstelle</param>
    ''' <param name="datei">Dateiname für die Schlüsseltextinfo-Datei</param>
    Public Sub VermessungsstellenInfo(con As System.Data.OleDb.OleDbConnection, ByRef fehler As String, intStelle As Integer, liste As List(Of String), datei As String)

        ' Same shadowing as in Headerheft: the parameter con is checked but Open() works on the
        ' field con. The data classes below all receive the parameter con.
        If con.State <> ConnectionState.Open Then
            Open()
        End If
        Dim strInhalte As String = ""
        fehler = ""

        ' The list is cleared, so the written file holds only this report; LinivSchluesseldatei,
        ' by contrast, appends to what it is given.
        liste.Clear()
        liste.Add("================================================================================")
        ' Now is turned into text by the current culture's date and time format, so the header
        ' differs between machine settings.
        liste.Add("Schlüsselzahlen einer Vermessungsstelle (Stand: " & Now & ")")
        liste.Add("================================================================================")

        ' One Try covers all sections and the file write: any exception stops the report, stores
        ' its text in fehler and skips writing, while liste keeps the lines built so far.
        Try

            liste.Add("Vermessungsstelle")

            ' stelle is first a loader; in the negative branch the For Each below reuses the same
            ' variable for each loaded element.
            Dim stelle As New ClsVermessungsstelle(con)
            ' Any negative value means all stations; the negative number itself is passed on to
            ' List as the filter.
            If intStelle < 0 Then ' alle Stellen
                stelle.List("", intStelle)
                ' Visual Basic evaluates stelle.col once before the loop starts, so assigning each
                ' element to stelle does not change the collection being walked.
                For Each stelle In stelle.col
                    ' Example: station 12 named "Nord" gives "  12 = Nord", because PadLeft(4)
                    ' right-aligns the number in four characters.
                    strInhalte = stelle.Nummer.ToString.PadLeft(4) + " = " + stelle.Bezeichnung
                    ' A fresh ClsBereich is created for each station, read by the station's area
                    ' number, and only its name is appended.
                    Dim bereich As New ClsBereich(con)
                    bereich.ReadByNummer(stelle.Bereich.Nummer)
                    strInhalte += ", " + bereich.Bezeichnung
                    liste.Add(strInhalte)
                Next
            Else
                ' The single-station branch reads by intStelle and prints intStelle itself, not
                ' the number stored in the loaded object.
                stelle.ReadByNummer(intStelle)
                Dim bereich As New ClsBereich(con)
                bereich.ReadByNummer(stelle.Bereich.Nummer)
                strInhalte = intStelle.ToString.PadLeft(4) + " = " + stelle.Bezeichnung
                strInhalte += ", " + bereich.Bezeichnung
                liste.Add(strInhalte)
            End If


            liste.Add("")
            liste.Add("Beobachter")

            Dim beob As New ClsBeobachter(con)
            ' Observers are filtered with the same intStelle as stations, so a negative value is
            ' passed through unchanged.
            beob.List("", intStelle)
            For Each beob In beob.col
                strInhalte = beob.Nummer.ToString.PadLeft(4) + " = " + beob.Bezeichnung
                liste.Add(strInhalte)
            Next


            liste.Add("")
            liste.Add("Instrument(e)")
            ' strKal and strMag are declared once outside the loop and are only appended when
            ' non-empty.
            Dim strKal As String = ""
            Dim strMag As String = ""
            Dim inst As New ClsInstrument(con)
            ' Instruments are listed with an empty text filter, -1 for the second filter and
            ' intStelle for the station; the meaning of the two False flags lies in ClsInstrument.
            inst.List("", -1, intStelle, False, False)
            For Each inst In inst.col
                ' The instrument's type is re-read by its own number so that Typ.Bezeichnung is
                ' filled before it is printed.
                inst.Typ.ReadByNummer(inst.Typ.Nummer)
                strInhalte = inst.Nummer.ToString.PadLeft(4)
                ' PadRight widens short names but never truncates, so a name longer than 8 or 32
                ' characters shifts the columns that follow.
                strInhalte += " = " + inst.Bezeichnung.PadRight(8)
                strInhalte += ", " + inst.Typ.Bezeichnung.PadRight(32)
                ' Fills the two strings through the call; whatever they hold afterwards decides
                ' whether the two extra fields are added.
                inst.ReadLastMagDatum(inst.Nummer, strKal, strMag)
                If strKal.Length > 0 Then strInhalte += ", " + strKal
                If strMag.Length > 0 Then strInhalte += ", " + strMag
                liste.Add(strInhalte)
            Next

            liste.Add("")
            liste.Add("Lattenpaar(e)")
            Dim strKDatum As String = ""
            Dim strKMag As String = ""
            Dim ltnpaar As New ClsLattenpaar(con)
            ltnpaar.List(-1, -1, intStelle)
            ' Each pair is printed as one line: pair number, then name, type and date for each of
            ' its two rods.
            For Each ltnpaar In ltnpaar.col
                ltnpaar.Latte1.ReadByNummer(ltnpaar.Latte1.Nummer)
                ltnpaar.Latte1.Typ.ReadByNummer(ltnpaar.Latte1.Typ.Nummer)
                ' The first rod's date goes into strKDatum; the second date is read by calling
                ' ReadLastKalDatum on Latte1 with Latte2's number and stored in strKMag.
                ltnpaar.Latte1.ReadLastKalDatum(ltnpaar.Latte1.Nummer, strKDatum)
                ltnpaar.Latte2.ReadByNummer(ltnpaar.Latte2.Nummer)
                ltnpaar.Latte2.Typ.ReadByNummer(ltnpaar.Latte2.Typ.Nummer)
                ltnpaar.Latte1.ReadLastKalDatum(ltnpaar.Latte2.Nummer, strKMag)
                strInhalte = ""
                ' Layout: four-digit number, then for each rod an 8-wide name, a 32-wide type name
                ' and a 10-wide date, separated by ", ".
                strInhalte += ltnpaar.Nummer.ToString.PadLeft(4)
                strInhalte += " = " + ltnpaar.Latte1.Bezeichnung.ToString.PadRight(8)
                strInhalte += ", " + ltnpaar.Latte1.Typ.Bezeichnung.PadRight(32)
                strInhalte += ", " + strKDatum.PadRight(10)
                strInhalte += ", " + ltnpaar.Latte2.Bezeichnung.PadRight(8)
                strInhalte += ", " + ltnpaar.Latte2.Typ.Bezeichnung.PadRight(32)
                strInhalte += ", " + strKMag.PadRight(10)
                liste.Add(strInhalte)
            Next

            ' Every line, including the last, is followed by vbNewLine, and File.WriteAllText
            ' creates or overwrites datei and writes UTF-8, which keeps characters such as ü and ß
            ' intact.
            strInhalte = ""
            For Each a In liste
                strInhalte += a + vbNewLine
            Next
            File.WriteAllText(datei, strInhalte)

        Catch ex As Exception
            fehler = ex.ToString
        End Try

    End Sub


    ''' <summary>
    ''' Calling OleDbConnection.Open on a connection that is already open throws, which this returns
    ''' as istFehlerDB; that is why callers only call Open after checking the state.
    ''' </summary>
    Public Function Open() As Integer
        Try
            con.Open()
            ' Reached only when Open did not throw; a state other than Open is reported separately
            ' as istFehlerDBOpen.
            If con.State <> ConnectionState.Open Then
                fehler = "Datenbank konnte nicht geöffnet werden"
                Return istFehlerDBOpen
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return istFehlerDB
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Closes the field con; closing an already closed OleDbConnection does nothing.
    ''' </summary>
    Public Sub Close()
        con.Close()
    End Sub
    ''' <summary>
    ''' Returns version_struktur from the first row of tabInfo, 0 when the table has no rows, and -1
    ''' when anything throws.
    ''' </summary>
    Public Function DB_Version() As Integer
        Try
            ' Open's result is ignored; if opening fails, ExecuteReader throws and the Catch
            ' returns -1.
            If con.State <> ConnectionState.Open Then
                Open()
            End If
            Dim strSQL As String
            strSQL = "SELECT * FROM tabInfo"
            Dim reader As OleDbDataReader = New OleDbCommand With {
                .Connection = con,
                .CommandText = strSQL
            }.ExecuteReader()
            ' Only the first row counts; more rows in tabInfo are ignored.
            If reader.HasRows Then
                reader.Read()
                ' CInt throws on a NULL or non-numeric value, which leads to -1 through the Catch.
                Dim version As Integer = CInt(reader("version_struktur")) ' für die DB
                ' On success the connection stays open; only the no-row and error paths call
                ' Close.
                reader.Close()
                Return version
            Else
                reader.Close()
                Close()
                Return 0
            End If
        Catch ex As Exception
            Close()
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' das erste freie Bit einer Tabelle mit einer Datei ausdrucken
    ''' </summary>
    ''' <param name="con">Verbindung zur Access-Datenbank</param>
    ''' <param name="tabelle">Tabelle, die betroffen ist</param>
    ''' <param name="max">Anzahl Bits in der Tabelle</param>
    ''' <returns>Bit-Nummer vom ersten freien Bit</returns>
    ''' <remarks>Von Tabelle bool[] an Stelle x ist false, daher wird diese Nummer zurückgegeben</remarks>
    Public Function NextNummer(con As OleDbConnection, tabelle As String, max As Integer, ByRef fehler As String) As Integer
        ' Returns the smallest number from 0 to max that does not occur in the column nummer of
        ' the named table, -2 with a message when all are taken, and istFehlerDB on any exception.
        Dim ret As Integer = istFehlerDBOpen
        Try
            ' The parameter con is checked and used for the query, but Open() opens the field con;
            ' Open's error goes to the field fehler, not the ByRef parameter.
            If con.State <> ConnectionState.Open Then
                Open()
            End If
            Dim strSQL As String
            ' The table name is bracket-quoted and any "]" in it is doubled, so "a]b" becomes
            ' "[a]]b]" and cannot end the bracket early.
            strSQL = "SELECT * FROM [" + tabelle.Replace("]", "]]") + "] ORDER BY nummer"
            Dim cmd As OleDbCommand = New OleDbCommand With {
                .Connection = con,
                .CommandText = strSQL
            }
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            ' belegten Nummern-Bereich ermitteln, dieser Bereich ist reserviert. Es darf keine
            ' Bohrung geben!!!
            Dim bool(max) As Boolean
            ' bool(max) has max+1 slots, 0 to max. A nummer above max or below 0 raises
            ' IndexOutOfRangeException, and a NULL nummer makes CInt throw; the inner Catch
            ' releases reader and command and rethrows, so the outer Catch returns istFehlerDB.
            Try
                Do While reader.Read
                    ' Duplicate numbers just set the same slot again, and the ORDER BY does not
                    ' affect the result because only membership is recorded.
                    bool(CInt(reader("nummer"))) = True
                Loop
            Catch
                reader.Close()
                reader.Dispose()
                cmd.Dispose()
                Throw
            End Try
            ' Tabelle von unten abarbeiten und das erste nicht gesetzte bit zurückgeben
            For i As Integer = 0 To max Step 1
                If bool(i) = False Then
                    reader.Close()
                    reader.Dispose()
                    cmd.Dispose()
                    Return i
                End If
            Next
            ' Hier ist die Funktion eigentlich fertig. Das heißt aber, dass die Nummer nicht vergeben wurde
            reader.Close()
            reader.Dispose()
            cmd.Dispose()
            fehler = "Keine Schlüsselnummer frei."
            ' Every slot from 0 to max is taken, so no free number exists in the range.
            Return -2
        Catch ex As Exception
            fehler = ex.ToString
            Return istFehlerDB
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Linivschlüsseldatei erzeugen als Text
    ''' </summary>
    ''' <param name="con">Verbindung zur Access-Datenbank</param>
    ''' <param name="fehler">Fehlermeldung bei negativem Ergebnis des Aufrufes</param>
    ''' <param name="intStelle">Stelle, für die diese Liniv-Datei gelten soll oder -1 für alle Stellen</param>
    ''' <param name="liste">Liste</param>
    ''' <param name="ldatei">Dateiname für die Liniv-Datei</param>
    ''' <remarks>Gemäß 24-11-12 Dokument Anordnung N3_Schlüsseldatei_für_LinivPROzess.doc</remarks>
    Public Function LinivSchluesseldatei(con As System.Data.OleDb.OleDbConnection, ByRef fehler As String, intStelle As Integer, liste As List(Of String), Optional ldatei As String = "") As Integer

        ' Keeps the key file from overwriting the database. Visual Basic's = treats Nothing and ""
        ' as equal, so after Connect was given a missing file (Datei is Nothing), the default
        ' empty ldatei also stops here with -1.
        If ldatei = Datei Then
            fehler = "Zieldatei = Datenbankdatei. Abbruch."
            Return -1
        End If

        ' Same shadowing as elsewhere: the parameter con is checked, Open() opens the field con,
        ' and all data classes get the parameter con.
        If con.State <> ConnectionState.Open Then
            Open()
        End If
        Dim strInhalte As String = ""

        ' liste is not cleared, so lines already in it end up at the top of the written file; the
        ' first added line is a star line with the current time.
        liste.Add("* " & Now() & " ß")

        ' The 22 sections below all follow one pattern: list the records, re-read each by number,
        ' print a fixed-width line when the read returns 0 and the numbers fit their columns,
        ' print a "*... = Fehler" line when the read fails, and end the section with " -99".
        Dim stelle As New ClsVermessungsstelle(con)
        If intStelle < 0 Then ' alle Stellen
            stelle.List("", -1)
            For Each stelle In stelle.col
                ' Each listed station is read again by its own number, so the printed name and
                ' area come from this second read.
                If stelle.ReadByNummer(stelle.Nummer) = 0 Then
                    ' Numbers outside 0 to 9999 would not fit the four-character columns; such a
                    ' record is skipped without any line, unlike a failed read.
                    If stelle.Nummer >= 0 And stelle.Nummer <= 9999 And stelle.Bereich.Nummer >= 0 And stelle.Bereich.Nummer <= 9999 Then
                        ' Example: station 12 "Nord" in area 3 gives "  12 ", the name padded to
                        ' 32, a space and "   3", 42 characters in all when the name fits.
                        strInhalte = stelle.Nummer.ToString.PadLeft(4) + Space(1) + stelle.Bezeichnung.PadRight(32) + Space(1) + stelle.Bereich.Nummer.ToString.PadLeft(4)
                        liste.Add(strInhalte)
                    End If
                Else
                    ' A failed read gives a line such as "*  12 = Fehler", whose leading star sets
                    ' it apart from data lines.
                    strInhalte = "*" + stelle.Nummer.ToString.PadLeft(4) + " = Fehler"
                    liste.Add(strInhalte)
                End If
            Next
        Else
            If stelle.ReadByNummer(intStelle) = 0 Then
                If stelle.Nummer >= 0 And stelle.Nummer <= 9999 And stelle.Bereich.Nummer >= 0 And stelle.Bereich.Nummer <= 9999 Then
                    strInhalte = stelle.Nummer.ToString.PadLeft(4) + Space(1) + stelle.Bezeichnung.PadRight(32) + Space(1) + stelle.Bereich.Nummer.ToString.PadLeft(4)
                    liste.Add(strInhalte)
                End If
            Else
                ' In the single-station branch the number is not padded, so the line reads "*12 =
                ' Fehler".
                strInhalte = "*" + stelle.Nummer.ToString + " = Fehler"
                liste.Add(strInhalte)
            End If
        End If

        ' " -99" closes each section, so a reader of the file can find section ends by this line
        ' alone.
        liste.Add(" -99")

        Dim beob As New ClsBeobachter(con)
        ' Observers use the same intStelle filter as the stations above.
        beob.List("", intStelle)
        For Each beob In beob.col
            If beob.ReadByNummer(beob.Nummer) = 0 Then
                If beob.Nummer >= 0 And beob.Nummer <= 9999 And beob.Vermessungsstelle.Nummer >= 0 And beob.Vermessungsstelle.Nummer <= 9999 Then
                    ' Observer lines: four-digit number, name padded to 25, then the four-digit
                    ' station number.
                    strInhalte = beob.Nummer.ToString.PadLeft(4) + Space(1) + beob.Bezeichnung.PadRight(25) + Space(1) + beob.Vermessungsstelle.Nummer.ToString.PadLeft(4)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + beob.Nummer.ToString + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")

        ' Instrument types are not filtered by station and are limited to two-digit numbers 0 to
        ' 99, though the number is still padded to four characters.
        Dim mdpTyp As New ClsInstrumententyp(con)
        mdpTyp.List("")
        For Each mdpTyp In mdpTyp.col
            If mdpTyp.ReadByNummer(mdpTyp.Nummer) = 0 Then
                If mdpTyp.Nummer >= 0 And mdpTyp.Nummer <= 99 Then
                    strInhalte = mdpTyp.Nummer.ToString.PadLeft(4) + Space(1) + mdpTyp.Bezeichnung.PadRight(32)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + mdpTyp.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next

        liste.Add(" -99")

        ' Rod types follow the same layout and 0 to 99 range as instrument types.
        Dim lattenTyp As New ClsLattentyp(con)
        lattenTyp.List("")
        For Each lattenTyp In lattenTyp.col
            If lattenTyp.ReadByNummer(lattenTyp.Nummer) = 0 Then
                If lattenTyp.Nummer >= 0 And lattenTyp.Nummer <= 99 Then
                    strInhalte = lattenTyp.Nummer.ToString.PadLeft(4) + Space(1) + lattenTyp.Bezeichnung.PadRight(32)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + lattenTyp.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim abFolge As New ClsAblesefolge(con)
        abFolge.List("")
        For Each abFolge In abFolge.col
            If abFolge.ReadByNummer(abFolge.Nummer) = 0 Then
                If abFolge.Nummer >= 0 And abFolge.Nummer <= 9 Then
                    ' Example: sequence 4 named "RVVR" with Liniv value 3 gives "   4", eight
                    ' spaces, "RVVR" padded to 9, six spaces and " 3".
                    strInhalte = abFolge.Nummer.ToString.PadLeft(4) + Space(8) + abFolge.Bezeichnung.PadRight(9) + Space(6) + abFolge.Liniv.ToString.PadLeft(2)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + abFolge.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")

        ' Instruments are filtered by intStelle with the same arguments as in
        ' VermessungsstellenInfo.
        Dim instr As New ClsInstrument(con)
        instr.List("", -1, intStelle, False, False)
        For Each instr In instr.col
            If instr.ReadByNummer(instr.Nummer) = 0 Then
                ' The instrument number, its type number (0 to 99) and its station number (0 to
                ' 9999) must all fit their columns, otherwise the instrument is left out.
                If instr.Nummer >= 0 And instr.Nummer <= 9999 And instr.Typ.Nummer >= 0 And instr.Typ.Nummer <= 99 And instr.Vermessungsstelle.Nummer >= 0 And instr.Vermessungsstelle.Nummer <= 9999 Then
                    ' Unlike the report, the name is right-aligned with PadLeft(8), and only the
                    ' type number is printed, not the type name.
                    strInhalte = instr.Nummer.ToString.PadLeft(4) + Space(1) + instr.Bezeichnung.PadLeft(8) + Space(1) + instr.Typ.Nummer.ToString.PadLeft(2) + Space(8) + instr.Vermessungsstelle.Nummer.ToString.PadLeft(4)
                    liste.Add(strInhalte)
                End If
            Else
                ' For instruments the error line carries the object's own fehler text instead of
                ' the word Fehler.
                strInhalte = "*" + instr.Nummer.ToString.PadLeft(4) + " = " + instr.fehler
                liste.Add(strInhalte)
            End If
        Next

        liste.Add(" -99")


        Dim lattenPaar As New ClsLattenpaar(con)
        lattenPaar.List(-1, -1, intStelle)
        For Each lattenPaar In lattenPaar.col
            If lattenPaar.ReadByNummer(lattenPaar.Nummer) = 0 Then
                ' The type numbers checked here come from the pair's ReadByNummer; the rods
                ' themselves are only re-read afterwards, for their names.
                If lattenPaar.Nummer >= 0 And lattenPaar.Nummer <= 9999 And lattenPaar.Latte1.Typ.Nummer >= 0 And lattenPaar.Latte1.Typ.Nummer <= 99 And lattenPaar.Latte2.Typ.Nummer >= 0 And lattenPaar.Latte2.Typ.Nummer <= 99 And lattenPaar.Vermessungsstelle.Nummer >= 0 And lattenPaar.Vermessungsstelle.Nummer <= 9999 Then
                    lattenPaar.Latte1.ReadByNummer(lattenPaar.Latte1.Nummer)
                    lattenPaar.Latte2.ReadByNummer(lattenPaar.Latte2.Nummer)
                    ' Layout: pair number, then rod 1 name (right-aligned, 8) and type (2), nine
                    ' spaces, rod 2 name and type, eight spaces, and the four-digit station
                    ' number.
                    strInhalte = lattenPaar.Nummer.ToString.PadLeft(4) + Space(1) _
                        + lattenPaar.Latte1.Bezeichnung.ToString.PadLeft(8) + Space(1) _
                        + lattenPaar.Latte1.Typ.Nummer.ToString.PadLeft(2) + Space(9) _
                        + lattenPaar.Latte2.Bezeichnung.ToString.PadLeft(8) + Space(1) _
                        + lattenPaar.Latte2.Typ.Nummer.ToString.PadLeft(2) + Space(8) _
                        + lattenPaar.Vermessungsstelle.Nummer.ToString.PadLeft(4)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + lattenPaar.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim messArt As New ClsMessart(con)
        messArt.List("")
        For Each messArt In messArt.col
            If messArt.ReadByNummer(messArt.Nummer) = 0 Then
                If messArt.Nummer >= 0 And messArt.Nummer <= 9 Then
                    ' One-digit tables print three spaces, the digit and the name, so code 3
                    ' "schwach" becomes "   3 schwach" padded; the name width is 40 here and 32 in
                    ' some of the tables below.
                    strInhalte = Space(3) + messArt.Nummer.ToString.PadLeft(1) + Space(1) + messArt.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + messArt.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next

        liste.Add(" -99")


        Dim besonderheit As New ClsBesonderheit(con)
        besonderheit.List("")
        For Each besonderheit In besonderheit.col
            If besonderheit.ReadByNummer(besonderheit.Nummer) = 0 Then
                If besonderheit.Nummer >= 0 And besonderheit.Nummer <= 9 Then
                    ' Same one-digit layout with names padded to 32.
                    strInhalte = Space(3) + besonderheit.Nummer.ToString.PadLeft(1) + Space(1) + besonderheit.Bezeichnung.PadRight(32)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + besonderheit.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next

        liste.Add(" -99")


        Dim punkt As New ClsPunktart(con)
        punkt.List("")
        For Each punkt In punkt.col
            If punkt.ReadByNummer(punkt.Nummer) = 0 Then
                If punkt.Nummer >= 0 And punkt.Nummer <= 9 Then
                    strInhalte = Space(3) + punkt.Nummer.ToString.PadLeft(1) + Space(1) + punkt.Bezeichnung.PadRight(32)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + punkt.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim wind As New ClsWind(con)
        wind.List("")
        For Each wind In wind.col
            If wind.ReadByNummer(wind.Nummer) = 0 Then
                If wind.Nummer >= 0 And wind.Nummer <= 9 Then
                    strInhalte = Space(3) + wind.Nummer.ToString.PadLeft(1) + Space(1) + wind.Bezeichnung.PadRight(32)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + wind.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")

        Dim feucht As New ClsLuftfeuchte(con)
        feucht.List("")
        For Each feucht In feucht.col
            If feucht.ReadByNummer(feucht.Nummer) = 0 Then
                If feucht.Nummer >= 0 And feucht.Nummer <= 9 Then
                    ' Same one-digit layout with names padded to 40; the check to 9 keeps the
                    ' digit in its single column.
                    strInhalte = Space(3) + feucht.Nummer.ToString.PadLeft(1) + Space(1) + feucht.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + feucht.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim verkehr As New ClsVerkehr(con)
        verkehr.List("")
        For Each verkehr In verkehr.col
            If verkehr.ReadByNummer(verkehr.Nummer) = 0 Then
                If verkehr.Nummer >= 0 And verkehr.Nummer <= 9 Then
                    strInhalte = Space(3) + verkehr.Nummer.ToString.PadLeft(1) + Space(1) + verkehr.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + verkehr.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim boden As New ClsBoden(con)
        boden.List("")
        For Each boden In boden.col
            If boden.ReadByNummer(boden.Nummer) = 0 Then
                If boden.Nummer >= 0 And boden.Nummer <= 9 Then
                    strInhalte = Space(3) + boden.Nummer.ToString.PadLeft(1) + Space(1) + boden.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + boden.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim unterSatz As New ClsLattenuntersatz(con)
        unterSatz.List("")
        For Each unterSatz In unterSatz.col
            If unterSatz.ReadByNummer(unterSatz.Nummer) = 0 Then
                If unterSatz.Nummer >= 0 And unterSatz.Nummer <= 9 Then
                    strInhalte = Space(3) + unterSatz.Nummer.ToString.PadLeft(1) + Space(1) + unterSatz.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + unterSatz.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim ordnung As New ClsOrdnung(con)
        ordnung.List("")
        For Each ordnung In ordnung.col
            If ordnung.ReadByNummer(ordnung.Nummer) = 0 Then
                If ordnung.Nummer >= 0 And ordnung.Nummer <= 9 Then
                    strInhalte = Space(3) + ordnung.Nummer.ToString.PadLeft(1) + Space(1) + ordnung.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + ordnung.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")

        Dim fehlGrenze As New ClsFehlergrenze(con)
        fehlGrenze.List("")
        For Each fehlGrenze In fehlGrenze.col
            If fehlGrenze.ReadByNummer(fehlGrenze.Nummer) = 0 Then
                If fehlGrenze.Nummer >= 0 And fehlGrenze.Nummer <= 9 Then
                    strInhalte = Space(3) + fehlGrenze.Nummer.ToString.PadLeft(1) + Space(1) + fehlGrenze.Bezeichnung.PadRight(40)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + fehlGrenze.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim messRichtung As New ClsMessrichtung(con)
        messRichtung.List("")
        For Each messRichtung In messRichtung.col
            If messRichtung.ReadByNummer(messRichtung.Nummer) = 0 Then
                If messRichtung.Nummer >= 0 And messRichtung.Nummer <= 99 Then
                    ' Two-digit codes get two spaces plus PadLeft(2), so 5 gives "   5" and 12
                    ' gives "  12", both four characters wide, followed by the name padded to 75.
                    strInhalte = Space(2) + messRichtung.Nummer.ToString.PadLeft(2) + Space(1) + messRichtung.Bezeichnung.PadRight(75)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + messRichtung.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim ltnStandPunkt As New ClsLattenstandpunkt(con)
        ltnStandPunkt.List("")
        For Each ltnStandPunkt In ltnStandPunkt.col
            If ltnStandPunkt.ReadByNummer(ltnStandPunkt.Nummer) = 0 Then
                If ltnStandPunkt.Nummer >= 0 And ltnStandPunkt.Nummer <= 9 Then
                    ' One-digit rod standpoint codes with names padded to 71.
                    strInhalte = Space(3) + ltnStandPunkt.Nummer.ToString.PadLeft(1) + Space(1) + ltnStandPunkt.Bezeichnung.PadRight(71)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + ltnStandPunkt.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next


        liste.Add(" -99")


        Dim bedeck As New ClsBedeckung(con)
        bedeck.List("")
        For Each bedeck In bedeck.col
            If bedeck.ReadByNummer(bedeck.Nummer) = 0 Then
                If bedeck.Nummer >= 0 And bedeck.Nummer <= 99 Then
                    ' Coverage codes allow 0 to 99 and use the same two-digit layout as the
                    ' measuring directions.
                    strInhalte = Space(2) + bedeck.Nummer.ToString.PadLeft(2) + Space(1) + bedeck.Bezeichnung.PadRight(75)
                    liste.Add(strInhalte)
                End If
            Else
                strInhalte = "*" + bedeck.Nummer.ToString.PadLeft(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next

        liste.Add(" -99")

        ' A single record is read by whatever number a new ClsLattentemperatur holds, without
        ' List; if the read fails, no error line is written and only the separator follows.
        Dim temp As New ClsLattentemperatur(con)
        If temp.ReadByNummer(temp.Nummer) = 0 Then
            strInhalte = Space(3) + temp.Nummer.ToString.PadLeft(1) + Space(1)
            ' The flag is written as the digit 1 for True and 0 for False.
            If temp.Gradregel = True Then
                strInhalte += "1"
            Else
                strInhalte += "0"
            End If
            ' Min and Max are each right-aligned in two characters; longer values widen the line.
            strInhalte += Space(1) + temp.Min.ToString.PadLeft(2) + Space(1) + temp.Max.ToString.PadLeft(2)
            liste.Add(strInhalte)
        End If

        liste.Add(" -99")

        Dim ltnMerkmal As New ClsLattenmerkmal(con)
        ltnMerkmal.List("")
        For Each ltnMerkmal In ltnMerkmal.col
            If ltnMerkmal.ReadByNummer(ltnMerkmal.Nummer) = 0 Then
                If ltnMerkmal.Nummer >= 0 And ltnMerkmal.Nummer <= 9 Then
                    ' Rod features: four-digit number, name padded to 20, four spaces, the
                    ' constant padded to 8, two spaces and the unit padded to 3.
                    strInhalte = ltnMerkmal.Nummer.ToString.PadLeft(4) + Space(1) _
                        + ltnMerkmal.Bezeichnung.PadRight(20) + Space(4) _
                        + ltnMerkmal.Konstante.PadRight(8) + Space(2) _
                        + ltnMerkmal.Einheit.ToString.PadRight(3)
                    liste.Add(strInhalte)
                End If
            Else
                ' Here the number is left-aligned with PadRight(4), so feature 3 gives "*3    =
                ' Fehler".
                strInhalte = "*" + ltnMerkmal.Nummer.ToString.PadRight(4) + " = Fehler"
                liste.Add(strInhalte)
            End If
        Next

        liste.Add(" -99")

        ' All lines are joined with vbNewLine, including any lines the caller already had in
        ' liste.
        strInhalte = ""
        For Each a In liste
            strInhalte += a + vbNewLine
        Next
        ' Without a file name the result exists only in liste; with one, File.WriteAllText creates
        ' or overwrites that file.
        If ldatei.Length > 0 Then
            File.WriteAllText(ldatei, strInhalte)
        End If

        ' After the guard the result is 0 even when error lines were written; the method has no
        ' Try, so database exceptions reach the caller instead of being turned into a code.
        Return 0

    End Function

End Class
