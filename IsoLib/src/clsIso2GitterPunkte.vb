' Holds a regular grid of clsIso2Gitterpunkt items in the list itself and moves it to and from a
' semicolon-separated text format. Ini builds the points from the Y/X bounds and a spacing, with X
' in the outer loop and Y in the inner one. WriteToOpenFile emits one header record followed by
' one Y;X;H line per point, and ReadFromOpenFile rebuilds the points from exactly that layout.
' ReadFromOpenFile numbers the Keys 0, 1, 2 in read order, which matches Ini's key scheme. HMin
' and HMax are only stored and carried through the file.
Imports PelroRix

Public Class clsIso2GitterPunkte
    Inherits ArrayList
    ' Klasse für ein Isogitter
    ' Hinzufügen weiterer Gitterpunkte 
    Private mAnzPunkteY As Long
    Private mAnzPunkteX As Long
    Private mYMin As Double
    Private mXMin As Double
    Private mYMax As Double
    Private mXMax As Double
    Private mGili As Long
    Private mHMax As Double
    Private mHMin As Double
    Public Property HMax() As Double
        Get
            Return mHMax
        End Get
        Set(ByVal value As Double)
            mHMax = value
        End Set
    End Property

    Public Property HMin() As Double
        Get
            Return mHMin
        End Get
        Set(ByVal value As Double)
            mHMin = value
        End Set
    End Property

    ReadOnly Property GiLi() As Long
        Get
            Return mGili
        End Get
    End Property
    ReadOnly Property AnzPunkte() As Long
        Get
            Return mAnzPunkteY * mAnzPunkteX
        End Get
    End Property
    ReadOnly Property AnzPunkteY() As Long
        Get
            Return mAnzPunkteY
        End Get
    End Property

    ReadOnly Property AnzPunkteX() As Long
        Get
            Return mAnzPunkteX
        End Get
    End Property

    Public Property YMin() As Double
        Get
            Return mYMin
        End Get
        Set(ByVal Value As Double)
            mYMin = Value
        End Set
    End Property

    Public Property XMin() As Double
        Get
            Return mXMin
        End Get
        Set(ByVal Value As Double)
            mXMin = Value

        End Set
    End Property
    Public Property YMax() As Double
        Get
            Return mYMax
        End Get
        Set(ByVal Value As Double)
            mYMax = Value
        End Set
    End Property
    Public Property XMax() As Double
        Get
            Return mXMax
        End Get
        Set(ByVal Value As Double)
            mXMax = Value
        End Set
    End Property
    ''' <summary>
    ''' YMin, YMax, XMin and XMax must be set before calling, since the counts derive from them.
    ''' Existing items are kept and new points are appended after them. Any runtime error jumps to
    ''' EndSub and returns without a report, leaving whatever points were already added.
    ''' </summary>
    Public Sub Ini(ByVal gili As Long)
        On Error GoTo EndSub
        Dim Key As Long
        Dim iX As Long
        Dim iY As Long

        Dim rIsoGitterP As clsIso2Gitterpunkt
        ' Das Gitterrrastermuß begrenzt sein 
        Dim GiliS As Double = CDbl(gili)
        mGili = gili
        ' Gitterpunkte berechnen sofern das frei geignete Feld das erlaubt
        mAnzPunkteY = CLng((mYMax - mYMin) / (gili) + 1)
        mAnzPunkteX = CLng((mXMax - mXMin) / gili + 1)

        ' Schreiben ekliger aber schneller
        For iX = 1 To CInt(mAnzPunkteX)
            For iY = 1 To CInt(mAnzPunkteY)
                rIsoGitterP = New clsIso2Gitterpunkt
                rIsoGitterP.Y = mYMin + CDbl((iY - 1)) * GiliS
                rIsoGitterP.X = mXMin + CDbl((iX - 1)) * GiliS
                ' Keys are column-major. Example: with 11 points in Y, iX 2 and iY 3 give 1*11 + 2
                ' = 13, the same number ReadFromOpenFile assigns to that point when it reads the
                ' points back in written order.
                rIsoGitterP.Key = (iX - 1) * mAnzPunkteY + (iY - 1)
                Me.Add(rIsoGitterP)
            Next iY
        Next iX
EndSub:
    End Sub
    Sub New()
    End Sub

    Public Sub ClearGitter()
        Dim i As Integer
        If Me.Count > 0 Then
            For Each itm As clsIso2Gitterpunkt In Me
            Next
            ' The upper bound is evaluated once, so removing index 0 that many times empties the
            ' list.
            For i = 0 To Me.Count - 1
                Me.RemoveAt(0)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The writer is owned and closed by the caller. Returns Nothing on success. An empty grid
    ''' writes nothing and returns a named error collection.
    ''' </summary>
    Public Function WriteToOpenFile(ByVal wr As System.IO.StreamWriter) As clsErrCol
        Dim s As String
        Dim itm As clsIso2Gitterpunkt
        Dim ret As New clsErrCol
        If Me.Count = 0 Then
            ret.AddString("Keine Gitterpunkte vorhanden")
        Else
            ' Lines starting with '*' are headers that ReadFromOpenFile skips.
            s = "*Gitterinformationen"
            wr.WriteLine(s)
            s = "*Schlüssel;Gitterlinienabstand;Anzahl Punkte in Y-Richtung;Anzahlpunkte in X-Richtung;YMin;XMin;YMax;XMax,HMin;HMax"
            wr.WriteLine(s)
            s = "*Rechtswert;Hochwert;Interpolationswert"
            wr.WriteLine(s)
            ' The field order here must match the s(1) to s(9) indexes parsed in ReadFromOpenFile.
            s = "ISOGITTER;" & mGili.ToString & ";" & mAnzPunkteY.ToString & ";" & mAnzPunkteX.ToString & ";" & mYMin.ToString & ";" & mXMin.ToString & ";" & mYMax.ToString & ";" & mXMax.ToString & ";" & mHMin.ToString & ";" & mHMax.ToString
            wr.WriteLine(s)
            For Each itm In Me
                s = itm.Y.ToString & ";" & itm.X.ToString & ";" & itm.H.ToString
                wr.WriteLine(s)
            Next

        End If
        If ret.Count = 0 Then
            ret = Nothing
        Else
            ret.Name = "Fehler beim Schreiben der Gitterinformationen"
        End If

        WriteToOpenFile = ret
    End Function
    ''' <summary>
    ''' The first line that is neither blank nor starts with '*' must be an ISOGITTER record;
    ''' otherwise one error is recorded. The next AnzPunkteY * AnzPunkteX lines are parsed as Y;X;H
    ''' points and appended without clearing the list. Conversion errors, a short file or too few
    ''' fields are caught and their messages collected. Returns Nothing when no error occurred.
    ''' </summary>
    Public Function ReadFromOpenFile(ByVal sr As System.IO.StreamReader) As clsErrCol
        Dim i As Integer
        Dim s() As String
        Dim line As String
        Dim iso2p As clsIso2Gitterpunkt
        Dim ret As New clsErrCol

        Try
PartialEnd:
            While True
                line = sr.ReadLine
                If line Is Nothing Then Exit While
                ' GoTo PartialEnd re-enters the While loop, which skips on to the next line.
                If line.Trim = "" Then GoTo PartialEnd
                If line.Substring(0, 1) = "*" Then GoTo PartialEnd
                s = Split(line, ";")

                If s(0) = "ISOGITTER" Then
                    mGili = CType(s(1), Long)
                    mAnzPunkteY = CType(s(2), Long)
                    mAnzPunkteX = CType(s(3), Long)
                    mYMin = CType(s(4), Double)
                    mXMin = CType(s(5), Double)
                    mYMax = CType(s(6), Double)
                    mXMax = CType(s(7), Double)
                    mHMin = CType(s(8), Double)
                    mHMax = CType(s(9), Double)

                    For i = 0 To CInt(mAnzPunkteY * mAnzPunkteX) - 1
                        line = sr.ReadLine()
                        s = Split(line, ";")
                        iso2p = New clsIso2Gitterpunkt
                        iso2p.Y = CType(s(0), Double)
                        iso2p.X = CType(s(1), Double)
                        iso2p.H = CType(s(2), Double)
                        iso2p.Key = i
                        Me.Add(iso2p)
                    Next
                Else
                    ' Fehler
                    ret.AddString("Fehler beim Lesen")
                End If
                Exit While
            End While
        Catch ex As Exception
            ret.AddString(ex.Message)
        End Try
        If ret.Count = 0 Then
            ret = Nothing
        Else
            ret.Name = "Fehler beim Lesen des Gitters für Isolinien bzw. -flächen"
        End If
        ReadFromOpenFile = ret

    End Function
    ''' <summary>
    ''' Opens the file with the system default encoding and hands the stream to ReadFromOpenFile.
    ''' Only a missing file, or an exception raised while opening or closing the stream, reaches the
    ''' returned collection. The collection returned by ReadFromOpenFile is not examined.
    ''' </summary>
    Public Function ReadFromFile(FileIn As String) As PelroRix.clsErrCol
        Dim ret As New PelroRix.clsErrCol
        Dim dtsr As IO.StreamReader
        If Not IO.File.Exists(FileIn) Then
            ret.AddString("Datei nicht gefunden")
            GoTo EndFunction

        End If
        Try
            dtsr = New IO.StreamReader(FileIn, System.Text.Encoding.Default)
            ReadFromOpenFile(dtsr)
            dtsr.Close()
        Catch ex As Exception
            ret.AddString(ex.Message)
        End Try
EndFunction:
        If ret.Count = 0 Then
            ret = Nothing
        Else
            ret.Name = "Fehler beim Lesen des Gitters für Isolinien bzw. -flächen"
        End If
        ReadFromFile = ret


    End Function
End Class
