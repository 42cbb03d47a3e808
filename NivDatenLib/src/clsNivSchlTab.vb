' Holds the key tables of a levelling data file: each table maps an integer key (Kenn) to a record
' object, and callers use it to turn keys found in measurement data into descriptive text or into
' linked keys. LiesSchluesselTabelle reads a text file into lines. LiesFromArray splits those
' lines into tables at each ' -99' marker line and fills the 22 SortedLists created by the
' constructor. TestSchluesselTabelle then checks the cross-references between the observer,
' location, instrument and staff tables. After that, the Get*, Exist* and Tab* members only read
' those lists and report a missing entry as NOTINTAB, KEY_NOTINTAB, -1 or Nothing; a separate
' group of shared functions maps further codes to fixed texts without using the loaded tables.
Imports PelroRix
Imports PelroRix.modFB712EngTools

''' <summary>
''' die Daten in der Vermessungsdatei werden in den Dateien oft verschlüsselt abgelegt
''' bzw. es wird auf Dinge verwiesen, die in dieser Datei definiert werden 
''' In dieser Klasse werden diese Verweise und deren Bedeutung verwaltet
''' </summary>
''' <remarks></remarks>
Public Class clsNivSchlTab
    ''' <summary>
    ''' Number of tables. The constructor creates exactly this many lists, so the value must stay
    ''' one more than the highest STAB_IDX_ value (21). Each STAB_IDX_ value also equals the number
    ''' of ' -99' marker lines read before that table in the key file, so the order of these
    ''' constants must match the order of the tables in the file.
    ''' </summary>
    Private Const ANZ_STABS As Integer = 22

    ' für den einfachen Zugriff 
    Public Const STAB_IDX_STELLE As Integer = 0
    Public Const STAB_IDX_BEOBACHTER As Integer = 1
    Public Const STAB_IDX_INSTR_TYP As Integer = 2
    Public Const STAB_IDX_LATTE_TYP As Integer = 3
    Public Const STAB_IDX_ABLFOLGE As Integer = 4
    Public Const STAB_IDX_INSTR_NR As Integer = 5
    Public Const STAB_IDX_LATTE_NR As Integer = 6
    Public Const STAB_IDX_MESSART As Integer = 7
    Public Const STAB_IDX_BESOND As Integer = 8
    Public Const STAB_IDX_PUNKTART As Integer = 9

    Public Const STAB_IDX_WIND As Integer = 10
    Public Const STAB_IDX_FEUCHTE As Integer = 11
    Public Const STAB_IDX_VERKEHR As Integer = 12
    Public Const STAB_IDX_BODEN As Integer = 13
    Public Const STAB_IDX_UNTERSATZ As Integer = 14
    Public Const STAB_IDX_ORDNUNG As Integer = 15
    Public Const STAB_IDX_GENAU As Integer = 16
    Public Const STAB_IDX_HRABBR As Integer = 17
    Public Const STAB_IDX_STAND As Integer = 18
    Public Const STAB_IDX_BEDECK As Integer = 19
    Public Const STAB_IDX_LU_TEMP As Integer = 20
    Public Const STAB_IDX_LA_TEIL As Integer = 21

    'für die Auswertung nach Namen
    Const STAB_STR_STELLE As String = "Tabelle Stellen"
    ''' <summary>
    ''' Display names per table index. They are used only by GetNameTabByIdx, for error messages in
    ''' ExistKeyStr and for the captions in WriteToColString.
    ''' </summary>
    Const STAB_STR_BEOBACHTER As String = "Tabelle Beobachter"
    Const STAB_STR_INSTR_TYP As String = "Tabelle Instrumententypen"
    Const STAB_STR_LATTE_TYP As String = "Tabelle Lattentypen"
    Const STAB_STR_ABLFOLGE As String = "Tabelle Ablesefolgen"
    Const STAB_STR_INSTR_NR As String = "Tabelle Instrumente"
    Const STAB_STR_LATTE_NR As String = "Tabelle Lattenpaare"
    Const STAB_STR_MESSART As String = "Tabelle Messungsarten"
    Const STAB_STR_BESOND As String = "Tabelle Besonderheiten"
    Const STAB_STR_PUNKTART As String = "Tabelle Punktarten"

    Const STAB_STR_WIND As String = "Tabelle Windverhältnisse"
    Const STAB_STR_FEUCHTE As String = "Tabelle Feuchtigkeiten"
    Const STAB_STR_VERKEHR As String = "Tabelle Verkehrssituationen"
    Const STAB_STR_BODEN As String = "Tabelle Bodenbeschaffenheiten"
    Const STAB_STR_UNTERSATZ As String = "Tabelle Lattenuntersätze"
    Const STAB_STR_ORDNUNG As String = "Tabelle Ordnungen"
    Const STAB_STR_GENAU As String = "Tabelle Genauigkeiten"
    Const STAB_STR_HRABBR As String = "Tabelle Messrichtungen bzw. Abbruch"
    Const STAB_STR_STAND As String = "Tabelle Lattenstandpunkte"
    Const STAB_STR_BEDECK As String = "Tabelle Bedeckungsgrade"
    Const STAB_STR_LU_TEMP As String = "Tabelle Limitierungen der Latten- bzw. Lufttemperatur"
    Const STAB_STR_LA_TEIL As String = "Tabelle Lattenteilungen"

    ' statt NULL, wenn der Schlüssel nicht in den Tabellen enthalten ist
    ' oder die Tabelle nicht definiert ist
    Public Const NOTINTAB As String = "n.b."
    ''' <summary>
    ''' Integer counterpart of NOTINTAB, returned by the GetKey* functions when a record does not
    ''' exist.
    ''' </summary>
    Const KEY_NOTINTAB As Integer = -1

    ''' <summary>
    ''' Path passed to the last LiesSchluesselTabelle call. It is stored even when reading failed.
    ''' </summary>
    Private mFileSchlTab As String = ""
    ''' <summary>
    ''' in diesem Array sind die Tabellen enthalten
    ''' </summary>
    ''' <remarks></remarks>
    Private mTabs As New ArrayList

#Region "öffentliche Zugriffe auf die Tabellen"
    Public ReadOnly Property FileSchlTab As String
        Get
            FileSchlTab = mFileSchlTab
        End Get
    End Property
    ''' <summary>
    ''' Each Tab* property casts its mTabs slot to SortedList. All slots are created in New, so
    ''' these properties never return Nothing, but a table is empty until a key file has been read.
    ''' Entries are keyed by each record's Kenn and kept in key order.
    ''' </summary>
    Public ReadOnly Property TabStellen As SortedList
        Get
            TabStellen = CType(mTabs.Item(STAB_IDX_STELLE), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabBeobachter As SortedList
        Get
            TabBeobachter = CType(mTabs.Item(STAB_IDX_BEOBACHTER), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabInstrTypen As SortedList
        Get
            TabInstrTypen = CType(mTabs.Item(STAB_IDX_INSTR_TYP), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabLattenTypen As SortedList
        Get
            TabLattenTypen = CType(mTabs.Item(STAB_IDX_LATTE_TYP), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabInstrNr As SortedList
        Get
            TabInstrNr = CType(mTabs.Item(STAB_IDX_INSTR_NR), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabLattenNr As SortedList
        Get
            TabLattenNr = CType(mTabs.Item(STAB_IDX_LATTE_NR), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabAblFolgen As SortedList
        Get
            TabAblFolgen = CType(mTabs.Item(STAB_IDX_ABLFOLGE), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabMessarten As SortedList
        Get
            TabMessarten = CType(mTabs.Item(STAB_IDX_MESSART), SortedList)
        End Get
    End Property

    Public ReadOnly Property TabWind As SortedList
        Get
            TabWind = CType(mTabs.Item(STAB_IDX_WIND), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabFeuchte As SortedList
        Get
            TabFeuchte = CType(mTabs.Item(STAB_IDX_FEUCHTE), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabVerkehr As SortedList
        Get
            TabVerkehr = CType(mTabs.Item(STAB_IDX_VERKEHR), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabBoden As SortedList
        Get
            TabBoden = CType(mTabs.Item(STAB_IDX_BODEN), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabOrdnung As SortedList
        Get
            TabOrdnung = CType(mTabs.Item(STAB_IDX_ORDNUNG), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabGenau As SortedList
        Get
            TabGenau = CType(mTabs.Item(STAB_IDX_GENAU), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabBesond As SortedList
        Get
            TabBesond = CType(mTabs.Item(STAB_IDX_BESOND), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabUntersatz As SortedList
        Get
            TabUntersatz = CType(mTabs.Item(STAB_IDX_UNTERSATZ), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabPunktarten As SortedList
        Get
            TabPunktarten = CType(mTabs.Item(STAB_IDX_PUNKTART), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabStand As SortedList
        Get
            TabStand = CType(mTabs.Item(STAB_IDX_STAND), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabLuTemp As SortedList
        Get
            TabLuTemp = CType(mTabs.Item(STAB_IDX_LU_TEMP), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabLaTeil As SortedList
        Get
            TabLaTeil = CType(mTabs.Item(STAB_IDX_LA_TEIL), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabHRAbbr As SortedList
        Get
            TabHRAbbr = CType(mTabs.Item(STAB_IDX_HRABBR), SortedList)
        End Get
    End Property
    Public ReadOnly Property TabBedeck As SortedList
        Get
            TabBedeck = CType(mTabs.Item(STAB_IDX_BEDECK), SortedList)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Two-step lookup: the observer record gives the key of its location (Stelle), and that key is
    ''' looked up in the location table for its Bez. List items are accessed by late binding. A
    ''' missing observer yields Nothing, member access on Nothing throws, and so any missing link
    ''' ends in the Catch and returns NOTINTAB.
    ''' </summary>
    Function GetStelleByBeob(ByVal KeyBeob As Integer) As String
        Try
            GetStelleByBeob = TabStellen.Item(TabBeobachter.Item(KeyBeob).Stelle).Bez
        Catch ex As Exception
            GetStelleByBeob = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' Single lookup by location key. An unknown key returns NOTINTAB through the same
    ''' throw-and-catch path.
    ''' </summary>
    Function GetStelle(ByVal KeyStelle As Integer) As String
        Try
            GetStelle = TabStellen.Item(KeyStelle).Bez
        Catch ex As Exception
            GetStelle = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' Returns the location key stored in the observer record. SortedList.Item returns Nothing for
    ''' an unknown key instead of throwing, so that case skips the If and falls through to
    ''' KEY_NOTINTAB at the end. The Catch blocks only handle exceptions from the cast or the member
    ''' access.
    ''' </summary>
    Function GetKeyStelle(ByVal KeyBeob As Integer) As Integer
        Dim beob As clsNivSTabBeob
        Try
            beob = CType(TabBeobachter.Item(KeyBeob), clsNivSTabBeob)
            Try
                If Not beob Is Nothing Then GetKeyStelle = beob.Stelle : Exit Function
            Catch ex As Exception
                GetKeyStelle = KEY_NOTINTAB : Exit Function
            End Try
        Catch ex As Exception
            GetKeyStelle = KEY_NOTINTAB : Exit Function
        End Try
        GetKeyStelle = KEY_NOTINTAB
    End Function
    ''' <summary>
    ''' Returns the Liniv value of the reading-order record for the given key. An unknown key gives
    ''' Nothing from the list, skips the If and ends at KEY_NOTINTAB after the Try.
    ''' </summary>
    Function GetKeyLINIVAblFolge(ByVal KeyZWIRNAblFolge As Integer) As Integer
        Dim ablf As clsNivSTabAblFolge
        Try
            ablf = CType(TabAblFolgen.Item(KeyZWIRNAblFolge), clsNivSTabAblFolge)
            Try
                If Not ablf Is Nothing Then GetKeyLINIVAblFolge = ablf.Liniv : Exit Function
            Catch ex As Exception
                GetKeyLINIVAblFolge = CType(NOTINTAB, Integer) : Exit Function
            End Try
        Catch ex As Exception
            GetKeyLINIVAblFolge = CType(NOTINTAB, Integer) : Exit Function
        End Try
        GetKeyLINIVAblFolge = KEY_NOTINTAB
    End Function
    ''' <summary>
    ''' Maps an instrument key to the key of its instrument type, read from the record's Typ.
    ''' Unknown instrument keys fall through to KEY_NOTINTAB.
    ''' </summary>
    Function GetKeyInstrTyp(ByVal KeyInstr As Integer) As Integer
        Dim instr As clsNivSTabInstrNr
        Try
            instr = CType(TabInstrNr.Item(KeyInstr), clsNivSTabInstrNr)
            Try
                If Not instr Is Nothing Then GetKeyInstrTyp = instr.Typ : Exit Function
            Catch ex As Exception
                GetKeyInstrTyp = CType(NOTINTAB, Integer) : Exit Function
            End Try
        Catch ex As Exception
            GetKeyInstrTyp = CType(NOTINTAB, Integer) : Exit Function
        End Try
        GetKeyInstrTyp = KEY_NOTINTAB
    End Function
    ''' <summary>
    ''' Maps a staff pair key to the type key of its first staff (TypLatte1); GetKeyLatte2Typ below
    ''' does the same with TypLatte2. Unknown pair keys fall through to KEY_NOTINTAB.
    ''' </summary>
    Function GetKeyLatte1Typ(ByVal KeyLattenpaar As Integer) As Integer
        Dim latten As clsNivSTabLattenNr
        Try
            latten = CType(TabLattenNr.Item(KeyLattenpaar), clsNivSTabLattenNr)
            Try
                If Not latten Is Nothing Then GetKeyLatte1Typ = latten.TypLatte1 : Exit Function
            Catch ex As Exception
                GetKeyLatte1Typ = CType(NOTINTAB, Integer) : Exit Function
            End Try
        Catch ex As Exception
            GetKeyLatte1Typ = CType(NOTINTAB, Integer) : Exit Function
        End Try
        GetKeyLatte1Typ = KEY_NOTINTAB
    End Function
    Function GetKeyLatte2Typ(ByVal KeyLattenpaar As Integer) As Integer
        Dim latten As clsNivSTabLattenNr
        Try
            latten = CType(TabLattenNr.Item(KeyLattenpaar), clsNivSTabLattenNr)
            Try
                If Not latten Is Nothing Then GetKeyLatte2Typ = latten.TypLatte2 : Exit Function
            Catch ex As Exception
                GetKeyLatte2Typ = CType(NOTINTAB, Integer) : Exit Function
            End Try
        Catch ex As Exception
            GetKeyLatte2Typ = CType(NOTINTAB, Integer) : Exit Function
        End Try
        GetKeyLatte2Typ = KEY_NOTINTAB
    End Function
    ''' <summary>
    ''' Returns the Bez text of an observer record, or NOTINTAB if the key is unknown.
    ''' </summary>
    Function GetBeob(ByVal KeyBeob As Integer) As String
        Try
            GetBeob = TabBeobachter.Item(KeyBeob).Bez
        Catch ex As Exception
            GetBeob = NOTINTAB
        End Try
    End Function
    Function GetInstrTyp(ByVal KeyInstrTyp As Integer) As String
        Try
            GetInstrTyp = TabInstrTypen.Item(KeyInstrTyp).Bez
        Catch ex As Exception
            GetInstrTyp = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' Same result as GetKeyInstrTyp, but reached by late binding, with -1 as the failure value; -1
    ''' equals KEY_NOTINTAB.
    ''' </summary>
    Function GetInstrTypNr(ByVal KeyInstr As Integer) As Integer
        Try
            GetInstrTypNr = TabInstrNr.Item(KeyInstr).Typ
        Catch ex As Exception
            GetInstrTypNr = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the Bez of the instrument record for the key, or NOTINTAB when the key is not in the
    ''' instrument table.
    ''' </summary>
    Function GetInstrNr(ByVal KeyInstr As Integer) As String
        Try
            GetInstrNr = TabInstrNr.Item(KeyInstr).Bez
        Catch ex As Exception
            GetInstrNr = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' The shared code-to-text functions below do not use the loaded tables. Each one starts with
    ''' NOTINTAB, so any code without a Case keeps that value; for example, GetAblFolge(7) returns
    ''' 'n.b.'.
    ''' </summary>
    Shared Function GetAblFolge(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 0
                Ergebnistext = "KEINE_ANG"
            Case 1
                Ergebnistext = "RV   RV"
            Case 2
                Ergebnistext = "RV   VR"
            Case 3
                Ergebnistext = "RVVR RVVR"
            Case 4
                Ergebnistext = "RVVR VRRV"
            Case 5
                Ergebnistext = "RRVV RRVV"
            Case 6
                Ergebnistext = "RRVV VVRR"
            Case 9
                Ergebnistext = "UNBEKANNT"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Accuracy code to text. Codes 5 and 6 have no Case, so they and any value outside 0 to 9
    ''' return NOTINTAB.
    ''' </summary>
    Shared Function GetGenau(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 0
                Ergebnistext = "KEINE_ANG"
            Case 1
                Ergebnistext = "1. Ordnung"
            Case 2
                Ergebnistext = "2. Ordnung"
            Case 3
                Ergebnistext = "3. Ordnung"
            Case 4
                Ergebnistext = "4. Ordnung"
            Case 7
                Ergebnistext = "KEINE FEHLERGRENZE"
            Case 8
                Ergebnistext = "EINFACHMESSUNG"
            Case 9
                Ergebnistext = "4. Ordnung EINFACH"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Measurement kind codes 0 to 3 have texts; every other value gives NOTINTAB.
    ''' </summary>
    Shared Function GetArtMessung(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 0
                Ergebnistext = "KEINE_ANG"
            Case 1
                Ergebnistext = "Wiederholungsmessung einer Strecke"
            Case 2
                Ergebnistext = "Erstmessung einer Strecke (neu)"
            Case 3
                Ergebnistext = "Ueberschlagmessung"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Point kind codes 0 to 9 are all mapped. Only values outside that range give NOTINTAB.
    ''' </summary>
    Shared Function GetPunktart(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 0
                Ergebnistext = "TP"
            Case 1
                Ergebnistext = "Linkes Flussufer"
            Case 2
                Ergebnistext = "Rechtes Flussufer"
            Case 3
                Ergebnistext = "Punktart 3"
            Case 4
                Ergebnistext = "Punktart 4"
            Case 5
                Ergebnistext = "Punktart 5"
            Case 6
                Ergebnistext = "Punktart 6"
            Case 7
                Ergebnistext = "Punktart 7"
            Case 8
                Ergebnistext = "SFP"
            Case 9
                Ergebnistext = "NIVP"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Code 6 and values outside 0 to 9 have no text and give NOTINTAB.
    ''' </summary>
    Shared Function GetOrdnung(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 0
                Ergebnistext = "Keine Angabe"
            Case 1
                Ergebnistext = "NIVP (1)"
            Case 2
                Ergebnistext = "NIVP (2)"
            Case 3
                Ergebnistext = "NIVP (3)"
            Case 4
                Ergebnistext = "NIVP (4)"
            Case 5
                Ergebnistext = "NIVP (5)"
            Case 7
                Ergebnistext = "Mittels Stichstrecke angemessen"
            Case 8
                Ergebnistext = "Aus 3 mach 2"
            Case 9
                Ergebnistext = "Aus 2 mach 1"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Direction and abort codes: only 1 to 4 and 9 are mapped, so 0 and 5 to 8 give NOTINTAB.
    ''' </summary>
    Shared Function GetHRAbbruch(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 1
                Ergebnistext = "Hinmessung"
            Case 2
                Ergebnistext = "Rückmessung"
            Case 3
                Ergebnistext = "Hinmessung einer Stichstrecke"
            Case 4
                Ergebnistext = "Rückmessung einer Stichstrecke"
            Case 9
                Ergebnistext = "Messungsabbruch"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Staff position codes 1 to 4 are mapped; 0 and all other values give NOTINTAB.
    ''' </summary>
    Shared Function GetLattenstand(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 1
                Ergebnistext = "Messung mit zwei Latten (Bolzenlatte kleinere Seriennummer)"
            Case 2
                Ergebnistext = "Messung mit zwei Latten (Bolzenlatte größere Seriennummer)"
            Case 3
                Ergebnistext = "Messung mit einer Latte (Bolzenlatte kleinere Seriennummer)"
            Case 4
                Ergebnistext = "Messung mit einer Latte (Bolzenlatte größere Seriennummer)"
        End Select
        Return Ergebnistext
    End Function
    ''' <summary>
    ''' Staff graduation codes 1 to 6 are mapped; all other values give NOTINTAB.
    ''' </summary>
    Shared Function GetLattenteilung(ByVal kenn As Integer) As String
        Dim Ergebnistext As String = NOTINTAB
        Select Case kenn
            Case 1
                Ergebnistext = "Strichcode 0/100"
            Case 2
                Ergebnistext = "Strichcode 0/10"
            Case 3
                Ergebnistext = "1/2 cm Teilung 60650/20"
            Case 4
                Ergebnistext = "1/2 cm Teilung 59250/20"
            Case 5
                Ergebnistext = "1 cm Teilung 30150/10"
            Case 6
                Ergebnistext = "1 cm Teilung 301500/100"
        End Select
        Return Ergebnistext
    End Function

    ''' <summary>
    ''' Text of a staff type, looked up directly by its type key.
    ''' </summary>
    Function GetLatteTyp(ByVal KeyTyp As Integer) As String
        Try
            GetLatteTyp = TabLattenTypen.Item(KeyTyp).Bez
        Catch ex As Exception
            GetLatteTyp = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' Chained lookup: the pair key gives TypLatte1, which is then looked up in the staff type
    ''' table for its Bez. GetLatte2Typ does the same for the second staff. A break at either step
    ''' returns NOTINTAB.
    ''' </summary>
    Function GetLatte1Typ(ByVal KeyLattenpaar As Integer) As String
        Try
            GetLatte1Typ = TabLattenTypen.Item( _
                    TabLattenNr.Item(KeyLattenpaar).TypLatte1).Bez
        Catch ex As Exception
            GetLatte1Typ = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' Returns the Latte1 value of the pair record as text, or NOTINTAB if the pair is unknown.
    ''' </summary>
    Function GetLatte1Nr(ByVal KeyLattenpaar As Integer) As String
        Try
            GetLatte1Nr = TabLattenNr.Item(KeyLattenpaar).Latte1
        Catch ex As Exception
            GetLatte1Nr = NOTINTAB
        End Try
    End Function
    Function GetLatte2Typ(ByVal KeyLattenpaar As Integer) As String
        Try
            GetLatte2Typ = TabLattenTypen.Item( _
                    TabLattenNr.Item(KeyLattenpaar).TypLatte2).Bez
        Catch ex As Exception
            GetLatte2Typ = NOTINTAB
        End Try
    End Function
    ''' <summary>
    ''' liefert den NIVSTabLattenNr mit dem übergebenen Schlüssel
    ''' </summary>
    ''' <param name="KeyLattenpaar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetLattenpaar(ByVal KeyLattenpaar As Integer) As clsNivSTabLattenNr
        ' Typed access to the whole pair record. An unknown key gives Nothing straight from the
        ' SortedList, so callers must test for Nothing rather than for NOTINTAB.
        Try
            GetLattenpaar = CType(TabLattenNr.Item(KeyLattenpaar), clsNivSTabLattenNr)
        Catch ex As Exception
            GetLattenpaar = Nothing
        End Try
    End Function
    Function GetLatte2Nr(ByVal KeyLattenpaar As Integer) As String
        Try
            GetLatte2Nr = TabLattenNr.Item(KeyLattenpaar).Latte2
        Catch ex As Exception
            GetLatte2Nr = NOTINTAB
        End Try
    End Function
    '''<summary>
    ''' liest die Schlüsseltabelle ein, die im String Filetab definiert ist
    '''</summary>
    Function LiesSchluesselTabelle(ByVal FileTab As String) As clsErrCol
        ' All messages are collected in ec. On success the function returns Nothing; on failure it
        ' returns a collection named after the file. Errors found before parsing jump to e0, so
        ' the shared finishing code still runs.
        Dim i As Integer
        Dim lizeil As String
        ' Ergebniszeilen
        Dim lia As New ArrayList
        Dim ec As New clsErrCol
        If FileTab = "" Then
            ec.AddString("Es wurde keine Schlüsseltabelle ausgewählt")
            GoTo e0
        End If
        If Not IO.File.Exists(FileTab) Then
            ec.AddString("Schlüsseltabelle nicht gefunden")
            GoTo e0
        End If
        ' Uses the VB file-number API: FreeFile supplies an unused number that FileOpen, EOF,
        ' LineInput and FileClose then share. Every line is buffered in lia before parsing, so the
        ' file is closed before any table is built.
        i = FreeFile()
        Try
            FileOpen(i, FileTab, OpenMode.Input, OpenAccess.Read)
        Catch ex As Exception
            ec.AddString(ex.Message)
            GoTo e0
        End Try
        Do Until EOF(i)
            lizeil = LineInput(i)
            lia.Add(lizeil)
        Loop
        ' A failure while closing is ignored, because the lines are already held in memory.
        Try
            FileClose(i)
        Catch
        End Try
        Dim ecl As clsErrCol
        ' Parse errors and consistency errors are merged into ec. The cross-check runs only when
        ' parsing produced no errors, so a failed parse reports only its own messages. The lists
        ' are not cleared first, so reading into an instance that already holds records adds to
        ' them; a repeated key then makes SortedList.Add throw, which LiesFromArray reports as a
        ' general error.
        ecl = LiesFromArray(lia)
        If Not ecl Is Nothing Then ec.AddCol(ecl)
        If ec.Count = 0 Then
            ecl = TestSchluesselTabelle()
            If Not ecl Is Nothing Then ec.AddCol(ecl)
        End If
e0:
        ' Reached on every path, so FileSchlTab names the requested file even when reading failed.
        mFileSchlTab = FileTab
        ' An empty collection becomes Nothing, which callers treat as success; otherwise the
        ' collection gets a heading that names the file.
        If ec.Count = 0 Then
            ec = Nothing
        Else
            ec.Name = "Fehler beim Lesen der Schlüsseltabelle " & FileTab
        End If
        Return ec
    End Function
    Function LiesFromArray(ByVal Ar As ArrayList) As clsErrCol
        ' sa is typed Object so that ReadFromZeile, Kenn and the other record members are called
        ' by late binding on whichever record class the current table needs.
        Dim sa As Object
        Dim i As Integer = 0
        Dim lizei As String
        Dim ntab As Integer = 0
        Dim ec As New clsErrCol
        Dim ev As clsErrCol
        Try
            sa = New clsNivSTabSatz
            ' ntab is the current table index and starts at 0, so records before the first ' -99'
            ' line go to slot 0 (STAB_IDX_STELLE). For example, after the second marker line ntab
            ' is 2, and the following lines are parsed as instrument type records into slot
            ' STAB_IDX_INSTR_TYP.
            For i = 0 To Ar.Count - 1
                lizei = CStr(Ar.Item(i))
                ' The checks run in this order: a leading '*' marks a comment line; a line
                ' starting with ' -99', including the leading blank, advances to the next table;
                ' blank lines are skipped. Every other line is a record.
                If Left(lizei, 1) = "*" Then Continue For            'Kommentar
                If Left(lizei, 4) = " -99" Then
                    ' neue Tabelle
                    ntab += 1
                    Continue For
                End If
                If Trim(lizei) = "" Then Continue For                  ' leere Zeile
                ' Slots 1 to 6 have their own record classes. Slot 0 and slots 7 and higher use
                ' the generic clsNivSTabSatz.
                Select Case ntab
                    Case 1
                        sa = New clsNivSTabBeob
                    Case 2
                        sa = New clsNivSTabInstrTyp
                    Case 3
                        sa = New clsNivSTabLattenTyp
                    Case 4
                        sa = New clsNivSTabAblFolge
                    Case 5
                        sa = New clsNivSTabInstrNr
                    Case 6
                        sa = New clsNivSTabLattenNr
                    Case Else
                        sa = New clsNivSTabSatz
                End Select
                ' Only the table at slot 7 (STAB_IDX_MESSART) passes the extra argument 40 to
                ' ReadFromZeile.
                If ntab = 7 Then
                    ev = CType(sa.ReadFromZeile(lizei, 40), clsErrCol)
                Else
                    ev = CType(sa.ReadFromZeile(lizei), clsErrCol)
                End If
                ' Line errors are labelled with the 1-based position in Ar, which counts comment
                ' and blank lines too.
                If Not ev Is Nothing Then
                    ev.Name = "Fehler in Zeile " & CStr(i + 1)
                    ec.Add(ev)
                End If
                ' The record is added even when ReadFromZeile reported errors, keyed by the Kenn
                ' it set. A repeated Kenn makes SortedList.Add throw, and more than 21 marker
                ' lines make mTabs.Item throw. Either case ends the whole loop in the Catch, so
                ' the remaining lines are not read.
                CType(mTabs.Item(ntab), SortedList).Add(sa.Kenn, sa)
            Next
        Catch ex As Exception
            ' Here i is the zero-based index of the line that failed, not the 1-based number used
            ' in the per-line messages.
            ec.AddString("allgemeiner Fehler " & ex.Message & " in SchluesselTabelle, Zeile: " & i)
        End Try

        ' Nothing means every line was read without error.
        If ec.Count = 0 Then ec = Nothing
        Return ec
    End Function
    ''' <summary>
    ''' nur zur Sicherheit: ließt die Schlüsseltabelle aus fest definierten 
    ''' Strings
    ''' </summary>
    ''' <remarks>wird eigentlich nicht mehr
    ''' benötigt, da die umfangreichere Schlüsseltabelle sicher ist</remarks>
    Public Function LiesFromStrings(ByVal strs As List(Of String)) As clsErrCol
        ' Same parsing as LiesFromArray, applied to a list of strings. Unlike
        ' LiesSchluesselTabelle, it does not run TestSchluesselTabelle and does not change
        ' FileSchlTab.
        Dim sa As Object
        Dim i As Integer = 0
        Dim lizei As String
        Dim ntab As Integer = 0
        Dim ec As New clsErrCol
        Dim ev As clsErrCol
        Try
            sa = New clsNivSTabSatz
            For i = 0 To strs.Count - 1
                lizei = CStr(strs.Item(i))
                If Left(lizei, 1) = "*" Then Continue For            'Kommentar
                If Left(lizei, 4) = " -99" Then
                    ' neue Tabelle
                    ntab += 1
                    Continue For
                End If
                If Trim(lizei) = "" Then Continue For                  ' leere Zeile
                Select Case ntab
                    Case 1
                        sa = New clsNivSTabBeob
                    Case 2
                        sa = New clsNivSTabInstrTyp
                    Case 3
                        sa = New clsNivSTabLattenTyp
                    Case 4
                        sa = New clsNivSTabAblFolge
                    Case 5
                        sa = New clsNivSTabInstrNr
                    Case 6
                        sa = New clsNivSTabLattenNr
                    Case Else
                        sa = New clsNivSTabSatz
                End Select
                If ntab = 7 Then
                    ev = CType(sa.ReadFromZeile(lizei, 40), clsErrCol)
                Else
                    ev = CType(sa.ReadFromZeile(lizei), clsErrCol)
                End If

                If Not ev Is Nothing Then
                    ev.Name = "Fehler in Zeile " & CStr(i + 1)
                    ec.Add(ev)
                End If
                CType(mTabs.Item(ntab), SortedList).Add(sa.Kenn, sa)
            Next
        Catch ex As Exception
            ec.AddString("allgemeiner Fehler " & ex.Message & " in SchluesselTabelle, Zeile: " & i)
        End Try

        If ec.Count = 0 Then ec = Nothing
        Return ec
    End Function
    ''' <summary>
    ''' testet die gelesenen Tabellen auf Konsistenz
    ''' </summary>
    ''' <remarks></remarks>
    Private Function TestSchluesselTabelle() As clsErrCol
        ' Checks the references between tables: each observer's Stelle must exist in the location
        ' table, each instrument's Typ in the instrument type table, and both staff types of each
        ' pair in the staff type table. Item returns Nothing for a missing key, which the Is
        ' Nothing tests detect. Each broken link adds one message, and checking continues.
        Dim i As Integer
        Dim ec As New clsErrCol
        Dim beob As clsNivSTabBeob
        Dim instr As clsNivSTabInstrNr
        Dim lattennr As clsNivSTabLattenNr
        ' GetByIndex walks the entries in key order; indices 0 to Count - 1 are valid for each
        ' list.
        For i = 0 To TabBeobachter.Count - 1
            beob = CType(TabBeobachter.GetByIndex(i), clsNivSTabBeob)
            If CType(TabStellen.Item(beob.Stelle), clsNivSTabSatz) Is Nothing Then
                ec.AddString("Kennung der Vermessungsstelle des Beobachter " & beob.Bez & _
                                " unbekannt: " & CStr(beob.Stelle))
            End If
        Next
        For i = 0 To TabInstrNr.Count - 1
            instr = CType(TabInstrNr.GetByIndex(i), clsNivSTabInstrNr)
            If CType(TabInstrTypen.Item(instr.Typ), clsNivSTabInstrTyp) Is Nothing Then
                ec.AddString("Kennung des Typs des Instrumentes " & instr.Bez & _
                                " unbekannt: " & CStr(instr.Typ))
            End If
        Next
        For i = 0 To TabLattenNr.Count - 1
            lattennr = CType(TabLattenNr.GetByIndex(i), clsNivSTabLattenNr)
            If CType(TabLattenTypen.Item(lattennr.TypLatte1), clsNivSTabSatz) Is Nothing Then
                ec.AddString("Kennung des Typs der Latte " & lattennr.Latte1 & _
                                " unbekannt: " & CStr(lattennr.TypLatte1))
            End If
            If CType(TabLattenTypen.Item(lattennr.TypLatte2), clsNivSTabSatz) Is Nothing Then
                ec.AddString("Kennung des Typs der Latte " & lattennr.Latte2 & _
                                " unbekannt: " & CStr(lattennr.TypLatte2))
            End If
        Next
        If ec.Count = 0 Then ec = Nothing
        Return ec
    End Function

    ''' <summary>
    ''' Looks up a record by table slot and key without raising. On any error, including an invalid
    ''' slot, On Error jumps to L0 while olu is still Nothing. A missing key also gives Nothing, so
    ''' callers cannot tell these cases apart.
    ''' </summary>
    Private Function GetObjByKey(ByVal IdxTab As Integer, ByVal Kenn As Integer) As Object
        Dim olu As Object
        On Error GoTo L0
        olu = CType(mTabs.Item(IdxTab), SortedList).Item(Kenn)
L0:     GetObjByKey = olu
    End Function

    ''' <summary>
    ''' Returns 1 if the reading-order key exists and 0 if not. The value stays -1 only if something
    ''' inside the Try throws, since GetObjByKey itself does not.
    ''' </summary>
    Public Function ExistAblFolge(ByVal Kenn As Integer) As Integer
        Dim ablf As clsNivSTabAblFolge
        ExistAblFolge = -1
        Try
            ablf = CType(GetObjByKey(STAB_IDX_ABLFOLGE, Kenn), clsNivSTabAblFolge)
            ' Function GetByIndex wirft beim Zugriff auf nicht existenten Index
            ' eine Exception obwohl er Index null zurück geben könnte
            ' deshalb Objekt abholen und prüfen, ob es null ist (dann wurde es nicht gefunden)
            If Not ablf Is Nothing Then
                ExistAblFolge = 1
            Else
                ExistAblFolge = 0
            End If
        Catch
        End Try
    End Function


    ''' <summary>
    ''' General form for any table slot, with the same 1/0/-1 result. An invalid slot gives 0,
    ''' because GetObjByKey returns Nothing for it.
    ''' </summary>
    Public Function ExistKey(ByVal IdxTab As Integer, ByVal Kenn As Integer) As Integer
        ExistKey = -1
        Try
            ' Function GetByIndex wirft beim Zugriff auf nicht existenten Index
            ' eine Exception obwohl er Index null zurück geben könnte
            ' deshalb Objekt abholen und prüfen, ob es null ist (dann wurde es nicht gefunden)
            If Not GetObjByKey(IdxTab, Kenn) Is Nothing Then
                ExistKey = 1
            Else
                ExistKey = 0
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns an empty string when the key is acceptable and a message otherwise. For the
    ''' temperature slot the value is not looked up but checked against the range stored in that
    ''' table (see CheckTempBereich). Example: ExistKeyStr(30, 5) finds no list at slot 30, so the
    ''' message names the table as 'Index 30 nicht bekannt' through GetNameTabByIdx.
    ''' </summary>
    Public Function ExistKeyStr(ByVal IdxTab As Integer, ByVal Kenn As Integer) As String
        ExistKeyStr = ""
        If IdxTab = STAB_IDX_LU_TEMP Then
            ExistKeyStr = CheckTempBereich(Kenn)
            Exit Function
        End If
        Try
            ' Function GetByIndex wirft beim Zugriff auf nicht existenten Index
            ' eine Exception obwohl er Index null zurück geben könnte
            ' deshalb Objekt abholen und prüfen, ob es null ist (dann wurde es nicht gefunden)
            If Not GetObjByKey(IdxTab, Kenn) Is Nothing Then
                ExistKeyStr = ""
            Else
                ExistKeyStr = "Schlüssel " & CStr(Kenn) & " nicht in der " & _
                                    GetNameTabByIdx(IdxTab) & " gefunden"
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Creates one empty SortedList per slot. Every Tab* property and lookup relies on all
    ''' ANZ_STABS slots existing, even when the key file holds fewer tables.
    ''' </summary>
    Sub New()
        Dim i As Integer
        Dim l As SortedList
        For i = 0 To ANZ_STABS - 1
            l = New SortedList
            mTabs.Add(l)
        Next
    End Sub
    ''' <summary>
    ''' The default text covers indices outside 0 to 21.
    ''' </summary>
    Private Function GetNameTabByIdx(ByVal idxTab As Integer) As String
        GetNameTabByIdx = "Index " & CStr(idxTab) & " nicht bekannt"
        Select Case idxTab
            Case STAB_IDX_STELLE
                GetNameTabByIdx = STAB_STR_STELLE
            Case STAB_IDX_BEOBACHTER
                GetNameTabByIdx = STAB_STR_BEOBACHTER
            Case STAB_IDX_INSTR_TYP
                GetNameTabByIdx = STAB_STR_INSTR_TYP
            Case STAB_IDX_LATTE_TYP
                GetNameTabByIdx = STAB_STR_LATTE_TYP
            Case STAB_IDX_ABLFOLGE
                GetNameTabByIdx = STAB_STR_ABLFOLGE
            Case STAB_IDX_INSTR_NR
                GetNameTabByIdx = STAB_STR_INSTR_NR
            Case STAB_IDX_LATTE_NR
                GetNameTabByIdx = STAB_STR_LATTE_NR
            Case STAB_IDX_MESSART
                GetNameTabByIdx = STAB_STR_MESSART
            Case STAB_IDX_BESOND
                GetNameTabByIdx = STAB_STR_BESOND
            Case STAB_IDX_PUNKTART
                GetNameTabByIdx = STAB_STR_PUNKTART
            Case STAB_IDX_WIND
                GetNameTabByIdx = STAB_STR_WIND
            Case STAB_IDX_FEUCHTE
                GetNameTabByIdx = STAB_STR_FEUCHTE
            Case STAB_IDX_VERKEHR
                GetNameTabByIdx = STAB_STR_VERKEHR
            Case STAB_IDX_BODEN
                GetNameTabByIdx = STAB_STR_BODEN
            Case STAB_IDX_UNTERSATZ
                GetNameTabByIdx = STAB_STR_UNTERSATZ
            Case STAB_IDX_ORDNUNG
                GetNameTabByIdx = STAB_STR_ORDNUNG
            Case STAB_IDX_GENAU
                GetNameTabByIdx = STAB_STR_GENAU
            Case STAB_IDX_HRABBR
                GetNameTabByIdx = STAB_STR_HRABBR
            Case STAB_IDX_STAND
                GetNameTabByIdx = STAB_STR_STAND
            Case STAB_IDX_BEDECK
                GetNameTabByIdx = STAB_STR_BEDECK
            Case STAB_IDX_LU_TEMP
                GetNameTabByIdx = STAB_STR_LU_TEMP
            Case STAB_IDX_LA_TEIL
                GetNameTabByIdx = STAB_STR_LA_TEIL
        End Select
    End Function
    ''' <summary>
    ''' ist der übergebene Wert wegen Vorzeichen auf der Schlüsseltabelle
    ''' in der Form 100 + Wert ? Wenn ja: das Minuszeichen ist vor dem Wert ?
    ''' Wenn Wert>50, dann 100 abziehen
    ''' </summary>
    ''' <param name="Wert"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Shared Function GetRealTemp(ByVal Wert As Integer) As Integer
        ' Encoded values above 50 are turned negative by subtracting 100: 90 gives -10 and 51
        ' gives -49. Values of 50 and below are returned unchanged.
        GetRealTemp = Wert
        If Wert > 50 Then GetRealTemp = CType(Wert - 100, Integer)
    End Function
    ''' <summary>
    ''' ist der übergebene Wert gültig ? physikalischer Bereich überprüfen
    ''' minimaler und maximal zulässiger Wert auf der Schlüsseltabelle überprüfen
    ''' Werte sind den Bereich überschritten ?
    ''' </summary>
    ''' <param name="Wert"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckTempBereich(ByVal Wert As Integer) As String
        ' min, max and min0 start at -1, which the check below treats as not read.
        Dim min0 As Integer = -1
        Dim max As Integer = -1
        Dim min As Integer = -1
        Dim sa As clsNivSTabSatz
        Dim la As ArrayList
        CheckTempBereich = ""
        min = -1 : min0 = -1 : max = -1
        ' Bereich
        Try
            ' The range comes from the first record (lowest key) of the temperature table. Its Bez
            ' must hold three space-separated integers in the order min, max, min0; any other
            ' count leaves all three at -1.
            sa = CType(CType(mTabs.Item(STAB_IDX_LU_TEMP), SortedList).GetByIndex(0), clsNivSTabSatz)
            la = TokensToArrayListD(CStr(sa.Bez), " ")
            If la.Count = 3 Then
                min = CInt(la.Item(0))
                max = CInt(la.Item(1))
                min0 = CInt(la.Item(2))
            End If
        Catch
            ' If this Catch runs, at least min0 is still -1, so the next check replaces this
            ' message with the invalid-range message.
            CheckTempBereich = "Allgemeiner Fehler beim Lesen des erlaubten Temperaturbereiches " &
                                        "aus Schlüsseltabelle"
        End Try
        ' The checks apply in order, and only the first match sets the message. The encoded value
        ' must lie between 0 and 99, 50 is accepted only when min is 1, and values strictly
        ' between max and min0 are rejected. Example with min 1, max 35 and min0 80: 20 and 35
        ' pass, 40 is rejected, and 90 passes and becomes -10 in GetRealTemp.
        If (min < 0 Or min0 < 0 Or max < 0) Then
            CheckTempBereich = "Ungültige Angaben zum erlaubten  Temperaturbereich in Schlüsseltabelle"
        ElseIf (Wert = 50) Then
            If min <> 1 Then
                CheckTempBereich = "Der verschlüsselte Wert 50 ist für die Temperatur nicht erlaubt"
            End If
        ElseIf (Wert < 0) Then
            CheckTempBereich = "Ein verschlüsselter Wert < 0 ist für die Temparatur nicht erlaubt"
        ElseIf Wert > 99 Then
            CheckTempBereich = "Ein verschlüsselter Wert > 99 ist für die Temparatur nicht erlaubt"
        ElseIf (Wert > max) And (Wert < min0) Then
            CheckTempBereich = "Der verschlüsselte Wert " & CStr(Wert) & " für die Temperatur liegt " &
                                    "ausserhalb des zulässigen Bereiches"
        End If
    End Function

    ''' <summary>
    ''' Builds a text dump with one collection per slot, in index order. Each collection is
    ''' captioned with the table name and holds each record's WriteToString output in key order;
    ''' empty tables still appear as empty captioned collections. Records are called by late
    ''' binding, so every stored record must provide WriteToString.
    ''' </summary>
    Public Function WriteToColString() As clsErrCol
        Dim i As Integer
        Dim j As Integer
        Dim ecs As New clsErrCol
        Dim ec As clsErrCol
        Dim s As SortedList
        Dim stxt As String
        ecs.Name = "Schlüsseltabelle"
        For i = 0 To mTabs.Count - 1
            ec = New clsErrCol
            s = CType(mTabs.Item(i), SortedList)
            For j = 0 To s.Count - 1
                stxt = CStr(CType(s.GetByIndex(j), Object).WriteToString)
                ec.AddString(stxt)
            Next
            ec.Name = GetNameTabByIdx(i)
            ecs.Add(ec)
        Next
        Return ecs
    End Function

End Class
