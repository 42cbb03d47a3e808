' Represents one directed section from a start point to an end point, read from and written to a
' fixed-width 84-column text record. The layout depends on a one-character format code: format "8"
' uses a four-digit year and a four-character observer field, and every field after the date moves
' two columns to the right. InputData fills the string fields from a line, WriteToString rebuilds
' a line from them, and both scale the height difference by 100000. CheckData validates the point
' numbers afterwards. The late-bound point objects supply coordinates, heights and gravity to
' XMitte, YMitte and BerechneNOK, whose correction DHMNOK adds to the height difference.
Option Explicit On
Imports System.Math
Imports PelroRix.modFB712EngTools
Imports PelroRix
Imports PelroRix.GlobalEnumeratorenAndConstants

''' <summary>
''' Klasse für Strecke.
''' Ein oCircuitStrecke-Objekt ist eine oriente Strecke von Punkt zu Punkt eines oCircuits.
''' </summary>
Public Class ClsLINIVStrecke


    ''' <summary>
    ''' Every record starts as a string of this many spaces. Format "8" puts "%" in the last column;
    ''' other formats put it in column 81 and leave the last three columns blank.
    ''' </summary>
    Public Const LLINIVZEILE As Integer = 84 'Länge einer Zeile in einem LINIV

    ''' <summary>
    ''' Bit flags stored together in mMarkerNeu, each in its own bit (1 and 2). SetMarker,
    ''' DeleteMarker and Ismarker can change one without touching the other, and the Marker property
    ''' works on the first bit only.
    ''' </summary>
    Public Const MARKER_STANDARD = &H1
    Public Const MARKER_STRECKEDOP = &H2


    Private mKey As Long
    Private mEpoche As Long
    Private mFormat As String

    Private mSchleife As String
    Private mBeziD As String
    Private mAuftraggeber As String
    Private mStelle As String
    Private mBeobachter As String
    Private mGenau As String
    Private mAblFolge As String
    Private mInstrTyp As String
    Private mLatteTyp As String
    Private mMessart As String
    Private mDatum As Date
    Private mAP As String
    Private mEP As String
    Private mKorrStand As String
    Private mDH As String
    Private mWeg As String
    Private mDiff As String
    Private mHerkunft As String

    'nich vom Format abhängige Strecken Attribute:
    Private mMarker2 As Boolean

    ''' <summary>
    ''' Holds all marker bits; it starts at 0, so every marker is cleared on a new object.
    ''' </summary>
    Private mMarkerNeu As Integer = 0
    Private mStatus As Long
    ''' <summary>
    ''' Typed Object, so members such as YM, XM, HM and SchwereMilliGal are resolved at run time; an
    ''' object lacking one fails only when that member is used.
    ''' </summary>
    Private mPunktA As Object ' ClsNivPunkt   'Anfangspunkt  als Objekt (weil in verschiedene Assemblys verwendet wird)
    Private mPunktE As Object 'Endpunkt als Objekt  (weil in verschiedene Assemblys verwendet wird)
    Private mIdxVerlauf As Integer ' Index der Verbindung
    Private mColorDraw As Integer

    Private mVerbDH As Double
    ''' <summary>
    ''' Set by BerechneNOK and added to the height difference in DHMNOK.
    ''' </summary>
    Private mVerbNOK As Double


    Private mGewicht As Double
    Private mNV As Double
    Private mEV As Double

    Public Sub New()
        ' Key and IdxVerlauf start at -1 instead of the default 0. All other fields keep their
        ' defaults, so the strings are Nothing until InputData or a setter fills them.
        mKey = -1
        mIdxVerlauf = -1
    End Sub


    Public Property Key() As Long
        Get
            Return mKey
        End Get
        Set(ByVal value As Long)
            mKey = value
        End Set
    End Property

    Public Property ColorDraw() As Long
        Get
            Return mColorDraw
        End Get
        Set(ByVal value As Long)
            mColorDraw = value
        End Set
    End Property

    ''' <summary>
    ''' FormatStrecke and Version read and write the same field. InputData sets it from column 1,
    ''' but WriteToString takes its format as a parameter and does not consult it.
    ''' </summary>
    Public Property FormatStrecke() As String
        Get
            Return mFormat
        End Get
        Set(ByVal value As String)
            mFormat = value
        End Set
    End Property
    Public Property IdxVerlauf() As Integer
        Get
            Return mIdxVerlauf
        End Get
        Set(ByVal value As Integer)
            mIdxVerlauf = value
        End Set
    End Property
    'Beide gleich, nur dass Format oder Version klingt besser
    Public Property Version() As String
        Get
            Return mFormat
        End Get
        Set(ByVal value As String)
            mFormat = value
        End Set
    End Property

    Public Property PunktA() As Object
        Get
            Return mPunktA
        End Get
        Set(ByVal value As Object)
            mPunktA = value
        End Set
    End Property


    Public Property PunktE() As Object
        Get
            Return mPunktE
        End Get
        Set(ByVal value As Object)
            mPunktE = value
        End Set
    End Property


    Public ReadOnly Property YMitte() As Double
        Get
            ' Both points must be set, otherwise 0 is returned. The midpoint is the plain mean,
            ' e.g. YM values 100 and 300 give 200.
            If mPunktA IsNot Nothing And mPunktE IsNot Nothing Then
                YMitte = (mPunktA.YM + mPunktE.YM) / 2
            Else
                YMitte = 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property XMitte() As Double
        Get
            If mPunktA IsNot Nothing And mPunktE IsNot Nothing Then
                XMitte = (mPunktA.XM + mPunktE.XM) / 2
            Else
                XMitte = 0.0
            End If
        End Get
    End Property


    'Allgemeine Linieninformationen 

    Public Property Status() As Long
        Get
            Return mStatus
        End Get
        Set(ByVal value As Long)
            mStatus = value
        End Set
    End Property

    Public Property Epoche() As Long
        Get
            Return mEpoche
        End Get
        Set(ByVal value As Long)
            mEpoche = value
        End Set
    End Property

    Public Property Schleife() As String
        Get
            Return mSchleife
        End Get
        Set(ByVal value As String)
            mSchleife = value
        End Set
    End Property

    Public Property BezID() As String
        Get
            Return (mBeziD)
        End Get
        Set(ByVal value As String)
            mBeziD = value
        End Set
    End Property

    ''' <summary>
    ''' Returns characters 7 to 11 of BezID, which InputData reads from columns 7-17. A BezID
    ''' shorter than 11 characters makes Substring throw.
    ''' </summary>
    Public ReadOnly Property NrLiSchl() As String
        Get
            NrLiSchl = mBeziD.Substring(6, 5)
        End Get
    End Property

    ''' <summary>
    ''' Maps the first character of NrLiSchl: a blank becomes "1", "1" becomes "3", and anything
    ''' else is returned unchanged, so a leading "2" gives "2".
    ''' </summary>
    Public ReadOnly Property OrdnungLinie() As String
        Get
            If NrLiSchl.Substring(0, 1) = " " Then
                OrdnungLinie = "1"
            ElseIf NrLiSchl.Substring(0, 1) = "1" Then
                OrdnungLinie = "3"
            Else
                OrdnungLinie = NrLiSchl.Substring(0, 1)
            End If
        End Get
    End Property

    Public Property Auftraggeber() As String
        Get
            Return mAuftraggeber
        End Get
        Set(ByVal value As String)
            mAuftraggeber = value
        End Set
    End Property

    Public Property Stelle() As String
        Get
            Return mStelle
        End Get
        Set(ByVal value As String)
            mStelle = value
        End Set
    End Property

    Public Property Beobachter() As String
        Get
            Return mBeobachter
        End Get
        Set(ByVal value As String)
            mBeobachter = value
        End Set
    End Property
    Public Property Genau() As String
        Get
            Return mGenau
        End Get
        Set(ByVal value As String)
            mGenau = value
        End Set
    End Property
    Public Property AblFolge() As String
        Get
            Return mAblFolge
        End Get
        Set(ByVal value As String)
            mAblFolge = value
        End Set
    End Property
    Public Property InstrTyp() As String
        Get
            Return mInstrTyp
        End Get
        Set(ByVal value As String)
            mInstrTyp = value
        End Set
    End Property
    Public Property LatteTyp() As String
        Get
            Return mLatteTyp
        End Get
        Set(ByVal value As String)
            mLatteTyp = value
        End Set
    End Property
    Public Property Messart() As String
        Get
            Return mMessart
        End Get
        Set(ByVal value As String)
            mMessart = value
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal value As Date)
            mDatum = value
        End Set
    End Property


    Public Property AP() As String
        Get
            Return mAP
        End Get
        Set(ByVal value As String)
            mAP = value
        End Set
    End Property


    Public Property EP() As String
        Get
            Return mEP
        End Get
        Set(ByVal value As String)
            mEP = value
        End Set
    End Property


    Public Property KorrStand() As String
        Get
            Return mKorrStand
        End Get
        Set(ByVal value As String)
            mKorrStand = value
        End Set
    End Property


    Public Property DH() As String
        Get
            Return mDH
        End Get
        Set(ByVal value As String)
            mDH = value
        End Set
    End Property


    ''' <summary>
    ''' Converts the stored text with CDbl under the current culture. InputData writes that text
    ''' with ToString under the same culture, so the round trip holds while the culture stays the
    ''' same; a blank string throws.
    ''' </summary>
    Public ReadOnly Property DHM() As Double
        Get
            Return CDbl(mDH)
        End Get
    End Property


    ''' <summary>
    ''' Before BerechneNOK runs the correction is 0, so the result equals DHM.
    ''' </summary>
    Public ReadOnly Property DHMNOK() As Double
        Get
            Return CDbl(mDH) + mVerbNOK   'einfach addieren, nur bei GPA wird V3/3 ersetzt, da nichts addiert, sondern gemittelt
        End Get
    End Property


    Public Property Weg() As String
        Get
            Return mWeg
        End Get
        Set(ByVal value As String)
            mWeg = value
        End Set
    End Property


    ''' <summary>
    ''' WegM is always 1000 times WegKM, e.g. a field "0250" gives 2.5 and 2500.
    ''' </summary>
    Public ReadOnly Property WegKM() As Double
        Get
            Return CDbl(mWeg) / 100
        End Get
    End Property


    Public ReadOnly Property WegM() As Double
        Get
            Return CDbl(mWeg) * 10
        End Get
    End Property


    Public Property Diff() As String
        Get
            Return mDiff
        End Get
        Set(ByVal value As String)
            mDiff = value
        End Set
    End Property


    Public Property Herkunft() As String
        Get
            Return mHerkunft
        End Get
        Set(ByVal value As String)
            mHerkunft = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes only the MARKER_STANDARD bit of mMarkerNeu, the same bit
    ''' Ismarker(MARKER_STANDARD) tests; the Boolean field mMarker2 is not involved.
    ''' </summary>
    Public Property Marker() As Boolean
        Get
            If (mMarkerNeu And MARKER_STANDARD) Then Return True
            Return False
        End Get
        Set(ByVal value As Boolean)
            If (value) Then
                mMarkerNeu = mMarkerNeu Or MARKER_STANDARD
            Else
                ' OR first sets the bit and XOR then flips it back to 0, so the bit ends up
                ' cleared whether or not it was set before, and all other bits stay as they were.
                mMarkerNeu = mMarkerNeu Or MARKER_STANDARD
                mMarkerNeu = mMarkerNeu Xor MARKER_STANDARD
            End If
        End Set
    End Property


    'Allgemeine Strecken Attribute:

    Public Property VerbDH() As Double
        Get
            Return mVerbDH
        End Get
        Set(ByVal value As Double)
            mVerbDH = value
        End Set
    End Property


    Public Property VerbNOK() As Double
        Get
            Return mVerbNOK
        End Get
        Set(ByVal value As Double)
            mVerbNOK = value
        End Set
    End Property


    Public Property NV() As Double
        Get
            Return mNV
        End Get
        Set(ByVal value As Double)
            mNV = value
        End Set
    End Property

    Public Property EV() As Double
        Get
            Return mEV
        End Get
        Set(ByVal value As Double)
            mEV = value
        End Set
    End Property

    Public Property Gewicht() As Double
        Get
            Return mGewicht
        End Get
        Set(ByVal value As Double)
            mGewicht = value
        End Set
    End Property

    ''' <summary>
    '''  Setzen des Markers Kant
    ''' </summary>
    Public Sub SetMarker(ByVal MarkerId As Integer)
        ' Several flags may be combined in one call, e.g. MARKER_STANDARD Or MARKER_STRECKEDOP
        ' sets both bits.
        mMarkerNeu = mMarkerNeu Or MarkerId
    End Sub

    ''' <summary>
    '''  Löschen des Markers
    ''' </summary>
    Public Sub DeleteMarker(ByVal MarkerId As Integer)
        ' Same set-then-toggle sequence as in Marker: the bits in MarkerId end up 0 and the others
        ' are kept, e.g. 3 with MarkerId 2 becomes 1.
        mMarkerNeu = mMarkerNeu Or MarkerId
        mMarkerNeu = mMarkerNeu Xor MarkerId
    End Sub

    ''' <summary>
    '''  Abfrage des Markers
    ''' </summary>
    Public Function Ismarker(ByVal MarkerId As Integer) As Boolean
        ' True if any bit of MarkerId is set, not necessarily all of them; a MarkerId of 0 always
        ' gives False.
        If (mMarkerNeu And MarkerId) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Schreibt eine Strecke in einen String
    ''' Der String wird so in die Datei geschrieben und hat somit 
    ''' eine fest vorgegebene Länge.
    ''' </summary>
    ''' <param name="strFormat">Das Datenformat des LEV-Strecke</param>
    Public Function WriteToString(ByVal strFormat As String) As String

        ' The Mid statement overwrites characters in place and never changes the length. A source
        ' shorter than the target range leaves the remaining blanks, and a longer one is cut off.
        Dim strZeile As New String(" "c, LLINIVZEILE)
        Dim Datum As Double
        ' The caller's format code, not mFormat, decides the layout, so a line read in one format
        ' can be written in another.
        Mid(strZeile, 1, 1) = strFormat
        'Strecke
        Mid(strZeile, 2, 5) = mSchleife
        Mid(strZeile, 7, 11) = mBeziD

        Mid(strZeile, 18, 4) = mAuftraggeber
        Mid(strZeile, 22, 4) = mStelle

        ' Format "8" gives the observer four columns. Other formats give it three and put Herkunft
        ' in column 29, while format "8" writes Herkunft near the end of the line instead.
        If strFormat = "8" Then
            Mid(strZeile, 26, 4) = mBeobachter
        Else
            Mid(strZeile, 26, 3) = mBeobachter
            Mid(strZeile, 29, 1) = mHerkunft
        End If

        Mid(strZeile, 30, 1) = mGenau
        Mid(strZeile, 31, 2) = mAblFolge
        Mid(strZeile, 33, 2) = mInstrTyp
        Mid(strZeile, 35, 2) = mLatteTyp
        Mid(strZeile, 37, 1) = mMessart


        ' Format "8" writes year, month and day in columns 38-45; other formats use 38-43 with a
        ' two-digit year, which is why all later fields start at 44 instead of 46.
        If strFormat = "8" Then
            Mid(strZeile, 38, 4) = mDatum.Year.ToString
            Mid(strZeile, 42, 2) = Format(mDatum.Month, "00")
            Mid(strZeile, 44, 2) = Format(mDatum.Day, "00")
        Else
            Mid(strZeile, 38, 2) = Right(mDatum.Year.ToString, 2)
            Mid(strZeile, 40, 2) = Format(mDatum.Month, "00")
            Mid(strZeile, 42, 2) = Format(mDatum.Day, "00")
        End If

        Dim strpos As Integer

        If strFormat = "8" Then
            strpos = 46
        Else
            strpos = 44
        End If

        ' Each point number takes ten columns. The first five characters are copied as text and
        ' the last five are converted with CInt and passed through Format2, so a non-numeric or
        ' missing tail throws out of this method, which has no error handling.
        Mid(strZeile, strpos, 5) = Left(mAP, 5)
        Mid(strZeile, strpos + 5) = Format2(CInt(Mid(mAP, 6, 5)), "####0")
        Mid(strZeile, strpos + 10) = Left(mEP, 5)
        Mid(strZeile, strpos + 10 + 5) = Format2(CInt(Mid(mEP, 6, 5)), "####0")
        ' Fields are placed relative to strpos: AP 0-9, EP 10-19, correction state 20, height
        ' difference 21-29, Weg 30-33, Diff 34-36 and, for format "8", Herkunft 37. With strpos 46
        ' that last field lands in column 83, just before the "%".
        Mid(strZeile, strpos + 20, 1) = mKorrStand

        'Umrechnen auf 0 Nachkommastellen & mal 100000

        Datum = CDbl(mDH)
        ' Inverse of the scaling in InputData: 1.2345 becomes 123450. Rounded, because the
        ' product of a binary double can fall just short, e.g. 1.001 gives 100099.99999999999.
        Datum = Math.Round(Datum * 10 ^ 5)

        ' Nine columns hold the scaled integer, e.g. DH "-0.01234" becomes -1234.
        Mid(strZeile, strpos + 21, 9) = Format2(Datum, "########0")

        Mid(strZeile, strpos + 30, 4) = mWeg
        Mid(strZeile, strpos + 34, 3) = mDiff

        If strFormat = "8" Then
            Mid(strZeile, strpos + 37, 1) = mHerkunft
            Mid(strZeile, LLINIVZEILE, 1) = "%"
        Else
            ' Other formats end at column 81; columns 82-84 stay blank.
            Mid(strZeile, 81, 1) = "%"
        End If

        Return strZeile
    End Function

    ''' <summary>
    ''' Produces a line that is blank except for the format's end marker, placed exactly as in
    ''' WriteToString.
    ''' </summary>
    Public Function WriteLeerzeileToString(ByVal strFormat As String) As String
        Dim strZeile As New String(" "c, LLINIVZEILE)

        If strFormat = "8" Then
            Mid(strZeile, LLINIVZEILE, 1) = "%"
        Else
            Mid(strZeile, 81, 1) = "%"
        End If
        Return strZeile
    End Function

    ''' <summary>
    ''' Einlesen der Daten einer Strecke aus einer Datei ins interne Objekt.
    ''' </summary>
    Public Function InputData(ByVal zeile As String) As clsErrCol
        Dim strZeile As String
        Dim tag As Integer
        Dim einer As Integer
        Dim monat As Integer
        Dim jahr As Integer
        Dim erminst As New clsErrCol
        Dim DS As Double

        ' Any exception not caught by the inner date Try, e.g. CDbl on a blank height field, jumps
        ' to the outer Catch. The fields after the failing one then keep their previous values,
        ' and the message is returned.
        Try


            ' Mid returns a shorter or empty string rather than throwing when the line is too
            ' short, so a truncated line gives truncated fields instead of an error.
            mFormat = Mid(zeile, 1, 1)
            mSchleife = Mid(zeile, 2, 5)
            mBeziD = Mid(zeile, 7, 11)

            mAuftraggeber = Mid(zeile, 18, 4)
            mStelle = Mid(zeile, 22, 4)
            If mFormat = 8 Then
                mBeobachter = Mid(zeile, 26, 4)
            Else
                mBeobachter = Mid(zeile, 26, 3)
                mHerkunft = Mid(zeile, 29, 1)
            End If

            mGenau = Mid(zeile, 30, 1)
            mAblFolge = Mid(zeile, 31, 2)
            mInstrTyp = Mid(zeile, 33, 2)
            mLatteTyp = Mid(zeile, 35, 2)
            mMessart = Mid(zeile, 37, 1)

            If mFormat = "8" Then
                strZeile = Mid(zeile, 38, 4)

                ' A blank or zero four-digit year defaults to 2000. Missing month and day default
                ' to 6 and 15 below, so a format "8" record without any date becomes 15.6.2000.
                If Trim(strZeile) = "" Then
                    jahr = 0
                Else
                    jahr = CInt(strZeile)
                End If
                If jahr = 0 Then
                    jahr = 2000
                End If
            Else
                ' The two-digit year gets no default: a blank becomes 0 and, after 1900 is added,
                ' the year 1900.
                strZeile = Mid(zeile, 38, 2)

                If Trim(strZeile) = "" Then
                    jahr = 0
                Else
                    jahr = CInt(strZeile)
                End If

            End If

            Dim StrPos As Integer
            If mFormat = "8" Then
                StrPos = 42
            Else
                StrPos = 40
            End If
            strZeile = Mid(zeile, StrPos, 2)
            If Trim(strZeile) = "" Then
                monat = 0
            Else
                monat = CInt(strZeile)
            End If
            If monat = 0 Then
                monat = 6
            End If

            strZeile = Mid(zeile, StrPos + 2, 2)
            If Trim(strZeile) = "" Then
                tag = 0
            Else
                tag = CInt(strZeile)
            End If

            If tag = 0 Then
                tag = 15
            End If

            ' A day above 31 cannot be a day, so day and year are exchanged before 1900 is added.
            ' Columns 38-43 "120695" give year 12, month 6, day 95, then day 12 and year 1995.
            If mFormat <> "8" Then
                If tag > 31 Then
                    einer = tag
                    tag = jahr
                    jahr = einer
                End If
                jahr = 1900 + jahr
            End If

            Try
                ' CDate parses "day.month.year" using the current culture. If it fails, only a
                ' message is added, parsing continues and mDatum keeps its previous value, while
                ' mEpoche below still gets the year.
                mDatum = CDate(tag & "." & monat & "." & jahr)
            Catch
                erminst.AddString("Ungültiges Datum: " & tag.ToString & "." & monat.ToString & "." & jahr.ToString)
            End Try

            mEpoche = jahr

            If mFormat = "8" Then
                StrPos = 46
            Else
                StrPos = 44
            End If

            mAP = Mid(zeile, StrPos, 10)

            ' Blanks in the ten-column point numbers become zeros, so a number padded with leading
            ' blanks reads as one with leading zeros, which CheckData then rejects.
            mAP = Replace(mAP, " ", "0")
            mEP = Mid(zeile, StrPos + 10, 10)
            mEP = Replace(mEP, " ", "0")

            mKorrStand = Mid(zeile, StrPos + 20, 1)

            ' The nine-column integer is divided by 100000, e.g. "000123450" becomes 1.2345, and
            ' stored as text in the current culture's number format.
            DS = CDbl(Mid(zeile, StrPos + 21, 9))
            DS = DS / 100000
            mDH = DS.ToString

            mWeg = Mid(zeile, StrPos + 30, 4)
            mDiff = Mid(zeile, StrPos + 34, 3)

            ' In format "8" Herkunft sits at column 83; other formats already read it from column
            ' 29 above.
            If mFormat = "8" Then
                mHerkunft = Mid(zeile, StrPos + 37, 1)
            End If

        Catch ex As Exception
            erminst.AddString(ex.Message)
        End Try

        ' Returning Nothing signals success, so callers test for Nothing rather than for an empty
        ' collection.
        If erminst.Count = 0 Then
            erminst = Nothing
        End If

        Return erminst
    End Function

    ''' <summary>
    ''' Swaps the point numbers and the point objects and negates the height difference, e.g.
    ''' "1.2345" becomes "-1.2345". All other fields, including VerbNOK, are left as they are.
    ''' </summary>
    Public Sub ChangeDirection()
        Dim StrHelp As String

        StrHelp = EP
        mEP = mAP
        mAP = StrHelp
        Dim DummyP As Object
        DummyP = PunktA
        PunktA = PunktE
        PunktE = DummyP


        mDH = (CDbl(mDH) * -1).ToString

    End Sub
    ''' <summary>
    ''' Requires both point objects and reads YM, XM and HM from them, plus SchwereMilliGal when nr
    ''' is True. Each call replaces mVerbNOK rather than adding to it.
    ''' </summary>
    Public Sub BerechneNOK(ByVal nr As Boolean, ByVal SystemLage As String)

        Dim phiMsAP As Double
        Dim phiMsEP As Double
        Dim PhiMitt As Double
        Dim PhiAP As Double
        Dim PhiEP As Double
        Dim GH As Double
        Dim Eintrag As Long
        Dim Km As Double

        Dim rechtsA As Double
        Dim hochA As Double
        Dim rechtsE As Double
        Dim hochE As Double

        rechtsA = PunktA.YM
        hochA = PunktA.XM
        rechtsE = PunktE.YM
        hochE = PunktE.XM

        Dim vl0 As Double
        Dim vl2 As Double
        Dim muew1 As Double
        Dim muew2 As Double
        Dim SinB2 As Double
        Dim SinL2 As Double
        Dim HMitt As Double
        Dim SGBeob As Double
        Dim PHIE As Double

        ' "ETRS89" selects one parameter set in gKT and any other value selects another; the
        ' coordinate conversion that follows depends on this choice.
        If SystemLage = "ETRS89" Then
            gKT.DEFSYSTEM(1, 4, 2, Eintrag)
        Else
            gKT.DEFSYSTEM(1, 1, 1, Eintrag)
        End If

        ' Yields phiMsAP and phiMsEP, which the next lines treat as degrees. PhiMitt is passed to
        ' both calls, so it holds whatever the second call leaves in it.
        gKT.GKOGEG(1, rechtsA, hochA, phiMsAP, PhiMitt, Eintrag)
        gKT.GKOGEG(1, rechtsE, hochE, phiMsEP, PhiMitt, Eintrag)
        ' Dividing by 180/PI turns degrees into radians, e.g. 45 gives about 0.7854.
        PhiAP = phiMsAP / (180 / PI) 'Übergabe der Koordinaten in Gradmaß !!!!!
        PhiEP = phiMsEP / (180 / PI)
        SinB2 = Math.Sin(PhiAP)
        SinL2 = Math.Sin(PhiEP)

        HMitt = 0.5 * (PunktA.HM + PunktE.HM) + 1.5

        ' The value scales with the difference of the squared sines of end and start latitude and
        ' with HMitt. Points on the same latitude therefore give 0, and exchanging the points
        ' flips the sign.
        mVerbNOK = -0.00531 * (SinL2 * SinL2 - SinB2 * SinB2) * HMitt
        ' Nur Normalhöhenkorrektion hier
        ' es werden nur Niveauflächen korrigiert, da bei Zulässigkeit von Zu-+Abschlägen vorher nur dort korrigiert wurde.
        If nr Then

            ' SchwereMilliGal is divided by 100000, turning milligal into m/s², the unit of GH and
            ' PHIE.
            SGBeob = (PunktA.SchwereMilliGal + PunktE.SchwereMilliGal) / (2 * 100000)
            ' The same latitude formula is evaluated at the start (GH) and end (PHIE) latitude.
            ' vl0 and vl2 then subtract a term proportional to each point's HM.
            GH = 9.780327 * (1 + 0.0053024 * SinB2 * SinB2 - 0.0000058 * Math.Sin(2 * PhiAP) * Math.Sin(2 * PhiAP))

            PHIE = 9.780327 * (1 + 0.0053024 * SinL2 * SinL2 - 0.0000058 * Math.Sin(2 * PhiEP) * Math.Sin(2 * PhiEP))

            muew1 = (GH + PHIE) / 2   ' mit der unkorrigierten Schwere berechnets

            vl0 = GH - 3.0877 * (1 - 0.00142 * SinB2 * SinB2) * PunktA.HM * 0.000001
            vl2 = PHIE - 3.0877 * (1 - 0.00142 * SinL2 * SinL2) * PunktE.HM * 0.000001

            muew2 = (vl0 + vl2) / 2
            ' The relative gravity difference is multiplied by the height difference and added to
            ' the base correction, so this part changes sign with DHM.
            Km = (SGBeob - muew2) / muew1 * DHM
            mVerbNOK = mVerbNOK + Km
        End If

    End Sub

    ''' <summary>
    ''' Two sections count as connected when they share any point number in either direction. The
    ''' comparison uses the exact strings, so both must be padded the same way, as InputData does by
    ''' turning blanks into zeros.
    ''' </summary>
    Public Function IsConnWith(ByVal pStrecke As ClsLINIVStrecke) As Boolean
        If (AP = pStrecke.AP) Or (AP = pStrecke.EP) Or (EP = pStrecke.AP) Or (EP = pStrecke.EP) Then
            Return True
        End If
        Return False
    End Function


    Public Function CheckData() As clsErrCol

        Dim erminst As New clsErrCol

        ' The length check comes first, and the leading-zero check runs only for a ten-character
        ' number, while the numeric checks always run. So "0012345678" yields only the
        ' leading-zero message and "12A" both a length and a numeric message. An unset AP or EP
        ' throws here.
        If AP.Length <> 10 Then
            erminst.AddString("Länge des PKZ des Streckenanfangspunktes ungültig")
        ElseIf Left(AP, 1) = "0" Then
            erminst.AddString("Führende 0 beim PKZ des Streckenanfangspunktes nicht erlaubt")
        End If

        If EP.Length <> 10 Then
            erminst.AddString("Länge des PKZ des Streckenendpunktes ungültig")
        ElseIf Left(EP, 1) = "0" Then
            erminst.AddString("Führende 0 beim PKZ des Streckenendpunktes nicht erlaubt")
        End If

        If Not IsNumeric(AP) Then
            erminst.AddString("PKZ des Streckenanfangspunktes nicht numerisch")
        End If

        If Not IsNumeric(EP) Then
            erminst.AddString("PKZ des Streckenendpunktes nicht numerisch")
        End If

        ' Nothing means valid; otherwise the collection is named after both point numbers.
        If erminst.Count = 0 Then
            erminst = Nothing
        Else
            erminst.Name = "Strecke " & AP & "-" & EP & " fehlerhaft"
        End If
        Return erminst

    End Function

    Public Function CloneMe() As ClsLINIVStrecke
        ' MemberwiseClone copies fields shallowly, so the clone shares the PunktA and PunktE
        ' objects with the original. Changing a point through one is seen by the other, whereas
        ' ChangeDirection swaps the references only in the instance it is called on.
        Return Me.MemberwiseClone
    End Function
End Class
