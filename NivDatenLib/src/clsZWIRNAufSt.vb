' Keeps one setup record as uppercase string keys mapped to string values in a sorted list, filled
' from alternating key/value pairs by AddAufst and read back through integer properties. AddAufst,
' CheckCompl and WriteToString report problems instead of throwing. AddAufst and CheckCompl put
' their errors into a clsErrCol that is returned only when it holds entries, and WriteToString
' stops quietly at the first exception. STPKT, ZW, R1 and V1 are required. R2 and V2 are optional
' and are written only when R2 exists.
Imports System.Collections.SortedList
Imports Microsoft.VisualBasic
Imports PelroRix
Public Class clsZWIRNAufSt
    Const LAENGE_RV As Integer = 7
    ''' <summary>
    ''' Widths used by WriteToString: AUSP1 is the STPKT label width and AUSP1 - 2 its value width.
    ''' AUSP3 is the label width for ZW, R1 and V1. AUSP5 to AUSP8 cover the R2/V2 pair.
    ''' </summary>
    Const AUSP1 As Integer = 5
    Const AUSP2 As Integer = 3
    Const AUSP3 As Integer = 2
    Const AUSP4 As Integer = 3
    Const AUSP5 As Integer = 2
    Const AUSP6 As Integer = 6
    Const AUSP7 As Integer = 2
    Const AUSP8 As Integer = 6
    Private mDaten As New SortedList
    ''' <summary>
    ''' Each getter converts the stored string with CInt. A missing key gives Nothing, which CInt
    ''' turns into 0, while a stored non-numeric value throws.
    ''' </summary>
    ReadOnly Property StPkt As Integer
        Get
            Return CInt(mDaten.Item("STPKT"))
        End Get
    End Property
    ReadOnly Property zw As Integer
        Get
            Return CInt(mDaten.Item("ZW"))
        End Get
    End Property
    ReadOnly Property R1 As Integer
        Get
            Return CInt(mDaten.Item("R1"))
        End Get
    End Property
    ReadOnly Property V1 As Integer
        Get
            Return CInt(mDaten.Item("V1"))
        End Get
    End Property
    ReadOnly Property R2 As Integer
        Get
            Return CInt(mDaten.Item("R2"))
        End Get
    End Property
    ReadOnly Property V2 As Integer
        Get
            Return CInt(mDaten.Item("V2"))
        End Get
    End Property
    Public Function AddAufst(ByVal rAr As ArrayList) _
                                    As clsErrCol
        Dim KeyName As String
        Dim wert As String = ""
        Dim ecol As String
        AddAufst = New clsErrCol
        ' Even indexes hold keys and the next odd index holds the value. For example,
        ' {"stpkt","12","zw","x"} stores STPKT=12 and ZW=x and reports one non-numeric error.
        For i = 0 To rAr.Count - 1 Step 2
            KeyName = rAr.Item(i)
            KeyName = KeyName.ToUpper
            ' In an odd-length list the last key has no value. The out-of-range exception message
            ' is recorded and that key is skipped.
            Try
                wert = rAr.Item(i + 1)
            Catch ex As Exception
                AddAufst.AddString(ex.Message & vbNewLine &
                   "Möglicherweise fehlt der Wert zum Schlüssel " & KeyName)
                GoTo NextCommand
            End Try
            ' A non-numeric value is reported here but is still stored below.
            ecol = CheckWertOfKey(KeyName, wert)
            If ecol <> "" Then
                AddAufst.AddString(ecol)
            End If
            Try
                ' A repeated key makes SortedList.Add throw. Its message is collected and the
                ' first value stays.
                mDaten.Add(KeyName, wert)
            Catch ex As Exception
                AddAufst.AddString(ex.Message)
            End Try
NextCommand:
        Next
        ' Returning Nothing tells the caller that every pair was accepted without error.
        If AddAufst.Count = 0 Then AddAufst = Nothing
    End Function
    ''' <summary>
    ''' Stores one value under the uppercased key and returns the exception text, such as for a
    ''' duplicate key, or an empty string.
    ''' </summary>
    Private Function AddDaten(ByVal KeyName As String, _
                      ByVal wert As String) As String
        AddDaten = ""
        Try
                mDaten.Add(KeyName.ToUpper, wert)
        Catch ex As Exception
            AddDaten = ex.Message
        End Try
    End Function
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Writes STPKT, ZW, R1 and V1, with value widths 3, 3, 6 and 6, then R2 and V2 (width 6) when
    ''' the setup has them. An exception returns the text built so far.
    ''' </summary>
    Public Function WriteToString() As String
        'Schreibt den Inhalt als  String
        WriteToString = ""
        Try
            WriteToString = WriteToString & _
            FormatExpStr("STPKT", AUSP1) & " " & _
                  FormatStr(mDaten.Item("STPKT"), AUSP1 - 2)
            WriteToString = WriteToString & " " & _
            FormatExpStr("ZW", AUSP3) & " " & _
              FormatStr(mDaten.Item("ZW"), AUSP2)
            WriteToString = WriteToString & " " & _
                FormatExpStr("R1", AUSP3) & " " & _
                FormatStr(mDaten.Item("R1"), AUSP3 + 4)
            WriteToString = WriteToString & " " & _
                FormatExpStr("V1", AUSP3) & " " & _
                FormatStr(mDaten.Item("V1"), AUSP3 + 4)
            ' R2 alone decides whether the R2/V2 pair is written. V2 is read without a presence
            ' check of its own.
            If mDaten.ContainsKey("R2") Then WriteToString = WriteToString & " " & _
                FormatExpStr("R2", AUSP5) & " " & FormatStr(mDaten.Item("R2"), AUSP6) & " " & _
                FormatExpStr("V2", AUSP7) & " " & FormatStr(mDaten.Item("V2"), AUSP8)
        Catch
        End Try
    End Function
    Private Function CheckWertOfKey(ByVal KeyName As String,
    ByVal wert As String) As String
        CheckWertOfKey = ""
        ' IsNumeric only tests the text. The value stays a string in mDaten.
        If Not IsNumeric(wert) Then
            CheckWertOfKey = "Wert " & wert &
                " des Schlüssel " & KeyName & " nicht numerisch"
        End If
    End Function
    Private Function ExistKey(ByVal NameKey As String) As String
        ExistKey = ""
        ' SortedList.Item yields Nothing for an absent key instead of throwing, so absence
        ' produces the message here.
        If mDaten.Item(NameKey) = Nothing Then
            ExistKey = "Schlüssel " & NameKey & " nicht vorhanden"
        End If
    End Function
    ''' <summary>
    ''' Requires only the four keys that the properties and WriteToString always read. Returns
    ''' Nothing when all four exist.
    ''' </summary>
    Public Function CheckCompl() As clsErrCol
        'Checken, ob alle Daten
        ' vorhanden und plausibel sind
        CheckCompl = New clsErrCol
        With CheckCompl
            .AddStrEx(ExistKey("STPKT"))
            .AddStrEx(ExistKey("ZW"))
            .AddStrEx(ExistKey("R1"))
            .AddStrEx(ExistKey("V1"))
            If .Count = 0 Then
                CheckCompl = Nothing
            End If
        End With
    End Function
End Class
