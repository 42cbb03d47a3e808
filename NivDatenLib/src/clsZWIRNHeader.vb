' Holds header fields of an acquisition file as a sorted list with uppercase keys, with typed
' properties reading the stored values. Add uppercases keys and shortens P_ANF/P_END. AddHeader
' validates first and returns a message instead of throwing. AddUr and AddExistFrom store entries
' unchanged. CheckCompl confirms the 24 required keys, CheckBySchlTab checks coded fields against
' a key table, and WriteToString lays the fields out as nine text lines.
Imports System.Collections.ArrayList
Imports System.Collections.Hashtable
Imports System.Collections.SortedList
Imports PelroRix
Public Class clsZWIRNHeader : Inherits SortedList
'Erfassungsdatei
	Const HDSP1 As Integer = 9 'Versionsnummer
	Const HDSP2 As Integer = 9 'Teilstrecke
    Const HDSP3 As Integer = 10 'ANZAHL AUFST
    Const HDSP4 As Integer = 9 'Datum
	Const HDSP5 As Integer = 10 'Zeit GPS(B)

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Every Add made through this class runs here, so keys are stored uppercase. Because key is
    ''' Object, ToUpper is called late-bound.
    ''' </summary>
    Public Overrides Sub Add(key As Object, wert As Object)
        key = key.ToUpper
        ' Drops characters 5, 7 and 13 of P_ANF/P_END values, so "ABCD-E-FGHIJ-K" becomes
        ' "ABCDEFGHIJK". Mid returns shorter or empty pieces for a short value instead of
        ' throwing.
        If key = "P_ANF" Or key = "P_END" Then
            wert = Mid(wert, 1, 4) & Mid(wert, 6, 1) & _
                Mid(wert, 8, 5) & Mid(wert, 14, 1)
        End If
        MyBase.Add(key, wert)
    End Sub
    ''' <summary>
    ''' Returns an empty string on success. A rejected value returns the validation message and
    ''' nothing is stored. Any exception, such as for a key already present, returns its text.
    ''' </summary>
    Public Overloads Function AddHeader(ByVal KeyName As String, _
   ByVal wert As String) As String
        Dim TMP As String = ""
        Try
            KeyName = KeyName.ToUpper
            TMP = CheckWertOfKey(KeyName, wert)
            If TMP = "" Then
                ' Validation sees the full value, and the same shortening as in Add follows only
                ' after it passes.
                If KeyName = "P_ANF" Or KeyName = "P_END" Then
                    wert = Mid(wert, 1, 4) & Mid(wert, 6, 1) & _
                        Mid(wert, 8, 5) & Mid(wert, 14, 1)
                End If
                ' MyBase.Add skips the overridden Add, which would shorten the value a second
                ' time.
                MyBase.Add(KeyName, wert)
            End If
        Catch ex As Exception
            Return ex.Message
        End Try
        Return TMP
    End Function

    ''' <summary>
    ''' Bypasses uppercasing and P_ANF/P_END shortening, so entries already in stored form are kept
    ''' exactly as they are.
    ''' </summary>
    Public Sub AddUr(ByVal key As Object, wert As Object)
        MyBase.Add(key, wert)
    End Sub
    Public Sub AddExistFrom(key As Object, _
      rHeader As clsZWIRNHeader)
        ' Copies only when the source header holds the key. The key is not uppercased here, and a
        ' key already present makes the add throw.
        Dim rObj As Object = rHeader.Item(key)
        If rObj IsNot Nothing Then MyBase.Add(key, rObj)
    End Sub

    Private Function CheckWertOfKey(ByVal KeyName As String, ByVal wert As String) As String
        CheckWertOfKey = ""
        ' Every value must be numeric. The key-specific rules below then apply, and keys not
        ' listed need nothing more.
        If Not IsNumeric(wert) Then
            Return "Wert " & wert & _
                " des Schlüssel " & KeyName & " nicht numerisch"
        Else
            Select Case KeyName.ToUpper
                Case "VERSION"
                    ' A string compared with an integer is compared numerically, and the range is
                    ' 11 to 14 inclusive. For example, "12" passes while "10" and "15" are
                    ' rejected.
                    If wert < 11 Or wert > 14 Then
                        Return "Wert " & wert & " für den Schlüssel " & _
                            KeyName & " nicht erlaubt"
                    End If
                Case "ARB_NR"
                    ' ARB_NR and DATUM may have at most 8 characters, ZEIT(B) at most 4, and
                    ' LINIE(S) exactly 6. Length is counted on the text as given, so leading zeros
                    ' count.
                    If Len(wert) > 8 Then
                        Return "Wert " & wert & " des Schlüssel " & _
                            KeyName & " zu lang"
                    End If
                Case "DATUM"
                    If Len(wert) > 8 Then
                        Return "Wert " & wert & " des Schlüssel " & _
                            KeyName & " zu lang"
                    End If
                Case "ZEIT(B)"
                    If Len(wert) > 4 Then
                        Return "Wert " & wert & " des Schlüssel " & _
                            KeyName & " zu lang"
                    End If
                Case "LINIE(S)"
                    If Len(wert) <> 6 Then
                        Return "Wert " & wert & " des Schlüssel " & _
                            KeyName & " zu lang"
                    End If
            End Select
        End If
    End Function
    Public Sub SetArtMsg(ByVal wert As Integer)
        ' The Item setter replaces an existing ART_MSG or adds it if absent. The setters of Genau,
        ' Latten and Anz_Aufst behave the same way.
        Me.Item("ART_MSG") = wert
    End Sub

    ''' <summary>
    ''' Builds a new header by replaying each entry in key order through AddUr, so stored keys and
    ''' already shortened values are not changed again.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Ur As clsZWIRNHeader = Nothing
        Ur = New clsZWIRNHeader
        Dim rkey As Object
        Dim ritem As Object
        For i = 0 To Count - 1
            rkey = GetKey(i)
            ritem = GetByIndex(i)
            Ur.AddUr(rkey, ritem)
        Next
        Return Ur
    End Function
    ''' <summary>
    ''' Getters convert the stored value to Integer. A missing key yields Nothing, which reads as 0,
    ''' and a non-numeric value throws.
    ''' </summary>
    Public Property Genau As Integer
        Get
            Genau = Me.Item("GENAU")
        End Get
        Set(value As Integer)
            Me.Item("GENAU") = value
        End Set
    End Property
    Public Property Latten As Integer
        Get
            Latten = Me.Item("LATTEN")
        End Get
        Set(value As Integer)
            Me.Item("LATTEN") = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored DATUM text, or Nothing when the key is absent.
    ''' </summary>
    Public ReadOnly Property Datum As String
        Get
            Datum = Me.Item("DATUM")
        End Get
    End Property

    Public ReadOnly Property La_Teil As Integer
        Get
            La_Teil = Me.Item("LA_TEIL")
        End Get
    End Property
    Public ReadOnly Property La_Stand As Integer
        Get
            La_Stand = Me.Item("LA_STAND")
        End Get
    End Property
    Public ReadOnly Property La_Unter As Integer
        Get
            La_Unter = Me.Item("LA_UNTER")
        End Get
    End Property
    Public ReadOnly Property Lu_Temp As Integer
        Get
            Lu_Temp = Me.Item("LU_TEMP")
        End Get
    End Property
    Public ReadOnly Property Lu_feucht As Integer
        Get
            Lu_feucht = Me.Item("LU_FEUCHT")
        End Get
    End Property
    Public ReadOnly Property Beob As Integer
        Get
            Beob = Me.Item("BEOB")
        End Get
    End Property
    Public ReadOnly Property LinieS As Integer
        Get
            LinieS = Me.Item("LINIE(S)")
        End Get
    End Property
    Public ReadOnly Property Instr As Integer
        Get
            Instr = Me.Item("INSTR")
        End Get
    End Property
    Public ReadOnly Property AblFolge As Integer
        Get
            AblFolge = Me.Item("ABLFOLGE")
        End Get
    End Property
    Public ReadOnly Property Art_Msg As Integer
        Get
            Art_Msg = Me.Item("ART_MSG")
        End Get
    End Property
    Public ReadOnly Property Bedeck As Integer
        Get
            Bedeck = Me.Item("BEDECK")
        End Get
    End Property
    Public ReadOnly Property Besond As Integer
        Get
            Besond = Me.Item("BESOND")
        End Get
    End Property
    Public ReadOnly Property Boden As Integer
        Get
            Boden = Me.Item("BODEN")
        End Get
    End Property
    Public ReadOnly Property Verkehr As Integer
        Get
            Verkehr = Me.Item("VERKEHR")
        End Get
    End Property
    Public ReadOnly Property Wind As Integer
        Get
            Wind = Me.Item("WIND")
        End Get
    End Property
    Public ReadOnly Property ZeitB As Integer
        Get
            ZeitB = Me.Item("ZEIT(B)")
        End Get
    End Property

    Public ReadOnly Property HRAbbr As Integer
        Get
            HRAbbr = Me.Item("H/R/ABBR")
        End Get
    End Property
    Public Property Anz_Aufst As Integer
        Get
            Anz_Aufst = Me.Item("ANZ_AUFST")
        End Get
        Set(value As Integer)
            Me.Item("ANZ_AUFST") = value
        End Set
    End Property
    ''' <summary>
    ''' Each line after the first holds up to three fields. Labels are padded by HDSP2 or HDSP5, the
    ''' first two values by HDSP2, and the third value is appended as stored. An exception returns
    ''' the text built so far.
    ''' </summary>
    Public Overloads Function WriteToString() As String
        Dim TMP As String = ""
        Try
            ' VERSION stands alone on the first line, with HDSP1 as its label width.
            TMP = FormatExpStr("VERSION", HDSP1) & " " _
                & Me.Item("VERSION")
            TMP &= vbNewLine
            TMP &= FormatExpStr("STRECKE", HDSP2) & " " _
                & FormatExpStr(Me.Item("STRECKE"), HDSP2) & " "
            ' ANZ_AUFST closes the second line, with HDSP3 as its label width.
            TMP = TMP & (FormatExpStr("ANZ_AUFST", HDSP3) & " " _
                & Me.Item("ANZ_AUFST"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("ARB_NR", HDSP2) & " " _
                & FormatExpStr(Me.Item("ARB_NR"), HDSP2) & " "
            TMP &= FormatExpStr("DATUM", HDSP5) & " " _
                & FormatExpStr(Me.Item("DATUM"), HDSP2) & " "
            TMP = TMP & (FormatExpStr("ZEIT(B)", HDSP5) & " " _
                & Me.Item("ZEIT(B)"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("LINIE(S)", HDSP2) & " " _
                & FormatExpStr(Me.Item("LINIE(S)"), HDSP2) & " "
            TMP &= FormatExpStr("INSTR", HDSP5) & " " _
                & FormatExpStr(Me.Item("INSTR"), HDSP2) & " "
            TMP = TMP & (FormatExpStr("LA_STAND", HDSP5) & " " _
                & Me.Item("LA_STAND"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("LA_TEIL", HDSP2) & " " _
                & FormatExpStr(Me.Item("LA_TEIL"), HDSP2) & " "
            TMP &= FormatExpStr("LATTEN", HDSP5) & " " _
                & FormatExpStr(Me.Item("LATTEN"), HDSP2) & " "
            TMP = TMP & (FormatExpStr("LA_UNTER", HDSP5) & " " _
                & Me.Item("LA_UNTER"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("BEOB", HDSP2) & " " _
                & FormatExpStr(Me.Item("BEOB"), HDSP2) & " "
            TMP &= FormatExpStr("GENAU", HDSP5) & " " _
                & FormatExpStr(Me.Item("GENAU"), HDSP2) & " "
            TMP = TMP & (FormatExpStr("ABLFOLGE", HDSP5) & " " _
                & Me.Item("ABLFOLGE"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("H/R/ABBR", HDSP2) & " " _
                & FormatExpStr(Me.Item("H/R/ABBR"), HDSP2) & " "
            TMP &= FormatExpStr("ART_MSG", HDSP5) & " " _
                & FormatExpStr(Me.Item("ART_MSG"), HDSP2) & " "
            TMP = TMP & (FormatExpStr("LU_TEMP", HDSP5) & " " _
                & Me.Item("LU_TEMP"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("BEDECK", HDSP2) & " " _
                & FormatExpStr(Me.Item("BEDECK"), HDSP2) & " "
            TMP &= FormatExpStr("WIND", HDSP5) & " " _
                & FormatExpStr(Me.Item("WIND"), HDSP2) & " "
            TMP = TMP & (FormatExpStr("LU_FEUCHT", HDSP5) & " " _
                & Me.Item("LU_FEUCHT"))
            TMP &= vbNewLine
            TMP &= FormatExpStr("BESOND", HDSP2) & " " _
                & FormatExpStr(Me.Item("BESOND"), HDSP2) & " "
            TMP &= FormatExpStr("VERKEHR", HDSP5) & " " _
                & FormatExpStr(Me.Item("VERKEHR"), HDSP2) & " "
            ' The last line gets no trailing newline. P_ANF and P_END are never written.
            TMP = TMP & (FormatExpStr("BODEN", HDSP5) & " " _
                & Me.Item("BODEN"))

        Catch
        End Try
        Return TMP
    End Function

    Private Function ExistKey(ByVal NameKey As String) As String
        ExistKey = ""
        ' SortedList.Item gives Nothing for a missing key, so absence is found without an
        ' exception.
        If Me.Item(NameKey) = Nothing Then
            ExistKey = "Schlüssel " & NameKey & " nicht vorhanden"
        End If
    End Function

    ''' <summary>
    ''' Requires every key that WriteToString writes, but not P_ANF or P_END. When keys are missing,
    ''' the returned collection also gets a group name.
    ''' </summary>
    Public Function CheckCompl() As clsErrCol
        'Checken, ob alle Daten
        ' vorhanden und plausibel sind
        CheckCompl = New clsErrCol
        With CheckCompl
            .AddStrEx(ExistKey("VERSION"))
            .AddStrEx(ExistKey("ARB_NR"))
            .AddStrEx(ExistKey("DATUM"))
            .AddStrEx(ExistKey("ZEIT(B)"))
            .AddStrEx(ExistKey("LA_STAND"))
            .AddStrEx(ExistKey("LA_TEIL"))
            .AddStrEx(ExistKey("H/R/ABBR"))
            .AddStrEx(ExistKey("LU_TEMP"))
            .AddStrEx(ExistKey("ANZ_AUFST"))
            .AddStrEx(ExistKey("STRECKE"))
            .AddStrEx(ExistKey("BEDECK"))
            .AddStrEx(ExistKey("LINIE(S)"))
            .AddStrEx(ExistKey("VERKEHR"))
            .AddStrEx(ExistKey("LA_UNTER"))
            .AddStrEx(ExistKey("ART_MSG"))
            .AddStrEx(ExistKey("INSTR"))
            .AddStrEx(ExistKey("LATTEN"))
            .AddStrEx(ExistKey("BEOB"))
            .AddStrEx(ExistKey("GENAU"))
            .AddStrEx(ExistKey("ABLFOLGE"))
            .AddStrEx(ExistKey("WIND"))
            .AddStrEx(ExistKey("LU_FEUCHT"))
            .AddStrEx(ExistKey("BODEN"))
            .AddStrEx(ExistKey("BESOND"))
            If .Count = 0 Then
                CheckCompl = Nothing
            Else
                .Name = "Headerdaten unvollständig"
            End If
        End With
    End Function
    ''' <summary>
    ''' Looks up each coded field in rSchlTab under the table number shown with it. A field missing
    ''' from the header is looked up as 0, because its property returns 0 for Nothing. Returns
    ''' Nothing when every lookup passes, otherwise the clsErrCol typed as Object.
    ''' </summary>
    Public Function CheckBySchlTab(rSchlTab As clsNivSchlTab) As Object
        Dim ErrCol As clsErrCol = New clsErrCol
        With ErrCol
            .AddStrEx(rSchlTab.ExistKeyStr(1, Me.Beob))
            .AddStrEx(rSchlTab.ExistKeyStr(4, Me.AblFolge))
            .AddStrEx(rSchlTab.ExistKeyStr(5, Me.Instr))
            .AddStrEx(rSchlTab.ExistKeyStr(6, Me.Latten))
            .AddStrEx(rSchlTab.ExistKeyStr(7, Me.Art_Msg))
            .AddStrEx(rSchlTab.ExistKeyStr(8, Me.Besond))
            .AddStrEx(rSchlTab.ExistKeyStr(10, Me.Wind))
            .AddStrEx(rSchlTab.ExistKeyStr(11, Me.Lu_feucht))
            .AddStrEx(rSchlTab.ExistKeyStr(12, Me.Verkehr))
            .AddStrEx(rSchlTab.ExistKeyStr(13, Me.Boden))
            .AddStrEx(rSchlTab.ExistKeyStr(14, Me.La_Unter))
            .AddStrEx(rSchlTab.ExistKeyStr(16, Me.Genau))
            .AddStrEx(rSchlTab.ExistKeyStr(17, Me.HRAbbr))
            .AddStrEx(rSchlTab.ExistKeyStr(18, Me.La_Stand))
            .AddStrEx(rSchlTab.ExistKeyStr(19, Me.Bedeck))
            .AddStrEx(rSchlTab.ExistKeyStr(20, Me.Lu_Temp))
            .AddStrEx(rSchlTab.ExistKeyStr(21, Me.La_Teil))
            If .Count = 0 Then ErrCol = Nothing
        End With
        Return ErrCol
    End Function
End Class
