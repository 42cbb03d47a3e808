Imports System.Data
Imports System.Data.OleDb

Imports PelroRix


Public Module modNivLattenDB

    ''' <summary>
    ''' Aktuelle Struktur, Feature
    ''' </summary>
    Public Const DBVERSION As String = "2"

    ''' <summary>
    ''' Im Registry wurde keine Version gefunden
    ''' </summary>
    Public Const DBNOVERSIONFOUND As String = "Keine Version" ' und TeilDBVersion.Unknown

    ''' <summary>
    ''' Provider für die OleDb-Verbindung
    ''' </summary>
    Public Const DBPROVIDER As String = "Microsoft.ACE.OLEDB.12.0"

    ''' <summary>
    ''' Universalstring für Sql und Anzeige [alle]
    ''' </summary>
    ''' <remarks>Verbindung von SQLWHERE</remarks>
    Public Const ALLE As String = "[alle]"

    ''' <summary>
    ''' kein key, Key
    ''' </summary>
    Public Const KEY_NOEINTRAG As Integer = -1
    Public Const KEY_NOKEY As Integer = -1

    ''' <summary>
    ''' Sql filtert nicht auf den Key z.B. wenn die Lattenart bei allen Lattenarten gewählt wird
    ''' </summary>
    Public Const KEY_NOFILTER As Integer = -2
    Public Const KEY_ALLE As Integer = -3
    Public Const KEY_NOTFOUND As Integer = -4
    Public Const KEY_ERR As Integer = -5

    Public EDITSTATUS_NEW As Integer = &H0
    Public EDITSTATUS_OLD As Integer = &H1
    Public EDITSTATUS_CHG As Integer = &H2
    Public EDITSTATUS_NEWIMPAUF As Integer = &H3
    Public EDITSTATUS_DEL As Integer = &H4

    ''' <summary>
    ''' Sonstige Stelle
    ''' </summary>
    Public Const KEY_SONSTIGESTELLE As Integer = 8888
    ''' <summary>
    ''' Daten, Labor, Kal.schein, Messung, Spur, Kalstelle....
    ''' </summary>
    Public Const AKT_OLD As String = "o" 'unveraendert
    Public Const AKT_CHANGE As String = "c"
    Public Const AKT_NEW As String = "n"
    Public Const AKT_DELETE As String = "d"
    ''' <summary>
    ''' Latte: Verwendung in einer Messung ja nein
    ''' </summary>
    Public Const USED_NO As Integer = 0
    Public Const USED_YES As Integer = 1
    Public Const USED_BER As Integer = 2


    ''' <summary>
    ''' Teilungskurztexte
    ''' </summary>
    Public Const TEILUNG_EINZEL As String = "e"
    Public Const TEILUNG_GROSS As String = "g"
    Public Const TEILUNG_KLEIN As String = "k"
    Public Const TEILUNG_LS_EINZEL As String = "einzeln"
    Public Const TEILUNG_LS_GROSS As String = "groß"
    Public Const TEILUNG_LS_KLEIN As String = "klein"

    Public Const KEINEANGABE As String = "Keine Angabe"

    Public Const GRPTEILUNG_EINZELNE As Integer = 1

#Region "Strukturkonstanten"
    Public Const TAB_MAGS As String = "TabMagnetfeldmessungen"
    Public Const TAB_LABOR As String = "TabLabor"
    Public Const TAB_INSTR As String = "tabInstrument"
    Public Const TAB_INSTRTYP As String = "tabInstrumententyp"
    Public Const TAB_LATTEN As String = "tabLatte"
    Public Const TAB_HERSTELLER As String = "tabLattenhersteller"
    Public Const TAB_LATTENTYPEN As String = "tabLattentyp"
    Public Const TAB_VERMSTELLEN As String = "tabVermessungsstelle"
    Public Const TAB_PAARE As String = "tabLattenpaar"
    Public Const ALIAS_TAB_LATTEN_LATTE1 As String = "TabLatten_1"
    Public Const ALIAS_TAB_LATTEN_LATTE2 As String = "TabLatten_2"

    Public Const TAB_TEILUNGSINTERVALLE As String = "TabTeilungsintervalle"
    Public Const TAB_KALSTEIL As String = "TabKalsTeilungen"
    Public Const TAB_KALSLATTE As String = "TabKalsLatten"
    Public Const TAB_LAENGEN As String = "TabLaengen"
    Public Const TAB_KOEFFBER As String = "TabKoeffBer"
    Public Const TAB_SPUREN As String = "TabSpuren"
    Public Const TAB_STRICHVERB As String = "TabStrichVerb"

    ''' <summary>
    ''' Version und Datensatzname
    ''' </summary>
    Public Const TAB_VERSION As String = "tabInfo" 'In der ersten Zeile steht die Version, in der zweiten Datensatzname

    'Spaltennamen
    Public Const FLD_LATTEN_KEY As String = "nummer" 'Key
    Public Const FLD_LATTEN_NR As String = "bezeichnung"
    Public Const FLD_LATTEN_KEYTYP As String = "NR_Lattentyp"
    Public Const FLD_LATTEN_KEYEIGENTUEMER As String = "NR_Vermessungsstelle"
    Public Const FLD_LATTEN_BEM As String = "bemerkung"

    Public Const FLD_LATTENTYPEN_KEY As String = "nummer" 'Key
    Public Const FLD_LATTENTYPEN_BEZ As String = "bezeichnung"
    Public Const FLD_LATTENTYPEN_KEYHERSTELLER As String = "NR_hersteller"
    Public Const FLD_LATTENTYPEN_KEYCCDARTLATTE As String = "CCDArtLatte"
    Public Const FLD_LATTENTYPEN_KEYCCDARTTEILUNG As String = "CCDArtTeilung"
    Public Const FLD_LATTENTYPEN_ISANALOG As String = "isAnalog"
    Public Const FLD_LATTENTYPEN_ISKLGR As String = "isKlGr"

    Public Const FLD_STELLEN_KEY As String = "Nummer" ' wird mit wenig Daten verwendet
    Public Const FLD_STELLEN_NAME As String = "Bezeichnung"
    Public Const FLD_STELLEN_BEREICH As String = "NR_Bereich"

    Public Const FLD_HERSTELLER_KEY As String = "nummer" 'key wird bei wenig Daten verwendet
    Public Const FLD_HERSTELLER_BEZ As String = "bezeichnung"
    Public Const FLD_PAARE_KEY As String = "nummer" 'Key
    Public Const FLD_PAARE_KEYLATTE1 As String = "NR_latte1"
    Public Const FLD_PAARE_KEYLATTE2 As String = "NR_latte2"
    Public Const FLD_TEILUNGSINTERVALLE_KEY As String = "Key" 'Felder KalsTeilungen
    Public Const FLD_TEILUNGSINTERVALLE_BEZ As String = "Intervall"
    'Felder KalsLatte
    Public Const FLD_KALLATTE_KEY As String = "KeyKallatte" 'key wenn nur eine Kalslatte geladen wird, damit die Felder anders heißen
    Public Const FLD_KALLATTE_KEY2 As String = "KeyKalLatte"
    Public Const FLD_KALLATTE_KEYLATTE As String = "KeyLatte"
    Public Const FLD_KALLATTE_KEYKAL As String = "KeyKal"
    Public Const FLD_KALLATTE_KEYKAL2 As String = "KeyKal2"
    Public Const FLD_KALLATTE_KOEFFART As String = "KoeffArt"
    Public Const FLD_KALLATTE_KOEFFWERT As String = "KoeffWert"
    Public Const FLD_KALLATTE_DATUM As String = "Datum"
    Public Const FLD_KALLATTE_EICHSTELLE As String = "Eichstelle"

    'Felder Kalsteil
    Public Const FLD_KALTEIL_KEY As String = "KeyKalTeilung"
    Public Const FLD_KALTEIL_KEYLATTE As String = "KeyLatte"
    Public Const FLD_KALTEIL_DATUM As String = "Datum"
    Public Const FLD_KALTEIL_LATTENMETER As String = "Lattenmeter"
    Public Const FLD_KALTEIL_DLATTENMETER As String = "DLattenmeter"
    Public Const FLD_KALTEIL_SIGMALATTENMETER As String = "SigmaLattenmeter"
    Public Const FLD_KALTEIL_TEMP As String = "Temp"
    Public Const FLD_KALTEIL_DTEMP As String = "DTemp"
    Public Const FLD_KALTEIL_TEILUNG As String = "ArtTeilung"
    Public Const FLD_KALTEIL_NULLPUNKTSFEHLER As String = "Nullpunktsfehler"
    Public Const FLD_KALTEIL_SIGMANULLPUNKTSFEHLER As String = "SigmaNullpunktsfehler"
    Public Const FLD_KALTEIL_STRICHNRFIRST As String = "StrichNrFirst"
    Public Const FLD_KALTEIL_STRICHNRLAST As String = "StrichNrLast"


    ''' <summary>
    ''' Felder aus Spuren
    ''' </summary>
    Public Const FLD_SPUREN_KEY As String = "KeySpur"
    Public Const FLD_SPUREN_KEY2 As String = "KeySpur"
    Public Const FLD_SPUREN_NR As String = "Nr"
    Public Const FLD_SPUREN_LATTENMETER As String = "Lattenmeter"
    Public Const FLD_SPUREN_SIGMA As String = "Sigma"
    Public Const FLD_SPUREN_KEYKAL As String = "KeyKal"

    ''' <summary>
    ''' Felder aus Strichverb
    ''' </summary>
    Public Const FLD_STRICHVERB_KEY As String = "KeyStrichVerb"
    Public Const FLD_STRICHVERB_KEY2 As String = "KeyStrichVerb"
    Public Const FLD_STRICHVERB_VERB As String = "Verb"
    Public Const FLD_STRICHVERB_KEYKAL As String = "KeyKal"
    Public Const FLD_STRICHVERB_NR As String = "Strichnummer"

    'Felder für Magnetfeldmessungen
    Public Const FLD_MAG_KEY As String = "Nummer"
    Public Const FLD_MAG_KEYINSTR As String = "NR_Instrument"
    Public Const FLD_MAG_KEYLABOR As String = "NR_Labor"
    Public Const FLD_MAG_DATUM As String = "Datum"
    Public Const FLD_MAG_ARTFELD As String = "FeldArt"
    Public Const FLD_MAG_RESULT As String = "Ergebnis"
    Public Const FLD_MAG_ABLAGE As String = "Ablage"
    Public Const FLD_MAG_DALPHA As String = "Standardabweichung"
    Public Const FLD_MAG_BEMERKUNG As String = "Bemerkung"

    Public Const FLD_INSTR_KEY As String = "nummer"
    Public Const FLD_INSTR_BEZ As String = "bezeichnung"
    Public Const FLD_INSTR_KEYTYP As String = "NR_Instrumententyp"
    Public Const FLD_INSTRTYP_KEY As String = "nummer"
    Public Const FLD_INSTRTYP_BEZ As String = "bezeichnung"

    'Feld aus Info
    Public Const FLD_VERSION_STAND As String = "Version_Struktur"

#End Region

#Region "Sonstiges"

    'Startzeile in der Datenbank, in der die erste Aktion reingeschrieben wird
    Public Const DB_STARTZEILE As Integer = 1

    Public Const FLD_LAB_KEY As String = "Nummer"
    Public Const FLD_LAB_BEZ As String = "Bezeichnung"

#End Region

    'Maximale Längen in den Datenbanken (werden in den Formularen begrenz)
    Public Const LFLD_INSTR_BEZ As Integer = 8
    Public Const LFLD_STELLE_BEZ As Integer = 32
    Public Const LFLD_TYP_BEZ As Integer = 32
    Public Const LFLD_LATTE_BEZ As Integer = 8

#Region "Hilfsfunktionen DB-Format"


    ''' <summary>
    ''' Keine Nullstringkonvention, liefert bei Nothing einen Leerstring
    ''' </summary>
    Public Function NulltoStr(str As Object) As String
        Try
            Return CStr(str)
        Catch
            Return ""
        End Try
    End Function

    Public Function NulltoBool(str As Object) As Boolean
        Try
            Return CBool(str)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Liefert bei NullKey -1 bei Stringform, Haus,Aktionsart, Schlüsselart das
    ''' Kennzeichen für kein key
    ''' </summary>
    ''' <paramname="str">Wert von 1 .. x, der gewandelt werden soll</paramname>
    Public Function NulltoKey(str As Object) As Integer
        Try
            Return CInt(str)
        Catch
            Return KEY_NOEINTRAG
        End Try
    End Function

    ''' <summary>
    ''' Ermittlung der Einträge einer bestimmten Zeile ( Strings aus Datenbank müssen gewandelt werden)
    ''' </summary>
    ''' <param name="Tb">Tabellenname</param>
    ''' <param name="Feld">Feld, über das selektiert wird z.B. ID, Key</param>
    ''' <param name="wert">Wert z.B. der Key 1</param>
    ''' <param name="rRow">Ergebnis</param>
    ''' <returns>Fehler, Nothing bei keinem Fehler</returns>
    Public Function TabZeileToRow(ByVal Tb As String, ByVal Feld As String, ByVal wert As String, ByRef rRow As DataRow,
                                  ByVal rConn As OleDbConnection) As PelroRix.clsErrCol
        Dim SQL As String = ""
        Try
            SQL = "SELECT * FROM " & Tb & " WHERE " & Feld & "=" & wert & ";"
            Dim rAdapter As New OleDbDataAdapter(SQL, rConn)
            Dim RDS As New DataSet
            rAdapter.Fill(RDS, "tmpTab")
            Dim rTab As DataTable = RDS.Tables("tmpTab")
            rRow = rTab.Rows.Item(0)

        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Ermitteln des letzten Key einer Tabelle
    ''' </summary>
    ''' <param name="pConn">Datenbankverbindung</param>
    ''' <param name="StrTab">Tabelle z.B. tabLabor</param>
    ''' <param name="StrField">Field mit Begriff siehe Konstanten z.B. vermstellenKey = "Nummer"</param>
    ''' <returns>letzte nummer aus der DB</returns>
    Public Function GetMaxStrValue(ByRef pConn As OleDbConnection, StrTab As String, StrField As String) As String
        Dim strCmd As String
        Dim rds As DataSet
        Dim rRow As DataRow = Nothing 'LeerRow aus Tabelle
        Dim LastNr As String
        strCmd = "SELECT MAX(" & StrField & ") AS LastNr FROM " & StrTab
        Try
            Dim pAdapter As OleDbDataAdapter
            pAdapter = New OleDbDataAdapter(strCmd, pConn)
            rds = New DataSet
            pAdapter.Fill(rds, "tmpTab")
            rRow = rds.Tables("tmpTab").Rows(0)
        Catch ex As Exception
            Throw
        End Try
        Try
            LastNr = CStr(rRow("LastNr"))
        Catch
            LastNr = ""
        End Try
        'Aufräumen
        rds = Nothing
        rRow = Nothing
        Return LastNr 'letzte Tabellen_ID
    End Function

    ''' <summary>
    ''' Anfordern des maximalen Integerwertes einer Tabelle
    ''' </summary>
    ''' <param name="rCmd">OleDBCommand aus der Datenbankverbindung</param>
    ''' <param name="StrTab">Tabellenname z.B. tabLabor</param>
    ''' <param name="StrField">Feldname z.B. Nummer</param>
    ''' <returns>zu findende Nummer 0= keinen Eintrag gefunden</returns>
    Public Function GetMaxValueByCmd(ByRef rCmd As OleDbCommand, StrTab As String, StrField As String) As Integer
        Dim strCmd As String = ""
        Dim rInt As Integer = 0
        strCmd = "SELECT MAX(" & StrField & ") AS LastNr FROM " & StrTab
        Try
            rCmd.CommandText = strCmd
            rInt = CInt(rCmd.ExecuteScalar)
        Catch ex As InvalidCastException
        End Try
        Return rInt
    End Function

    ''' <summary>
    ''' Konvertiert einen Wert aus der Datenbank zu einem Boolean
    ''' </summary>
    ''' <param name="str">DB-Wert</param>
    ''' <returns>False bei leerer Zelle oder 0, sonst True</returns>
    Public Function DBIntToBool(str As Object) As Boolean
        If str.GetType().FullName = "System.DBNull" Then 'Tabellenzelle ist leer
            Return False
        ElseIf CInt(str) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    'Konvertiert einen Boolean zu einem Integer-str ("1" oder "0") zum Einsetzen in einen select
    Public Function BoolToDBIntStr(wert As Boolean) As String
        If wert Then
            Return "1"
        End If
        Return "0"
    End Function

    Public Function DBStrToStr(str As Object) As String
        If str.GetType().FullName = "System.DBNull" Then 'Tabellenzelle ist leer
            Return ""
        Else
            Return CStr(str)
        End If
    End Function

    'Konvertiert einen DB-Wert zum integer, bei leerer Zelle das Kennzeichen für kein Eintrag
    Public Function DBIntToInt(str As Object) As Integer
        If str.GetType().FullName = "System.DBNull" Then 'Tabellenzelle ist leer
            Return KEY_NOEINTRAG
        Else
            Return CInt(str)
        End If
    End Function

    'Konvertiert einen integer zu einem str zum Einsetzen in einen select
    Public Function IntToDBIntStr(wert As Integer) As String
        If wert = KEY_NOEINTRAG Then
            Return "Null"
        End If
        Return wert.ToString
    End Function
    'Konvertiert einen Boolean zu einem Wert String
    Public Function BoolToDBBoolStr(wert As Boolean) As String
        If wert Then
            Return "true"
        Else
            Return "false"
        End If
    End Function

    Public Function DBDatum(Datum As String) As String
        On Error GoTo L0
        Return "#" & CStr(DateAndTime.Month(CDate(Datum))) & "/" & CStr(DateAndTime.Day(CDate(Datum))) & "/" &
            CStr(DateAndTime.Year(CDate(Datum))) & "#"
L0:
    End Function

    ''' <summary>
    ''' Werden mehrere Bedinungen in einem SQL mit And verknüpft, muss die vor der nächsten stehen
    ''' </summary>
    Public Sub AddWHERE1(ByRef sqlWHERE As String)
        If sqlWHERE <> "" Then
            sqlWHERE = sqlWHERE & " AND "
        End If
    End Sub

#End Region


End Module
