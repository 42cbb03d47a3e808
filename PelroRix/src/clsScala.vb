' Keeps an ordered list of value ranges (Startwert to Endwert) and a step text. It builds that
' list from a low value, a high value and a step, derives a number format mask from it, and saves
' or loads it as semicolon-separated lines. IniByValue and IniByValueEx clear the list and refill
' it through CreateScalaItemObject, and IniByValueEx adds open ends running from MINIMUM and up to
' MAXIMUM. GetFormatWert reads the first range, the last range and the step text mAbstufung, and
' WriteToOpenFile formats every value line with that mask. ReadFromOpenFile parses those lines
' back, while CloneMe and BerechneDMittel work on the filled list and on mAbstufung.
Imports System.IO
Imports System.Math

Public Class clsScala
    Inherits ArrayList
    ''' <summary>
    ''' Scalawert für Minimum
    ''' </summary>
    Public Const MINIMUM As Double = -1.0E+18
    ''' <summary>
    ''' Scalawert für Maximum
    ''' </summary>
    Public Const MAXIMUM As Double = 1.0E+18

    ''' <summary>
    ''' Upper bound on the number of ranges IniByValue2 creates; IniByValueEx has no such limit.
    ''' </summary>
    Public Const MAXITEMSSCALA = 50
    '''<summary>Flag, ob dies eine Individualscala ist</summary>
    Private mIsIndividuell As Boolean = True
    ''' <summary>Die übliche Abstufung </summary>
    Private mAbstufung As String = -1


    ''' <summary>
    ''' The setter accepts only text that IsNumeric passes and stores it via ChangeKommaToPunkt;
    ''' anything else becomes an empty string, which GetFormatWert treats as zero decimal places.
    ''' ReadFromOpenFile and BerechneDMittel write mAbstufung directly and skip this check.
    ''' </summary>
    Public Property Abstufung() As String
        Get
            Return mAbstufung
        End Get
        Set(ByVal strWert As String)
            If IsNumeric(strWert) Then
                mAbstufung = ChangeKommaToPunkt(strWert)
            Else
                mAbstufung = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' IniByValue2 (when Delta &gt; 0) and IniByValueEx set this to False whenever they rebuild the
    ''' list; ReadFromOpenFile leaves it unchanged.
    ''' </summary>
    Public Property IsIndividuell() As Boolean
        Get
            Return mIsIndividuell
        End Get
        Set(ByVal blnWert As Boolean)
            mIsIndividuell = blnWert
        End Set
    End Property

    ''' <summary>
    ''' Builds a numeric format mask with one digit slot per digit of the larger absolute end value,
    ''' then as many decimals as the step text has after its dot. Example: ranges from -1200 to 250
    ''' with step "0.25" give 1200 and 250 after Abs(Round), so MaxVal becomes 1200; four digits
    ''' yield "###0" and two decimals yield "###0.00". An empty list returns "0".
    ''' </summary>
    Public Function GetFormatWert() As String
        Dim InitialisiertWith As String = "0"

        If Me.Count > 0 Then
            Dim aClsItem As ClsScalaItem
            Dim aClsScalaItem As ClsScalaItem
            Dim MinVal As Double
            Dim MaxVal As Double

            aClsItem = Me.Item(0)
            ' A leading range that starts at MINIMUM contributes its Endwert instead, so the
            ' sentinel never sets the digit count.
            If aClsItem.Startwert <> MINIMUM Then
                MinVal = aClsItem.Startwert
                MaxVal = aClsItem.Endwert
            Else
                MinVal = aClsItem.Endwert
                MaxVal = MinVal
            End If
            If Me.Count > 1 Then
                aClsScalaItem = Me.Item(Me.Count - 1)
                ' Likewise, a trailing range that ends at MAXIMUM contributes its Startwert; with
                ' a single range this block is skipped.
                If aClsScalaItem.Endwert <> MAXIMUM Then
                    MaxVal = aClsScalaItem.Endwert
                Else
                    MaxVal = aClsScalaItem.Startwert
                End If
            End If
            MinVal = Abs(Round(MinVal))
            MaxVal = Abs(Round(MaxVal))

            If MinVal > MaxVal Then
                MaxVal = MinVal
            End If


            Dim strMaxWert As String = MaxVal.ToString
            InitialisiertWith = ""
            ' Writes Length - 1 '#' characters followed by one '0', e.g. "1200" gives "###0"; a
            ' value of 0 gives just "0".
            For I = 0 To strMaxWert.Length - 2
                InitialisiertWith = InitialisiertWith & "#"
            Next
            InitialisiertWith = InitialisiertWith & "0"
            If mAbstufung <> "" Then
                ' Decimals come only from the step text; a step without a dot, such as "5", adds
                ' none.
                Dim DeltaKommaPos As Integer = mAbstufung.IndexOf(".")
                If DeltaKommaPos >= 0 Then
                    Dim DeltaStellen As Integer = mAbstufung.Length - DeltaKommaPos - 1
                    If DeltaStellen > 0 Then
                        InitialisiertWith = InitialisiertWith & "."
                        For I = 0 To DeltaStellen - 1
                            InitialisiertWith = InitialisiertWith & "0"
                        Next
                    End If
                End If
            End If
        End If
        Return InitialisiertWith
    End Function

    ''' <summary>
    ''' Text variant: non-numeric text returns -1 and leaves both the list and the step untouched.
    ''' Otherwise the step text is stored through the Abstufung setter before the list is built, so
    ''' it stays stored even when IniByValue2 then rejects a step of zero or less.
    ''' </summary>
    Public Function IniByValue(ByVal WertLow As Double, ByVal WertHigh As Double, ByVal StrDelta As String) As Integer
        If IsNumeric(StrDelta) Then
            Me.Abstufung = StrDelta
            ' The text goes through modFB712EngTools.ChangePunktToKomma and is then converted
            ' implicitly to Double for the step.
            IniByValue = IniByValue2(WertLow, WertHigh, modFB712EngTools.ChangePunktToKomma(StrDelta))
        Else
            IniByValue = -1
        End If
    End Function

    ''' <summary>
    ''' Runs only for Delta &gt; 0. It clears the list, lays ranges of width Delta from WertLow
    ''' while the start is below WertHigh, and finally sets the last range's Endwert to WertHigh.
    ''' Example 0, 10, 3: [0,3], [3,6], [6,9] and [9,12], which becomes [9,10], returning 4. If
    ''' WertLow &gt;= WertHigh the list ends empty and 0 is returned; Delta &lt;= 0 returns -1
    ''' without clearing.
    ''' </summary>
    Private Function IniByValue2(ByVal WertLow As Double, ByVal WertHigh As Double, ByVal Delta As Double) As Integer
        ' Typed Object so that the late-bound Startwert/Endwert accesses also work for whatever an
        ' override of CreateScalaItemObject returns.
        Dim aClsItem As Object = Nothing
        If Delta > 0 Then
            Clear()
            mIsIndividuell = False
            Dim I As Double

            I = WertLow
            Do While I < WertHigh
                aClsItem = CreateScalaItemObject()
                aClsItem.Startwert = I
                aClsItem.Endwert = aClsItem.Startwert + Delta
                Me.Add(aClsItem)
                ' At MAXITEMSSCALA ranges the loop stops early; the last range is then stretched
                ' to WertHigh below, so it covers the whole remainder.
                If Me.Count >= MAXITEMSSCALA Then
                    Exit Do
                End If
                I = aClsItem.Endwert
            Loop
            If Me.Count > 0 Then
                Dim Index As Integer = Me.Count - 1
                aClsItem = Me.Item(Index)
                aClsItem.Endwert = WertHigh
            End If
            IniByValue2 = Count
        Else
            IniByValue2 = -1
        End If
    End Function

    ''' <summary>sets the scala by value</summary>
    ''' <param name="WertLow">Start enumeration at ...</param>
    ''' <param name="WertHigh">Stop enumeration at ...</param>
    ''' <param name="Delta">Step enumeration by ...</param>
    ''' <returns>Number of Items, -1 if Delta &lt;= 0</returns>
    Public Function IniByValue(ByVal WertLow As Double, ByVal WertHigh As Double, ByVal Delta As Double) As Integer
        ' The step text is stored only when IniByValue2 accepted Delta, unlike in the text
        ' overload.
        Dim ref As Integer = IniByValue2(WertLow, WertHigh, Delta)
        If ref >= 0 Then
            mAbstufung = ChangeKommaToPunkt(Delta.ToString)
        End If
        Return ref
    End Function

    ''' <summary>
    ''' Builds open-ended ranges: [MINIMUM, WertLow], then steps of Abs(Delta) up to WertHeight,
    ''' then [WertHeight, MAXIMUM]. Example 0, 10, 4 gives [MIN,0], [0,4], [4,8], [8,10] and
    ''' [10,MAX], returning 5. If Delta is 0 or WertLow &gt;= WertHeight, the steps are skipped, the
    ''' first range's Endwert becomes WertHeight, and two ranges result. mAbstufung is not changed
    ''' here.
    ''' </summary>
    Public Function IniByValueEx(ByVal WertLow As Double, ByVal WertHeight As Double, ByVal Delta As Double) As Integer
        Dim aClsItem As Object = Nothing
        Dim I As Double

        Clear()
        mIsIndividuell = False
        aClsItem = CreateScalaItemObject()
        aClsItem.Startwert = MINIMUM
        aClsItem.Endwert = WertLow

        Me.Add(aClsItem)

        I = WertLow
        Do While I < WertHeight AndAlso Delta <> 0
            aClsItem = CreateScalaItemObject()
            aClsItem.Startwert = I
            aClsItem.Endwert = aClsItem.Startwert + Abs(Delta)
            Me.Add(aClsItem)
            I = aClsItem.Endwert
        Loop
        ' Count is at least 1 here because the MINIMUM range was added first.
        If Count > 0 Then
            Dim Index As Integer = Count - 1
            aClsItem = Me.Item(Index)
            aClsItem.Endwert = WertHeight

            aClsItem = CreateScalaItemObject()
            aClsItem.Startwert = WertHeight
            aClsItem.Endwert = MAXIMUM
            Add(aClsItem)
        End If
        Return Me.Count
    End Function

    ''' <summary>
    ''' Factory for the ranges built by IniByValue2 and IniByValueEx. The other methods treat items
    ''' as ClsScalaItem, and ReadFromOpenFile creates ClsScalaItem directly.
    ''' </summary>
    Public Overridable Function CreateScalaItemObject() As Object
        Return New ClsScalaItem
    End Function

    ''' <summary>
    ''' Writes three '*' comment lines, a header "WERTESCALA;count;step", and then one
    ''' "Startwert;Endwert" line per range; ReadFromOpenFile expects exactly this layout. Returns
    ''' Nothing when the error collection is empty.
    ''' </summary>
    Public Function WriteToOpenFile(ByVal wr As StreamWriter) As clsErrCol
        Dim Errs As New clsErrCol
        Dim i As Integer
        Dim str As String
        Dim Item As ClsScalaItem
        ' Computed once before the loop, so all value lines share one mask.
        Dim strFormat As String = GetFormatWert()

        str = "*Informationen zur Scalierung"
        wr.WriteLine(str)
        str = "*Schlüssel; Anzahl Bereiche; Abstufung"
        wr.WriteLine(str)
        str = "*Startwert; Endwert"
        wr.WriteLine(str)
        str = "WERTESCALA;" & Count & ";" & Abstufung
        wr.WriteLine(str)
        For i = 0 To Count - 1
            Item = Me.Item(i)
            str = Format2(Item.Startwert, strFormat) & ";" & Format2(Item.Endwert, strFormat)
            wr.WriteLine(str)
        Next
        If Errs.Count = 0 Then
            Errs = Nothing
        Else
            Errs.Name = "Fehler beim Schreiben der Scalierung"
        End If
        Return Errs
    End Function

    ''' <summary>Lesen der Scalierung aus einer geöffneten Datei</summary>
    ''' <param name="sr">geöffnete Datei</param>
    ''' <returns>Nothing BEI allem fine</returns>
    Public Function ReadFromOpenFile(ByVal sr As StreamReader) As clsErrCol
        Dim i As Integer
        Dim Anz As Integer
        Dim str As String
        Dim Errs As New clsErrCol
        Dim werte() As String
        Dim aScalaItem As ClsScalaItem

        ' Skips blank lines, lines starting with '*' and any other lines until it finds one whose
        ' first field is WERTESCALA.
        Do While True
            str = sr.ReadLine()
            If str.Trim <> "" Then
                If str.Substring(0, 1) <> "*" Then
                    werte = Split(str, ";")
                    If werte(0) = "WERTESCALA" Then
                        Exit Do
                    End If
                End If
            End If
        Loop
        ' The header fields hold the number of ranges and the step text; the step is stored raw,
        ' without the Abstufung setter's check.
        Anz = werte(1)
        Me.mAbstufung = werte(2)

        ' Reads exactly that many following lines and appends the ranges to whatever the list
        ' already holds; the list is not cleared and IsIndividuell is not changed here.
        For i = 0 To Anz - 1
            str = sr.ReadLine
            werte = Split(str, ";")
            aScalaItem = New ClsScalaItem
            aScalaItem.Startwert = werte(0)
            aScalaItem.Endwert = werte(1)
            Me.Add(aScalaItem)
        Next
        If Errs.Count = 0 Then
            Errs = Nothing
        Else
            Errs.Name = "Fehler beim Lesen der Scalierung"
        End If
        Return Errs
    End Function

    ''' <summary>
    ''' Returns a new clsScala with the same flag, the same step and a separate copy of each range,
    ''' so changing the clone's ranges leaves this list untouched; Nothing entries stay Nothing. The
    ''' step goes through the Abstufung setter, so a non-numeric step becomes empty in the copy.
    ''' </summary>
    Public Function CloneMe() As clsScala
        Dim I As Integer
        Dim aClsSOld As ClsScalaItem
        Dim aClsSNew As ClsScalaItem

        CloneMe = New clsScala
        CloneMe.IsIndividuell = Me.IsIndividuell
        CloneMe.Abstufung = Me.Abstufung
        For I = 0 To Count - 1
            aClsSOld = Me.Item(I)
            If Not aClsSOld Is Nothing Then
                aClsSNew = aClsSOld.CloneMe
                CloneMe.Add(aClsSNew)
            Else
                CloneMe.Add(Nothing)
            End If
        Next
    End Function

    ''' <summary>
    ''' Sets the step text to the mean width of the ranges; ranges touching MINIMUM or MAXIMUM are
    ''' used only when no other range exists. Example [MIN,0], [0,4], [4,8], [8,10], [10,MAX]:
    ''' (4+4+2)/3 = 3.333..., whose full ToString text is stored. An empty list leaves the step
    ''' unchanged.
    ''' </summary>
    Public Sub BerechneDMittel()
        Dim DeltaMin As Double = 0
        Dim CountDelta As Integer = 0

        If Count > 0 Then
            Dim i As Integer
            Dim aClsItem As ClsScalaItem

            For i = 0 To Count - 1
                aClsItem = Me.Item(i)
                If aClsItem.Startwert <> MINIMUM And aClsItem.Startwert <> MAXIMUM And _
                    aClsItem.Endwert <> MINIMUM And aClsItem.Endwert <> MAXIMUM Then
                    DeltaMin = DeltaMin + (aClsItem.Endwert - aClsItem.Startwert)
                    CountDelta = CountDelta + 1
                End If
            Next
            ' Fallback for a list made only of open ranges, where the widths include the 1E+18
            ' sentinels.
            If CountDelta = 0 Then
                For i = 0 To Count - 1
                    aClsItem = Me.Item(i)
                    If aClsItem.Startwert = MINIMUM Or aClsItem.Startwert = MAXIMUM Or _
                        aClsItem.Endwert = MINIMUM Or aClsItem.Endwert = MAXIMUM Then
                        DeltaMin = DeltaMin + (aClsItem.Endwert - aClsItem.Startwert)
                        CountDelta = CountDelta + 1
                    End If
                Next
            End If
            ' Every item is counted by one of the two loops, so CountDelta is above 0 here.
            mAbstufung = ChangeKommaToPunkt((DeltaMin / CountDelta).ToString)
        End If
    End Sub
End Class

''' <summary>
''' Eine Klasse für ein Scalaelement
''' </summary>
Public Class ClsScalaItem
    ''' <summary>Startwert</summary>
    Public Startwert As Double
    ''' <summary>Endwert</summary>
    Public Endwert As Double
    ''' <summary>Ein Zaehler, z.B. Ueber-Unterausgabe</summary>
    Public Zaehler As Integer

    ''' <summary>
    ''' MemberwiseClone copies Startwert, Endwert and Zaehler; all are value fields, so the copy is
    ''' independent of the original.
    ''' </summary>
    Public Function CloneMe() As ClsScalaItem
        CloneMe = MemberwiseClone()
    End Function
End Class
