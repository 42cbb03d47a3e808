Option Explicit On
Option Strict On
Imports KoordtransLib
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

Public Module modFB712EngTools
    Private Const DLLDATUM As String = "20180913"
    Public Const ID_SYSTEMLAGE_ETRS89 As Integer = 0
    Public Const ID_SYSTEMLAGE_DHDN90 As Integer = 1
    Public Const ID_SYSTEMLAGE_LOKAL As Integer = -1
    Public Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' Converts radians to degrees: 1 rad is about 57.2958 degrees.
    ''' </summary>
    Public Const RHO As Double = 180.0# / Math.PI
    Public Const CMZOLL As Single = 2.54!
    Public Const KACHELBH As Integer = 500
    ''' <summary>
    ''' 0.0254 / 72 is about 0.000352778 and 0.0254 / 96 is about 0.000264583, stored with six
    ''' decimals.
    ''' </summary>
    Public Const BPMETER_72 As Single = 0.000352!
    Public Const BPMETER_96 As Single = 0.000265!
    ''' <summary>
    ''' The trailing "" is an escaped double quote, so the set ends with a double quote and includes
    ''' point and comma.
    ''' </summary>
    Public Const SONDERZEICHEN As String = ".%\/:*?<>|,"""                'Zeichen die in Verzeichnis u. Dateinamen nicht verwendet werden sollten

#Region "Deklarationen von statischen IO-Funktionen aus Kernel32.dll(32 und 64 Bit)"
    '02.08.05 
    'API-Funktion zum Sichern von Daten in eine INITialisierungsdatei (INI)
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpSelectionName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    'API-Funktion zum Lesen von Daten aus einer INITialisierungsdatei (INI)
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpSectionName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
#End Region

    Public gKT As New ClsKoordtrans

    Public Function GetVersionNameFB712EngTools() As String
        Dim VersionString As String
        ' The "(64 bit)" label is a fixed string, not read from the running process.
        VersionString = "(64 bit)"
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString & " " & VersionString
    End Function

    Public Function GetVersionDatumFB712EngTools() As String
        Return DLLDATUM
    End Function

    ''' <summary>
    ''' Formats wert with f, turns the first comma into a point and right-aligns the result in a
    ''' field as wide as f. Longer results are returned unpadded. Example: Format2(1.5, "#0.00")
    ''' gives " 1.50". On any formatting error wert.ToString is returned.
    ''' </summary>
    Public Function Format2(wert As Object, f As String) As String
        Dim LenF, i As Integer
        Dim FilledStr, fs As String
        On Error GoTo L0
        LenF = Len(f)
        FilledStr = New String(" "c, LenF)
        fs = Format(wert, f)
        ' Only the first comma is replaced, so a result with group separators keeps the later
        ' ones.
        i = InStr(fs, ",")
        If i > 0 Then Mid(fs, i, 1) = "."

        If fs.Length <= LenF Then
            Mid(FilledStr, LenF - Len(fs) + 1) = fs
            Format2 = FilledStr
        Else
            Format2 = fs
        End If
        Exit Function
        'Assume error-> Abbruch der str-Verlängerung
L0:
        Format2 = wert.ToString
    End Function

    ''' <summary>
    ''' Splits zeile at Trenner and merges runs of separators, so no empty tokens are returned: "a
    ''' b" with " " gives {"a","b"}. Returns Nothing for an empty line, a line of only separators,
    ''' or Nothing input.
    ''' </summary>
    Public Function TokensToArrayListD(ByVal zeile As String, ByVal Trenner As String) As System.Collections.ArrayList
        'Zerlegt zeile mittels Trenner-String (mehrfache Trenner werden überlesen)
        'Return: ArrayList of Strings
        'Sonderbehandlung, wenn zeile nur aus aufeinanderfolgende Trennert besteht
        Dim strLst As New ArrayList, i As Integer
        On Error GoTo L2
        i = 0
        ' Skips leading separators one character at a time, so only a single-character Trenner is
        ' recognised in this loop. A longer Trenner stops it at i = 0.
        Do
            If zeile.Substring(i, 1) <> Trenner Then GoTo L0
            i = i + 1
        Loop While i <= zeile.Length
        GoTo L1
        ''!!!!Achtung: ass. Überlauf für L2
L0:
        Dim w As String
        Do
            w = GetTokenD(zeile, i, Trenner)
            If w IsNot Nothing Then strLst.Add(w)
        Loop While i >= 0
L1:
        If strLst.Count <> 0 Then
            TokensToArrayListD = strLst
        Else
            strLst = Nothing
            TokensToArrayListD = strLst
        End If
        Exit Function
L2:
        strLst = Nothing
        TokensToArrayListD = strLst
    End Function

    ''' <summary>
    ''' Reads one token from pos. On return pos is the start of the next token with repeated
    ''' separators already skipped, or it is negative. It is -1 when the last token had no trailing
    ''' separator, -3 when separators ran to the end or trenn is empty, and -2 when called with a
    ''' negative pos. Example: "a;;b" with ";" gives "a" with pos 3, then "b" with pos -1.
    ''' </summary>
    Public Function GetTokenD(ByVal SStr As String, ByRef pos As Integer, ByVal trenn As String) As String
        'modifizierte Version von GetToken (siehe Library KTLib)
        Dim tok As String, i As Integer

        tok = ""
        On Error GoTo L1
        If pos < 0 Then         'vorher alle Tokens abgearbeitet
            pos = -2            'Ende erreicht (wird hier nie aufgerufen)
        ElseIf pos >= SStr.Length Then
            tok = ""
            pos = -3            'Ende erreicht
        Else
            If trenn = "" Then
                i = Len(SStr) - pos
                tok = SStr.Substring(pos, i)
                pos = -3        'Info für nächsten Aufruf
            Else
                i = SStr.IndexOf(trenn, pos)
                If i >= 0 Then  'Trenner gefunden
                    i = i - pos
                    If i > 0 Then
                        tok = SStr.Substring(pos, i)
                    Else        'Erstes Zeichen ist Trenner
                        tok = ""
                    End If
                    pos = pos + i
                    Do
                        pos = pos + trenn.Length
                        If pos < SStr.Length Then
                            ' With a multi-character trenn near the end, Substring can run past
                            ' the string. The handler at L1 then returns the token read so far,
                            ' and pos keeps its current value.
                            If String.Compare(SStr.Substring(pos, trenn.Length), trenn) = 0 Then
                                'Mehrfachtrenner überlesen
                            Else
                                GetTokenD = tok
                                Exit Function
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    pos = -3            'token Ende erreicht
                Else                    'kein Trenner gefunden->letzter token
                    i = SStr.Length - pos
                    tok = SStr.Substring(pos, i)
                    pos = -1
                End If
            End If
        End If
L1:
        GetTokenD = tok

    End Function

    ''' <summary>
    ''' Same logic and pos codes as GetTokenD.
    ''' </summary>
    Public Function GetTokenD2(ByVal SStr As String, ByRef pos As Integer, ByVal trenn As String) As String
        'modifizierte Version von GetToken (siehe Library KTLib)

        Dim tok As String, i As Integer

        tok = ""
        On Error GoTo L1
        If pos < 0 Then         'vorher alle Tokens abgearbeitet
            pos = -2            'Ende erreicht (wird hier nie aufgerufen)
        ElseIf pos >= SStr.Length Then
            tok = ""
            pos = -3            'Ende erreicht
        Else
            If trenn = "" Then
                i = Len(SStr) - pos
                tok = SStr.Substring(pos, i)
                pos = -3        'Info für nächsten Aufruf
            Else
                i = SStr.IndexOf(trenn, pos)
                If i >= 0 Then  'Trenner gefunden
                    i = i - pos
                    If i > 0 Then
                        tok = SStr.Substring(pos, i)
                    Else        'Erstes Zeichen ist Trenner
                        tok = ""
                    End If
                    pos = pos + i
                    Do
                        pos = pos + trenn.Length
                        If pos < SStr.Length Then
                            If String.Compare(SStr.Substring(pos, trenn.Length), trenn) = 0 Then
                                'Mehrfachtrenner überlesen
                            Else
                                GetTokenD2 = tok
                                Exit Function
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    pos = -3            'token Ende erreicht
                Else                    'kein Trenner gefunden->letzter token
                    i = SStr.Length - pos
                    tok = SStr.Substring(pos, i)
                    pos = -1
                End If
            End If
        End If
L1:
        GetTokenD2 = tok

    End Function

    ''' <summary>
    ''' Keeps empty fields: "a;;b;" gives {"a","","b",""}. An empty line gives {""} rather than
    ''' Nothing.
    ''' </summary>
    Public Function TokensToArrayList2(ByVal zeile As String, ByVal Trenner As String) As System.Collections.ArrayList
        'Zerlegt zeile mittels Trenner-String (doppelte Trenner werden als leere Strings zurückgegeben)
        'Return: ArrayList of Strings
        Dim strLst As New ArrayList, i As Integer
        On Error GoTo L0
        i = 0
        Do
            Dim w As String
            w = GetToken(zeile, i, Trenner)
            If w IsNot Nothing Then strLst.Add(w)
        Loop While i >= 0
        If strLst.Count <> 0 Then
            TokensToArrayList2 = strLst
        Else
            strLst = Nothing
            TokensToArrayList2 = strLst
        End If
        Exit Function

L0:
        strLst = Nothing
        TokensToArrayList2 = strLst

    End Function

    ''' <summary>
    ''' Reads one token from pos without merging separators, so "a;;b" yields "a", "", "b". pos is
    ''' set to the character after the separator. It becomes -1 after the last token, -2 when pos is
    ''' at or past the end, and -3 when trenn is empty.
    ''' </summary>
    Public Function GetToken(ByVal SStr As String, ByRef pos As Integer, ByVal trenn As String) As String
        'Liest aus dem Parameter SStr anhand des Trennzeichens "trenn" das Wort an Position "pos"
        'Parameter SStr: String aus dem das Wort extrahiert werden soll
        'Parameter pos zeigt auf den Beginn des nächsten möglichen Wortes
        'trenn: enthält das Trennzeichen
        'NACHBEDINGUNGEN(bei Erfolg): pos enthält die Pos. des nächsten Trennzeichens in SStr
        'Erfolg: kein
        'Psot: erster Token
        '      n-folgeTokens bei Trenner = ""
        'False: kein Token mehr
        '       pos = -1
        Dim tok As String  'das extrahierte Wort aus SStr
        Dim tokLen, i As Integer   'Anzahl Zeichen um das Wort aus SStr zu lesen

        tok = ""
        On Error GoTo L0
        If pos < 0 Then         'vorher alle Tokens abgearbeitet
            pos = -2            'Ende erreicht (wird hier nie aufgerufen)
        ElseIf pos >= SStr.Length Then
            ' A string ending in a separator leaves pos equal to its length. This call then
            ' returns "" and sets pos to -2, which gives a trailing empty token.
            pos = -2            'Ende erreicht
        Else
            If trenn = "" Then
                tokLen = Len(SStr) - pos
                tok = SStr.Substring(pos, tokLen)
                pos = -3        'Info für nächsten Aufruf
            Else
                i = SStr.IndexOf(trenn, pos)
                If i >= 0 Then  'Trenner gefunden
                    tokLen = i - pos
                    If tokLen > 0 Then
                        tok = SStr.Substring(pos, tokLen)
                    Else        'Erstes Zeichen ist Trenner
                        tok = ""
                    End If
                    If i < SStr.Length Then
                        pos = i + trenn.Length  'Erstes Zeichen des folgeWortes
                    Else
                        pos = 0
                    End If
                Else            'kein Trenner gefunden->letzter token
                    tokLen = SStr.Length - pos
                    tok = SStr.Substring(pos, tokLen)
                    pos = -1
                End If
            End If
        End If
L0:
        GetToken = tok

    End Function
    ''' <summary>
    ''' Returns zeile up to the end of the n-th space-separated token, keeping leading and inner
    ''' spaces: ("  ab  cd ef", 2) gives "  ab  cd". With fewer than n tokens the whole line is
    ''' returned, and n &lt;= 0 gives "".
    ''' </summary>
    Public Function GetStrTokens(ByVal zeile As String, ByVal n As Integer) As String
        'liefert die ersten n Spaceparts von zeile ohne wiederholte Trennung
        Dim i, j, cnt As Integer
        GetStrTokens = ""
        On Error GoTo L0
        j = 0
        For cnt = 1 To n
            For i = j To zeile.Length - 1
                If zeile.Substring(i, 1) <> " " Then Exit For
            Next
            For j = i To zeile.Length - 1
                If zeile.Substring(j, 1) = " " Then Exit For
            Next
        Next
        If j > 0 Then
            GetStrTokens = Mid(zeile, 1, j)
        End If
L0:
    End Function
    ''' <summary>
    ''' Len(Nothing) is 0, so Nothing passes through. Mid$ replaces characters in place, keeping the
    ''' length.
    ''' </summary>
    Public Function ChangeKommaToPunkt(ByVal str As String) As String
        Dim i As Integer
        ChangeKommaToPunkt = str
        i = Len(str)
        If i > 0 Then
            For i = 1 To Len(str)
                If Mid$(ChangeKommaToPunkt, i, 1) = "," Then Mid$(ChangeKommaToPunkt, i, 1) = "."
            Next
        End If
    End Function
    ''' <summary>
    ''' CDbl parses with the current culture, so the point only acts as decimal separator where the
    ''' culture uses it.
    ''' </summary>
    Public Function ChangeKommaToPunktDbl(ByVal str As String) As Double
        ChangeKommaToPunktDbl = CDbl(ChangeKommaToPunkt(str))
    End Function
    Public Function ChangePunktToKomma(ByVal str As String) As String
        Dim i As Integer
        ChangePunktToKomma = str
        i = Len(str)
        If i > 0 Then
            For i = 1 To Len(str)
                If Mid$(ChangePunktToKomma, i, 1) = "." Then Mid$(ChangePunktToKomma, i, 1) = ","
            Next
        End If
    End Function
    Public Function ChangePunktToKommaDbl(ByVal str As String) As Double
        ChangePunktToKommaDbl = CDbl(ChangePunktToKomma(str))
    End Function
    ''' <summary>
    ''' True when both names lead to the same file, compared as full paths and ignoring letter
    ''' case; a name that is no valid path is compared as it stands.
    ''' </summary>
    Friend Function SameFile(ByVal a As String, ByVal b As String) As Boolean
        Try
            Return String.Equals(System.IO.Path.GetFullPath(a), System.IO.Path.GetFullPath(b), StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Try
    End Function

    ''' <summary>
    ''' Direction from A to E in degrees, counted from the +x axis towards +y, in the range [0,
    ''' 360). Atan only covers -90 to 90 degrees, so the quadrant is fixed from the signs of dy and
    ''' dx: dy=1, dx=-1 gives 135, and dy=-1, dx=-1 gives 225. Identical points return 0, the same
    ''' value as a direction along +x.
    ''' </summary>
    Public Function GetRichtung(ByVal ya As Double, ByVal xa As Double, ByVal ye As Double, ByVal xe As Double) As Double
        ' Funktion: Bestimmung der gerichteten Richtung (0....360 Grad) zwischen 2 Punkten der euklidischen Ebene
        ' Parameter: ya     (I,D)   Koordinate des Ausgangspunktes
        '            xa     (I,D)   Koordinate des Ausgangspunktes
        '            ye     (I,D)   Koordinate des Endpunktes
        '            xe     (I,D)   Koordinate des Endpunktes
        ' Function: Richtung in Grad
        Dim dy, dx, w As Double

        dy = ye - ya
        dx = xe - xa

        If dy = 0.0# And dx = 0.0# Then
            ' Punkte in Lage identisch
            GetRichtung = 0.0#
            Exit Function
        End If

        If dy = 0.0# Then
            If dx > 0.0# Then
                GetRichtung = 0.0#
            Else
                GetRichtung = 180.0#
            End If
        ElseIf dx = 0.0# Then
            If dy > 0.0# Then
                GetRichtung = 90.0#
            Else
                GetRichtung = 270.0#
            End If
        Else
            ' Both dy and dx are non-zero here, so the division is defined.
            w = Math.Abs(Math.Atan(dy / dx) * RHO)
            If dy < 0.0# Then
                ' 3. oder 4. Quadrant
                If dx < 0 Then
                    ' 3. Quadrant
                    GetRichtung = 180.0# + w
                Else
                    ' 4. Quadrant
                    GetRichtung = 360.0# - w
                End If
            Else
                ' 1. oder 2. Quadrant
                If dx > 0 Then
                    ' 1. Quadrant
                    GetRichtung = w
                Else
                    ' 2. Quadrant
                    GetRichtung = 180.0# - w
                End If
            End If
        End If
    End Function
    Public Function ShowErrCol(ByRef colErr As clsErrCol) As Boolean
        Return ShowInfoCol(colErr, Application.ProductName + " - Fehlermeldungen")
    End Function
    Public Function ShowErrList(ByRef colErr As clsErrCol) As Boolean
        Return ShowInfoList(colErr, Application.ProductName + " - Fehlermeldungen")
    End Function

    Public Function ShowErrCol(ByRef colErr As clsErrCol, ByVal WithButton As Boolean) As Boolean
        Return ShowInfoCol(colErr, Application.ProductName + " - Fehlermeldungen", WithButton, "") = DialogResult.OK
    End Function
    ''' <summary>
    ''' Returns True only when the dialog closes with Yes. Any error, including one while opening
    ''' the form, yields False.
    ''' </summary>
    Public Function ShowInfoCol(ByRef colErr As clsErrCol, ByVal Titel As String) As Boolean
        'Zeigt ein Hinweis-FormularMessage an mit einer TreeView als Layout
        On Error GoTo L0
        Dim frm As New frmErrCol
        frm.Err = colErr
        frm.Text = Titel
        If frm.ShowDialog = DialogResult.Yes Then ShowInfoCol = True
        frm.Dispose()
L0:
    End Function


    Public Function ShowInfoList(ByRef colErr As clsErrCol, ByVal Titel As String) As Boolean
        'Zeigt ein Hinweis-FormularMessage an mit einer Liste als Layout
        On Error GoTo L0
        Dim frm As New frmErrCol
        frm.IsTreeView = False
        frm.Err = colErr

        frm.Text = Titel
        If frm.ShowDialog = DialogResult.Yes Then ShowInfoList = True
        frm.Dispose()
L0:
    End Function
    Public Function ShowInfoCol(ByRef colErr As clsErrCol, ByVal Titel As String, ByVal breite As Integer, ByVal hoehe As Integer, ByVal IsTreeView As Boolean) As Boolean
        'Zeigt ein Hinweis-FormularMessage an mit einer TreeView oder Liste als Layout
        On Error GoTo L0
        Dim frm As New frmErrCol
        frm.Width = breite
        frm.Height = hoehe
        frm.IsTreeView = IsTreeView
        frm.Err = colErr
        frm.Text = Titel
        If frm.ShowDialog = DialogResult.Yes Then ShowInfoCol = True
        frm.Dispose()
L0:
    End Function
    ''' <summary>calls form to show members and message of error-instances evt. with Detail</summary>
    ''' <param name="colErr">error-collection</param>
    ''' <param name="Titel">formular-title</param>
    ''' <param name="WithButton">True-> with OK/Cancel button</param>
    ''' <param name="InfoText">Text to be added on bottom</param>
    ''' <returns>Yes/No depend on which button was activated</returns>
    Public Function ShowInfoCol(ByRef colErr As clsErrCol, ByVal Titel As String, ByVal WithButton As Boolean, ByVal InfoText As String) As DialogResult
        ' No error handler here, so exceptions from the form reach the caller.
        Dim frm As New frmErrCol
        frm.WithButton = WithButton
        frm.InfoText = InfoText
        frm.Err = colErr
        frm.Text = Titel
        ShowInfoCol = frm.ShowDialog
        frm.Dispose()
    End Function
    ''' <summary>calls form to show members and message of error-instances evt. with Detail</summary>
    ''' <param name="colErr">error-collection</param>
    ''' <param name="Titel">formular-title</param>
    ''' <param name="AnzEbenenVisible">determines number of levels that should be displayed</param>
    ''' <param name="WithButton">True-> with OK/Cancel button</param>
    ''' <param name="InfoText">Text to be added on bottom</param>
    ''' <returns>Yes/No depend on which button was activated</returns>
    Public Function ShowInfoCol(ByRef colErr As clsErrCol, ByVal Titel As String, ByVal WithButton As Boolean, ByVal InfoText As String, ByVal AnzEbenenVisible As Integer) As DialogResult
        Dim frm As New frmErrCol
        frm.WithButton = WithButton
        frm.InfoText = InfoText
        frm.AnzEbenenVisible = AnzEbenenVisible
        frm.Err = colErr
        frm.Text = Titel
        ShowInfoCol = frm.ShowDialog
        frm.Dispose()
    End Function
    ''' <summary>shows formular with tree-view of message and member-info to all error-instances with option expand or collapse </summary>
    ''' <param name="colErr">error-collection</param>
    ''' <param name="Titel">formular-title</param>
    ''' <returns>result of the dialog</returns>
    Public Function ShowInfoBox(ByRef colErr As clsErrCol, ByVal Titel As String) As DialogResult
        Dim frm As New frmErrColBox 'show detail-info
        frm.Err = colErr
        frm.Text = Titel
        ShowInfoBox = frm.ShowDialog
        frm.Dispose()
    End Function

    Public Function ShowInfoList(ByRef colErr As clsErrCol, ByVal Titel As String, ByVal breite As Integer, ByVal hoehe As Integer, ByVal IsTreeView As Boolean) As Boolean
        'Zeigt ein Hinweis-FormularMessage an mit einer TreeView oder Liste als Layout
        On Error GoTo L0
        Dim frm As New frmErrCol
        frm.Width = breite
        frm.Height = hoehe
        frm.IsTreeView = IsTreeView
        frm.Err = colErr
        frm.Text = Titel
        If frm.ShowDialog = DialogResult.Yes Then ShowInfoList = True
        frm.Dispose()
L0:
    End Function
    ''' <summary>
    ''' Uses only the three side lengths: s = |AB|, a = |BC|, b = |CA|. The foot of the height
    ''' splits s into q (from A) and p (from B), found with the law of cosines. The height then
    ''' comes from Pythagoras on the shorter of a and b. Example: A(y0,x0), B(y0,x4), C(y3,x1) gives
    ''' s = 4, a² = 18, b² = 10, p = 3, q = 1, h = 3.
    ''' </summary>
    Public Function GetHFusspunkt(ByVal ya As Double, ByVal xa As Double, ByVal yb As Double, ByVal xb As Double, ByVal yc As Double, ByVal xc As Double) As Double
        ' Funktion: Berechnung des Abstandes zum Fusspunkt (FP) der Höhe auf ein Dreieck in der euklidischen Ebene (2D)
        ' Parameter: ya     (I,D)   Koordinate des Punktes A
        '            xa     (I,D)   Koordinate des Punktes A
        '            yb     (I,D)   Koordinate des Punktes B
        '            xb     (I,D)   Koordinate des Punktes B
        '            yc     (I,D)   Koordinate des Punktes C
        '            xc     (I,D)   Koordinate des Punktes C
        ' Function: Höhe (kürzester Abstand von C zur Geraden AB)
        Dim Dy, Dx As Double
        Dim h, p, q, a, b, s As Double
        Dim s2, a2, b2 As Double
        Dy = yb - ya
        Dx = xb - xa
        ' A and B must differ. With s = 0 both branches divide by zero and yield Infinity or NaN
        ' rather than an exception.
        s2 = Dy * Dy + Dx * Dx
        s = Math.Sqrt(s2)
        ' Bestimmung der kürzesten Entfernung von C zu AB
        Dy = yc - yb
        Dx = xc - xb
        a2 = Dy * Dy + Dx * Dx
        a = Math.Sqrt(a2)
        Dy = ya - yc
        Dx = xa - xc
        b2 = Dy * Dy + Dx * Dx
        b = Math.Sqrt(b2)
        ' When C lies on AB, rounding can make the radicand slightly negative, and Math.Sqrt then
        ' returns NaN.
        If a < b Then
            ' FP liegt links von S
            q = (s2 + b2 - a2) / (2.0# * s)
            p = s - q
            h = Math.Sqrt(a2 - p * p)
        Else
            ' FP liegt rechts von S
            p = (s2 + a2 - b2) / (2.0# * s)
            q = s - p
            h = Math.Sqrt(b2 - q * q)
        End If
        GetHFusspunkt = h

    End Function
    ''' <summary>
    ''' Left-pads to Laenge. Longer strings are returned whole, never cut.
    ''' </summary>
    Public Function FormatStr(ByVal StrIn As String, ByVal Laenge As Integer) As String
        'Rückgabe von StrIn(formattiert) für die Übergebene Länge (inkl. Lückenfüllung)
        'führt linke Auffüllung durch(InStr<len->Auffüllung links
        'Rückgabe: Formatierter String

        If Laenge > StrIn.Length Then
            FormatStr = New String(" "c, Laenge - StrIn.Length) + StrIn
        Else
            FormatStr = StrIn
        End If
    End Function

    Public Function FormatExpStr(ByVal StrIn As String, ByVal Laenge As Integer) As String
        'Rückgabe von StrIn(formattiert) für die Übergebene Länge (inkl. Lückenfüllung)
        If Laenge > StrIn.Length Then
            FormatExpStr = StrIn + New String(" "c, Laenge - StrIn.Length)
        Else
            FormatExpStr = StrIn
        End If
    End Function
    ''' <summary>
    ''' Left-pads the part before the first point to VKLaenge and leaves the decimals as they are:
    ''' ("12.345", 5) gives "   12.345". Only a point is recognised as separator.
    ''' </summary>
    Public Function FormatVKStr(ByVal StrIn As String, ByVal VKLaenge As Integer) As String
        'Rückgabe von StrIn(formattiert) für die Übergebene Vorkommastellenanzahl (inkl. Lückenfüllung)
        'Nachkommastellen bleiben unverändert
        Dim s2, s1, s As String
        Dim pos, len As Integer
        s = StrIn
        s2 = ""
        s1 = ""
        len = StrIn.Length
        pos = StrIn.IndexOf(".")
        If pos >= 0 Then
            Select Case pos
                Case 0
                    s1 = FormatStr("", VKLaenge)
                Case Else
                    s1 = FormatStr(StrIn.Substring(0, pos), VKLaenge)
            End Select
            If pos < len - 1 Then
                s2 = StrIn.Substring(pos + 1, len - pos - 1)
            End If
            s = s1 + "." + s2
        Else
            FormatVKStr = FormatStr(StrIn, VKLaenge)
            Exit Function
        End If
        FormatVKStr = s
    End Function

    ''' <summary>
    ''' zielStr must already be at least pos + info.Length long. The StringBuilder indexer does not
    ''' extend it and throws past the end.
    ''' </summary>
    Public Sub MidStrB(ByRef zielStr As System.Text.StringBuilder, ByVal pos As Integer, ByVal info As String)
        'Inhalt von info wird in Stringbuilder zielStr ab Position pos übertragen,
        'ab Ende von zielstr wird nicht mehr übertragen
        Dim i As Integer
        For i = 0 To info.Length - 1
            zielStr(pos + i) = CChar(info.Substring(i, 1))
        Next
    End Sub

    ''' <summary>
    ''' Expects an eight-digit value and rearranges its digits: 12345678 gives "78.56.1234". Fewer
    ''' than eight digits throw in Substring.
    ''' </summary>
    Public Function DatumJJJJMMTTToString(ByVal wert As Integer) As String
        Dim sWert As String
        sWert = wert.ToString
        DatumJJJJMMTTToString = sWert.Substring(6, 2) + "." + sWert.Substring(4, 2) + "." + sWert.Substring(0, 4)
    End Function
    ''' <summary>
    ''' Intersects line P1P2 with line P3P4 in an auxiliary system with P1 as origin and P1→P2 as
    ''' axis. KLOE -3 means a segment is shorter than 0.001, and -1 means the lines are within about
    ''' 1 gon of parallel. In both cases YA, XA and KLOR keep their incoming values. Otherwise YA
    ''' and XA hold the intersection of the infinite lines, and KLOE and KLOR give its position
    ''' relative to the two segments.
    ''' </summary>
    Public Sub Geradenschnitt(ByVal Y1 As Double, ByVal X1 As Double, ByVal Y2 As Double, ByVal X2 As Double, ByVal Y3 As Double, ByVal X3 As Double, ByVal Y4 As Double, ByVal X4 As Double, ByRef YA As Double, ByRef XA As Double, ByRef KLOE As Integer, ByRef KLOR As Integer)
        ' KLOE: Status = -1 -> Strecken (nahezu) parallel
        ' Status = 1  -> Schnittpunkt liegt auf beiden Strecken
        ' KLOR: Status = Lagecodes für Schnittpunkt bzgl. Strecke 1
        '                0 = Schnittp. liegt innerhalb
        '                1 = Schnittp. liegt außerhalb, ausserhalb oberhalb P1
        '                2 = Schnittp. liegt außerhalb, ausserhalb unterhalb P2
        '                3 = Schnittp. liegt außerhalb, ausserhalb unterhalb P3
        '                4 = Schnittp. liegt außerhalb, ausserhalb oberhalb P4


        Dim DY, DX, DM1, DE1, DM2, DM3, DE2, DE3 As Double
        Dim DM4, DE4, DT1, DT2, L1, L2 As Double
        DY = Y2 - Y1 : DX = X2 - X1
        ' Berechnung der Richtungskonstanten der X-Achse des Hilfsdreieckes
        DT1 = Math.Sqrt(DY * DY + DX * DX)
        If DT1 < 0.001 Then
            KLOE = -3
            Exit Sub
        End If
        ' DM1 and DE1 are the components of the unit vector P1→P2. Rotating by them turns a
        ' distance along the line into DE and a perpendicular offset into DM.
        DM1 = DY / DT1
        DE1 = DX / DT1
        ' Berechnung von P3 und P4 im Hilfssystem
        DY = Y3 - Y1 : DX = X3 - X1
        ' P3 in the auxiliary system: DE2 is its distance along P1P2 from P1, and DM2 is its
        ' perpendicular offset.
        DM2 = DE1 * DY - DM1 * DX
        DE2 = DE1 * DX + DM1 * DY
        DY = Y4 - Y1 : DX = X4 - X1
        DM3 = DE1 * DY - DM1 * DX
        DE3 = DE1 * DX + DM1 * DY
        ' Berechnung der Richtungskonstanten der Strecke P3 P4 im Hilfssystem
        DY = DM3 - DM2
        DX = DE3 - DE2
        DT2 = Math.Sqrt(DY * DY + DX * DX)
        If DT2 < 0.001 Then
            KLOE = -3
            Exit Sub
        End If
        ' 0.9998766 is the cosine of 1 gon (0.9 degrees). Passing this test also guarantees that
        ' DY is not zero for the divisions below.
        If Math.Abs(DX / DT2) > 0.9998766 Then
            ' WENN >89.00gon DANN KLOE = -1 sonst KLOE= 0 u. eingeg. Koord.
            KLOE = -1
            Exit Sub
        End If
        ' DM4 is the distance from P1 along P1P2 to the point where P3P4 crosses offset zero. DE4
        ' is the distance from P3 along P3P4 to the same point.
        DM4 = DE2 - DM2 * DX / DY
        DE4 = -DM2 * DT2 / DY
        ' Schnittpunkt im Originalsystem
        YA = Y1 + DM1 * DM4
        XA = X1 + DE1 * DM4
        'Prüfung der Lage des Schnittpunktes
        'wenn L1,L2 = 1 dann liegt Schnittpkt.
        'auf der in li,re,uen od.ob Strecke begrenzten Fl.
        If DM4 < 0.001 Or DM4 > DT1 - 0.001 Then
            L1 = 1.0 : Else : L1 = 0.0
        End If
        ' Same test for P3P4, against its length DT2.
        If DE4 < 0.001 Or DE4 > DT2 - 0.001 Then
            L2 = 1.0 : Else : L2 = 0.0 'könnte es it. geben
        End If
        ' KLOE is 1 only when the point lies strictly inside both segments. Every other
        ' combination returns KLOE 0 with KLOR 4, 1 or 3.
        If L1 = 1.0 And L2 = 1.0 Then
            KLOE = 0 : KLOR = 4
            Exit Sub 'Schnittpkt. liegt auf mind. eine
        End If       'der 4 Teilstrecken oder auf P1...4
        If L1 = 1.0 And L2 = 0.0 Then
            KLOE = 0 : KLOR = 1
            Exit Sub 'Schnittpkt. liegt uen-li od. ob-li
        End If
        ' Schnittpunkt liegt os-li od. os-re WENN L1=0 and L2=1
        If L1 = 0.0 And L2 = 1.0 Then
            KLOE = 0 : KLOR = 3
            Exit Sub
        End If
        ' Schnittpunkt liegt SICHER uen-re od. ob-re
        If L1 = 0.0 And L2 = 0.0 Then
            KLOE = 1 : KLOR = 0
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Cuts or right-pads to exactly laenge characters. Nothing is returned unchanged.
    ''' </summary>
    Public Function StrAdaptLeft(ByVal str1 As String, ByVal laenge As Integer) As String
        'Rückgabe formatierter String str1 links bündig um rechte Leerstellen oder rechte Kürzung an Länge laenge
        If str1 IsNot Nothing Then
            If str1.Length > laenge Then str1 = str1.Substring(0, laenge)
            str1 = str1.PadRight(laenge, " "c)
        End If
        Return str1
    End Function

    ''' <summary>
    ''' Left-pads to laenge, but longer strings are still cut on the right: ("abcdef", 4) gives
    ''' "abcd".
    ''' </summary>
    Public Function StrAdaptRight(ByVal str1 As String, ByVal laenge As Integer) As String
        'Rückgabe formatierter String str1 rechts bündig um linke Leerstellen oder rechte Kürzung an Länge laenge
        If str1 IsNot Nothing Then
            If str1.Length > laenge Then str1 = str1.Substring(0, laenge)
            str1 = str1.PadLeft(laenge, " "c)
        End If
        Return str1
    End Function
    ''' <summary>
    ''' Replaces each character listed in SONDERZEICHEN with the first character of StrErsatz, so
    ''' the length stays the same. Point and comma are in the set, so the dot before a file
    ''' extension is replaced too.
    ''' </summary>
    Public Function ChangeSonderzeichen(ByVal StrIn As String, ByVal StrErsatz As String) As String
        'Liefert StrIn wobei alle Sonderzeichen durch StrErsatz ersetzt sind
        Dim i As Integer
        Dim s As New StringBuilder
        Dim sz As String
        Dim w As Char
        sz = SONDERZEICHEN
        s.Append(StrIn)
        For i = 0 To s.Length - 1
            w = s(i)
            If sz.IndexOf(w) >= 0 Then
                s(i) = CChar(StrErsatz)
            End If
        Next
        Return s.ToString
    End Function
    ''' <summary>
    ''' Lists files and subfolders whose names start with BeginnWith, keyed and sorted by full path.
    ''' Returns Nothing when none match. A missing folder raises the DirectoryInfo exception to the
    ''' caller.
    ''' </summary>
    Public Function GetFilenamesFromDir(ByVal Verzeichnis As String, ByVal BeginnWith As String) As SortedList
        Dim slst As New SortedList, len As Integer
        Dim DirInfo As DirectoryInfo
        Dim sysIfs() As FileSystemInfo
        Dim sysIf As FileSystemInfo
        len = 0
        DirInfo = New DirectoryInfo(Verzeichnis)
        sysIfs = DirInfo.GetFileSystemInfos()
        len = BeginnWith.Length
        For Each sysIf In sysIfs
            If sysIf.Name.Length >= len Then
                ' The = comparison follows the project's Option Compare setting for case.
                If sysIf.Name.Substring(0, len) = BeginnWith Then
                    slst.Add(sysIf.FullName, sysIf.FullName)
                End If
            End If
        Next
        If slst.Count = 0 Then slst = Nothing
        Return slst

    End Function
    Public Function GetFilenamesFromDir(ByVal Verzeichnis As String) As SortedList
        Dim slst As New SortedList
        Dim DirInfo As DirectoryInfo
        Dim sysIfs() As FileSystemInfo, sysIf As FileSystemInfo
        DirInfo = New DirectoryInfo(Verzeichnis)
        sysIfs = DirInfo.GetFileSystemInfos()
        For Each sysIf In sysIfs
            slst.Add(sysIf.FullName, sysIf.FullName)
        Next
        If slst.Count = 0 Then slst = Nothing
        Return slst
    End Function
    Public Function GetFilenamesFromDirBySuffix(ByVal Verzeichnis As String, ByVal Suffix As String) As SortedList
        Dim slst As New SortedList
        Dim DirInfo As DirectoryInfo
        Dim sysIfs() As FileSystemInfo, sysIf As FileSystemInfo
        DirInfo = New DirectoryInfo(Verzeichnis)
        sysIfs = DirInfo.GetFileSystemInfos()
        For Each sysIf In sysIfs
            ' Directories are skipped. Extension includes the dot, so Suffix must be given as
            ' ".txt", and it is compared case-insensitively. Only names are stored, not full
            ' paths.
            If (sysIf.Attributes And FileAttributes.Directory) <> FileAttributes.Directory Then
                If sysIf.Extension.ToUpper = Suffix.ToUpper Then
                    slst.Add(sysIf.Name, sysIf.Name)
                End If
            End If
        Next
        If slst.Count = 0 Then slst = Nothing
        Return slst

    End Function
    ''' <summary>Bestimmung Min,Max-Werte </summary>
    ''' <param name="wert">zu prüfender Wert</param>
    ''' <param name="Min">ref (Max und Min-Wert werden ggf. verändert)</param>
    ''' <param name="Max">ref (Max und Min-Wert werden ggf. verändert)</param>
    Public Sub AktMinMax(ByVal wert As Double, ByRef Min As Double, ByRef Max As Double)
        ' Both tests run independently, so start with Min = Max = the first value, or with Min
        ' above and Max below any expected value.
        If wert < Min Then Min = wert
        If wert > Max Then Max = wert
    End Sub
    ''' <summary>
    ''' Or followed by Xor clears exactly the given bits whatever their previous state: zahl 10 with
    ''' Bits 6 gives 14, then 8.
    ''' </summary>
    Public Sub ChangeBits(ByRef zahl As Integer, ByVal Bits As Integer, ByVal bSet As Boolean)
        'Löschen od. Setzen eines od. mehrerer Bits in zahl

        If bSet = False Then
            zahl = zahl Or Bits
            zahl = zahl Xor Bits
        Else
            zahl = zahl Or Bits
        End If

    End Sub

    ''' <summary>
    ''' Converts a metre string to millimetres, keeping the input's decimal separator. Decimals are
    ''' reduced by three when there are at least three, otherwise kept. So "1.2345" gives "1234.5",
    ''' "12" gives "12000" and "1.25" gives "1250.00". Empty or non-numeric input is returned
    ''' unchanged.
    ''' </summary>
    Public Function StrEinsToStrMilli(ByVal StrEins As String) As String
        'Liefert StrEins in Millimeter entsprechender Anzahl von Nachkommastellen
        'String entspricht hier Meterwert (StrEins 1.2345 -> 1234.5, -1.234->-1234)

        Dim posPt, nachKommaStellen As Integer
        Dim s, ergebnis As String
        Dim einsInDouble As Double
        Dim trennZei As String = "."
        Dim b As Boolean

        StrEinsToStrMilli = StrEins
        '01.03.2012
        If StrEins = "" Then Exit Function
        b = IsNumeric(StrEins)
        If b = False Then GoTo L0

        ' ChangePunktToKomma before CDbl expects a culture whose decimal separator is the comma.
        ' Format2 always yields a point, so the last step puts a comma back for comma input.
        einsInDouble = CDbl(ChangePunktToKomma(StrEins)) * 1000
        If StrEins.Contains(",") Then trennZei = ","       'wenn vorhanden
        posPt = StrEins.IndexOf(trennZei)             'Anzahl Nachkommastellen
        If posPt >= 0 Then
            nachKommaStellen = StrEins.Length - posPt - 1
            If nachKommaStellen >= 3 Then
                nachKommaStellen = nachKommaStellen - 3
            End If
        End If

        If posPt >= 0 Then      'Ein-Wert enthält NKST
            s = "0."
            If nachKommaStellen > 0 Then
                ergebnis = New String("0"c, nachKommaStellen)
                s = s + ergebnis
            End If
        Else                    'kein NKST
            If einsInDouble <> 0 Then
                ' Integer input gets a format of zeros three longer than its digits, so the
                ' thousandfold value is shown in full.
                s = New String("0"c, StrEins.TrimStart("-"c).Length + 3)
            Else
                s = "0"
            End If
        End If
        StrEinsToStrMilli = Format2(einsInDouble, s)
        If trennZei = "," Then StrEinsToStrMilli = ChangePunktToKomma(StrEinsToStrMilli)
L0:

    End Function

    ''' <summary>
    ''' Converts a millimetre string to metres with three more decimals than the input: "1234.5"
    ''' gives "1.2345" and "1234" gives "1.234". Empty or non-numeric input is returned unchanged.
    ''' </summary>
    Public Function StrMilliToStrEins(ByVal StrMilli As String) As String
        'Liefert StrMilli in Meter entsprechender Anzahl von Nachkommastellen
        'String entspricht hier Millimeterwert (StrMilli 1234.5 -> 1.2345, StrMilli -1234-> -1.234)

        Dim posPt, nachKommaStellen As Integer
        Dim s, ergebnis As String
        Dim milliInDouble As Double
        Dim b As Boolean
        Dim trennZei As String = "."

        StrMilliToStrEins = StrMilli
        '01.03.2012
        If StrMilli = "" Then Exit Function
        b = IsNumeric(StrMilli)
        If b = False Then GoTo L0

        milliInDouble = CDbl(ChangePunktToKomma(StrMilli)) / 1000
        If StrMilli.Contains(",") Then trennZei = ","       'wenn vorhanden
        posPt = StrMilli.IndexOf(trennZei)             'Anzahl Nachkommastellen
        If posPt >= 0 Then
            ' StrMilliToStrEins still holds StrMilli here, so this counts the input's decimals.
            nachKommaStellen = StrMilliToStrEins.Length - posPt - 1
            nachKommaStellen = nachKommaStellen + 3
        End If

        If posPt >= 0 Then      'Milli-Wert enthält NKST
            s = "0."
            If nachKommaStellen > 0 Then
                ergebnis = New String("0"c, nachKommaStellen)
                s = s + ergebnis
            End If
        Else                    'kein NKST
            If milliInDouble <> 0 Then
                If posPt < 0 Then
                    s = "0.000"
                Else
                    s = New String("0"c, StrMilliToStrEins.Length + 3)
                End If
            Else
                s = "0"
            End If
        End If
        StrMilliToStrEins = Format2(milliInDouble, s)
        If trennZei = "," Then StrMilliToStrEins = ChangePunktToKomma(StrMilliToStrEins)
L0:
    End Function

    ''' <summary>
    ''' Moves the separator three places right by string operations only, so no floating-point
    ''' rounding occurs. It then strips leading zeros but keeps one before the separator: "0.0005"
    ''' becomes "0000.5" and then "0.5", and "-1.5" gives "-1500".
    ''' </summary>
    Private Function StrEinsToStrMilli2(ByVal StrMeter As String) As String
        'Liefert StrMeter in Millimeter entsprechender Anzahl von Nachkommastellen
        'String entspricht hier Meterwert (StrMeter 1.2345 -> 1234.5, -1.234->-1234)
        Dim b As Boolean
        Dim posPt, nachKommaStellen, i As Integer
        Dim trennZei As String = "."
        Dim anzNullvorn As Integer = 0

        StrEinsToStrMilli2 = StrMeter
        If StrMeter = "" Then Exit Function
        b = IsNumeric(StrMeter)
        If b = False Then GoTo L0

        If StrMeter.Contains(",") Then trennZei = ","       'Start von links
        posPt = StrMeter.IndexOf(trennZei)             'Anzahl Nachkommastellen
        If posPt >= 0 Then
            nachKommaStellen = StrMeter.Length - posPt - 1
            If nachKommaStellen > 3 Then
                StrEinsToStrMilli2 = StrMeter.Substring(0, posPt)             'bis Meter
                StrEinsToStrMilli2 = StrEinsToStrMilli2 + StrMeter.Substring(posPt + 1, 3)   'bis Milli
                StrEinsToStrMilli2 = StrEinsToStrMilli2 + trennZei                           'Sep.
                StrEinsToStrMilli2 = StrEinsToStrMilli2 + StrMeter.Substring(posPt + 4, nachKommaStellen - 3)
            ElseIf nachKommaStellen = 3 Then
                StrEinsToStrMilli2 = StrMeter.Substring(0, posPt)             'bis Meter
                StrEinsToStrMilli2 = StrEinsToStrMilli2 + StrMeter.Substring(posPt + 1, 3)   'bis Milli
            ElseIf nachKommaStellen = 0 Then
                StrEinsToStrMilli2 = StrMeter.Substring(0, posPt)
                StrEinsToStrMilli2 = StrEinsToStrMilli2 + "000"
            Else
                StrEinsToStrMilli2 = StrMeter.Substring(0, posPt)             'bis Meter
                StrEinsToStrMilli2 = StrEinsToStrMilli2 + StrMeter.Substring(posPt + 1, nachKommaStellen)   'bis Milli
                If nachKommaStellen = 1 Then
                    StrEinsToStrMilli2 = StrEinsToStrMilli2 + "00"
                Else
                    StrEinsToStrMilli2 = StrEinsToStrMilli2 + "0"
                End If
            End If
        Else
            StrEinsToStrMilli2 = StrEinsToStrMilli2 + "000"
        End If

        For i = 0 To StrEinsToStrMilli2.Length - 1
            Select Case StrEinsToStrMilli2.Substring(i, 1)
                Case "0"
                    anzNullvorn += 1
                Case trennZei
                    If anzNullvorn > 0 Then anzNullvorn -= 1
                    Exit For
                Case Else
                    Exit For
            End Select
        Next i
        If anzNullvorn > 0 Then StrEinsToStrMilli2 = StrEinsToStrMilli2.Substring(anzNullvorn, StrEinsToStrMilli2.Length - anzNullvorn)
L0:
    End Function

End Module
