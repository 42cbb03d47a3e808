' Holds one point record whose height, coordinates, gravity value, status codes and descriptive
' fields are kept as column text, and converts it to and from two fixed-column line layouts. The
' 91-character layout is chosen by the format name "LINIV_OLD", and the 114-character layout by
' any other name. SetData is the read path: it clears the height, coordinate and gravity fields,
' slices the line into fields, validates them and returns a clsErrCol of messages, or Nothing when
' there are none. WriteDataToString is the write path and picks the layout by the same format
' name. CheckData re-validates edited values, and the drawing and calculation properties carry
' state that neither layout stores.
Option Explicit On
Imports PelroRix
Imports PelroRix.modFB712EngTools
Imports PelroRix.clsFileTools
Imports PelroRix.clsErrCol

Public Class clsLINIVPunkt
    Inherits PelroRix.clsVermPunkt

    ''' <summary>
    ''' Fields hold the raw column text; the numeric views (HM, YM, XM, SchwereMilliGal, APNum)
    ''' parse it on every read.
    ''' </summary>
    Protected mPST As String
    Protected mAP As String = ""
    Protected mArtHoehe As String
    Protected mHoehe As String
    Protected mJahr As String
    Protected mVermarkung As String
    Protected mName As String
    Protected mSchwere As String
    Private mSystemLage As String
    Private mSystemHoehe As String
    Private mSystemSchwere As String
    ''' <summary>
    ''' Defaults for the three status codes are set in New; only the 114-column layout reads or
    ''' writes them.
    ''' </summary>
    Protected mSStatus As String
    Protected mLStatus As String
    Protected mHStatus As String
    Protected mIdxZeile As Integer
    Protected mChanged As Boolean
    Private mVerbTemp As Double = 0.0#
    Private mMarker As Boolean = False
    ''' <summary>
    ''' Kept in step with AP by the AP setter, but it can be overridden through IsAP.
    ''' </summary>
    Private mIsAP As Boolean = False
    Private mIsAbschnittsende As Boolean = False
    Private mSymbolSize As Integer = 0
    ''' <summary>
    ''' dhA, dhE, WegA and WegE are written by neither layout and not copied by CopyData; only
    ''' CloneMe carries them over.
    ''' </summary>
    Private mdhA As Double
    Private mdhE As Double
    Private mWegA As Double
    Private mWegE As Double
    Private mColorDraw As Integer

    Public Property dhA() As Double
        Get
            dhA = mdhA
        End Get
        Set(ByVal value As Double)
            mdhA = value
        End Set
    End Property
    Public Property dhE() As Double
        Get
            dhE = mdhE
        End Get
        Set(ByVal value As Double)
            mdhE = value
        End Set
    End Property
    Public Property WegA() As Double
        Get
            WegA = mWegA
        End Get
        Set(ByVal value As Double)
            mWegA = value
        End Set
    End Property
    Public Property WegE() As Double
        Get
            WegE = mWegE
        End Get
        Set(ByVal value As Double)
            mWegE = value
        End Set
    End Property

    Public Property Changed() As Boolean
        Get
            Changed = mChanged
        End Get
        Set(ByVal value As Boolean)
            mChanged = value
        End Set
    End Property

    Public Property Marker() As Boolean
        Get
            Marker = mMarker
        End Get
        Set(ByVal value As Boolean)
            mMarker = value
        End Set
    End Property

    Public Property IsAbschnittsende() As Boolean
        Get
            IsAbschnittsende = mIsAbschnittsende
        End Get
        Set(ByVal value As Boolean)
            mIsAbschnittsende = value
        End Set
    End Property
    Public Property SymbolSize() As Integer
        Get
            SymbolSize = mSymbolSize
        End Get
        Set(ByVal value As Integer)
            mSymbolSize = value
        End Set
    End Property
    Public Property IdxZeile() As Integer
        Get
            IdxZeile = mIdxZeile
        End Get
        Set(ByVal value As Integer)
            mIdxZeile = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property PST() As String
        Get
            PST = mPST
        End Get
        Set(ByVal value As String)
            mPST = value
        End Set
    End Property
    Public Property Jahr() As String
        Get
            Jahr = mJahr
        End Get
        Set(ByVal value As String)
            mJahr = value
        End Set
    End Property
    Public Property Vermarkung() As String
        Get
            Vermarkung = mVermarkung
        End Get
        Set(ByVal value As String)
            mVermarkung = value
        End Set
    End Property
    Public Property SystemLage() As String
        Get
            SystemLage = mSystemLage
        End Get
        Set(ByVal value As String)
            mSystemLage = value
        End Set
    End Property

    Public Property SystemHoehe() As String
        Get
            SystemHoehe = mSystemHoehe
        End Get
        Set(ByVal value As String)
            mSystemHoehe = value
        End Set
    End Property

    Public Property SystemSchwere() As String
        Get
            SystemSchwere = mSystemSchwere
        End Get
        Set(ByVal value As String)
            mSystemSchwere = value
        End Set
    End Property

    Public Property LStatus() As String
        Get
            LStatus = mLStatus
        End Get
        Set(ByVal value As String)
            mLStatus = value
        End Set
    End Property
    Public Property HStatus() As String
        Get
            HStatus = mHStatus
        End Get
        Set(ByVal value As String)
            mHStatus = value
        End Set
    End Property
    Public Property SStatus() As String
        Get
            SStatus = mSStatus
        End Get
        Set(ByVal value As String)
            mSStatus = value
        End Set
    End Property

    Public Property Schwere() As String
        Get
            Schwere = mSchwere
        End Get
        Set(ByVal value As String)
            mSchwere = value
        End Set
    End Property
    ''' <summary>
    ''' Parses the gravity text first after ChangePunktToKomma, then as it stands; if both
    ''' conversions fail it returns 0 instead of throwing, and CheckSchwere then rejects that 0 as
    ''' below range.
    ''' </summary>
    Public ReadOnly Property SchwereMilliGal() As Double
        Get
            Dim s1 As String = PelroRix.modFB712EngTools.ChangePunktToKomma(mSchwere)
            Dim value As Double
            Try
                value = CDbl(s1)
            Catch
                Try
                    value = CDbl(mSchwere)
                Catch
                End Try
            End Try
            SchwereMilliGal = value
        End Get
    End Property
    Public Property Hoehe() As String
        Get
            Hoehe = mHoehe
        End Get
        Set(ByVal value As String)
            mHoehe = value
        End Set
    End Property

    Public Property AP() As String
        Get
            AP = mAP
        End Get
        Set(ByVal value As String)
            mAP = value
            ' IsAP becomes True only for a nonzero number; a blank or non-numeric AP gives False.
            ' Setting IsAP directly afterwards overrides this until AP is set again.
            If IsNumeric(mAP) Then
                If APNum <> 0 Then
                    mIsAP = True
                Else
                    mIsAP = False
                End If
            Else
                mIsAP = False
            End If
        End Set
    End Property
    Public Property IsAP() As Boolean
        Get
            IsAP = mIsAP
        End Get
        Set(ByVal value As Boolean)
            mIsAP = value
        End Set
    End Property
    ''' <summary>
    ''' A blank AP gives 0; non-blank text goes through CInt, so non-numeric text throws here. The
    ''' AP setter only calls this after IsNumeric has passed.
    ''' </summary>
    Public ReadOnly Property APNum() As Integer
        Get
            Dim i As Integer
            If Trim(mAP) <> "" Then
                i = CInt(mAP)
            Else
                i = 0
            End If
            APNum = i
        End Get
    End Property
    ''' <summary>
    ''' CDbl throws on blank or non-numeric height text, so check Hoehe before calling this.
    ''' </summary>
    Public ReadOnly Property HM() As Double
        Get
            HM = CDbl(modFB712EngTools.ChangePunktToKomma(mHoehe))
        End Get
    End Property
    ''' <summary>
    ''' Coordinate text in metres times 100, i.e. centimetres; blank YStr makes CDbl throw.
    ''' </summary>
    Public ReadOnly Property YCM() As Double
        Get
            YCM = (CDbl(modFB712EngTools.ChangePunktToKomma(YStr)) * 100)
        End Get
    End Property
    Public ReadOnly Property XCM() As Double
        Get
            XCM = (CDbl(modFB712EngTools.ChangePunktToKomma(XStr))) * 100
        End Get
    End Property
    ''' <summary>
    ''' The setter stores the value as text with two decimals, while MoveDyDx writes full ToString
    ''' precision.
    ''' </summary>
    Public Property YM() As Double
        Get
            YM = CDbl(modFB712EngTools.ChangePunktToKomma(YStr))
        End Get
        Set(ByVal value As Double)
            YStr = modFB712EngTools.Format2(value, "#######0.00")
        End Set
    End Property

    Public Property XM() As Double
        Get
            XM = CDbl(modFB712EngTools.ChangePunktToKomma(XStr))
        End Get
        Set(ByVal value As Double)
            XStr = modFB712EngTools.Format2(value, "#######0.00")
        End Set
    End Property

    Public Property VerbTemp() As Double
        Get
            VerbTemp = mVerbTemp
        End Get
        Set(ByVal value As Double)
            mVerbTemp = value
        End Set
    End Property

    Public Property ArtHoehe() As String
        Get
            ArtHoehe = mArtHoehe
        End Get
        Set(ByVal value As String)
            mArtHoehe = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as Long but stored in an Integer field, so values outside the Integer range make the
    ''' setter throw an OverflowException.
    ''' </summary>
    Public Property ColorDraw() As Long
        Get
            ColorDraw = mColorDraw
        End Get
        Set(ByVal value As Long)
            mColorDraw = value
        End Set
    End Property
    ''' <summary>
    ''' Copies only the fields that the record layouts hold. Drawing, marker, index, offset and
    ''' system fields stay untouched on the target. Because AP is assigned through its property, the
    ''' target's IsAP is recomputed from the AP text, so a manually set IsAP does not carry over.
    ''' </summary>
    Public Sub CopyData(ByRef ziel As clsLINIVPunkt)
        ziel.PKZ = Me.PKZ
        ziel.PST = Me.mPST
        ziel.AP = mAP
        ziel.ArtHoehe = mArtHoehe
        ziel.Hoehe = mHoehe
        ziel.Jahr = mJahr
        ziel.Vermarkung = mVermarkung
        ziel.Name = mName
        ziel.YStr = Me.YStr
        ziel.XStr = Me.XStr
        ziel.Schwere = mSchwere
        ziel.SStatus = mSStatus
        ziel.LStatus = mLStatus
        ziel.HStatus = mHStatus
    End Sub
    ''' <summary>
    ''' 91 and 114 are the exact line lengths of the two layouts; "%" closes an old-layout line and
    ''' ";" separates the fields of a 114-column line.
    ''' </summary>
    Public Const PDSATZLAENGE As Integer = 91
    Public Const PDSATZLAENGE_V2 As Integer = 114
    Public Const PDSATZENDE As String = "%"
    Public Const PDTRENNER As String = ";"
    '
    '*** Konstanten Felder und Punkte/Stationsdatensatz
    '
    Private Const LAENGE_PKZ As Integer = 10
    Private Const LAENGE_PKZ1 As Integer = 5
    Private Const LAENGE_PKZ2 As Integer = 5
    Private Const LAENGE_PST As Integer = 1
    Private Const LAENGE_AP As Integer = 2
    Private Const LAENGE_ARTHOEHE As Integer = 1
    Private Const LAENGE_HOEHE As Integer = 7
    Private Const LAENGE_JAHR As Integer = 2
    Private Const LAENGE_VERMARKUNG As Integer = 2
    Private Const LAENGE_NAME As Integer = 30
    Private Const LAENGE_Y As Integer = 10
    Private Const LAENGE_YCM As Integer = 2
    Private Const LAENGE_YMM As Integer = 1
    Private Const LAENGE_X As Integer = 10
    Private Const LAENGE_XCM As Integer = 2
    Private Const LAENGE_XMM As Integer = 1
    Private Const LAENGE_SCHWERE As Integer = 10
    ''' <summary>
    ''' Old layout: PKZ 1–10, PST 12, AP 14–15, ArtHoehe 16, Hoehe 17–23; the columns between these
    ''' fields stay blank.
    ''' </summary>
    Private Const POS_PKZ As Integer = 1
    Private Const POS_PKZ1 As Integer = 1
    Private Const POS_PKZ2 As Integer = 6
    Private Const POS_PST As Integer = 12
    Private Const POS_AP As Integer = 14
    Private Const POS_ARTHOEHE As Integer = 16
    Private Const POS_HOEHE As Integer = 17
    ''' <summary>
    ''' Derived positions: Jahr 25–26, Vermarkung 28–29, Name 31–60, Y 61–70, X 71–80, Schwere
    ''' 81–90, and column 91 holds the end marker.
    ''' </summary>
    Private Const POS_JAHR As Integer = POS_HOEHE + LAENGE_HOEHE + 1
    Private Const POS_VERMARKUNG As Integer = POS_JAHR + LAENGE_JAHR + 1
    Private Const POS_NAME As Integer = POS_VERMARKUNG + LAENGE_VERMARKUNG + 1
    Private Const POS_Y As Integer = POS_NAME + LAENGE_NAME
    ''' <summary>
    ''' 68 is 61 + 7, the eighth column of the Y field, so the reader takes columns 61–67 as whole
    ''' metres and 68–70 as the three decimals; 78 plays the same role for X.
    ''' </summary>
    Private Const POS_YCM As Integer = 68
    Private Const POS_X As Integer = POS_Y + LAENGE_Y
    Private Const POS_XCM As Integer = 78
    Private Const POS_SCHWERE As Integer = POS_X + LAENGE_X
    '
    '*** Konstanten der Felder und des Punkt/stationsdatensatzes des
    '*** erweiterten Buffers
    '
    '****Begin Bereich kompatibel zu LV
    Private Const F2_POS_PKZ As Integer = 1
    Private Const F2_POS_PST As Integer = 12
    Private Const F2_POS_AP As Integer = 14
    Private Const F2_POS_ARTHOEHE As Integer = 17
    Private Const F2_POS_HOEHE As Integer = 19
    ''' <summary>
    ''' Derived 114-column positions: HStatus 29–31, Jahr 33–36, Vermarkung 38–39, Name 41–70, each
    ''' leaving one column for a ";" separator before the next field.
    ''' </summary>
    Private Const F2_POS_HSTATUS As Integer = F2_POS_HOEHE + F2_LAENGE_HOEHE + 1
    Private Const F2_POS_JAHR As Integer = F2_POS_HSTATUS + F2_LAENGE_HSTATUS + 1
    Private Const F2_POS_VERMARKUNG As Integer = F2_POS_JAHR + F2_LAENGE_JAHR + 1
    Private Const F2_POS_NAME As Integer = F2_POS_VERMARKUNG + F2_LAENGE_VERMARKUNG + 1
    ''' <summary>
    ''' Y 72–83, X 85–95, LStatus 97–99, Schwere 101–110 and SStatus 112–114, so the last field ends
    ''' exactly at column 114.
    ''' </summary>
    Private Const F2_POS_Y As Integer = 72
    Private Const F2_POS_X As Integer = 85
    Private Const F2_POS_LSTATUS As Integer = 97
    Private Const F2_POS_SCHWERE As Integer = 101
    Private Const F2_POS_SSTATUS As Integer = 112
    '*****Ende Bereich kompatibel zu LV
    Private Const F2_LAENGE_PKZ As Integer = 10
    Private Const F2_LAENGE_PST As Integer = 1
    Private Const F2_LAENGE_AP As Integer = 2
    Private Const F2_LAENGE_ARTHOEHE As Integer = 1
    Private Const F2_LAENGE_HOEHE As Integer = 9
    Private Const F2_LAENGE_HSTATUS As Integer = 3
    Private Const F2_LAENGE_JAHR As Integer = 4
    Private Const F2_LAENGE_VERMARKUNG As Integer = 2
    Private Const F2_LAENGE_NAME As Integer = 30
    Private Const F2_LAENGE_Y As Integer = 12
    Private Const F2_LAENGE_X As Integer = 11
    Private Const F2_LAENGE_LSTATUS As Integer = 3
    Private Const F2_LAENGE_SCHWERE As Integer = 10
    Private Const F2_LAENGE_SSTATUS As Integer = 3

    'Fehlercodes der Lesefunktionen
    Public Const ERR_INT_LPD_KOMMENTARZEILE As Integer = -32 'Kommentarzeile in gebrochenen LPD_Datei
    Public Const ERR_INT_PRGLPDSATZ As Integer = -33    'Funktion (PrgLPDsatz) kann den LPD_Satz nicht verarbeiten

    '**allgemeine Funktionserolgsmeldung
    Private Const ERR_INT_NOERROR As Integer = 0   'kein Fehler aufgetreten
    '
    '*** Kopfdatensatzfehler
    '
    Private Const ERR_INT_LPD_KOMMENTAR As Integer = -1024
    '
    '*** Endeerkennung LPD/FPD
    '
    Private Const ERR_INT_LPD_ENDBLOCK As Integer = -512

    'ArtHoehe Logik
    'Leer oder "0"	-	Höhe unbekannt / nicht vorhanden / mit * ergänzt
    '1	-	Höhe direkt im Feld, Station hat Feldhöhe, Station ist direkt eingemessen, keine Höhenübertragung F3H
    '2	-	Höhe direkt im Feld, Station hat Feldhöhe, Station ist indirekt eingemessen, Höhenübertragung F3H
    '3	-	Höhe direkt im Feld, Station hat Feldhöhe, Station ist bereits bekannt, ohne Änderung übernommen
    '4	-	Höhe durch Ausgleich, Station hat Feldhöhe, Station ist direkt  eingemessen, keine Höhenübertragung F3H
    '5	-	Höhe durch Ausgleich, Station hat Feldhöhe, Station ist indirekt  eingemessen, Höhenübterragung F3H
    '6	-	Höhe durch Ausgleich, Station hat Feldhöhe, Station ist bereits bekannt, abgewichen von bisher für diesen Punkt geltenden Höhe
    '7	-	Höhe erster Versuch, Station hat Feldhöhe, Station ist indirekt  eingemessen, Höhenübterragung F3H
    '8	-	Höhe vom Rechner ergänzt , Station hat Rechenhöhe, Station ist indirekt  eingemessen, Höhenübertragung F3H

    Private Function LiesLINIVPDSatzOld(ByVal zeile As String, ByRef rPD As Object) As Long
        ' Fills the object passed as rPD, which SetData passes as Me. Any runtime error jumps to
        ' bye and returns -33, leaving the fields already assigned in place. Status codes are not
        ' part of this layout and keep their previous values.
        LiesLINIVPDSatzOld = ERR_INT_NOERROR
        On Error GoTo bye
        Dim sTemp As String
        Dim pd As clsLINIVPunkt = CType(rPD, clsLINIVPunkt)
        pd.PKZ = Mid(zeile, POS_PKZ, LAENGE_PKZ)
        pd.PST = Mid(zeile, POS_PST, LAENGE_PST)
        pd.AP = Mid(zeile, POS_AP, LAENGE_AP)
        pd.ArtHoehe = Mid(zeile, POS_ARTHOEHE, LAENGE_ARTHOEHE)
        sTemp = Mid(zeile, POS_HOEHE, LAENGE_HOEHE)
        ' The height column holds millimetres without a point, e.g. "0123456" becomes "0123.456".
        pd.Hoehe = InsertDezimalPunkt(sTemp)
        pd.Jahr = Mid(zeile, POS_JAHR, LAENGE_JAHR)
        pd.Vermarkung = Mid(zeile, POS_VERMARKUNG, LAENGE_VERMARKUNG)
        pd.Name = Mid(zeile, POS_NAME, LAENGE_NAME)
        sTemp = Mid(zeile, POS_Y, LAENGE_Y)
        If Trim(sTemp) = "" Then
            pd.YStr = ""
        Else
            ' The ten coordinate digits get a point after the seventh, e.g. "1234567890" becomes
            ' "1234567.890"; a blank column stays blank.
            pd.YStr = Left(sTemp, 7) & "." & Mid(sTemp, POS_YCM - POS_Y + 1, 3)
        End If
        sTemp = Mid(zeile, POS_X, LAENGE_X)
        If Trim(sTemp) = "" Then
            pd.XStr = ""
        Else
            pd.XStr = Left(sTemp, 7) & "." & Mid(sTemp, POS_XCM - POS_X + 1, 3)
        End If
        pd.Schwere = Mid(zeile, POS_SCHWERE, LAENGE_SCHWERE)
        Exit Function
bye:
        LiesLINIVPDSatzOld = ERR_INT_PRGLPDSATZ
    End Function

    ''' <summary>
    ''' Turns metre text into whole millimetres by multiplying by 1000 and flooring, which truncates
    ''' rather than rounds; on any conversion error the input string is returned unchanged.
    ''' </summary>
    Private Function ChangeMStringtoMMString(ByVal stri As String) As String
        ChangeMStringtoMMString = stri
        On Error GoTo bye
        If InStr(stri, ".") >= 0 Then
            ChangeMStringtoMMString = CStr(Math.Floor(CDbl(modFB712EngTools.ChangePunktToKomma(stri)) * 1000))
        Else
            ChangeMStringtoMMString = stri
        End If
bye:
    End Function

    ''' <summary>
    ''' Inserts a point before the last three digits of the trimmed text, e.g. " 12345" gives
    ''' "12.345" and "123" gives ".123"; fewer than three characters return the input untrimmed.
    ''' </summary>
    Private Function InsertDezimalPunkt(ByVal stri As String) As String
        Dim sErg As String
        Dim lLen As Integer
        Dim sTrim As String = Trim(stri)
        If Len(sTrim) >= 3 Then
            If sTrim <> "" Then
                lLen = Len(sTrim)
                sErg = Left(sTrim, lLen - 3) & "." & Right(sTrim, 3)
            Else
                sErg = stri
            End If
        Else
            sErg = stri
        End If
        InsertDezimalPunkt = sErg
    End Function

    ''' <summary>
    ''' Returns Nothing when the line passes all checks, otherwise a collection of messages. Fields
    ''' are still filled from the line even when it is rejected, apart from an old-layout length
    ''' mismatch.
    ''' </summary>
    Public Function SetData(ByVal zeile As String, ByVal LINIVFormat As String) As PelroRix.clsErrCol
        Dim lngErr, lSignLen As Long
        Dim arErr As New PelroRix.clsErrCol
        Dim strTemp As String
        Dim fnd As Boolean = False
        On Error GoTo bye
        ' Cleared first so that a rejected old-layout line leaves these fields empty instead of
        ' holding values from an earlier record.
        mHoehe = ""
        mArtHoehe = ""
        PKZ = ""
        YStr = ""
        XStr = ""
        mSchwere = ""
        If LINIVFormat = "LINIV_OLD" Then
            lSignLen = Len(zeile)
            ' The old layout is accepted only at exactly 91 characters, including the "%" column.
            If lSignLen <> PDSATZLAENGE Then
                arErr.AddString("ungültige Satzlänge " & lSignLen & " anstatt " & PDSATZLAENGE & " Zeichen")
                GoTo ende
            End If
            lngErr = LiesLINIVPDSatzOld(zeile, Me)
            If lngErr < 0 Then
                arErr.Add("Allgemeiner Fehler beim Auslesen der LINIV-Punktdaten")
                GoTo ende
            End If
        Else
            Dim s As String
            lSignLen = Len(zeile)
            ' The 114-column line is forced to exactly 114 characters: the Mid statement
            ' overwrites a string of 114 spaces without changing its length, so shorter lines are
            ' padded with blanks and longer ones are cut.
            If lSignLen > PDSATZLAENGE_V2 Then lSignLen = PDSATZLAENGE_V2
            s = " "
            For li As Long = 1 To PDSATZLAENGE_V2 - 1
                s = s & " "
            Next
            Mid(s, 1) = Left(zeile, lSignLen)
            ' A "*" at the start of PST (12), ArtHoehe (17), Hoehe, HStatus or Jahr marks the
            ' record so that the checks on those five fields are skipped below.
            If Mid$(s, 12, 1) = "*" Or Mid$(s, 17, 1) = "*" Or Mid(s, F2_POS_HOEHE, 1) = "*" Or _
                Mid(s, F2_POS_HSTATUS, 1) = "*" Or Mid(s, F2_POS_JAHR, 1) = "*" Then
                fnd = True
            End If

            Me.PKZ = Mid$(s, 1, 10)
            mPST = Mid$(s, 12, 1)
            mArtHoehe = Mid$(s, 17, 1)
            mHoehe = Mid$(s, F2_POS_HOEHE, 9)
            mHStatus = Mid$(s, F2_POS_HSTATUS, 3)
            mJahr = Mid$(s, F2_POS_JAHR, 4)
            YStr = Mid$(s, F2_POS_Y, 12)
            XStr = Mid$(s, F2_POS_X, 11)
            mLStatus = Mid$(s, F2_POS_LSTATUS, 3)
            mSchwere = Mid$(s, F2_POS_SCHWERE, 10)
            mSStatus = Mid$(s, F2_POS_SSTATUS, 3)
            AP = Mid(s, F2_POS_AP, 2)
            mName = Mid(s, F2_POS_NAME, 30)
            mVermarkung = Mid(s, F2_POS_VERMARKUNG, 2)
        End If
        '
        '*** Plausibilität der Punktdateninhalte prüfen
        '
        If Not IsNumeric(Me.PKZ) Then
            arErr.AddString("Punktkennzeichen nicht numerisch: " & Me.PKZ)
        Else
            ' Point number -99, and in the old layout 0, ends the checks at once with no error, so
            ' the remaining fields are not validated.
            If CDbl(Trim(Me.PKZ)) = -99 Then
                GoTo ende
            ElseIf LINIVFormat = "LINIV_OLD" Then
                If CDbl(Trim(Me.PKZ)) = 0 Then 'LINIV_OLD kann Punktnummer 0 haben
                    GoTo ende
                End If
            End If
            ' A valid point number must have exactly ten characters after trimming and must not be
            ' negative; CLng here throws for values beyond Long range, which lands in bye.
            If Len(Trim(Me.PKZ)) <> 10 Then
                arErr.AddString("Länge des Punktkennzeichen ungültig: " & Me.PKZ)
            ElseIf CLng(Me.PKZ) < 0 Then
                arErr.AddString("Ungültiges Punktkennzeichen: " & Me.PKZ)
            End If
        End If

        ' fnd is only set in the 114-column branch, so old-layout records always run the checks
        ' below.
        If fnd Then
            GoTo LesVermarkung
        End If

        If Me.mPST <> "*" Then
            If Trim(Me.mPST) <> "" Then
                If Not IsNumeric(Me.mPST) Then
                    arErr.AddString(" ungültiger Punktstatus")
                End If
            Else
                Me.mPST = ""
            End If
        End If
        If Me.mArtHoehe <> "*" Then
            If Trim(Me.mArtHoehe) <> "" Then
                If Not IsNumeric(Me.mArtHoehe) Then
                    arErr.AddString(" ungültige Art der Höhe")
                End If
            Else
                Me.mArtHoehe = ""
            End If
        End If
        ' A blank height is accepted only with ArtHoehe "8"; otherwise it is reported as missing.
        ' A height starting with "*" is not checked.
        If Left(Me.mHoehe, 1) <> "*" Then 'Wenn Höhenbuchhaltung dann könnte Höhe fehlen nur bei Art der Höhe = 8
            If Trim(Me.mHoehe) <> "" Then
                If Not IsNumeric(Me.mHoehe) Then
                    arErr.AddString(" ungültige Höhe")
                End If
            ElseIf mArtHoehe <> "8" Then 'wir werden nicht ausgleichen
                arErr.AddString(" Höhe fehlt")
            Else
                mHoehe = ""
            End If
        End If
        If Trim(Me.mHStatus) = "" Then
            Me.mHStatus = ""
        End If
        If Left$(Me.mJahr, 1) <> "*" Then
            If Trim(Me.mJahr) <> "" Then
                If Not IsNumeric(Me.mJahr) Then
                    arErr.AddString(" ungültiges Jahr der Berechnung")
                End If
            Else
                mJahr = ""
            End If
        End If

LesVermarkung:
        ' AP is reset through the property so that a blank AP also clears IsAP.
        If Trim(Me.mAP) <> "" Then
            If Not IsNumeric(Me.mAP) Then
                arErr.AddString(" ungültige Anschlußpunktinformation")
            End If
        Else
            AP = ""
        End If
        If Trim(Me.mVermarkung) = "" Then
            mVermarkung = ""
        End If
        If Trim(mName) = "" Then
            mName = ""
        End If
        ' Fields beginning with "*" are left unchecked; blank fields are normalised to "" and
        ' non-blank ones must pass IsNumeric, which tolerates surrounding spaces, so the stored
        ' text stays untrimmed.
        If Left(YStr, 1) <> "*" Then
            If Trim(Me.YStr) <> "" Then
                If Not IsNumeric(Me.YStr) Then
                    arErr.AddString(" ungültiger Rechtswert")
                End If
            Else
                Me.YStr = ""
            End If
        End If
        If Left(XStr, 1) <> "*" Then
            If Trim(Me.XStr) <> "" Then
                If Not IsNumeric(Me.XStr) Then
                    arErr.AddString(" ungültiger Hochwert")
                End If
            Else
                Me.XStr = ""
            End If
        End If
        ' A non-blank gravity value must pass CheckSchwere; its message is added as is.
        If Left(Me.mSchwere, 1) <> "*" Then
            If Trim(Me.mSchwere) <> "" Then
                'Schwerecheck
                strTemp = CheckSchwere()
                If strTemp <> "" Then
                    arErr.AddString(strTemp)
                End If
            Else
                Me.mSchwere = ""
            End If
        End If
        If Trim(mLStatus) = "" Then
            mLStatus = ""
        End If
        If Trim(Me.mSStatus) = "" Then
            Me.mSStatus = ""
        End If
        GoTo ende
' Runtime errors anywhere above add the error description and fall through to the same result
' handling as a normal run.
bye:
        arErr.AddString("allgemeiner Fehler: " & Err.Description)
ende:
        ' Callers must test the result for Nothing, not for an empty collection.
        If arErr.Count = 0 Then
            arErr = Nothing
        End If
        SetData = arErr
    End Function
''' <summary>
''' Returns an empty string when valid. The text must be numeric and lie within 978000 to 983000
''' milligal inclusive, e.g. "980123.4" passes and "977999" fails as too small.
''' </summary>
Public Function CheckSchwere() As String
        Dim strTemp As String = ""
        If Not IsNumeric(Me.mSchwere) Then
            strTemp = " ungültiger Schwerewert, da nicht numerisch: " & Me.mSchwere
        ElseIf Me.SchwereMilliGal < 978000 Then
            strTemp = " ungültiger Schwerewert, da kleiner 978000 Milligal: " & Me.mSchwere
        ElseIf Me.SchwereMilliGal > 983000 Then
            strTemp = " ungültiger Schwerewert, da größer 983000 Milligal: " & Me.mSchwere
        End If
        CheckSchwere = strTemp
    End Function
    ''' <summary>
    ''' Re-checks gravity, height and both coordinates after editing, with CheckY and CheckX from
    ''' the base class supplying the coordinate messages; blank gravity and height are allowed, and
    ''' as in SetData an error-free result is Nothing.
    ''' </summary>
    Public Function CheckData() As PelroRix.clsErrCol
        Dim strTemp As String
        Dim arErr As New PelroRix.clsErrCol
        If mSchwere <> "" Then
            'Schwerecheck
            strTemp = CheckSchwere()
            If strTemp <> "" Then
                arErr.AddString(strTemp)
            End If
        End If

        If mHoehe <> "" Then
            If Not IsNumeric(mHoehe) Then
                arErr.AddString("Höhe nicht numerisch: " & mHoehe)
            End If
        End If
        strTemp = CheckY()
        If strTemp <> "" Then
            arErr.AddString(strTemp)
        End If
        strTemp = MyBase.CheckX()
        If strTemp <> "" Then
            arErr.AddString(strTemp)
        End If
        If arErr.Count = 0 Then
            arErr = Nothing
        End If
        CheckData = arErr
    End Function
    ''' <summary>
    ''' Only the exact name "LINIV_OLD" selects the 91-column layout; any other value writes the
    ''' 114-column layout.
    ''' </summary>
    Public Function WriteDataToString(ByVal LINIVFormat As String) As String
        If LINIVFormat = "LINIV_OLD" Then
            WriteDataToString = WriteDataToStringOld()
        Else
            WriteDataToString = MakePDStringV2()
        End If
    End Function


    ''' <summary>
    ''' Writes the raw text of each field into its column. The Mid statement writes at most the
    ''' column width, so longer values are cut and shorter ones leave trailing blanks. Any runtime
    ''' error returns an empty string.
    ''' </summary>
    Public Function MakePDStringV2() As String
        Dim s As String
        On Error GoTo bye
        s = Space(PDSATZLAENGE_V2)
        Mid(s, 1, LAENGE_PKZ) = Me.PKZ
        ' Several separators are placed with constants from other fields (F2_LAENGE_X = 11,
        ' POS_ARTHOEHE = 16, POS_VERMARKUNG = 28, POS_X = 71) whose values equal the separator
        ' columns of this layout; changing those constants moves these separators.
        Mid(s, F2_LAENGE_X, 1) = PDTRENNER          '11
        Mid(s, POS_PST, LAENGE_PST) = mPST
        Mid(s, POS_PST + LAENGE_PST, 1) = PDTRENNER
        Mid(s, F2_POS_AP, LAENGE_AP) = mAP
        Mid(s, POS_ARTHOEHE, 1) = PDTRENNER

        Mid(s, POS_ARTHOEHE + 1, F2_LAENGE_ARTHOEHE) = mArtHoehe

        Mid(s, POS_ARTHOEHE + 2, 1) = PDTRENNER
        ' Height is written as stored, in metres, unlike the old layout, which converts it to
        ' millimetres.
        Mid(s, F2_POS_HOEHE, F2_LAENGE_HOEHE) = mHoehe
        Mid(s, POS_VERMARKUNG, 1) = PDTRENNER
        Mid(s, F2_POS_HSTATUS, F2_LAENGE_HSTATUS) = mHStatus
        Mid(s, F2_POS_HSTATUS + F2_LAENGE_HSTATUS, 1) = PDTRENNER
        Mid(s, F2_POS_JAHR, F2_LAENGE_JAHR) = mJahr
        Mid(s, F2_POS_JAHR + F2_LAENGE_JAHR, 1) = PDTRENNER
        Mid(s, F2_POS_VERMARKUNG, F2_LAENGE_VERMARKUNG) = mVermarkung
        Mid(s, F2_POS_NAME - 1, 1) = PDTRENNER
        Mid(s, F2_POS_NAME, F2_LAENGE_NAME) = mName
        Mid(s, POS_X, 1) = PDTRENNER
        Mid(s, F2_POS_Y, F2_LAENGE_Y) = YStr
        Mid(s, F2_POS_Y + F2_LAENGE_Y, 1) = PDTRENNER
        Mid(s, F2_POS_X, F2_LAENGE_X) = XStr
        Mid(s, F2_POS_X + F2_LAENGE_X, 1) = PDTRENNER
        Mid(s, F2_POS_LSTATUS, F2_LAENGE_LSTATUS) = mLStatus
        Mid(s, F2_POS_LSTATUS + F2_LAENGE_LSTATUS, 1) = PDTRENNER
        Mid(s, F2_POS_SCHWERE, F2_LAENGE_SCHWERE) = mSchwere
        Mid(s, F2_POS_SCHWERE + F2_LAENGE_SCHWERE, 1) = PDTRENNER
        Mid(s, F2_POS_SSTATUS, F2_LAENGE_SSTATUS) = mSStatus
        MakePDStringV2 = s
        Exit Function
bye:
        MakePDStringV2 = ""
    End Function

    ''' <summary>
    ''' Any runtime error returns an empty string instead of a partial line.
    ''' </summary>
    Public Function WriteDataToStringOld() As String
        Dim sTemp As String
        On Error GoTo bye
        sTemp = Space(PDSATZLAENGE)
        Mid(sTemp, POS_PKZ, LAENGE_PKZ) = Me.PKZ
        Mid(sTemp, POS_PST, LAENGE_PST) = mPST
        Mid(sTemp, POS_AP, LAENGE_AP) = mAP
        Mid(sTemp, POS_ARTHOEHE, LAENGE_ARTHOEHE) = mArtHoehe
        ' Height and both coordinates are written as millimetre integers, reversing the point
        ' insertion done when the line is read, e.g. "1234567.890" goes back to the ten digits
        ' "1234567890".
        Mid(sTemp, POS_HOEHE, LAENGE_HOEHE) = ChangeMStringtoMMString(mHoehe)
        Mid(sTemp, POS_JAHR, LAENGE_JAHR) = mJahr
        Mid(sTemp, POS_VERMARKUNG, LAENGE_VERMARKUNG) = mVermarkung
        Mid(sTemp, POS_NAME, LAENGE_NAME) = mName
        Mid(sTemp, POS_Y, LAENGE_Y) = ChangeMStringtoMMString(YStr)
        Mid(sTemp, POS_X, LAENGE_X) = ChangeMStringtoMMString(XStr)
        Mid(sTemp, POS_SCHWERE, LAENGE_SCHWERE) = mSchwere
        ' Column 91 always receives the "%" end marker.
        Mid(sTemp, PDSATZLAENGE) = PDSATZENDE
        WriteDataToStringOld = sTemp
        Exit Function
bye:
        WriteDataToStringOld = ""
    End Function

    ''' <summary>
    ''' Produces a short "PKZ;ColorDraw;SymbolSize" line with the numbers in default ToString form.
    ''' </summary>
    Public Function WriteInfosToString() As String
        WriteInfosToString = Me.PKZ & ";" & Me.ColorDraw.ToString & ";" & Me.SymbolSize.ToString
    End Function
    ''' <summary>
    ''' The status defaults "130", "100" and "160" remain after reading an old-layout line, because
    ''' that layout never sets the statuses.
    ''' </summary>
    Public Sub New()
        mAP = ""
        mVerbTemp = 0.0#
        mMarker = False
        mIsAP = False
        mIsAbschnittsende = False
        mSymbolSize = 0
        mSStatus = "130"
        mLStatus = "100"
        mHStatus = "160"
    End Sub
    ''' <summary>
    ''' Shallow copy: the fields declared here are strings and value types, so the clone's own
    ''' fields are independent of the original.
    ''' </summary>
    Public Function CloneMe() As clsLINIVPunkt
        CloneMe = DirectCast(Me.MemberwiseClone, clsLINIVPunkt)
    End Function
    ''' <summary>
    ''' Shifts only coordinates that are not blank, adding the offset to the base class's Y and X.
    ''' ChangeKommaToPunkt on the result is applied so the stored text uses a decimal point.
    ''' </summary>
    Public Sub MoveDyDx(ByVal Dy As Double, ByVal Dx As Double)
        Dim temp As Double
        Dim s As String
        If Me.YStr <> "" Then
            temp = Y + Dy
            s = ChangeKommaToPunkt(temp.ToString)
            YStr = s
        End If
        If Me.XStr <> "" Then
            temp = X + Dx
            s = ChangeKommaToPunkt(temp.ToString)
            XStr = s
        End If
    End Sub
End Class
