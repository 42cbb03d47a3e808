' Loads, holds and writes a set of interpolation support points, each with a PKZ, Y/X position and
' optionally an interpolation value and a correction coefficient. LiesDatei drives reading:
' ReadTextFromFile caches every raw line in mText, ReadFormat decides from the first line whether
' four header lines precede the points, LiesPunktInfo splits each point line, and GetLaengen
' records decimal places before AddPunkt stores the point keyed by PKZ. Each point keeps the index
' of its source line as Key, so WriteFileAs can reuse that raw line as long as mText still holds
' the file the points came from. With coefficients, the last three lines of the file carry three
' surface parameters instead of points.
Option Explicit On

Imports PelroRix
Imports PelroRix.modFB712EngTools

Public Class clsInterPunkte
	Inherits clsVermPunkte
	''' <summary>
	''' 1-based column where the 8-character format code starts: the 30 characters of
	''' FILEFORMAT_BASE plus one separator character.
	''' </summary>
	Private Const POSINTERPOLFORMAT As Integer = 32
	Public Const FILEFORMAT_BASE As String = "Interpolation-Punktdateiformat"
	Public Const FILEFORMAT_OLD As String = "INTER_OLD"
    'Aufbau ab 20151110: 2015 11 10 , Bedeutung Erzeugung jjjj mm tt
    Public Const FOLIEFORMAT_V2 As String = "20151110"
	Private mWithKoeff As Boolean
	Private mWithInterWert As Boolean
	Private mKoeff1, mKoeff2, mKoeff3 As Double
	''' <summary>
	''' Raw lines of the file last read by ReadTextFromFile, with header and coefficient lines
	''' included; point Keys are indexes into this list.
	''' </summary>
	Private mText As ArrayList
	''' <summary>
	''' mLaengePKZ and the two decimal counts below are overwritten by GetLaengen for every accepted
	''' point, so after LiesDatei they describe the last one read.
	''' </summary>
	Private mLaengePKZ As Integer
	Private mAnzahlNK_YX As Integer
	Private mAnzahlNK_Interwert As Integer
	Private mIdSystemlage As Integer
    Private mFileFormat As String
    Private mIsSP As Boolean

    Public Property IsSP As Boolean
        Get
            Return mIsSP
        End Get
        Set(value As Boolean)
            mIsSP = value
        End Set
    End Property
	Public ReadOnly Property FileFormat As String
		Get
			Return mFileFormat
		End Get
	End Property
	Public Overrides Property IdSystemlage As Integer
		Get
			Return mIdSystemlage
		End Get
		Set(ByVal value As Integer)
			mIdSystemlage = value
		End Set
	End Property
	Public Property WithKoeff As Boolean 'Flag, ob bei den punkten die Korrektureigenschaft mit abgespeichert ist
		Get
			Return mWithKoeff
		End Get
		Set(ByVal Value As Boolean)
			mWithKoeff = Value
		End Set
	End Property
	Public Property WithInterWert As Boolean 'Flag, ob bei den punkten ein Wert mit abgespeichert ist
		Get
			Return mWithInterWert
		End Get
		Set(ByVal Value As Boolean)
			mWithInterWert = Value
		End Set
	End Property
	Public Property Koeff1 As Double
		Get
			Return mKoeff1
		End Get
		Set(ByVal Value As Double)
			mKoeff1 = Value
		End Set
	End Property
	Public Property Koeff2 As Double
		Get
			Return mKoeff2
		End Get
		Set(ByVal Value As Double)
			mKoeff2 = Value
		End Set
	End Property
	Public Property Koeff3 As Double
		Get
			Return mKoeff3
		End Get
		Set(ByVal Value As Double)
			mKoeff3 = Value
		End Set
	End Property
	
	''' <summary>
	''' Returns Nothing on success, otherwise an error collection with ErrCode -1. A missing file is
	''' reported before mText is replaced, so mText then still holds the previous file's lines; a
	''' read error leaves the lines read so far.
	''' </summary>
	Public Function ReadTextFromFile(ByVal datei As String) As clsErrCol
		Dim sLine As String
		Dim lLineCount As Integer
		Dim pErrCol As clsErrCol
		Dim pReader As System.IO.StreamReader = Nothing
		pErrCol = New clsErrCol
		Filename = datei

        If Not System.IO.File.Exists(datei) Then
            pErrCol.AddString("Datei nicht gefunden")
            GoTo L0
        End If

		mText = New ArrayList
		Try

            pReader = New System.IO.StreamReader(datei, System.Text.Encoding.Default)
			Do
				' The counter is raised before each read, so an exception message names the
				' 1-based line being read.
				lLineCount = lLineCount + 1
				sLine = pReader.ReadLine()
				If sLine Is Nothing Then Exit Do
				mText.Add(sLine)
			Loop
		Catch e As Exception
			pErrCol.AddString("allgemeiner Fehler in Zeile " & CStr(lLineCount) & " " & e.Message)
		End Try
' Shared exit: the reader is closed on every path, and the missing-file jump arrives here with no
' reader opened.
L0:
		If Not pReader Is Nothing Then
			pReader.Close()
			pReader = Nothing
		End If
		If pErrCol.Count = 0 Then
			pErrCol = Nothing
		Else
			pErrCol.ErrCode = -1
			pErrCol.Name = "Fehler beim Lesen der Datei"
		End If
		ReadTextFromFile = pErrCol
	End Function
	
	
	
	''' <summary>
	''' Clears the collection, then rebuilds it from datei. bWithInterWert and bWithKoeff set how
	''' many tokens each point line must have (3, 4 or 5) and are kept in the
	''' WithInterWert/WithKoeff flags. Returns Nothing on success, otherwise all collected messages
	''' with ErrCode -1. A missing file, a read failure, bad header lines or a line with too few
	''' tokens stop reading, while non-numeric values only skip the affected line.
	''' </summary>
	Public Function LiesDatei(ByVal datei As String, ByVal bWithInterWert As Boolean, ByVal bWithKoeff As Boolean) As clsErrCol
		Dim PKZ As String = ""
		Dim hy As String = ""
		Dim hx As String = ""
		Dim temp As String
		Dim Fehlerhaft As Boolean
		Dim i As Long
        Dim iAnzahlPunkte As Long
        Dim igp As Integer
		Dim hi As String = ""
        Dim hj As String = ""
		Dim p As clsInterPunkt

        Dim pErrCol As clsErrCol
        Dim pErrol2 As clsErrCol
        Dim nHeaderSp As Integer = 0

        pErrol2 = New clsErrCol
        Filename = datei
        mWithKoeff = bWithKoeff
        mWithInterWert = bWithInterWert
        Fehlerhaft = False
        Clear()

        If Not System.IO.File.Exists(datei) Then
            pErrol2.AddString("Datei nicht gefunden")
            GoTo L0
        End If

        pErrCol = ReadTextFromFile(datei)
        If Not pErrCol Is Nothing Then
            pErrol2.AddCol(pErrCol)
            GoTo L0
        End If

        iAnzahlPunkte = mText.Count
        If iAnzahlPunkte = 0 Then GoTo L0
        temp = mText.Item(0)

        ' A first line such as "Interpolation-Punktdateiformat 20151110" yields "20151110"; any
        ' other first line yields FILEFORMAT_OLD, nHeaderSp stays 0 and that line is read as a
        ' point.
        mFileFormat = ReadFormat(temp)
        If Not mFileFormat = FILEFORMAT_OLD Then

            Try
                temp = mText.Item(1)
                If Len(temp) > 5 Then
                    SystemLage = Mid(temp, 6, Len(temp) - 5)
                Else
                    SystemLage = ""
                End If
                temp = mText.Item(2)

                If Len(temp) > 5 Then
                    SystemHoehe = Mid(temp, 6, Len(temp) - 5)
                Else
                    SystemHoehe = ""
                End If
                temp = mText.Item(3)

                If Len(temp) > 8 Then
                    SystemSchwere = Mid(temp, 9, Len(temp) - 8)
                Else
                    SystemSchwere = ""
                End If
                nHeaderSp = 4
            Catch
                pErrol2.AddString("Fehler beim Lesen der Headerdaten: " & Err.Description)
                GoTo L0
            End Try
            
        End If


        ' The last three lines hold the coefficients and are cut from the point range; e.g. 10
        ' lines leave indexes 0 to 6 for points and 7 to 9 for mKoeff1 to mKoeff3.
        If mWithKoeff Then
                If iAnzahlPunkte > 3 Then
                iAnzahlPunkte = iAnzahlPunkte - 3
            Else
                pErrol2.AddString("Keine punktbezogenen Datensätze in Datei vorhanden")
                GoTo L0
            End If
        End If

        'Read Punkte

        igp = 3
        ' igp is the number of fields expected per point line: 3 for PKZ Y X, 4 with the
        ' interpolation value, 5 with the coefficient as well.
        If bWithInterWert Then
            igp = 4
            If bWithKoeff Then
                igp = 5
            End If

        End If

        For i = nHeaderSp To iAnzahlPunkte - 1
            Fehlerhaft = False
            temp = mText.Item(i)

            If Not temp = "" Then

                ' hi and hj start as "" rather than Nothing, so passing them tells LiesPunktInfo
                ' to require those tokens.
                If bWithInterWert Then
                    If bWithKoeff Then
                        pErrCol = LiesPunktInfo(temp, PKZ, hy, hx, hi, hj)
                    Else
                        pErrCol = LiesPunktInfo(temp, PKZ, hy, hx, hi)
                    End If

                Else
                    pErrCol = LiesPunktInfo(temp, PKZ, hy, hx)
                End If

                ' A line with too few tokens aborts the whole read; points added before it stay in
                ' the collection.
                If Not pErrCol Is Nothing Then
                    pErrCol.Name = "Fehler in Zeile " & CStr(i + 1)
                    pErrol2.Add(pErrCol)
                    GoTo L0
                End If

                ' hy, hx, hi and hj already had decimal commas turned into points by LiesPunktInfo
                ' before these IsNumeric checks.
                If igp > 2 Then
                    If Not IsNumeric(hy) Then
                        Fehlerhaft = True
                        pErrol2.AddString("Zeile " & CStr(i + 1) & ": Y-Wert nicht numerisch: " & hy)
                    End If
                    If Not IsNumeric(hx) Then
                        Fehlerhaft = True
                        pErrol2.AddString("Zeile " & CStr(i + 1) & ": X-Wert nicht numerisch: " & hx)
                    End If
                    If igp > 3 Then
                        If Not IsNumeric(hi) Then
                            Fehlerhaft = True
                            pErrol2.AddString("Zeile " & CStr(i + 1) & ": Stuetzpunktwert nicht numerisch: " & hi)
                        End If
                        If igp > 4 And Not IsNumeric(hj) Then
                            Fehlerhaft = True
                            pErrol2.AddString("Zeile " & CStr(i + 1) & ": Stuetzpunktwert nicht numerisch: " & hj)
                        End If
                    Else
                        If bWithInterWert Then
                            Fehlerhaft = True
                            pErrol2.AddString("Zeile " & CStr(i + 1) & ": Anzahl Parameter falsch")
                        End If
                    End If
                Else
                    Fehlerhaft = True
                    pErrol2.AddString("Zeile " & CStr(i + 1) & ": Anzahl Parameter falsch")
                End If

                If Not Fehlerhaft Then
                    p = New clsInterPunkt
                    p.PKZ = PKZ
                    ' Key is the index of the point's line in mText. WriteFileAs treats a Key of 0
                    ' or more as a point read from a file.
                    p.Key = i
                    p.YStr = hy
                    p.XStr = hx
                    ' The interpolation value and coefficient are converted back to comma form
                    ' before assignment, while YStr and XStr keep the point form.
                    If bWithInterWert Then
                        p.InterWert = ChangePunktToKomma(hi)
                    End If

                    ' hi is still "" when no value is read, which gives 0 decimals for the
                    ' interpolation value.
                    GetLaengen(PKZ, hy, hx, hi, mLaengePKZ, mAnzahlNK_YX, mAnzahlNK_Interwert)
                    If bWithKoeff Then
                        p.Koeff = ChangePunktToKomma(hj)
                    End If
                    ' A failed AddPunkt is reported for this line, but reading continues with the
                    ' next one.
                    If AddPunkt(p) < 0 Then
                        pErrol2.AddString("Zeile " & CStr(i + 1) & ": Punkt nicht hinzugefügt, evtl doppelt")
                    End If

                End If
            End If

        Next i

        'Koeff eintragen
        If bWithKoeff Then

            Try
                ' iAnzahlPunkte - 1 + 1 is the first index after the point range, i.e. the first
                ' of the three trailing lines cut off above; coefficients parsed before a failing
                ' line keep their new values.
                temp = mText.Item(iAnzahlPunkte - 1 + 1)
                temp = ChangePunktToKomma(temp)
                mKoeff1 = CDbl(temp)
                temp = mText.Item(iAnzahlPunkte - 1 + 2)
                temp = ChangePunktToKomma(temp)
                mKoeff2 = CDbl(temp)
                temp = mText.Item(iAnzahlPunkte - 1 + 3)
                temp = ChangePunktToKomma(temp)
                mKoeff3 = CDbl(temp)

            Catch
                pErrol2.AddString("Fehler beim Lesen der Flächenparameter")
            End Try


        End If
L0:
        If pErrol2.Count = 0 Then
            pErrol2 = Nothing
        Else
            pErrol2.ErrCode = -1
            pErrol2.Name = "Fehler beim Lesen der Datei " & datei
        End If
        LiesDatei = pErrol2
	End Function
    ''' <summary>
    ''' Requires at least 39 characters (30 for FILEFORMAT_BASE, one separator, 8 for the code) so
    ''' that Mid returns the full code; shorter lines or lines with another start count as the old
    ''' format.
    ''' </summary>
    Private Function ReadFormat(ByVal temp As String) As String
        Dim c As String = FILEFORMAT_OLD
        If Len(temp) >= Len(FILEFORMAT_BASE) + 8 + 1 Then
            If Left(temp, Len(FILEFORMAT_BASE)) = FILEFORMAT_BASE Then
                c = Mid(temp, POSINTERPOLFORMAT, 8)
            End If
        End If
        Return c
    End Function


    ''' <summary>
    ''' Splits a line at spaces into PKZ, Y, X and up to two more values, turning decimal commas
    ''' into points. iMin is 5, 4 or 3 depending on whether hk and hh were passed, since Nothing
    ''' marks an omitted argument; callers must pass "" for fields they want. With fewer than iMin
    ''' tokens an error is returned and the ByRef outputs may keep values from a previous line.
    ''' </summary>
    Private Function LiesPunktInfo(ByVal zeile As String, ByRef hp As String, ByRef hy As String, ByRef hx As String, Optional ByRef hh As String = Nothing, Optional ByRef hk As String = Nothing) As clsErrCol
        Dim n As Long
        Dim al As ArrayList
        Dim pErrCol As clsErrCol = Nothing
        Dim iMin As Integer = 5

        If hk Is Nothing Then
            iMin = iMin - 1
            If hh Is Nothing Then
                iMin -= 1
            End If
        End If
        Try

            n = 0
            al = TokensToArrayListD(zeile, " ")
            n = al.Count

            ' Two or fewer tokens assign nothing; since iMin is at least 3, the count check below
            ' then reports the line.
            If n <= 2 Then
            ElseIf n >= 3 Then
                hp = CStr(al(0))
                hy = ChangeKommaToPunkt(CStr(al(1)))
                hx = ChangeKommaToPunkt(CStr(al(2)))
                If n >= 4 Then
                    hh = ChangeKommaToPunkt(CStr(al(3)))
                    If n >= 5 Then
                        hk = ChangeKommaToPunkt(CStr(al(4)))
                    End If
                End If
            End If
            If n < iMin Then
                pErrCol = New clsErrCol("nur " & n & " anstatt " & iMin & " Informationen vorhanden")
            End If
        Catch ex As Exception
            pErrCol = New clsErrCol("Allgemeiner Fehler: " & ex.Message)
        End Try
        Return pErrCol
    End Function
    ''' <summary>
    ''' Decimal places are total length minus integer-part length minus one separator: hy
    ''' "4512345.678" gives Fix 4512345 with 7 digits, so 11 - 7 - 1 = 3, while "4512345" gives -1,
    ''' clamped to 0. lxy ends as the smaller of the Y and X counts.
    ''' </summary>
    Private Sub GetLaengen(ByVal hp As String, ByVal hy As String, ByVal hx As String, ByVal hh As String, ByRef lp As Integer, ByRef lxy As Integer, ByRef lhh As Integer)
        lp = Len(hp)
        Dim lx As Long
        Dim h As String = CStr(Fix(CDbl(ChangePunktToKomma(hy))))
        lxy = Len(hy) - Len(h) - 1
        If lxy < 0 Then lxy = 0
        h = CStr(Fix(CDbl(ChangePunktToKomma(hx))))
        lx = Len(hx) - Len(h) - 1
        If lx < 0 Then lx = 0
        If lx < lxy Then lxy = lx
        If Not hh = "" Then
            h = CStr(Fix(CDbl(ChangePunktToKomma(hh))))
            lhh = Len(hh) - Len(h) - 1
            If lhh < 0 Then lhh = 0 : Exit Sub
        Else
            lhh = 0
        End If
    End Sub
    ''' <summary>
    ''' Detects points at the same position after rounding to hundredths: Y and X are scaled by 100
    ''' and converted with CLng, so Y 12.344 and 12.343 both give 1234 and share a "y;x" key.
    ''' SortedList.Add throws on the second one, which marks its index for removal; the first point
    ''' at a position is kept.
    ''' </summary>
    Public Function RemoveIdentPunkte() As clsErrCol
        Dim i As Integer
        Dim List As New SortedList
        Dim ListDel As New ArrayList
        Dim pErrCol As New clsErrCol
        Dim p As clsInterPunkt
        Dim y, x As Long
        Dim iDel As Integer

        For i = 0 To Count - 1
            p = Me.GetByIndex(i)
            y = CLng(p.Y * 100)
            x = CLng(p.X * 100)
            Try
                List.Add(y.ToString & ";" & x.ToString, p)
            Catch
                ListDel.Add(i)
            End Try
        Next

        If ListDel.Count > 0 Then
            ' Indexes are removed from highest to lowest so that each removal does not shift the
            ' ones still pending.
            For i = ListDel.Count - 1 To 0 Step -1
                iDel = ListDel.Item(i)
                p = Me.GetByIndex(iDel)
                pErrCol.AddString("Stützpunkt " & p.PKZ & " aus Liste entfernt, da bereits lagemäßig vorhanden", 0)
                Me.RemoveAt(iDel)
            Next
        End If

        If pErrCol.Count = 0 Then
            pErrCol = Nothing
        Else
            ' Unlike the read methods, ErrCode stays 0 here, matching the code 0 given to each
            ' message.
            pErrCol.ErrCode = 0
        End If
        Return pErrCol
    End Function

    ''' <summary>
    ''' iSatz indexes raw lines of the last read file, header and coefficient lines included, not
    ''' points.
    ''' </summary>
    Public Function GetDatensatz(ByVal iSatz As Integer) As String
        GetDatensatz = CStr(mText.Item(iSatz))
    End Function


    ''' <summary>
    ''' Stores the point under its PKZ; any error raised by Add is caught and turned into -1, while
    ''' 0 means stored.
    ''' </summary>
    Public Function AddPunkt(ByVal pPunkt As clsInterPunkt) As Long

        On Error GoTo L0
        Me.Add(pPunkt.PKZ, pPunkt)
        AddPunkt = 0
        Exit Function
L0:
        AddPunkt = -1
    End Function

    ''' <summary>
    ''' Y/X extents come from GetMinMaxYX and InterWert is scanned with the first point as seed; for
    ''' an empty collection the ByRef arguments stay unchanged and 0 is returned.
    ''' </summary>
    Public Function GetMaxWerte(ByRef YMin As Double, ByRef xMin As Double, ByRef YMax As Double, ByRef XMax As Double, ByRef InterMin As Double, ByRef InterMax As Double) As Integer
        Dim i As Integer
        Dim p As clsInterPunkt
        If MyBase.Count > 0 Then

            MyBase.GetMinMaxYX(YMin, xMin, YMax, XMax)

            p = Me.GetByIndex(0)
            InterMin = p.InterWert
            InterMax = p.InterWert
            For i = 0 To Count - 1
                p = Me.GetByIndex(i)
                If p.InterWert > InterMax Then InterMax = p.InterWert
                If p.InterWert < InterMin Then InterMin = p.InterWert
            Next
        End If
        GetMaxWerte = Me.Count
    End Function
    '====== D A T E I   S P E I C H E R N  ==============================================

    Public Function WriteFileAs(ByVal Filename As String, ByVal bWithKoeff As Boolean) As clsErrCol
        'Schreibt in Datei
        Dim pErrCol As clsErrCol
        ' WriteFileAs writes one line per point and, with bWithKoeff, the three coefficients at
        ' the end; no format or header line is written, so LiesDatei later reads the file as
        ' FILEFORMAT_OLD. An empty collection creates no file and returns Nothing. The Filename
        ' parameter shadows the inherited Filename, which stays unchanged.
        Dim hfile As Integer
        Dim i As Long
        Dim p As clsInterPunkt
        Dim strDaten As String

        pErrCol = New clsErrCol

		If Not (Count <= 0) Then
			hfile = FreeFile()
			Try


				FileOpen(hfile, Filename, OpenMode.Output, OpenAccess.Write)

			Catch ex As Exception
				pErrCol.AddString("Datei " & Filename & " konnte nicht geöffnet werden")
                pErrCol.AddString(ex.Message)
                GoTo L0
			End Try
			Try

			For i = 0 To Count - 1

                p = Me.GetByIndex(i)


				If p.Key >= 0 Then 'Wenn der Datensatz schon vorher gelesen wurde, dann kann auch die Originalzeile verwendet werden
                    ' p.Key indexes mText, so this relies on mText still holding the file the
                    ' points were read from; the raw line goes through GetStrTokens with 4 and any
                    ' coefficient is appended anew below.
                    strDaten = CStr(mText.Item(p.Key))
                    strDaten = GetStrTokens(strDaten, 4)
				Else
					' Points with a negative Key are formatted from their values, and InterWert is
					' written with a decimal point even when no interpolation value was read.
					strDaten = p.PKZ
					strDaten = strDaten & " " & CStr(p.Y)
					strDaten = strDaten & " " & CStr(p.X)
					strDaten = strDaten & " " & ChangeKommaToPunkt(CStr(p.InterWert))
				End If
				If bWithKoeff Then
                    strDaten = strDaten & " " & ChangeKommaToPunkt(CStr(p.Koeff))
                End If

                PrintLine(hfile, strDaten)

            Next i
            If bWithKoeff Then
                'schreibt Koeff in sys-Datei
                PrintLine(hfile, ChangeKommaToPunkt(CStr(mKoeff1)))
                PrintLine(hfile, ChangeKommaToPunkt(CStr(mKoeff2)))
                PrintLine(hfile, ChangeKommaToPunkt(CStr(mKoeff3)))
            End If
			Finally
				' Errors inside the loop are not caught here: Finally closes the file and the
				' exception reaches the caller.
				FileClose(hfile)
			End Try
        End If
L0:
        If pErrCol.Count = 0 Then
            pErrCol = Nothing
        Else
            strDaten = "Fehler beim Schreiben der Punktdatei"
            If bWithKoeff Then
                strDaten = strDaten & " mit Koeffizienten"
            End If
            pErrCol.Name = strDaten
        End If
        WriteFileAs = pErrCol
    End Function
    '====== I N T E R P O L A T I O N   K O O R D T R A N S =================================
    '	'Fügt die Werte hinzu
    Public Function AttachInterpolwerte(ByVal rPunkte As clsInterPunkte) As clsErrCol
        ' AttachInterpolwerte copies InterWert from rPunkte onto the points here with the same
        ' PKZ. A count mismatch is recorded but copying still runs; WithInterWert is set only when
        ' no error arose, and an error result carries no ErrCode or Name.
        Dim i As Integer
        Dim pPkt1, pPkt2 As clsInterPunkt
        Dim pError As New clsErrCol

        If rPunkte.Count <> Count Then pError.AddString("Anzahl der Punkte stimmt nicht überein")
        For i = 0 To rPunkte.Count - 1
            pPkt1 = rPunkte.GetByIndex(i)
            pPkt2 = Me.Item(pPkt1.PKZ)
            If Not pPkt2 Is Nothing Then
                pPkt2.InterWert = pPkt1.InterWert
            Else
                pError.AddString("Punkt " & pPkt1.PKZ & " nicht in Liaste gefunden")
            End If
        Next
        If pError.Count = 0 Then
            mWithInterWert = True
            pError = Nothing
        End If
        Return pError
    End Function


    Public Sub New()
        MyBase.New()
        ' Goes through the overriding property, so the value lands in mIdSystemlage.
        IdSystemlage = 1
    End Sub
End Class
