' Holds one calibration of a levelling staff: date, calibration site, expansion coefficient and
' its kind, the staff key, and the keys of up to two division calibrations (clsKalTeilung) that
' carry the per-stroke corrections. It is filled from a TabKalsLatten row plus its divisions and
' staff (ReadFromConn), from a fixed-column text file describing a staff pair (ReadKaldatei,
' mirrored by WriteKaldatei), or from a "key: value" project file (ReadFileFromCCD).
' TransferAllToConn saves the divisions first and then this row in one transaction, so the new
' division keys end up in KeyKal and KeyKal2. Methods report problems as a clsErrCol and return
' Nothing on success.
Option Explicit On

Imports System.IO
Imports PelroRix
Imports PelroRix.modFB712EngTools
Imports System.Text
Imports System.Data.OleDb

Public Class clsKalLatte   'Kalibrierdatei welche nur die Messdaten enthält, nur Messwerte,Texte und Typenname der Latte

    Const ZLAENGE = 132
    Const LAENGE_TEMP = 5
    Const LAENGE_KORR = 6
    ''' <summary>
    ''' WriteKaldatei pads each label to LAENGE_KEY (27) columns and the first staff's value to
    ''' LAENGE_WERT (8), so that value occupies columns 28 to 35. The second staff's value is padded
    ''' to 10 and occupies columns 36 to 45. The POS constants below read from inside these two
    ''' fields.
    ''' </summary>
    Const LAENGE_WERT = 8
    Const LAENGE_KEY = 27



    ''' <summary>
    ''' Columns 32 to 35 are the last four of the first value field, where the right-aligned pair
    ''' number sits.
    ''' </summary>
    Const POS_KEYPAAR = 32

    'position 1=Latte kleine Teilung, 2=latte grosse Teilung
    Const POS1_LATTENNR = 30
    ''' <summary>
    ''' The POS1 columns are read into rLatte1 and the POS2 columns into rLatte2. POS2 values are 10
    ''' columns further right because the second field starts 10 columns after the first.
    ''' </summary>
    Const POS1_STRICHE = 32
    ''' <summary>
    ''' The date and the calibration site use the full 8 columns of the first field (28 to 35). The
    ''' POS2 variants read the last 8 of the 10-wide second field (38 to 45).
    ''' </summary>
    Const POS1_DATUM = 28
    Const POS1_STELLE = 28
    Const POS1_KOEFF = 32
    Const POS1_KOEFFART = 35


    ''' <summary>
    ''' The VERB and TEMP pairs sit on separate lines, so the same columns are reused for every
    ''' correction/temperature line. Corrections are read 6 columns wide and temperatures 5 wide,
    ''' both ending at column 35, or at column 45 for the second staff.
    ''' </summary>
    Const POS1_KLMVERB = 30
    Const POS1_KLMTEMP = 31
    Const POS1_GRMVERB = 30
    Const POS1_GRMTEMP = 31

    Const POS1_KLDVERB = 30
    Const POS1_KLDTEMP = 31
    Const POS1_GRDVERB = 30
    Const POS1_GRDTEMP = 31

    Const POS2_LATTENNR = 40
    Const POS2_STRICHE = 42
    Const POS2_DATUM = 38
    Const POS2_STELLE = 38
    Const POS2_KOEFF = 42
    Const POS2_KOEFFART = 45

    Const POS2_KLMVERB = 40
    Const POS2_KLMTEMP = 41
    Const POS2_GRMVERB = 40
    Const POS2_GRMTEMP = 41

    Const POS2_KLDVERB = 40
    Const POS2_KLDTEMP = 41
    Const POS2_GRDVERB = 40
    Const POS2_GRDTEMP = 41

    ''' <summary>
    ''' Keys matched against the text before the colon in SetDataFromCCD. Auftragsnummer, Hersteller
    ''' and Kal. Druck have no Case there, so lines with those keys are skipped.
    ''' </summary>
    Const FM2_AUFTRAG As String = "Auftragsnummer"
    Const FM2_DATUM As String = "Messdatum"
    Const FM2_LATTENART As String = "Lattenart"
    Const FM2_LATTENTYP As String = "Lattentyp"
    Const FM2_LATTENNR As String = "Lattennummer"
    Const FM2_EIGENTUEMER As String = "Eigentümer"
    Const FM2_HERSTELLER As String = "Hersteller"

    Const FM2_KAL_TEMP As String = "Kal. Temperatur"
    Const FM2_KAL_DRUCK As String = "Kal. Druck"
    Const FM2_KAL_MO_R As String = "Kal. m0 r"
    Const FM2_KAL_SIGMA_MO_R As String = "Kal. sigma m0 r"
    Const FM2_KAL_MO_L As String = "Kal. m0 l"
    Const FM2_KAL_SIGMA_MO_L As String = "Kal. sigma m0 l"
    Const FM2_KAL_LO As String = "Kal. l0"
    Const FM2_KAL_SIGMA_LO As String = "Kal. sigma l0"
    Const FM2_KAL_STRICH_R As String = "Kal. Einzelstr. r"
    Const FM2_KAL_STRICH_L As String = "Kal. Einzelstr. l"
    Const FM2_KAL_STRICHFIRSTLAST_R As String = "Erfasste Striche r"
    Const FM2_KAL_STRICHFIRSTLAST_L As String = "Erfasste Striche l"

    ''' <summary>
    ''' Primary key of the TabKalsLatten row (column KeyKallatte). While the object is new, a value
    ''' of 0 or less makes WriteByCmd generate the next free key.
    ''' </summary>
    Private mKey As Integer
    ''' <summary>
    ''' Key of the large-division calibration. The constructor sets it to -1, and ReadFromConn and
    ''' DeleteInDB skip the large division while it is negative.
    ''' </summary>
    Private mKeyKal2 As Integer
    ''' <summary>
    ''' Kind of expansion coefficient. ReadKaldatei accepts only "I" or "P", and the constructor
    ''' defaults to "P".
    ''' </summary>
    Private mKoeffArt As String
    ''' <summary>
    ''' Coefficient kept as text. ReadFromRow normalises it through Val, and AusdehnungPPM10
    ''' converts it to Double.
    ''' </summary>
    Private mKoeffWert As String
    ''' <summary>
    ''' Set to "n" by the constructor and to "o" by ReadFromConn.
    ''' </summary>
    Private mAkt As String
    Private mUsed As Boolean
    ''' <summary>
    ''' Staff key. In GetSQLForListe it is joined against tabLatte.nummer, and ReadFromConn loads
    ''' the clsNivLatte from it.
    ''' </summary>
    Private mKeyLatte As Integer
    ''' <summary>
    ''' Key of the small (or only) division calibration. It starts at 0, and TransferAllToConn
    ''' replaces it with the key that the written division received.
    ''' </summary>
    Private mKeyKal As Integer
    Private mDatum As Date


    Private mKalTKl As clsKalTeilung        'Kalteilung zur kleinen teilung
    Private mKalTGr As clsKalTeilung        'Kalteilung zur großen teilung
    ''' <summary>
    ''' ReadFileFromCCD recreates mKalT1 and mKalT2 on every call. SetDataFromCCD fills them, the
    ''' "r" keys going to mKalT1 and the "l" keys to mKalT2, before they are moved into mKalTKl and
    ''' mKalTGr.
    ''' </summary>
    Private mKalT1 As clsKalTeilung         'Tmp Variable zum Lesen der Latte 1
    Private mKalT2 As clsKalTeilung         'Tmp Variable zum Lesen der Latte 2
    Private mLatte As clsNivLatte
    Private mEichstelle As String
    ''' <summary>
    ''' Stored by ReadFromConn and AddByCmd. The parameterless DeleteInDB uses it.
    ''' </summary>
    Private mConn As OleDbConnection        'Verbindung DB
    Private mFileKal As String              'Kal-Datei
    ''' <summary>
    ''' EDITSTATUS_NEW makes WriteByCmd insert a row. After a successful insert, update or
    ''' ReadFromRow, the status becomes EDITSTATUS_OLD, and later writes then update the row.
    ''' </summary>
    Private mEditStatus As Integer
    ''' <summary>
    ''' mTypLatte and mNrLatte are filled only by ReadRowForListe, from the joined type and staff
    ''' names.
    ''' </summary>
    Private mTypLatte As String  'Aus SQL
    Private mNrLatte As String   'Aus SQL


    Public Property KeyLatte() As Integer
        Get
            Return mKeyLatte
        End Get
        Set(ByVal Value As Integer)
            mKeyLatte = Value
        End Set
    End Property

    Public Property KeyKal() As Integer
        Get
            Return mKeyKal
        End Get
        Set(ByVal Value As Integer)
            mKeyKal = Value
        End Set
    End Property

    Public Property KeyKal2() As Integer
        Get
            Return mKeyKal2
        End Get
        Set(ByVal Value As Integer)
            mKeyKal2 = Value
        End Set
    End Property


    Public Property EditStatus() As Integer
        Get
            Return mEditStatus
        End Get
        Set(ByVal Value As Integer)
            mEditStatus = Value
        End Set
    End Property


    Public Property Conn() As OleDbConnection
        Get
            Return mConn
        End Get
        Set(ByVal Value As OleDbConnection)
            mConn = Value
        End Set
    End Property

    Public ReadOnly Property AnzTeilStriche() As Integer
        Get
            On Error GoTo L0

            ' Strokes of both divisions, as ReadKaldatei and ReadFileFromCCD fill them. If either
            ' is Nothing, the error handler leaves the result at 0.
            AnzTeilStriche = mKalTKl.StrichVerb.Count + mKalTGr.StrichVerb.Count

L0:
        End Get
    End Property

    Public Property Used() As Boolean
        Get
            Return mUsed
        End Get
        Set(ByVal Value As Boolean)
            mUsed = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses CDbl on the stored text, so an empty or non-numeric KoeffWert raises an exception here.
    ''' The constructor's default is "7".
    ''' </summary>
    Public ReadOnly Property AusdehnungPPM10() As Double
        Get
            Return CDbl(mKoeffWert)
        End Get
    End Property

    Public Property Latte() As clsNivLatte
        Get
            Return mLatte
        End Get
        Set(ByVal Value As clsNivLatte)
            mLatte = Value
        End Set
    End Property

    Public ReadOnly Property NrLatte() As String
        Get
            Return mNrLatte
        End Get
    End Property


    Public ReadOnly Property TypLatte() As String
        Get
            Return mTypLatte
        End Get
    End Property


    Public Property Key() As Integer
        Get
            Return mKey
        End Get
        Set(ByVal Value As Integer)
            mKey = Value
        End Set
    End Property

    Public Property FileKal() As String
        Get
            Return mFileKal
        End Get
        Set(ByVal Value As String)
            mFileKal = Value
        End Set
    End Property


    Public Property KalTKl() As clsKalTeilung
        Get
            Return mKalTKl
        End Get
        Set(ByVal Value As clsKalTeilung)
            mKalTKl = Value
        End Set
    End Property

    Public Property KalTGr() As clsKalTeilung
        Get
            Return mKalTGr
        End Get
        Set(ByVal Value As clsKalTeilung)
            mKalTGr = Value
        End Set
    End Property


    Public Property KoeffArt() As String
        Get
            Return mKoeffArt
        End Get
        Set(ByVal Value As String)
            mKoeffArt = Value
        End Set
    End Property


    Public Property KoeffWert() As String
        Get
            Return mKoeffWert
        End Get
        Set(ByVal Value As String)
            mKoeffWert = Value
        End Set
    End Property

    Public Property Eichstelle() As String
        Get
            Return mEichstelle
        End Get
        Set(ByVal Value As String)
            mEichstelle = Value
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds year-month-day with zero padding and dashes, so ordering the strings alphabetically
    ''' gives chronological order.
    ''' </summary>
    Public ReadOnly Property DatumToSort() As String
        Get
            DatumToSort = Format2(mDatum.Year, "0000") & "-" & Format2(mDatum.Month, "00") & "-" & Format2(mDatum.Day, "00")
        End Get

    End Property


    ''' <summary>
    ''' Builds day, month and year as 2+2+4 digits without separators. This is the 8-character
    ''' layout that ReadKaldatei slices into Left 2, Mid 3 of length 2, and Mid 5 of length 4.
    ''' </summary>
    Public ReadOnly Property DatumTTMMJJJJ() As String
        Get
            DatumTTMMJJJJ = Format2(mDatum.Day, "00") & Format2(mDatum.Month, "00") & Format2(mDatum.Year, "0000")
        End Get

    End Property


    ''' <summary>
    ''' A fresh object counts as new with no large division (KeyKal2 = -1), coefficient 7 of kind
    ''' "P", and not used.
    ''' </summary>
    Public Sub New()
        mEditStatus = EDITSTATUS_NEW
        mKeyKal = 0
        mKeyKal2 = -1
        mAkt = "n"
        mKoeffArt = "P"
        mKoeffWert = CStr(7)
        mUsed = False

    End Sub

    ''' <summary>
    ''' Parses a calibration file that describes two staffs side by side, writing into rLatte1 and
    ''' rLatte2. Both objects' KalTKl and KalTGr must already exist, because values are assigned
    ''' into them. Each block is a key line, 13 fixed header lines and optional stroke sections. A
    ''' later block overwrites the header values but appends its strokes to the existing lists.
    ''' </summary>
    Public Function ReadKaldatei(ByVal Filename As String, ByRef rLatte1 As clsKalLatte, ByRef rLatte2 As clsKalLatte, ByRef lattenpaar As Integer) As clsErrCol
        Dim iFile As Integer
        Dim rZeile As String
        Dim j, i As Integer
        Dim pos As Integer
        Dim strVal As String
        Dim ivAnzTeilStrich1 As Integer
        Dim ivAnzTeilStrich2 As Integer
        Dim lineLength As Integer
        Dim iStrich As Integer
        Dim svAnzGross As Integer
        Dim iAnzBloecke As Integer


        Dim col As clsErrCol
        Dim oKalStrichVerb As clsKalStrichVerb


        Dim oKalTKlein As clsKalTeilung
        Dim oKalTGross As clsKalTeilung

        ' Starts empty so that any step can add a message. At the end, an empty collection is
        ' turned into Nothing.
        ReadKaldatei = New clsErrCol



        Try
            ' Uses legacy file-number I/O. If the open fails, the code jumps to L0, where the
            ' close attempt is wrapped in its own Try.
            iFile = FreeFile()
            FileOpen(iFile, Filename, OpenMode.Input, OpenAccess.Read)
        Catch
            ReadKaldatei.AddString("Fehler beim Öffnen: " & Err.Description)
            GoTo L0
        End Try

        Try

            ' Inside the loop, each LineInput consumes the next physical line. A file that ends
            ' mid-block throws, and the Catch below records that as a message.
            Do While EOF(iFile) = False
                rZeile = LineInput(iFile)
                ' Blank lines between blocks are skipped. The first non-blank line is taken as the
                ' pair-key line.
                If Trim(rZeile) <> "" Then
                    pos = POS_KEYPAAR
                    strVal = Mid(rZeile, pos, 4)
                    If Not IsNumeric(strVal) Then
                        ReadKaldatei.AddString("Lattenpaar " & strVal & " nicht numerisch")
                        GoTo L0
                    End If

                    ' lattenpaar is ByRef, so the caller receives the pair number of the last
                    ' block read.
                    lattenpaar = CInt(Mid(rZeile, pos, 4))


                    'Latte 1, übergeben
                    'Latte 2, übergeben
                    'Anzahl Teilstriche Latte 1, übergeben
                    'Anzahl Teilstriche Latte 2, übergeben
                    'Datum, übergeben

                    'Lattenart, noch nicht verwendet(muss 'n' sein)
                    'Lattennummer ' Lattenmeter wird hier nicht aktualisiert
                    rZeile = LineInput(iFile)
                    ' The same staff number is stored in both divisions of a staff. Lattenmeter is
                    ' left for the correction lines further down.
                    strVal = Trim(Mid(rZeile, POS1_LATTENNR, 6))
                    rLatte1.KalTKl.Lattennummer = strVal
                    rLatte1.KalTGr.Lattennummer = strVal

                    strVal = Trim(Mid(rZeile, POS2_LATTENNR, 6))
                    rLatte2.KalTKl.Lattennummer = strVal
                    rLatte2.KalTGr.Lattennummer = strVal

                    rZeile = LineInput(iFile)

                    ' A blank stroke count is treated as 0, which later skips the stroke section
                    ' for that staff.
                    strVal = Trim(Mid(rZeile, POS1_STRICHE, 4))
                    If strVal = "" Then strVal = "0"
                    If Not IsNumeric(strVal) Then
                        ReadKaldatei.AddString("Latte 2, Anzahl Teilstriche der großen Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If
                    ivAnzTeilStrich1 = CInt(strVal)

                    strVal = Trim(Mid(rZeile, POS2_STRICHE, 4))
                    If strVal = "" Then strVal = "0"
                    If Not IsNumeric(strVal) Then
                        ReadKaldatei.AddString("Latte 2, Anzahl Teilstriche der großen Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If
                    ivAnzTeilStrich2 = CInt(strVal)


                    rZeile = LineInput(iFile)
                    strVal = Mid(rZeile, POS1_DATUM, 8)
                    ' Rebuilds the ddMMyyyy text as dd.MM.yyyy for CDate, which parses it with the
                    ' current culture. A text that is not a date throws and lands in the Catch.
                    ' The date is copied to both divisions.
                    rLatte1.Datum = CDate(Left(strVal, 2) & "." & Mid(strVal, 3, 2) & "." & Mid(strVal, 5, 4))
                    rLatte1.KalTKl.Datum = rLatte1.Datum
                    rLatte1.KalTGr.Datum = rLatte1.Datum

                    strVal = Mid(rZeile, POS2_DATUM, 8)
                    rLatte2.Datum = CDate(Left(strVal, 2) & "." & Mid(strVal, 3, 2) & "." & Mid(strVal, 5, 4))
                    rLatte2.KalTKl.Datum = rLatte2.Datum
                    rLatte2.KalTGr.Datum = rLatte2.Datum


                    rZeile = LineInput(iFile)
                    'Eichstelle:
                    rLatte1.Eichstelle = Trim(Mid(rZeile, POS1_STELLE, 8))
                    ' The calibration site is taken as trimmed text with no check, 8 columns per
                    ' staff.
                    rLatte2.Eichstelle = Trim(Mid(rZeile, POS2_STELLE, 8))

                    rZeile = LineInput(iFile)
                    ' Reads only two columns, so at most two digits of the coefficient are taken.
                    ' For a right-aligned "7 P" these columns hold " 7", which IsNumeric accepts.
                    strVal = Mid(rZeile, POS1_KOEFF, 2) 'Ausdehnungskoeff  1
                    If Not IsNumeric(strVal) Then
                        ReadKaldatei.AddString("Latte 1, Ausdehnungskoeffizient nicht numerisch: " & strVal)
                        GoTo L0
                    End If
                    rLatte1.KoeffWert = strVal
                    strVal = Mid(rZeile, POS1_KOEFFART, 1)
                    ' The kind letter must be exactly "I" or "P". Anything else aborts the whole
                    ' read with a message.
                    If Not (strVal = "I" Or strVal = "P") Then
                        ReadKaldatei.AddString("Latte 1, Art Ausdehnungskoeffizient ungültig: " & strVal)
                        GoTo L0
                    End If
                    rLatte1.KoeffArt = strVal
                    strVal = Mid(rZeile, POS2_KOEFF, 2) 'Ausdehnungskoeff  2
                    If Not IsNumeric(strVal) Then
                        ReadKaldatei.AddString("Latte 2, Ausdehnungskoeffizient nicht numerisch: " & strVal)
                        GoTo L0
                    End If
                    rLatte2.KoeffWert = strVal
                    strVal = Mid(rZeile, POS2_KOEFFART, 1)
                    If Not (strVal = "I" Or strVal = "P") Then
                        ReadKaldatei.AddString("Latte 2, Art Ausdehnungskoeffizient ungültig: " & strVal)
                        GoTo L0
                    End If
                    rLatte2.KoeffArt = strVal

                    rZeile = LineInput(iFile)
                    ' The mean correction may be numeric or blank. Blank leaves Lattenmeter empty,
                    ' which later makes the staff count as a single-division staff ("e").
                    strVal = Trim(Mid(rZeile, POS1_KLMVERB, 6)) 'Lattenkorrektion(Kl.Teil.)
                    If IsNumeric(strVal) Then
                        rLatte1.KalTKl.Lattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte1.KalTKl.Lattenmeter = strVal
                    Else
                        ReadKaldatei.AddString("Latte 1, Mittl. LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    strVal = Trim(Mid(rZeile, POS2_KLMVERB, 6)) 'Lattenkorrektion(Kl.Teil.)
                    If IsNumeric(strVal) Then
                        rLatte2.KalTKl.Lattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte2.KalTKl.Lattenmeter = strVal
                    Else
                        ReadKaldatei.AddString("Latte 2, Mittl. LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    rZeile = LineInput(iFile)
                    ' A numeric temperature is stored. A blank or non-numeric one is accepted only
                    ' while the division's Temperatur is still empty; otherwise the read stops
                    ' with a message.
                    strVal = Trim(Mid(rZeile, POS1_KLMTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte1.KalTKl.Temperatur = strVal
                    ElseIf rLatte1.KalTKl.Temperatur = "" Then
                        rLatte1.KalTKl.Temperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 1, Temperatur zu Mittl. LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    strVal = Trim(Mid(rZeile, POS2_KLMTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte2.KalTKl.Temperatur = strVal
                    ElseIf rLatte2.KalTKl.Temperatur = "" Then
                        rLatte2.KalTKl.Temperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 2, Temperatur zu Mittl. LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    rZeile = LineInput(iFile)
                    strVal = Trim(Mid(rZeile, POS1_GRMVERB, 6)) 'mittl. Lattenkorrektion(Gr.Teil)
                    If IsNumeric(strVal) Then
                        rLatte1.KalTGr.Lattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte1.KalTGr.Lattenmeter = strVal
                    Else
                        ReadKaldatei.AddString("Latte 1, Mittl. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    strVal = Trim(Mid(rZeile, POS2_GRMVERB, 6)) 'mittl. Lattenkorrektion(Gr.Teil)
                    If IsNumeric(strVal) Then
                        rLatte2.KalTGr.Lattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte2.KalTGr.Lattenmeter = ""
                    Else
                        ReadKaldatei.AddString("Latte 2, Mittl. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    rZeile = LineInput(iFile)
                    strVal = Trim(Mid(rZeile, POS1_GRMTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte1.KalTGr.Temperatur = strVal
                    ElseIf rLatte1.KalTGr.Temperatur = "" Then
                        rLatte1.KalTGr.Temperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 1, Temperatur zu Mittl. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    strVal = Trim(Mid(rZeile, POS2_GRMTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte2.KalTGr.Temperatur = strVal
                    ElseIf rLatte2.KalTGr.Temperatur = "" Then
                        rLatte2.KalTGr.Temperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 2, Temperatur zu Mittl. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    rZeile = LineInput(iFile)
                    strVal = Trim(Mid(rZeile, POS1_KLDVERB, 6)) 'Durchschnittl. Lattenkorrektion(Kl.Teil)
                    If IsNumeric(strVal) Then
                        rLatte1.KalTKl.DLattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte1.KalTKl.DLattenmeter = ""
                    Else
                        ReadKaldatei.AddString("Latte 1, Durchschn. LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    strVal = Trim(Mid(rZeile, POS2_KLDVERB, 6)) 'Durchschnittl. Lattenkorrektion(Kl.Teil)
                    If IsNumeric(strVal) Then
                        rLatte2.KalTKl.DLattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte2.KalTKl.DLattenmeter = strVal
                    Else
                        ReadKaldatei.AddString("Latte 2, Durchschn. LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    rZeile = LineInput(iFile)
                    ' An average-correction temperature of exactly "0" clears both DLattenmeter
                    ' and DTemperatur. WriteKaldatei writes empty values as "0", so an empty
                    ' average survives a write/read round trip as empty.
                    strVal = Trim(Mid(rZeile, POS1_KLDTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte1.KalTKl.DTemperatur = strVal
                        If rLatte1.KalTKl.DTemperatur = "0" Then
                            rLatte1.KalTKl.DLattenmeter = ""
                            rLatte1.KalTKl.DTemperatur = ""
                        End If
                    ElseIf rLatte1.KalTKl.DTemperatur = "" Then
                        rLatte1.KalTKl.DTemperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 1, Temperatur zu Durchschn LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    strVal = Trim(Mid(rZeile, POS2_KLDTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte2.KalTKl.DTemperatur = strVal
                        If rLatte2.KalTKl.DTemperatur = "0" Then
                            rLatte2.KalTKl.DLattenmeter = ""
                            rLatte2.KalTKl.DTemperatur = ""
                        End If
                    ElseIf rLatte2.KalTKl.DTemperatur = "" Then
                        rLatte2.KalTKl.DTemperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 2, Temperatur zu Durchschn LKorr kleine Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    rZeile = LineInput(iFile)
                    strVal = Trim(Mid(rZeile, POS1_GRDVERB, 6)) 'Durchschnittl. Lattenkorrektion(Gr.Teil.)
                    If IsNumeric(strVal) Then
                        rLatte1.KalTGr.DLattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte1.KalTGr.DLattenmeter = strVal
                    Else
                        ReadKaldatei.AddString("Latte 1, Durchschn. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    strVal = Trim(Mid(rZeile, POS2_GRDVERB, 6)) 'Durchschnittl. Lattenkorrektion(Gr.Teil.)
                    If IsNumeric(strVal) Then
                        rLatte2.KalTGr.DLattenmeter = strVal
                    ElseIf strVal = "" Then
                        rLatte2.KalTGr.DLattenmeter = strVal
                    Else
                        ReadKaldatei.AddString("Latte 2, Durchschn. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    rZeile = LineInput(iFile)
                    strVal = Trim(Mid(rZeile, POS1_GRDTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte1.KalTGr.DTemperatur = strVal
                        If rLatte1.KalTGr.DTemperatur = "0" Then
                            rLatte1.KalTGr.DLattenmeter = ""
                            rLatte1.KalTGr.DTemperatur = ""
                        End If
                    ElseIf rLatte1.KalTGr.DTemperatur = "" Then
                        rLatte1.KalTGr.DTemperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 1, Temperatur zu Durchschn. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If


                    strVal = Trim(Mid(rZeile, POS2_GRDTEMP, 5)) 'Temperatur"
                    If IsNumeric(strVal) Then
                        rLatte2.KalTGr.DTemperatur = strVal
                        If rLatte2.KalTGr.DTemperatur = "0" Then
                            rLatte2.KalTGr.DLattenmeter = ""
                            rLatte2.KalTGr.DTemperatur = ""
                        End If
                    ElseIf rLatte2.KalTGr.DTemperatur = "" Then
                        rLatte2.KalTGr.DTemperatur = ""
                    Else
                        ReadKaldatei.AddString("Latte 2, Temperatur zu Durchschn. LKorr große Teilung nicht numerisch: " & strVal)
                        GoTo L0
                    End If

                    'Teilstriche einlesen
                    If ivAnzTeilStrich1 > 0 Then
                        iStrich = 0
                        ' Skips the stroke title line. WriteTeilStriche writes the staff number
                        ' there, and the value is not read back.
                        rZeile = LineInput(iFile)
                        ' The number of data lines is the stroke count divided by 10, rounded up,
                        ' because each line holds up to 10 values. For example, 25 strokes give 2
                        ' full lines plus 1, so 3 lines.
                        lineLength = CInt(Int(ivAnzTeilStrich1 / 10))     'Anzahl Zeilen
                        If ivAnzTeilStrich1 Mod 10 <> 0 Then lineLength += 1


                        ' The first svAnzGross strokes go to the small division and the rest to
                        ' the large one. CInt rounds halves to even: 25 strokes give 12.5, which
                        ' becomes 12, so 12 small and 13 large. 27 strokes give 13.5, which
                        ' becomes 14.
                        svAnzGross = CInt(ivAnzTeilStrich1 / 2)
                        oKalTKlein = rLatte1.KalTKl

                        For i = 0 To lineLength - 1
                            rZeile = LineInput(iFile)

                            ' Limits the last line to the strokes that remain. For 25 strokes and
                            ' i = 2, Min(9, 25 - 20 - 1) = 4, so fields 0 to 4 are read, which is
                            ' 5 values.
                            For j = 0 To Math.Min(9, ivAnzTeilStrich1 - i * 10 - 1)

                                iStrich = iStrich + 1
                                oKalStrichVerb = New clsKalStrichVerb
                                ' Field j occupies columns j*5+1 to j*5+5 and is stored as raw
                                ' text, so each value in the file must be exactly five columns
                                ' wide.
                                oKalStrichVerb.Verb = Mid(rZeile, (j * 5) + 1, 5)


                                oKalTKlein.StrichVerb.Add(oKalStrichVerb)
                                ' Once the running stroke number reaches the split point, further
                                ' strokes are added to the large division.
                                If iStrich = svAnzGross Then
                                    oKalTKlein = rLatte1.KalTGr
                                End If

                            Next j
                        Next i
                    End If

                    ' The second staff's strokes follow directly after the first staff's section
                    ' and are split in half in the same way.
                    If ivAnzTeilStrich2 > 0 Then
                        iStrich = 0
                        rZeile = LineInput(iFile)
                        lineLength = CInt(Int(ivAnzTeilStrich2 / 10))    'Anzahl Zeilen
                        If ivAnzTeilStrich2 Mod 10 <> 0 Then lineLength += 1

                        svAnzGross = CInt(ivAnzTeilStrich2 / 2)
                        oKalTKlein = rLatte2.KalTKl
                        For i = 0 To lineLength - 1

                            rZeile = LineInput(iFile)

                            For j = 0 To Math.Min(9, ivAnzTeilStrich2 - i * 10 - 1)

                                iStrich = iStrich + 1
                                oKalStrichVerb = New clsKalStrichVerb
                                oKalStrichVerb.Verb = Mid(rZeile, (j * 5) + 1, 5)


                                oKalTKlein.StrichVerb.Add(oKalStrichVerb)
                                If iStrich = svAnzGross Then
                                    oKalTKlein = rLatte2.KalTGr
                                End If

                            Next j

                        Next i
                    End If

                    iAnzBloecke = iAnzBloecke + 1
                End If
            Loop


        Catch ex As Exception
            ' Any exception, such as a short file or a bad date, is recorded, and execution
            ' continues with the Teilung assignment below. Aborts through GoTo L0 skip that
            ' assignment and the FileKal update.
            ReadKaldatei.AddString(ex.Message)
        End Try

        ' A staff whose small division has a mean correction gets "k"/"g" divisions; otherwise
        ' both are marked "e". TransferAllToConn writes the large division only for "k".
        If rLatte1.KalTKl.Lattenmeter <> "" Then
            rLatte1.KalTKl.Teilung = "k"
            rLatte1.KalTGr.Teilung = "g"
        Else
            rLatte1.KalTKl.Teilung = "e"
            rLatte1.KalTGr.Teilung = "e"
        End If

        If rLatte2.KalTKl.Lattenmeter <> "" Then
            rLatte2.KalTKl.Teilung = "k"
            rLatte2.KalTGr.Teilung = "g"
        Else
            rLatte2.KalTKl.Teilung = "e"
            rLatte2.KalTGr.Teilung = "e"
        End If

        ' Both staffs remember the source file.
        rLatte1.FileKal = Filename
        rLatte2.FileKal = Filename

L0:
        ' L0 is reached on normal completion and on every early abort. Closing is wrapped in a Try
        ' because the file may never have been opened.
        Try
            FileClose(iFile)
        Catch
        End Try

        ' Nothing means success. Otherwise the collection is named after the file for display.
        If ReadKaldatei.Count = 0 Then
            ReadKaldatei = Nothing
        Else
            ReadKaldatei.Name = "Fehler beim Lesen der KalDatei " & Filename
        End If
    End Function

    ''' <summary>
    ''' Converts a reading into a stroke number by dividing by 100, with CInt rounding halves to
    ''' even: 1234 gives stroke 12, and 1250 gives stroke 12 as well. The stroke's VerbMM1000
    ''' divided by 1,000,000 is returned. Any error leaves the result at 0.
    ''' </summary>
    Public Function GetTV(ByVal ablesung As Long) As Double
        Dim oStrichVerb As clsKalStrichVerb

        GetTV = 0
        On Error GoTo L0
        oStrichVerb = GetStrichVerbByNr(CInt(ablesung / 100))
        GetTV = oStrichVerb.VerbMM1000 / 1000000

L0:
    End Function

    ''' <summary>
    ''' Numbers run through both divisions: small-division strokes come first, then large-division
    ''' strokes continue the count. With 12 small strokes, number 15 becomes index 3 in the large
    ''' division. Any error, such as a missing division, returns Nothing.
    ''' </summary>
    Public Function GetStrichVerbByNr(ByVal StrichNr As Integer) As clsKalStrichVerb
        Dim AnzStriche As Integer
        Dim oKalTeilung As clsKalTeilung

        GetStrichVerbByNr = Nothing
        On Error GoTo L0
        ' If mKalTKl is Nothing, this throws, and On Error returns Nothing.
        AnzStriche = mKalTKl.StrichVerb.Count
        If StrichNr > AnzStriche Then
            StrichNr = StrichNr - AnzStriche
            oKalTeilung = mKalTGr
        Else
            oKalTeilung = mKalTKl
        End If
        GetStrichVerbByNr = CType(oKalTeilung.StrichVerb(StrichNr), clsKalStrichVerb)
L0:
    End Function


    ''' <summary>
    ''' Delegates to ReadFromConn. pConn is not reassigned.
    ''' </summary>
    Public Function ReadFromConnForEdit(ByVal Key As Integer, ByRef pConn As OleDbConnection) As clsErrCol
        ReadFromConnForEdit = ReadFromConn(Key, pConn)
    End Function


    ''' <summary>
    ''' Reads this calibration, then its divisions, then its staff, collecting every error instead
    ''' of stopping at the first. The connection is stored for later use by DeleteInDB.
    ''' </summary>
    Public Function ReadFromConn(ByVal Key As Integer, ByVal rConn As OleDbConnection) As clsErrCol
        Dim col As clsErrCol
        Dim colTmp As clsErrCol
        Dim row As DataRow


        col = New clsErrCol

        row = Nothing
        mKey = Key
        mConn = rConn
        ' ReadFromRow runs only when the row lookup reported no error.
        colTmp = TabZeileToRow("TabKalsLatten", "KeyKallatte", CStr(mKey), row, rConn)
        If colTmp IsNot Nothing Then
            col.Add(colTmp)
        Else
            ReadFromRow(row)
        End If

        mAkt = "o"

        ' A negative division key means there is no such division, so the division is left unread.
        If mKeyKal >= 0 Then
            mKalTKl = New clsKalTeilung
            colTmp = mKalTKl.ReadFromConn(mKeyKal, rConn)
            If colTmp IsNot Nothing Then
                colTmp.Name = "Fehler beim Lesen der Kalibrierdaten zur einzelnen bzw. kleinen Teilung"
                col.Add(colTmp)
            End If
        End If

        If mKeyKal2 >= 0 Then
            mKalTGr = New clsKalTeilung
            colTmp = mKalTGr.ReadFromConn(mKeyKal2, rConn)
            If colTmp IsNot Nothing Then
                colTmp.Name = "Fehler beim Lesen der Kalibrierdaten zur großen Teilung"
                col.Add(colTmp)
            End If
        End If

        'Latte lesen
        mLatte = New clsNivLatte
        ' The staff is read for every call, keyed by KeyLatte from the row. WriteKaldatei later
        ' relies on Latte.Nr being set.
        colTmp = mLatte.ReadFromConn(mKeyLatte, rConn)
        If colTmp IsNot Nothing Then
            col.Add(colTmp)
        End If
        ' Nothing signals that every part was read without error.
        If col.Count = 0 Then col = Nothing
        ReadFromConn = col

    End Function

    ''' <summary>
    ''' Fills the fields from a TabKalsLatten row and marks the object as existing, so the next
    ''' WriteByCmd issues an UPDATE.
    ''' </summary>
    Public Sub ReadFromRow(ByVal rRow As DataRow)

        mKey = CInt(rRow.Item("KeyKallatte"))
        mDatum = CDate(rRow.Item("Datum"))
        mKeyLatte = CInt(rRow.Item("KeyLatte"))
        mKoeffArt = NulltoStr(rRow.Item("KoeffArt"))
        ' Val normalises the coefficient text: "07" becomes "7", and a non-numeric value becomes
        ' "0".
        mKoeffWert = CStr(Val(NulltoStr(rRow.Item("KoeffWert"))))
        ' NulltoKey turns database nulls into the key value used for a missing division.
        mKeyKal = NulltoKey(rRow.Item("KeyKal"))
        mKeyKal2 = NulltoKey(rRow.Item("KeyKal2"))
        mEichstelle = NulltoStr(rRow.Item("Eichstelle"))
        mEditStatus = EDITSTATUS_OLD

    End Sub

    ''' <summary>
    ''' The column order matches the field list in GetSQLForListe: key, date, KeyKal, KeyKal2, staff
    ''' type name, staff name. It returns Nothing in every case.
    ''' </summary>
    Public Function ReadRowForListe(ByVal rRow As DataRow) As clsErrCol
        mKey = CInt(rRow.Item(0))
        mDatum = CDate(rRow.Item(1))
        mKeyKal = DBIntToInt(rRow.Item(2))
        mKeyKal2 = DBIntToInt(rRow.Item(3))
        mTypLatte = DBStrToStr(rRow.Item(4))
        mNrLatte = DBStrToStr(rRow.Item(5))


        mEditStatus = EDITSTATUS_OLD
        Return Nothing

    End Function

    Public Shared Function GetSQLForListe() As String
        Return GetSQLForListe(False)
    End Function

    ''' <summary>
    ''' Builds a list query over calibrations joined with their staff and staff type. Each
    ''' parenthesised level wraps one INNER JOIN. The query has no WHERE or ORDER BY clause.
    ''' </summary>
    Public Shared Function GetSQLForListe(ByVal bOnlyWithStrichVerb As Boolean) As String
        Dim StrSQL As String
        Dim StrTabelle As String
        Dim strFelder As String

        StrTabelle = ""
        strFelder = " TabKalsLatten.KeyKallatte,TabKalsLatten.Datum,TabKalsLatten.KeyKal,TabKalsLatten.KeyKal2"
        strFelder = strFelder & ",tabLattentyp.bezeichnung,tabLatte.bezeichnung"
        StrTabelle = StrTabelle & "tabLattentyp INNER JOIN ( "
        StrTabelle = StrTabelle & "tabLatte INNER JOIN (TabKalsLatten"
        ' With bOnlyWithStrichVerb, the small division and its stroke rows are joined in, so only
        ' calibrations whose KeyKal division has stroke corrections appear.
        If bOnlyWithStrichVerb Then
            StrTabelle = StrTabelle & " INNER JOIN (TabKalsTeilungen"
            StrTabelle = StrTabelle & " INNER JOIN (TabStrichVerb"
            StrTabelle = StrTabelle & ") ON TabKalsTeilungen.KeyKalTeilung=TabStrichVerb.KeyKal"
            StrTabelle = StrTabelle & ") ON TabKalsLatten.KeyKal=TabKalsTeilungen.KeyKalTeilung"

        End If
        StrTabelle = StrTabelle & ") ON TabKalsLatten.KeyLatte=tabLatte.nummer"
        StrTabelle = StrTabelle & " ) ON tabLatte.NR_Lattentyp=tabLattentyp.nummer"

        StrSQL = "SELECT "
        ' The stroke join produces one row per stroke, and DISTINCT collapses these to one row per
        ' calibration.
        If bOnlyWithStrichVerb Then
            StrSQL = StrSQL & "DISTINCT "
        End If

        StrSQL = StrSQL & strFelder & " FROM " & StrTabelle

        GetSQLForListe = StrSQL


    End Function

    ''' <summary>
    ''' Refuses to import when clsKalsLatten.IsKalExists finds a calibration for the same staff and
    ''' date; otherwise it writes everything through TransferAllToConn.
    ''' </summary>
    Public Function ImportAllToConn(ByVal rConn As OleDbConnection) As clsErrCol
        ImportAllToConn = Nothing
        If clsKalsLatten.IsKalExists(rConn, KeyLatte, CStr(Datum)) Then
            ImportAllToConn = New clsErrCol("Für die Latte und das Datum existiert bereits eine Kalibrierung")
        Else
            ImportAllToConn = TransferAllToConn(rConn)
        End If
        If ImportAllToConn IsNot Nothing Then
            ' The error title reads KalTKl.Lattennummer, so KalTKl must be set whenever an error
            ' is returned.
            ImportAllToConn.Name = "Fehler beim Import der Kalibrierung zur Latte " & Me.KalTKl.Lattennummer & " vom " & Me.Datum.ToShortDateString

        End If

    End Function

    ''' <summary>
    ''' Writes the divisions and this row through one command in one transaction, in that order,
    ''' because this row stores the keys the divisions receive. The first error rolls everything
    ''' back.
    ''' </summary>
    Public Function TransferAllToConn(ByVal rConn As OleDbConnection) As clsErrCol
        Dim trans As OleDbTransaction

        Dim col As clsErrCol
        Dim cmd As OleDbCommand
        TransferAllToConn = Nothing
        col = Nothing
        trans = Nothing
        cmd = New OleDbCommand
        Try
            ' The connection is opened here if needed and is closed at the end whether it was open
            ' before or not.
            If rConn.State <> ConnectionState.Open Then rConn.Open()
            cmd.Connection = rConn
            trans = rConn.BeginTransaction
            cmd.Transaction = trans

            ' Without a small division, only this row is written, with its current KeyKal and
            ' KeyKal2.
            If Me.mKalTKl IsNot Nothing Then
                col = Me.mKalTKl.WriteByCmd(cmd)
                If col IsNot Nothing Then
                    GoTo L0
                End If
                ' The division's key is known only after its WriteByCmd, so it is copied into
                ' KeyKal before this row's SQL is built.
                mKeyKal = Me.mKalTKl.Key

                ' The large division is written only for two-division staffs ("k"). For "e"
                ' staffs, KeyKal2 keeps its previous value.
                If Me.mKalTKl.Teilung = "k" Then '      only if teil2 available
                    If Me.mKalTGr IsNot Nothing Then

                        col = Me.mKalTGr.WriteByCmd(cmd)
                        If col IsNot Nothing Then
                            GoTo L0
                        End If
                        mKeyKal2 = Me.mKalTGr.Key
                    End If
                End If
            End If

            ' Writing this row last ensures it refers to the division keys assigned above.
            col = Me.WriteByCmd(cmd)
            If col IsNot Nothing Then
                GoTo L0
            End If

            trans.Commit()

        Catch ex As Exception
            col = New clsErrCol(ex.Message)

        End Try
L0:

        ' Any error recorded by the steps or by the Catch triggers the rollback. The rollback sits
        ' in its own Try because trans is Nothing if BeginTransaction was never reached.
        If col IsNot Nothing Then
            Try
                trans.Rollback()
            Catch

            End Try
        End If
        Try
            rConn.Close()
        Catch

        End Try

        TransferAllToConn = col

    End Function

    ''' <summary>
    ''' Updates only the staff key of the existing row. The connection is closed afterwards only if
    ''' it was closed before the call.
    ''' </summary>
    Public Function UpdateKeyLatte(ByVal rConn As OleDbConnection) As clsErrCol
        Dim strSql As String
        Dim cmd As OleDbCommand
        Dim stOld As ConnectionState
        UpdateKeyLatte = Nothing
        cmd = New OleDbCommand
        Try
            stOld = rConn.State
            strSql = "UPDATE TabKalsLatten SET KeyLatte=" & IntToDBIntStr(mKeyLatte)
            strSql = strSql & " WHERE KeyKallatte = " & Key
            If rConn.State <> ConnectionState.Open Then rConn.Open()

            cmd.Connection = rConn
            cmd.CommandText = strSql
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            UpdateKeyLatte = New clsErrCol(ex.Message)
        End Try
        Try
            If stOld = ConnectionState.Closed Then rConn.Close()
        Catch

        End Try

    End Function

    ''' <summary>
    ''' Inserts with the current mKey as given, without generating a key, and marks the object as
    ''' existing.
    ''' </summary>
    Public Function AddByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim strSql As String

        AddByCmd = Nothing
        Try
            strSql = MakeSqlStringAdd()
            rCmd.CommandText = strSql
            SetTextParameters(rCmd)
            rCmd.ExecuteNonQuery()
            rCmd.Parameters.Clear()
            ' Remembers the connection so the parameterless DeleteInDB can use it later.
            mConn = rCmd.Connection
            mEditStatus = EDITSTATUS_OLD
        Catch ex As Exception
            AddByCmd = New clsErrCol(ex.Message)
        End Try
        If AddByCmd IsNot Nothing Then
            AddByCmd.Name = "Fehler beim Eintrag der Kalibrierung in DB"
        End If
    End Function

    ''' <summary>
    ''' Inserts when the object is new and updates otherwise. For an insert with no key yet, the key
    ''' is the table's maximum plus one, read through the same command and therefore inside its
    ''' transaction. If the maximum is 41, the new key is 42.
    ''' </summary>
    Public Function WriteByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim strSql As String
        Dim bAdd As Boolean = False
        WriteByCmd = Nothing
        Try
            WriteByCmd = CheckData()
            If WriteByCmd IsNot Nothing Then GoTo L0

            If mEditStatus = EDITSTATUS_NEW Then
                bAdd = True
                If mKey <= 0 Then
                    mKey = GetMaxValueByCmd(rCmd, "TabKalsLatten", "KeyKallatte")
                    mKey += 1
                End If

            End If
            ' Numbers and the date are written into the SQL text; the three text columns are bound
            ' as parameters.
            strSql = MakeSqlString(bAdd)
            rCmd.CommandText = strSql
            SetTextParameters(rCmd)
            rCmd.ExecuteNonQuery()
            rCmd.Parameters.Clear()
            mEditStatus = EDITSTATUS_OLD
        Catch ex As Exception
            WriteByCmd = New clsErrCol(ex.Message)
        End Try
L0:
        If WriteByCmd IsNot Nothing Then
            WriteByCmd.Name = "Fehler beim Eintrag der Kalibrierung in DB"
        End If
    End Function

    'Parameter für KoeffArt, KoeffWert und Eichstelle, in dieser Reihenfolge
    Private Sub SetTextParameters(ByVal rCmd As OleDbCommand)
        ' The command is shared with the division writes in TransferAllToConn, so old parameters
        ' are cleared first. Otherwise they would shift the positional "?" markers. Nothing values
        ' are sent as empty strings.
        rCmd.Parameters.Clear()
        rCmd.Parameters.AddWithValue("@KoeffArt", If(mKoeffArt, ""))
        rCmd.Parameters.AddWithValue("@KoeffWert", If(mKoeffWert, ""))
        rCmd.Parameters.AddWithValue("@Eichstelle", If(mEichstelle, ""))
    End Sub

    ''' <summary>
    ''' bAdd selects INSERT (including the key column) or UPDATE keyed by KeyKallatte. The three "?"
    ''' markers stand for KoeffArt, KoeffWert and Eichstelle in SetTextParameters order.
    ''' </summary>
    Private Function MakeSqlString(ByVal bAdd As Boolean) As String
        Dim strSql As String

        If bAdd Then
            strSql = "INSERT INTO TabKalsLatten(Datum,KeyLatte,KeyKal,KeyKal2,KoeffArt,KoeffWert,Eichstelle"

            strSql = strSql & ", KeyKallatte"

            strSql = strSql & ")values(" & DBDatum(mDatum) & "," & IntToDBIntStr(mKeyLatte) & "," & IntToDBIntStr(mKeyKal) & "," & IntToDBIntStr(mKeyKal2) & ",?,?,?"
            strSql = strSql & ", " & IntToDBIntStr(mKey)

            strSql = strSql & ")"

        Else
            strSql = "UPDATE TabKalsLatten SET Datum=" & DBDatum(mDatum) & ",KeyLatte=" & IntToDBIntStr(mKeyLatte) & ",KeyKal='" & IntToDBIntStr(mKeyKal) & "',KeyKal2=" & IntToDBIntStr(mKeyKal2) & ",KoeffArt=?,KoeffWert=?,Eichstelle=?"
            strSql = strSql & " WHERE KeyKallatte = " & Key
        End If

        Return strSql
    End Function

    ''' <summary>
    ''' Same INSERT as MakeSqlString, with the key as the first column. The three "?" markers are
    ''' filled by SetTextParameters.
    ''' </summary>
    Private Function MakeSqlStringAdd() As String
        Dim strSql As String

        strSql = "INSERT INTO TabKalsLatten(KeyKalLatte,Datum,KeyLatte,KeyKal,KeyKal2,KoeffArt,KoeffWert,Eichstelle)values(" & IntToDBIntStr(mKey) & "," & DBDatum(mDatum) & "," & IntToDBIntStr(mKeyLatte) & "," & IntToDBIntStr(mKeyKal) & "," & IntToDBIntStr(mKeyKal2) & ",?,?,?)"

        Return strSql
    End Function

    Public Function CheckData() As clsErrCol
        CheckData = Nothing
    End Function

    'CCD Projektdatei lesen
    Public Function ReadFileFromCCD(ByVal FileCCDPrj As String) As clsErrCol
        ' Reads a project file of "key: value" lines into two temporary divisions. It then decides
        ' which one is the small division and sets the Teilung marks. If any line produced an
        ' error, the current divisions are left unchanged.
        Dim Zeile As String
        Dim col As clsErrCol


        ReadFileFromCCD = New clsErrCol

        mKalT1 = New clsKalTeilung
        mKalT2 = New clsKalTeilung

        ' A missing file is reported before any reading is attempted.
        If Not File.Exists(FileCCDPrj) Then
            ReadFileFromCCD.AddString("Datei nicht gefunden")
            GoTo L0
        End If

        Try
            Dim rd As clsRamFile

            ' clsRamFile loads the file as records in Saetze. Each record is passed to
            ' SetDataFromCCD, and all line errors are collected.
            rd = New clsRamFile
            rd.InputData(FileCCDPrj)
            For i As Integer = 0 To rd.Saetze.Count - 1
                Zeile = CStr(rd.Saetze.Item(i))
                col = Me.SetDataFromCCD(Zeile)
                If col IsNot Nothing Then
                    ReadFileFromCCD.Add(col)
                End If
            Next

            rd = Nothing

        Catch
            ReadFileFromCCD.AddString("Fehler beim Öffnen: " & Err.Description)
            GoTo L0
        End Try

        ' Any line error stops processing before the temporary divisions replace mKalTKl and
        ' mKalTGr.
        If ReadFileFromCCD.Count > 0 Then GoTo L0
        ' Lattenart "B" means a single division, and the second object is dropped. Otherwise, the
        ' header fields the file gives only once are copied from the first division to the second.
        If mKalT1.Lattenart <> "B" Then
            mKalT2.Lattenart = mKalT1.Lattenart
            mKalT2.LattenTyp = mKalT1.LattenTyp
            mKalT2.Lattennummer = mKalT1.Lattennummer
            mKalT2.Auftraggeber = mKalT1.Auftraggeber
            mKalT2.Datum = mKalT1.Datum
            mKalT2.Temperatur = mKalT1.Temperatur
            mKalT2.Nullpunktsfehler = mKalT1.Nullpunktsfehler
            mKalT2.SigmaNullpunktsfehler = mKalT1.SigmaNullpunktsfehler
        Else
            mKalT2 = Nothing
        End If

        ' The division whose first stroke number is lower becomes the small division. This is the
        ' order GetStrichVerbByNr expects when it counts strokes across both.
        mKalTKl = mKalT1
        mKalTGr = mKalT2
        If mKalTGr IsNot Nothing Then
            If mKalT1.StrichNrFirst > mKalT2.StrichNrFirst Then
                mKalTKl = mKalT2
                mKalTGr = mKalT1
            End If
        End If
        mKalTKl.AktLfdNrTeilstriche()
        If mKalTGr IsNot Nothing Then
            mKalT2.AktLfdNrTeilstriche()
        End If


        ' A single-division ("B") staff gets the mark "e"; otherwise the divisions get "k" and
        ' "g", which TransferAllToConn checks before writing the large division.
        If mKalTKl.Lattenart <> "B" Then
            mKalTKl.Teilung = "k"
            mKalTGr.Teilung = "g"
        Else
            mKalTKl.Teilung = "e"
        End If
L0:
        If ReadFileFromCCD.Count = 0 Then
            ReadFileFromCCD = Nothing
        Else
            ReadFileFromCCD.Name = "Fehler beim Lesen der Datei " & FileCCDPrj
        End If

    End Function

    ''' <summary>
    ''' Splits one line at the first colon and stores the value in mKalT1 or mKalT2 according to the
    ''' key. Unknown keys and lines without a key before the colon are ignored silently.
    ''' </summary>
    Private Function SetDataFromCCD(ByVal zeile As String) As clsErrCol
        Dim zw As String
        Dim pos As Integer
        Dim lenz As Integer
        Dim val As String

        val = ""

        SetDataFromCCD = Nothing
        lenz = Len(zeile)
        ' An empty or one-character line is reported as an error rather than skipped.
        If lenz < 2 Then
            SetDataFromCCD = New clsErrCol("Kommando muss mindestens aus einem Zeichen bestehen, exclusive Doppelpunkt")
            Exit Function
        End If
        pos = InStr(zeile, ":")
        ' No colon (pos 0) or a colon in the first column (pos 1) means there is no key, and the
        ' line is ignored.
        If pos <= 1 Then Exit Function

        zw = Trim(Left(zeile, pos - 1))
        ' The value starts two characters after the colon, skipping ": ". In "Lattenart: B" the
        ' colon is at 10 and the length is 12, so val = "B". In "Lattenart:B" the length is 11,
        ' the test 10 < 10 fails, and val stays empty.
        If pos < lenz - 1 Then
            val = Mid(zeile, pos + 2, lenz - pos)
        End If

        ' Keys must match the FM2 constants exactly after trimming. The date is parsed with the
        ' current culture, and a failure throws to ReadFileFromCCD's Catch.
        Select Case zw
            Case FM2_DATUM
                mKalT1.Datum = Date.Parse(val)
            Case FM2_LATTENART
                mKalT1.Lattenart = val
            Case FM2_LATTENTYP
                mKalT1.LattenTyp = val
            Case FM2_LATTENNR
                mKalT1.Lattennummer = val
            Case FM2_EIGENTUEMER
                mKalT1.Auftraggeber = val
            Case FM2_KAL_TEMP
                mKalT1.Temperatur = val
            Case FM2_KAL_MO_R
                mKalT1.Lattenmeter = val
            Case FM2_KAL_SIGMA_MO_R
                mKalT1.SigmaLattenmeter = val
            Case FM2_KAL_LO
                mKalT1.Nullpunktsfehler = val
            Case FM2_KAL_SIGMA_LO
                mKalT1.SigmaNullpunktsfehler = val
            Case FM2_KAL_MO_L
                mKalT2.Lattenmeter = val
            Case FM2_KAL_SIGMA_MO_L
                mKalT2.SigmaLattenmeter = val
            Case FM2_KAL_STRICH_R
                mKalT1.AddTeilstriche(val)
            Case FM2_KAL_STRICH_L
                mKalT2.AddTeilstriche(val)
            Case FM2_KAL_STRICHFIRSTLAST_R
                mKalT1.SetStrichFirstLast(val)
            Case FM2_KAL_STRICHFIRSTLAST_L
                mKalT2.SetStrichFirstLast(val)
        End Select

    End Function

    ''' <summary>
    ''' Returns the lowest KeyKallatte, -4 for an empty table, or -5 on any error.
    ''' </summary>
    Public Shared Function GetFirstKey(ByRef rConn As OleDbConnection) As Integer
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable


        Dim strSql As String
        GetFirstKey = -5
        Try
            strSql = "SELECT TOP 1 TabKalsLatten.KeyKallatte FROM TabKalsLatten ORDER BY TabKalsLatten.KeyKallatte ASC"
            da = New OleDbDataAdapter(strSql, rConn)
            ds = New DataSet
            da.Fill(ds, "tmpTab")

            dt = ds.Tables.Item("tmpTab")

            If dt.Rows.Count = 0 Then
                GetFirstKey = -4
                GoTo L0
            End If

            GetFirstKey = CInt(dt.Rows.Item(0).Item(0))
        Catch ex As Exception
            GetFirstKey = -5
        End Try
L0:
        ds = Nothing
    End Function

    ''' <summary>
    ''' Returns the next higher KeyKallatte after the given key, -4 when none follows, or -5 on
    ''' error.
    ''' </summary>
    Public Shared Function GetNextKey(ByRef rConn As OleDbConnection, ByVal KeyLatte As Integer) As Integer
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable

        Dim strSql As String
        GetNextKey = -5
        Try
            strSql = "SELECT TOP 1 TabKalsLatten.KeyKallatte FROM TabKalsLatten WHERE TabKalsLatten.KeyKallatte > " & KeyLatte & " ORDER BY TabKalsLatten.KeyKallatte ASC"
            da = New OleDbDataAdapter(strSql, rConn)
            ds = New DataSet
            da.Fill(ds, "tmpTab")

            dt = ds.Tables.Item("tmpTab")

            If dt.Rows.Count = 0 Then
                GetNextKey = -4
                GoTo L0
            End If

            GetNextKey = CInt(dt.Rows.Item(0).Item(0))
        Catch ex As Exception
            GetNextKey = -5
        End Try
L0:
        ds = Nothing
    End Function

    Public Shared Function GetPrevKey(ByRef rConn As OleDbConnection, ByVal KeyLatte As Integer) As Integer
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable

        Dim strSql As String
        GetPrevKey = -5
        Try
            ' MAX returns one row with a null value when no smaller key exists, so the null check
            ' below, not the row count, detects the start of the table.
            strSql = "SELECT MAX( TabKalsLatten.KeyKallatte) FROM TabKalsLatten WHERE TabKalsLatten.KeyKallatte < " & KeyLatte
            da = New OleDbDataAdapter(strSql, rConn)
            ds = New DataSet
            da.Fill(ds, "tmpTab")

            dt = ds.Tables.Item("tmpTab")

            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows.Item(0).Item(0)) Then
                GetPrevKey = -4
                GoTo L0
            End If

            GetPrevKey = CInt(dt.Rows.Item(0).Item(0))
        Catch ex As Exception
            GetPrevKey = -5
        End Try
L0:
        ds = Nothing
    End Function

    ''' <summary>
    ''' Returns the highest KeyKallatte, -4 for an empty table, or -5 on error.
    ''' </summary>
    Public Shared Function GetLastKey(ByRef rConn As OleDbConnection) As Integer
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable

        Dim strSql As String
        GetLastKey = -5
        Try
            strSql = "SELECT TOP 1 TabKalsLatten.KeyKallatte FROM TabKalsLatten ORDER BY TabKalsLatten.KeyKallatte DESC"
            da = New OleDbDataAdapter(strSql, rConn)
            ds = New DataSet
            da.Fill(ds, "tmpTab")

            dt = ds.Tables.Item("tmpTab")

            If dt.Rows.Count = 0 Then
                GetLastKey = -4
                GoTo L0
            End If

            GetLastKey = CInt(dt.Rows.Item(0).Item(0))
        Catch ex As Exception
            GetLastKey = -5
        End Try
L0:
        ds = Nothing
    End Function

    ''' <summary>
    ''' Deletes only the TabKalsLatten row through the caller's command, so it joins whatever
    ''' transaction that command carries.
    ''' </summary>
    Public Shared Function DeleteByCmd(ByVal rCmd As OleDbCommand, ByVal KeyKal As Integer) As clsErrCol

        Dim strSql As String
        DeleteByCmd = Nothing


        Try

            strSql = "DELETE FROM TabKalsLatten WHERE KeyKallatte =" & KeyKal
            rCmd.CommandText = strSql
            rCmd.ExecuteNonQuery()

        Catch ex As Exception
            DeleteByCmd = New clsErrCol(ex.Message)
            DeleteByCmd.Name = "Fehler beim Löschen des Lattenkalibrierung mit der Kennung " & KeyKal

        End Try

    End Function

    ''' <summary>
    ''' Uses the connection stored by ReadFromConn or AddByCmd.
    ''' </summary>
    Public Function DeleteInDB() As clsErrCol

        Return DeleteInDB(Me.Conn)
    End Function

    ''' <summary>
    ''' Deletes dependent rows before this row, all in one transaction: tracks and strokes by this
    ''' key, then both divisions, then the calibration itself. The first failure rolls everything
    ''' back, and the connection is closed at the end.
    ''' </summary>
    Public Function DeleteInDB(ByVal rConn As OleDbConnection) As clsErrCol
        'Delete from DB: Kalspur,Striche,Teilungen, Latte
        Dim col As clsErrCol
        Dim strSQL As String
        Dim trans As OleDbTransaction
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand
        col = Nothing
        trans = Nothing
        'grundstruktur beim ändern
        Try
            If rConn.State <> ConnectionState.Open Then
                rConn.Open()
            End If


            cmd.Connection = rConn
            trans = rConn.BeginTransaction
            cmd.Transaction = trans

            ' A negative key skips the dependent deletes for that key.
            If Me.Key >= 0 Then
                col = clsKalSpur.DeleteByCmd(cmd, Me.Key)
                If col IsNot Nothing Then
                    GoTo L0
                End If
            End If
            If Me.Key >= 0 Then
                col = clsKalStrichVerb.DeleteByCmd(cmd, Me.Key)
                If col IsNot Nothing Then
                    GoTo L0
                End If
            End If
            If Me.KeyKal >= 0 Then
                col = clsKalTeilung.DeleteByCmd(cmd, Me.KeyKal)
                If col IsNot Nothing Then
                    GoTo L0
                End If
            End If
            If Me.KeyKal2 >= 0 Then
                col = clsKalTeilung.DeleteByCmd(cmd, Me.KeyKal2)
                If col IsNot Nothing Then
                    GoTo L0
                End If
            End If

            ' The calibration row is deleted last, after all rows that depend on it.
            col = DeleteByCmd(cmd, Me.Key)
            If col IsNot Nothing Then
                GoTo L0
            End If

            trans.Commit()

        Catch ex As Exception
            col = New clsErrCol(ex.Message)

        End Try
L0:
        ' The rollback is in its own Try because trans is still Nothing when opening the
        ' connection or beginning the transaction failed.
        If col IsNot Nothing Then
            Try
                trans.Rollback()
            Catch

            End Try
        End If
        Try
            rConn.Close()
        Catch

        End Try
        Return col
    End Function

    ''' <summary>
    ''' Writes the two-staff text format that ReadKaldatei parses: a pair-key line, 13 header lines
    ''' with staff 1 in an 8-wide field and staff 2 in a 10-wide field, then each staff's stroke
    ''' section. Empty values are written as "0".
    ''' </summary>
    Public Shared Function WriteKaldatei(ByVal Filename As String, ByVal rLatte1 As clsKalLatte, ByVal rLatte2 As clsKalLatte, ByVal lattenpaar As Integer) As clsErrCol

        Dim wrfile As StreamWriter
        Dim wrZeile As String


        ' Collects messages. An empty collection is returned as Nothing at the end.
        WriteKaldatei = New clsErrCol

        ' The writer is created outside the Try, so a failure to create the file throws to the
        ' caller instead of landing in the returned collection. No byte-order mark: ReadKaldatei
        ' reads through FileOpen, which does not skip one.
        wrfile = New StreamWriter(Filename, False, New UTF8Encoding(False))

        Try
            'Wird beim Lesen nicht überprüft; Latte 1, übergeben
            'Latte 2, übergeben
            'Anzahl Teilstriche Latte 1, übergeben
            'Anzahl Teilstriche Latte 2, übergeben
            'Datum, übergeben
            'Lattenart, noch nicht verwendet(muss 'n' sein)
            'Lattennummer ' Lattenmeter wird hier nicht aktualisiert

            wrZeile = StrAdaptLeft("Lattenpaarverschluesselung:", LAENGE_KEY)
            ' The pair number is padded into the 8-wide field, where ReadKaldatei reads its last
            ' four columns (32 to 35).
            wrZeile = wrZeile & StrAdaptRight(lattenpaar.ToString, LAENGE_WERT)
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Lattennummer:", LAENGE_KEY)
            ' Takes the staff number from Latte.Nr, so each staff's Latte must be loaded, for
            ' example by ReadFromConn.
            wrZeile = wrZeile & StrAdaptRight(rLatte1.Latte.Nr, LAENGE_WERT) & StrAdaptRight(rLatte2.Latte.Nr, 10)
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Strichanzahl:", LAENGE_KEY)
            ' AnzTeilStriche sums both divisions. ReadKaldatei splits this total back into halves:
            ' 25 is written, read back as 12 small and 13 large.
            wrZeile = wrZeile & StrAdaptRight(CStr(rLatte1.AnzTeilStriche), LAENGE_WERT) & StrAdaptRight(CStr(rLatte2.AnzTeilStriche), 10)
            wrfile.WriteLine(wrZeile)


            wrZeile = StrAdaptLeft("Eichdatum   :", LAENGE_KEY)
            wrZeile = wrZeile & StrAdaptRight(rLatte1.DatumTTMMJJJJ, LAENGE_WERT) & StrAdaptRight(rLatte2.DatumTTMMJJJJ, 10)
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Eichstelle  :", LAENGE_KEY)
            ' 8 columns + 2 spaces + 8 columns put staff 2's site at columns 38 to 45, matching
            ' POS2_STELLE with a width of 8.
            wrZeile = wrZeile & StrAdaptRight(rLatte1.Eichstelle, LAENGE_WERT) & "  " & StrAdaptRight(rLatte2.Eichstelle, LAENGE_WERT)
            wrfile.WriteLine(wrZeile)


            wrZeile = StrAdaptLeft("Ausdehnungskoeefizient    :", LAENGE_KEY)
            ' Number, space and kind letter are right-aligned together, so the kind lands in the
            ' last column of each field (35 or 45), where ReadKaldatei expects it.
            wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KoeffWert) & " " & rLatte1.KoeffArt, LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KoeffWert) & " " & rLatte2.KoeffArt, 10)
            wrfile.WriteLine(wrZeile)


            wrZeile = StrAdaptLeft("Mittlere LVerb.(Kl.Teil.) :", LAENGE_KEY)
            ' LeerstringTo0 writes empty values as "0", because the reader rejects neither but
            ' needs the columns filled.
            wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTKl.Lattenmeter), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTKl.Lattenmeter), 10)
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Temperatur (Kl.Teil.)     :", LAENGE_KEY)
            wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTKl.Temperatur), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTKl.Temperatur), 10)
            wrfile.WriteLine(wrZeile)


            wrZeile = StrAdaptLeft("Mittlere LVerb.(Gr.Teil.) :", LAENGE_KEY)
            ' If either staff lacks a large division, both staffs get "0" in this line and the
            ' three large-division lines that follow.
            If rLatte1.KalTGr IsNot Nothing And rLatte2.KalTGr IsNot Nothing Then
                wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTGr.Lattenmeter), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTGr.Lattenmeter), 10)
            Else
                wrZeile = wrZeile & StrAdaptRight("0", LAENGE_WERT) & StrAdaptRight("0", 10)

            End If
            wrfile.WriteLine(wrZeile)


            wrZeile = StrAdaptLeft("Temperatur (Gr.Teil.)     :", LAENGE_KEY)
            If rLatte1.KalTGr IsNot Nothing And rLatte2.KalTGr IsNot Nothing Then
                wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTGr.Temperatur), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTGr.Temperatur), 10)
            Else
                wrZeile = wrZeile & StrAdaptRight("0", LAENGE_WERT) & StrAdaptRight("0", 10)

            End If
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Durchschn.LVerb.(Kl.Teil.):", LAENGE_KEY)
            wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTKl.DLattenmeter), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTKl.DLattenmeter), 10)
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Temperatur (Kl.Teil.)     :", LAENGE_KEY)
            ' An empty average temperature is written as "0". ReadKaldatei treats "0" as "no
            ' average correction" and clears both average fields again.
            wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTKl.DTemperatur), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTKl.DTemperatur), 10)
            wrfile.WriteLine(wrZeile)


            wrZeile = StrAdaptLeft("Durchschn.LVerb.(Gr.Teil.):", LAENGE_KEY)
            If rLatte1.KalTGr IsNot Nothing And rLatte2.KalTGr IsNot Nothing Then
                wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTGr.DLattenmeter), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTGr.DLattenmeter), 10)
            Else
                wrZeile = wrZeile & StrAdaptRight("0", LAENGE_WERT) & StrAdaptRight("0", 10)

            End If
            wrfile.WriteLine(wrZeile)

            wrZeile = StrAdaptLeft("Temperatur (Gr.Teil.)     :", LAENGE_KEY)
            If rLatte1.KalTGr IsNot Nothing And rLatte2.KalTGr IsNot Nothing Then
                wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte1.KalTGr.DTemperatur), LAENGE_WERT) & StrAdaptRight(LeerstringTo0(rLatte2.KalTGr.DTemperatur), 10)
            Else
                wrZeile = wrZeile & StrAdaptRight("0", LAENGE_WERT) & StrAdaptRight("0", 10)

            End If
            wrfile.WriteLine(wrZeile)


            'Teilstriche schreiben
            WriteTeilStriche(rLatte1, wrfile)
            ' Staff 1's strokes come first, matching the order in which ReadKaldatei consumes the
            ' stroke sections.
            WriteTeilStriche(rLatte2, wrfile)
        Catch ex As Exception
            WriteKaldatei.AddString(ex.Message)
        End Try
        Try
            ' Closing flushes the writer. A failure here is ignored.
            wrfile.Close()

        Catch

        End Try

        If WriteKaldatei.Count = 0 Then
            WriteKaldatei = Nothing
        Else
            WriteKaldatei.Name = "Fehler beim Schreiben der KalDatei " & Filename
        End If

    End Function

    ''' <summary>
    ''' Writes a title line and then all stroke corrections, 10 per line, small division first with
    ''' the large division continuing on the same line. A staff with no small-division strokes gets
    ''' no section.
    ''' </summary>
    Private Shared Sub WriteTeilStriche(ByVal rLatte As clsKalLatte, ByVal wr As StreamWriter)
        Dim wrZeile As String
        Dim sStrich As clsKalStrichVerb
        Dim sNr As Integer
        Dim val As String

        ' ReadKaldatei reads a stroke section only for a nonzero count, so no title line is
        ' written when there are no strokes.
        If rLatte.KalTKl.StrichVerb.Count > 0 Then

            ' The title line is skipped by the reader; it carries the staff number.
            wrZeile = StrAdaptLeft("Teilstrichkorrektionen    :", LAENGE_KEY)
            wrZeile = wrZeile & StrAdaptRight(LeerstringTo0(rLatte.Latte.Nr), LAENGE_WERT)
            wr.WriteLine(wrZeile)
            ' sNr counts values on the current line. It is not reset between the divisions, so
            ' lines stay full: 12 small plus 13 large strokes give lines of 10, 10 and 5.
            sNr = 1
            wrZeile = ""
            For i As Integer = 0 To rLatte.KalTKl.StrichVerb.Count - 1
                sStrich = CType(rLatte.KalTKl.StrichVerb.Item(i), clsKalStrichVerb)
                If sStrich.Verb <> "" Then
                    ' The reader takes each value from a fixed 5-column slot. An empty correction
                    ' is written as the 5-character "    0", which keeps that alignment.
                    val = Format2(sStrich.VerbMM1000, "####0")
                Else
                    val = "    0"
                End If
                wrZeile = wrZeile & val
                sNr = sNr + 1
                ' The 10th value completes a line, and the next value starts a new one.
                If sNr > 10 Then
                    sNr = 1
                    wr.WriteLine(wrZeile)
                    wrZeile = ""
                End If
            Next
            ' The large division is optional. Without it, only the small-division strokes are
            ' written.
            If rLatte.KalTGr IsNot Nothing Then
                If rLatte.KalTGr.StrichVerb.Count > 0 Then
                    For i As Integer = 0 To rLatte.KalTGr.StrichVerb.Count - 1
                        sStrich = CType(rLatte.KalTGr.StrichVerb.Item(i), clsKalStrichVerb)
                        If sStrich.Verb <> "" Then
                            val = Format2(sStrich.VerbMM1000, "####0")
                        Else
                            val = "    0"
                        End If
                        wrZeile = wrZeile & val
                        sNr = sNr + 1
                        If sNr > 10 Then
                            sNr = 1
                            wr.WriteLine(wrZeile)
                            wrZeile = ""
                        End If
                    Next
                End If
            End If

            ' Flushes a last partial line, such as the 5 remaining values of 25.
            If wrZeile <> "" Then
                wr.WriteLine(wrZeile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns "0" for an empty string. In VB a Nothing string also compares equal to "", so
    ''' Nothing becomes "0" as well.
    ''' </summary>
    Public Shared Function LeerstringTo0(ByVal strWert As String) As String
        If strWert = "" Then
            LeerstringTo0 = "0"
        Else
            LeerstringTo0 = strWert
        End If
    End Function

End Class
