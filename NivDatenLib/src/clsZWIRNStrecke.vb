' Holds one line (Strecke) between a start point and an end point: its header entries, its list of
' observed setups, and the height difference and path length derived from them. Data arrives as
' flat alternating key/value lists through AddIdent, AddHeader and AddAufst, and each returns
' Nothing on success or a clsErrCol of messages; CheckCompl then reports whatever is still
' missing. BerechneDHWeg must run before BerechneDeltaHmitVerb, because the latter starts from the
' raw difference the former stores and adds corrections from the Verb object. Point identifiers
' are stored without dashes and re-dashed for output by WriteToString. The two attached point
' objects supply the planar coordinates used by GetAbstand and GetMittelpunkt.
Option Explicit On

Imports PelroRix
Imports KB712NET.Koordtrans

Public Class clsZWIRNStrecke
    Public Const KEINETEMPERATUR As Integer = 50
    Public Const KEINEVERBESSERUNG As Double = 9.99999999

    ''' <summary>
    ''' After AddIdent this holds 11 characters without dashes; APStrich, APOnly and APUNr slice
    ''' that form, and EP is handled the same way.
    ''' </summary>
    Private mAP As String 'Anfangspunktidentifikation
    Private mEP As String 'Endpunktidentifikation
    ''' <summary>
    ''' Header values keyed by upper-case names; every read-only header property below and
    ''' BerechneDHWeg read from it.
    ''' </summary>
    Private mHd As clsZWIRNHeader
    ''' <summary>
    ''' Holds clsZWIRNAufSt objects in input order; AddAufst appends only setups that parsed without
    ''' error, and CheckCompl numbers them from 1 in this order.
    ''' </summary>
    Private mBeobAufst As ArrayList 'Collection aller beobachteten Aufstellungen
    ''' <summary>
    ''' Built by BerechneDHWeg as twice each setup's zw value, summed over all setups.
    ''' </summary>
    Private mWeg As Integer '=Summe aller Zielweiten in mm
    ''' <summary>
    ''' Raw value set by BerechneDHWeg or the Dh setter; BerechneDeltaHmitVerb adds corrections on
    ''' top of it without changing it.
    ''' </summary>
    Private mDh As Double 'Höhenunterschied in m
    ''' <summary>
    ''' Supplies Temp, DurchLatte, MittLatte12 and TStrich12, which BerechneDeltaHmitVerb adds
    ''' according to the correction code.
    ''' </summary>
    Private mVerb As clsZWIRNStrVerb
    Private mdhV As Double 'Höhenunterschied in m nach Verbesserung wegen Temperatur, Durch- oder Mittellatte
    ''' <summary>
    ''' The YM and XM coordinates of these two points drive GetAbstand and GetMittelpunkt; both
    ''' methods return their failure value while either point is Nothing.
    ''' </summary>
    Private mPunktA As clsZWIRNPunkt
    Private mPunktE As clsZWIRNPunkt
    Private mSelected As Boolean

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            mSelected = value
        End Set
    End Property

    Public Property PunktA() As clsZWIRNPunkt
        Get
            Return mPunktA
        End Get
        Set(ByVal value As clsZWIRNPunkt)
            mPunktA = value
        End Set
    End Property
    Public Property PunktE() As clsZWIRNPunkt
        Get
            Return mPunktE
        End Get
        Set(ByVal value As clsZWIRNPunkt)
            mPunktE = value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone already copies Weg, Dh, dhV and Selected. The following lines give the copy
    ''' its own correction object, list and header, so adding or removing setups in the copy leaves
    ''' the original list unchanged. ArrayList.Clone is shallow, so the setup objects themselves and
    ''' the two point objects stay shared with the original.
    ''' </summary>
    Public Function Clone() As clsZWIRNStrecke
        Clone = CType(Me.MemberwiseClone, clsZWIRNStrecke)
        Clone.Verb = mVerb.Clone()
        Clone.BeobAufSt = CType(mBeobAufst.Clone, ArrayList)
        Clone.Hd = CType(mHd.Clone, clsZWIRNHeader)
        Clone.AP = mAP
        Clone.mEP = mEP
        Clone.PunktA = mPunktA
        Clone.PunktE = mPunktE
    End Function

    Public Property BeobAufSt() As ArrayList
        Get
            Return mBeobAufst
        End Get
        Set(ByVal Value As ArrayList)
            mBeobAufst = Value
        End Set
    End Property

    Public Property AP() As String
        Get
            Return mAP
        End Get
        Set(ByVal Value As String)
            mAP = Value
        End Set
    End Property

    Public Property EP() As String
        Get
            Return mEP
        End Get
        Set(ByVal Value As String)
            mEP = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the dashed 4-1-5-1 form from the 11-character stored identifier; Substring throws
    ''' if AP is shorter than 11 characters.
    ''' </summary>
    Public ReadOnly Property APStrich() As String
        Get
            APStrich = mAP.Substring(0, 4) + "-" + mAP.Substring(4, 1) + "-" + _
                        mAP.Substring(5, 5) + "-" + mAP.Substring(10, 1)
        End Get
    End Property

    Public ReadOnly Property EPStrich() As String
        Get
            EPStrich = mEP.Substring(0, 4) + "-" + mEP.Substring(4, 1) + "-" + _
                        mEP.Substring(5, 5) + "-" + mEP.Substring(10, 1)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first 10 characters, i.e. the identifier without its final character;
    ''' identifiers of 10 characters or fewer are returned whole.
    ''' </summary>
    Public ReadOnly Property APOnly() As String
        Get
            If mAP.Length > 10 Then
                APOnly = mAP.Substring(0, 10)
            Else
                APOnly = mAP
            End If
        End Get
    End Property

    Public ReadOnly Property EPOnly() As String
        Get
            If mEP.Length > 10 Then
                EPOnly = mEP.Substring(0, 10)
            Else
                EPOnly = mEP
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the eleventh character of the stored identifier, or an empty string when there is
    ''' none.
    ''' </summary>
    Public ReadOnly Property APUNr() As String
        Get
            If mAP.Length > 10 Then
                APUNr = mAP.Substring(10, 1)
            Else
                APUNr = ""
            End If

        End Get
    End Property
    Public ReadOnly Property EPUNr() As String
        Get
            If mEP.Length > 10 Then
                EPUNr = mEP.Substring(10, 1)
            Else
                EPUNr = ""
            End If

        End Get
    End Property


    Public Property Verb() As clsZWIRNStrVerb
        Get
            Return mVerb
        End Get
        Set(ByVal Value As clsZWIRNStrVerb)
            mVerb = Value
        End Set
    End Property

    Public Property dhV() As Double
        Get
            Return mdhV
        End Get
        Set(ByVal Value As Double)
            mdhV = Value
        End Set
    End Property

    Public Property Hd() As clsZWIRNHeader
        Get
            Return mHd
        End Get
        Set(ByVal Value As clsZWIRNHeader)
            mHd = Value
        End Set
    End Property

    Public Property Dh() As Double
        Get
            Return mDh
        End Get
        Set(ByVal Value As Double)
            mDh = Value
        End Set
    End Property

    Public Property Weg() As Integer
        Get
            Return mWeg
        End Get
        Set(ByVal Value As Integer)
            mWeg = Value
        End Set
    End Property

    ''' <summary>
    ''' Each of these properties reads one header entry by the same upper-case key that IsHeader
    ''' accepts and converts it with CType; an entry that cannot be converted to the property type
    ''' throws.
    ''' </summary>
    Public ReadOnly Property version() As Integer
        Get
            Return CType(mHd.Item("VERSION"), Integer)
        End Get
    End Property
    Public ReadOnly Property Arb_Nr() As Integer
        Get
            Return CType(mHd.Item("ARB_NR"), Integer)
        End Get
    End Property
    Public ReadOnly Property Datum() As String
        Get
            Return CType(mHd.Item("DATUM"), String)
        End Get
    End Property

    ''' <summary>
    ''' Takes characters 5-8, then 3-4, then 1-2 of Datum, turning a DDMMYYYY string into the
    ''' integer YYYYMMDD, which orders dates numerically; a shorter or non-numeric Datum makes
    ''' Substring or Integer.Parse throw.
    ''' </summary>
    Public ReadOnly Property DatumJJJJMMTT() As Integer
        Get
            Dim DatumString As String

            DatumString = Datum.Substring(4, 4) + Datum.Substring(2, 2) + Datum.Substring(0, 2)

            Return Integer.Parse(DatumString)
        End Get
    End Property

    Public ReadOnly Property ZeitB() As String
        Get
            Return CType(mHd.Item("ZEIT(B)"), String)
        End Get
    End Property
    Public ReadOnly Property Instr() As Integer
        Get
            Return CType(mHd.Item("INSTR"), Integer)
        End Get
    End Property
    Public ReadOnly Property La_Stand() As Integer
        Get
            Return CType(mHd.Item("LA_STAND"), Integer)
        End Get
    End Property
    Public ReadOnly Property La_Teil() As Integer
        Get
            Return CType(mHd.Item("LA_TEIL"), Integer)
        End Get
    End Property
    Public ReadOnly Property La_Unter() As Integer
        Get
            Return CType(mHd.Item("LA_UNTER"), Integer)
        End Get
    End Property
    Public ReadOnly Property Latten() As Integer
        Get
            Return CType(mHd.Item("LATTEN"), Integer)
        End Get
    End Property
    Public ReadOnly Property Beob() As Integer
        Get
            Return CType(mHd.Item("BEOB"), Integer)
        End Get
    End Property

    Public ReadOnly Property Genau() As Integer
        Get
            Return CType(mHd.Item("GENAU"), Integer)
        End Get
    End Property
    Public ReadOnly Property AblFolge() As Integer
        Get
            Return CType(mHd.Item("ABLFOLGE"), Integer)
        End Get
    End Property
    Public ReadOnly Property HRAbbr() As Integer
        Get
            Return CType(mHd.Item("H/R/ABBR"), Integer)
        End Get
    End Property
    Public ReadOnly Property Art_Msg() As Integer
        Get
            Return CType(mHd.Item("ART_MSG"), Integer)
        End Get
    End Property
    Public ReadOnly Property Lu_Temp() As Integer
        Get
            Return CType(mHd.Item("LU_TEMP"), Integer)
        End Get
    End Property
    Public ReadOnly Property Bedeck() As Integer
        Get
            Return CType(mHd.Item("BEDECK"), Integer)
        End Get
    End Property
    Public ReadOnly Property Wind() As Integer
        Get
            Return CType(mHd.Item("WIND"), Integer)
        End Get
    End Property
    Public ReadOnly Property Lu_feucht() As Integer
        Get
            Return CType(mHd.Item("LU_FEUCHT"), Integer)
        End Get
    End Property
    Public ReadOnly Property Boden() As Integer
        Get
            Return CType(mHd.Item("BODEN"), Integer)
        End Get
    End Property
    Public ReadOnly Property Besond() As Integer
        Get
            Return CType(mHd.Item("BESOND"), Integer)
        End Get
    End Property
    Public ReadOnly Property Anz_Aufst() As Integer
        Get
            Return CType(mHd.Item("ANZ_AUFST"), Integer)
        End Get
    End Property
    Public ReadOnly Property Verkehr() As Integer
        Get
            Return CType(mHd.Item("VERKEHR"), Integer)
        End Get
    End Property
    Public ReadOnly Property strecke() As Integer
        Get
            Return CType(mHd.Item("STRECKE"), Integer)
        End Get
    End Property
    Public ReadOnly Property LinieS() As String
        Get
            Return CType(mHd.Item("LINIE(S)"), String)
        End Get
    End Property

    ''' <summary>
    ''' rAr holds alternating keys and values (index 0 key, 1 value, and so on), and keys are
    ''' upper-cased before storing. With an odd count the last key has no value, rAr.Item throws,
    ''' and the message is collected instead. Any non-empty text returned by the header also counts
    ''' as an error, and an empty error list becomes Nothing, so Nothing means success.
    ''' </summary>
    Public Function AddHeader(ByVal rAr As ArrayList) As clsErrCol
        Dim i As Integer
        Dim mKey As String
        Dim mWert As String = ""
        Dim ret As String

        AddHeader = New clsErrCol

        For i = 0 To rAr.Count - 1 Step 2
            mKey = CType(rAr.Item(i), String)
            mKey = mKey.ToUpper
            Try : mWert = CType(rAr.Item(i + 1), String)
            Catch ex As Exception
                AddHeader.AddString(ex.Message & vbNewLine & "Möglicherweise fehlt der Wert zum Schlüssel " & mKey)
                Continue For
            End Try

            ret = mHd.AddHeader(mKey, mWert)

            If ret <> "" Then
                AddHeader.AddString(ret)
            End If
        Next i

        If AddHeader.Count = 0 Then AddHeader = Nothing
    End Function
    ''' <summary>
    ''' The setup parses its own list and is kept only when that parse returned Nothing, so a faulty
    ''' setup leaves mBeobAufst unchanged and its errors go back to the caller.
    ''' </summary>
    Public Function AddAufst(ByVal rAr As ArrayList) As clsErrCol

        Dim mAufst As New clsZWIRNAufSt

        AddAufst = mAufst.AddAufst(rAr)

        If AddAufst Is Nothing Then
            mBeobAufst.Add(mAufst)
        End If

    End Function
    ''' <summary>
    ''' Uses the same alternating key/value layout as AddHeader. Only P_ANF and P_END change state;
    ''' other keys pass the check, are stripped and are then skipped by Case Else.
    ''' </summary>
    Public Function AddIdent(ByVal rAr As ArrayList) As clsErrCol
        Dim i As Integer
        Dim mKey As String
        Dim mWert As String = ""            'mKey zugewiesener Wert

        AddIdent = New clsErrCol

        For i = 0 To rAr.Count - 1 Step 2
            mKey = CType(rAr.Item(i), String)
            mKey = mKey.ToUpper
            Try : mWert = CType(rAr.Item(i + 1), String)
                ' A value that fails the check is reported in the error list and skipped, so
                ' mAP or mEP keeps its old value. CheckCompl reports a point that was never set.
                If CheckIdentWertOfKey(mKey, mWert) <> "" Then
                    AddIdent.AddString(CheckIdentWertOfKey(mKey, mWert))
                    Continue For
                Else
                    ' Drops the dashes at positions 5, 7 and 13, so 1234-5-67890-1 becomes
                    ' 12345678901, the form that APStrich turns back into the dashed one.
                    mWert = Mid(mWert, 1, 4) & Mid(mWert, 6, 1) & Mid(mWert, 8, 5) & Mid(mWert, 14, 1)
                End If
            Catch ex As Exception
                AddIdent.AddString(ex.Message & vbNewLine & "Möglicherweise fehlt der Wert zum Schlüssel " & mKey)
                Continue For
            End Try

            Select Case mKey
                Case "P_ANF"
                    mAP = mWert
                Case "P_END"
                    mEP = mWert
                Case Else
                    Continue For

            End Select

        Next i

        ' As in AddHeader, success returns Nothing; only a non-empty collection gets the heading.
        If AddIdent.Count = 0 Then
            AddIdent = Nothing
        Else
            AddIdent.Name = "Fehler bei der Streckenidentifikation"
        End If

    End Function
    ''' <summary>
    ''' Returns an empty string when the value is acceptable or the key is not an identification
    ''' key. Both keys need exactly 14 characters with dashes at positions 5, 7 and 13, counted from
    ''' 1 as Mid does; a wrong length gets its own message before the dash test runs.
    ''' </summary>
    Private Function CheckIdentWertOfKey(ByVal KeyName As String, ByVal wert As String) As String

        CheckIdentWertOfKey = ""

        Select Case KeyName.ToUpper
            Case "P_ANF"
                If Len(wert) <> 14 Then
                    CheckIdentWertOfKey = "Länge des Wertes " & wert & " zum Schlüssel " & KeyName & " nicht erlaubt"
                    Exit Function
                End If
                If Mid(wert, 5, 1) <> "-" Or Mid(wert, 7, 1) <> "-" Or Mid(wert, 13, 1) <> "-" Then
                    CheckIdentWertOfKey = "Wert " & wert & " des Schlüssel " & KeyName & " nicht erlaubt"
                    Exit Function
                End If
            Case "P_END"
                If Len(wert) <> 14 Then
                    CheckIdentWertOfKey = "Länge des Wertes " & wert & " zum Schlüssel " & KeyName & " nicht erlaubt"
                ElseIf Mid(wert, 5, 1) <> "-" Or Mid(wert, 7, 1) <> "-" Or Mid(wert, 13, 1) <> "-" Then
                    CheckIdentWertOfKey = "Wert " & wert & " des Schlüssel " & KeyName & " nicht erlaubt"
                End If
        End Select
    End Function

    ''' <summary>
    ''' Merges every missing part into one collection: an empty start or end point (VB's = treats a
    ''' Nothing string as equal to ""), the header's own check, and each setup's check, named by its
    ''' 1-based position. Returns Nothing when nothing is missing.
    ''' </summary>
    Public Function CheckCompl() As clsErrCol

        Dim mErrColl As clsErrCol
        Dim i As Integer

        CheckCompl = New clsErrCol

        If mAP = "" Then
            CheckCompl.AddString("Standpunkt fehlt")
        End If
        If mEP = "" Then
            CheckCompl.AddString("Zielpunkt fehlt")
        End If

        mErrColl = mHd.CheckCompl()

        If Not mErrColl Is Nothing Then
            CheckCompl.Add(mErrColl)
        End If


        If mBeobAufst.Count = 0 Then
            CheckCompl.AddString("Keine Aufstellungen vorhanden")
        Else
            For i = 0 To mBeobAufst.Count - 1
                mErrColl = CType(mBeobAufst(i), clsZWIRNAufSt).CheckCompl()
                If Not mErrColl Is Nothing Then
                    mErrColl.Name = CStr(i + 1) & ".Aufstellung unvollständig"
                    CheckCompl.Add(mErrColl)
                End If
            Next
        End If


        If CheckCompl.Count = 0 Then CheckCompl = Nothing


    End Function

    ''' <summary>
    ''' Creates the three owned objects; Clone, CheckCompl, AddAufst and the header properties
    ''' dereference them without testing for Nothing.
    ''' </summary>
    Public Sub New()

        mVerb = New clsZWIRNStrVerb
        mHd = New clsZWIRNHeader
        mBeobAufst = New ArrayList
    End Sub

    ''' <summary>
    ''' Case-insensitive test against the 24 header keys, which are the same names the read-only
    ''' header properties read.
    ''' </summary>
    Public Overloads Function IsHeader(ByVal Keyname As String) As Boolean

        Select Case Keyname.ToUpper
            Case "VERSION", "ARB_NR", "DATUM", "ZEIT(B)"
                IsHeader = True
                Exit Function
            Case "LA_STAND", "LA_TEIL", "H/R/ABBR", "LU_TEMP"
                IsHeader = True
                Exit Function
            Case "ANZ_AUFST", "STRECKE", "BEDECK", "LINIE(S)"
                IsHeader = True
                Exit Function
            Case "VERKEHR", "LA_UNTER", "ART_MSG", "INSTR"
                IsHeader = True
                Exit Function
            Case "LATTEN", "BEOB", "GENAU", "ABLFOLGE"
                IsHeader = True
                Exit Function
            Case "WIND", "LU_FEUCHT", "BODEN", "BESOND"
                IsHeader = True
                Exit Function
            Case Else
                IsHeader = False
        End Select


    End Function

    ''' <summary>
    ''' R1, R2, V1, V2 and ZW name the setup values that BerechneDHWeg sums.
    ''' </summary>
    Public Function IsBeob(ByVal Keyname As String) As Boolean

        Select Case Keyname.ToUpper
            Case "STPKT", "ZW", "R1", "R2", "V1", "V2"
                IsBeob = True
            Case Else
                IsBeob = False
        End Select

    End Function

    ''' <summary>
    ''' These are exactly the two keys AddIdent stores.
    ''' </summary>
    Public Function IsIdent(ByVal Keyname As String) As Boolean

        Select Case Keyname.ToUpper
            Case "P_ANF", "P_END"
                IsIdent = True
            Case Else
                IsIdent = False
        End Select

    End Function
    ''' <summary>
    ''' Needs the header loaded, because La_Teil and version read from it. Setup members are read
    ''' late-bound from the Object items of the ArrayList, so each item must expose R1, V1, R2, V2
    ''' and zw at run time.
    ''' </summary>
    Public Sub BerechneDHWeg()

        Dim flR1, flR2, flV1, flV2 As Integer
        Dim dhr As Double
        Dim myFak As Double
        Dim i As Integer

        flR1 = 0
        flR2 = 0
        flV1 = 0
        flV2 = 0
        mWeg = 0

        ' Sets the scale per reading unit, which after the division by 1000 is: codes 1 or 6 give
        ' 0.00001, 2 or 5 give 0.0001, 3 or 4 give 0.00005, and any other code gives 0.001.
        If La_Teil = CShort(1) Or La_Teil = CShort(6) Then
            myFak = 0.01
        ElseIf La_Teil = CShort(2) Or La_Teil = CShort(5) Then
            myFak = 0.1
        ElseIf La_Teil = CShort(3) Or La_Teil = CShort(4) Then
            myFak = 0.05
        Else
            myFak = 1
        End If

        myFak /= 1000

        For i = 0 To mBeobAufst.Count - 1

            flR1 = flR1 + mBeobAufst(i).R1
            flV1 = flV1 + mBeobAufst(i).V1
            flR2 = flR2 + mBeobAufst(i).R2
            flV2 = flV2 + mBeobAufst(i).V2

            mWeg = mWeg + mBeobAufst(i).zw * 2

        Next i

        ' Both reading pairs contribute. For example, sums R1=15000, V1=12000, R2=15010 and
        ' V2=12010 with code 2 give (3000+3000)*0.0001 = 0.6; header version 13 halves this to
        ' 0.3, and any other version stores 0.6.
        dhr = (flR1 - flV1 + (flR2 - flV2)) * myFak

        If version = 13 Then dhr /= 2

        mDh = dhr

    End Sub

    ''' <summary>
    ''' Call this after BerechneDHWeg, since it starts from mDh and writes only mdhV. A code not
    ''' listed behaves like R and leaves mdhV equal to mDh.
    ''' </summary>
    Public Sub BerechneDeltaHmitVerb(ByVal KorrStand As String)

        Dim dhr As Double

        dhr = mDh

        mdhV = dhr

        Select Case KorrStand
            Case "R"
                'Keine Verbesserungen anbringen
            Case "G", "H"
                'Nur Temperaturkorrektion
                mdhV = dhr + mVerb.Temp
            Case "D"
                'Nur Durchlattung
                mdhV = dhr + mVerb.DurchLatte
            Case "E", "F"
                'Durchlattung und Temperaturkorrektion
                mdhV = dhr + mVerb.DurchLatte + mVerb.Temp
            Case "M"
                'Nur Mittellattung
                mdhV = dhr + mVerb.MittLatte12
            Case "N", "O"
                'Mittellattung und Temperaturkorrektion
                mdhV = dhr + mVerb.MittLatte12 + mVerb.Temp
            Case "S"
                'Nur TeilstrichPaar
                mdhV = dhr + mVerb.TStrich12
            Case "T", "U"
                'TeilstrichPaar und Temperaturkorrektion
                mdhV = dhr + mVerb.TStrich12 + mVerb.Temp
        End Select

    End Sub

    ''' <summary>
    ''' Output lines are the header text, a caption row, the dashed start and end identifiers, then
    ''' one block per setup in list order. Any exception, such as an identifier shorter than 11
    ''' characters in APStrich, is swallowed and the text built up to that point is returned.
    ''' </summary>
    Public Function WriteToString() As String

        Dim i As Integer
        Dim myAufst As clsZWIRNAufSt

        WriteToString = ""

        Try


            WriteToString = mHd.WriteToString()
            WriteToString = WriteToString & vbNewLine

            WriteToString = WriteToString & "       TK A   PNr U                TK A   PNr U" & vbNewLine
            WriteToString = WriteToString & "P_Anf " & APStrich & "      P_END " & EPStrich

            For i = 0 To mBeobAufst.Count - 1
                WriteToString = WriteToString & vbNewLine
                myAufst = CType(mBeobAufst(i), clsZWIRNAufSt)
                WriteToString = WriteToString & myAufst.WriteToString
            Next i

        Catch
        End Try


    End Function

    ''' <summary>
    ''' Only the header is checked against the key table; setups and identifiers are not.
    ''' </summary>
    Public Function CheckBySchlTab(ByVal rSchlTab As clsNivSchlTab) As clsErrCol
        CheckBySchlTab = mHd.CheckBySchlTab(rSchlTab)
    End Function

    ''' <summary>
    ''' Returns the distance from (Y, x) to the segment A-E, or -1 while either point is missing. a
    ''' is the segment length, and b and c are the distances to E and to A.
    ''' </summary>
    Public Function GetAbstand(ByVal Y As Double, ByVal x As Double) As Double

        Dim a, b, c, p, h As Double
        Dim PunktA As clsLINIVPunkt
        Dim PunktE As clsLINIVPunkt

        GetAbstand = -1

        PunktA = Me.PunktA
        PunktE = Me.PunktE

        If Not PunktA Is Nothing And Not PunktE Is Nothing Then

            a = Math.Sqrt((PunktE.YM - PunktA.YM) ^ 2 + (PunktE.XM - PunktA.XM) ^ 2)
            b = Math.Sqrt((Y - PunktE.YM) ^ 2 + (x - PunktE.XM) ^ 2)
            c = Math.Sqrt((Y - PunktA.YM) ^ 2 + (x - PunktA.XM) ^ 2)

            ' p = (a² - b² + c²)/(2a) is the foot of the perpendicular measured from A along A-E,
            ' and h is the perpendicular length. For example, with A(0,0), E(10,0) and point
            ' (3,4): a=10, b²=65, c=5, p=(10-40/10)/2=3, h=4.
            p = (a - (b + c) * (b - c) / a) / 2

            h = Math.Sqrt(c ^ 2 - p ^ 2)

            ' Only a foot strictly inside the segment gives h; otherwise the nearer end point
            ' counts. If A and E coincide, a=0 makes p NaN, both tests fail and b, which then
            ' equals c, is returned.
            If p > 0 And p < a Then
                GetAbstand = h
            Else
                GetAbstand = b
                If c < GetAbstand Then GetAbstand = c
            End If

        End If


    End Function

    ''' <summary>
    ''' Writes the coordinate means of A and E into ym and xm and returns True; with either point
    ''' missing it returns False and leaves both arguments unchanged.
    ''' </summary>
    Public Function GetMittelpunkt(ByRef ym As Double, ByRef xm As Double) As Boolean

        Dim PunktA As clsZWIRNPunkt
        Dim PunktE As clsZWIRNPunkt

        PunktA = Me.PunktA
        PunktE = Me.PunktE

        If Not PunktA Is Nothing And Not PunktE Is Nothing Then
            ym = PunktA.YM + PunktE.YM
            ym /= 2

            xm = PunktA.XM + PunktE.XM
            xm /= 2

            GetMittelpunkt = True
        Else
            GetMittelpunkt = False
        End If

    End Function
End Class
