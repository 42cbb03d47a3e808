' Holds a polygon as a list of clsYXKoordinate points (Y, then X), loads and saves it as
' whitespace-separated text and answers distance and crossing queries against its edges. Points
' are appended in file order, and the queries treat the list as a closed ring. Each loader returns
' Nothing on success or a clsErrCol of messages; only ReadFromFile passes the pairs through
' DHDNGK_ETRSUTM before storing them. Line geometry comes from modFB712EngTools.
Imports System.IO
Imports KoordtransLib

Public Class clsYXKoordinaten
    Inherits ArrayList

    ''' <summary>
    ''' One point per line: the first two space-separated tokens are Y and X, and further tokens are
    ''' ignored. Lines with fewer than two tokens, blank lines included, add a message with their
    ''' 1-based number. Points are appended to whatever the list already holds.
    ''' </summary>
    Public Function ReadFromFile(ByVal Filename As String) As clsErrCol

        Dim pF As Integer
        Dim i As Integer = 0
        Dim pAL As ArrayList
        Dim hy As Double
        Dim hx As Double
        Dim pY, pX As Double
        Dim pYXKoor As clsYXKoordinate

        ReadFromFile = New clsErrCol
        If Not File.Exists(Filename) Then
            ReadFromFile.AddString("Polygondatei " & Filename & " nicht gefunden")
        Else
            Try
                ' A failed open records its message and jumps to the common close, whose error is
                ' ignored because nothing is open.
                pF = FreeFile()
                FileOpen(pF, Filename, OpenMode.Input, OpenAccess.Read)
            Catch ex As Exception
                ReadFromFile.AddString("Fehler beim Öffnen: " & ex.Message)
                GoTo nureinmalfinallyohneEndeWennFown
            End Try
            Try
            Do While Not EOF(pF)
                i += 1
                ' The counter advances on every line read, so message numbers match the file.
                pAL = TokensToArrayListD(Trim(LineInput(pF)), " ")
                If pAL.Count > 1 Then
                    pYXKoor = New clsYXKoordinate
                    ' A token that is not a number throws out of the method; the file is closed
                    ' before.
                    pY = CDbl(ChangePunktToKomma(CStr(pAL.Item(0))))
                    pX = CDbl(ChangePunktToKomma(CStr(pAL.Item(1))))
                    ' The results written into hy and hx are stored, with 32 as the fixed fifth
                    ' argument, not the pair as read.
                    DHDNGK_ETRSUTM(pY, pX, hy, hx, 32, Nothing)
                    pYXKoor.Y = hy
                    pYXKoor.X = hx
                    Me.Add(pYXKoor)
                Else
                    ReadFromFile.AddString("Zeile " & i & ":Koordinaten nicht vollständig")
                End If
            Loop
            Catch
                FileClose(pF)
                Throw
            End Try
        End If
' Reached after a normal end, a missing file or a failed open; an error from FileClose is ignored
' on these paths.
nureinmalfinallyohneEndeWennFown:
        Try
            FileClose(pF)
        Catch

        End Try

        ' An empty collection becomes Nothing, so callers test the result for Nothing to detect
        ' success.
        If ReadFromFile.Count = 0 Then
            ReadFromFile = Nothing
        End If

    End Function

    ''' <summary>
    ''' Same as ReadFromFile, but the coordinates are stored exactly as parsed, without conversion.
    ''' </summary>
    Public Function ReadFromFileOri(ByVal Filename As String) As clsErrCol

        Dim pF As Integer
        Dim i As Integer = 0
        Dim pAL As ArrayList
        Dim pY, pX As Double
        Dim pYXKoor As clsYXKoordinate

        ReadFromFileOri = New clsErrCol
        If Not File.Exists(Filename) Then
            ReadFromFileOri.AddString("Polygondatei " & Filename & " nicht gefunden")
        Else
            Try
                pF = FreeFile()
                FileOpen(pF, Filename, OpenMode.Input, OpenAccess.Read)
            Catch ex As Exception
                ReadFromFileOri.AddString("Fehler beim Öffnen: " & ex.Message)
                GoTo nureinmalfinallyohneEndeWennFown
            End Try
            Try
            Do While Not EOF(pF)
                i += 1
                pAL = TokensToArrayListD(Trim(LineInput(pF)), " ")
                If pAL.Count > 1 Then
                    pYXKoor = New clsYXKoordinate
                    pY = CDbl(ChangePunktToKomma(CStr(pAL.Item(0))))
                    pX = CDbl(ChangePunktToKomma(CStr(pAL.Item(1))))
                    pYXKoor.Y = pY
                    pYXKoor.X = pX
                    Me.Add(pYXKoor)
                Else
                    ReadFromFileOri.AddString("Zeile " & i & ":Koordinaten nicht vollständig")
                End If
            Loop
            Catch
                FileClose(pF)
                Throw
            End Try
        End If
nureinmalfinallyohneEndeWennFown:
        Try
            FileClose(pF)
        Catch

        End Try

        If ReadFromFileOri.Count = 0 Then
            ReadFromFileOri = Nothing
        End If

    End Function

    ''' <summary>
    ''' Behaves like ReadFromFileOri: pairs are stored as parsed, with the same messages and the
    ''' same Nothing-on-success result.
    ''' </summary>
    Public Function ReadUTMFromFile(ByVal Filename As String) As clsErrCol

        Dim pF As Integer
        Dim i As Integer = 0
        Dim pAL As ArrayList
        Dim pY, pX As Double
        Dim pYXKoor As clsYXKoordinate

        ReadUTMFromFile = New clsErrCol
        If Not File.Exists(Filename) Then
            ReadUTMFromFile.AddString("Polygondatei " & Filename & " nicht gefunden")
        Else
            Try
                pF = FreeFile()
                FileOpen(pF, Filename, OpenMode.Input, OpenAccess.Read)
            Catch ex As Exception
                ReadUTMFromFile.AddString("Fehler beim Öffnen: " & ex.Message)
                GoTo nureinmalfinallyohneEndeWennFown
            End Try
            Try
            Do While Not EOF(pF)
                i += 1
                pAL = TokensToArrayListD(Trim(LineInput(pF)), " ")
                If pAL.Count > 1 Then
                    pYXKoor = New clsYXKoordinate
                    pY = CDbl(ChangePunktToKomma(CStr(pAL.Item(0))))
                    pX = CDbl(ChangePunktToKomma(CStr(pAL.Item(1))))
                    pYXKoor.Y = pY
                    pYXKoor.X = pX
                    Me.Add(pYXKoor)
                Else
                    ReadUTMFromFile.AddString("Zeile " & i & ":Koordinaten nicht vollständig")
                End If
            Loop
            Catch
                FileClose(pF)
                Throw
            End Try
        End If
nureinmalfinallyohneEndeWennFown:
        Try
            FileClose(pF)
        Catch

        End Try

        If ReadUTMFromFile.Count = 0 Then
            ReadUTMFromFile = Nothing
        End If

    End Function

    ''' <summary>
    ''' Splits a line into point name, Y, X and optional H and K, with commas turned to points by
    ''' ChangeKommaToPunkt. The expected count is 5 if hk comes in non-Nothing, else 4 if hh does,
    ''' else 3. Example: three tokens with hh passed as "" give "nur 3 anstatt 4". With two tokens
    ''' or fewer, the outputs are left unchanged.
    ''' </summary>
    Private Function LiesPunktInfo(ByVal zeile As String, ByRef hp As String, ByRef hy As String, ByRef hx As String, Optional ByRef hh As String = Nothing, Optional ByRef hk As String = Nothing) As clsErrCol

        Dim pAL As ArrayList
        Dim ez As Long
        Dim p As Integer

        LiesPunktInfo = Nothing
        p = 5
        If hk Is Nothing Then
            p -= 1
            If hh Is Nothing Then p -= 1
        End If

        Try
            ez = 0
            pAL = modFB712EngTools.TokensToArrayListD(zeile, " ")
            ez = pAL.Count
            If ez > 2 Then
                hp = CStr(pAL.Item(0))
                hy = ChangeKommaToPunkt(CStr(pAL.Item(1)))
                hx = ChangeKommaToPunkt(CStr(pAL.Item(2)))
                If ez > 3 Then
                    hh = ChangeKommaToPunkt(CStr(pAL.Item(3)))
                    If ez > 4 Then
                        hk = ChangeKommaToPunkt(CStr(pAL.Item(4)))
                    End If
                End If
            End If
            If ez < p Then
                LiesPunktInfo = New clsErrCol("nur " & ez & " anstatt " & p & " Informationen vorhanden")
            End If
        Catch ex As Exception
            LiesPunktInfo = New clsErrCol("Allgemeiner Fehler: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' If the point is nearer to both ends than the segment is long, GetHFusspunkt gives the
    ''' result; otherwise the nearer end distance does. Example: segment (0,0)-(10,0) and point
    ''' (12,1) give 2.24 to b and 12.04 to a, so the result is 2.24.
    ''' </summary>
    Private Function GetDistanzToStrecke(ByVal yi As Double, ByVal xi As Double, ByVal ya As Double, ByVal xa As Double, ByVal yb As Double, ByVal xb As Double) As Double

        Dim pDistAll As Double
        Dim pDistPi As Double
        Dim pDistPa As Double

        pDistAll = Math.Sqrt((yb - ya) * (yb - ya) + (xb - xa) * (xb - xa))

        pDistPi = Math.Sqrt((yb - yi) * (yb - yi) + (xb - xi) * (xb - xi))
        pDistPa = Math.Sqrt((ya - yi) * (ya - yi) + (xa - xi) * (xa - xi))

        If pDistPi < pDistAll And pDistPa < pDistAll Then
            GetDistanzToStrecke = modFB712EngTools.GetHFusspunkt(ya, xa, yb, xb, yi, xi)

        Else
            GetDistanzToStrecke = pDistPi
            If pDistPa < pDistPi Then
                GetDistanzToStrecke = pDistPa
            End If
        End If


    End Function

    ''' <summary>
    ''' Returns 0 at the first edge, in list order, for which Geradenschnitt sets pCross to 1, and
    ''' leaves that call's point in ys/xs. Otherwise it returns -1, and ys/xs hold the last call's
    ''' output. With fewer than three points nothing is tested.
    ''' </summary>
    Public Function GetCrossByLine(ByVal ya As Double, ByVal xa As Double, ByVal ye As Double, ByVal xe As Double, ByRef ys As Double, ByRef xs As Double) As Integer

        Dim pFirst As clsYXKoordinate = Nothing
        Dim pSec As clsYXKoordinate = Nothing
        Dim pCross As Integer
        Dim pState As Integer

        GetCrossByLine = -1
        If Me.Count >= 2 Then
            pFirst = CType(Me.Item(0), clsYXKoordinate)
            pSec = CType(Me.Item(1), clsYXKoordinate)
            If Me.Count >= 3 Then
                modFB712EngTools.Geradenschnitt(ya, xa, ye, xe, pFirst.Y, pFirst.X, pSec.Y, pSec.X, ys, xs, pCross, pState)
                If pCross = 1 Then
                    Return 0
                End If
                pFirst = pSec
                For i As Long = 2 To Me.Count - 1
                    pSec = CType(Me.Item(CInt(i)), clsYXKoordinate)
                    modFB712EngTools.Geradenschnitt(ya, xa, ye, xe, pFirst.Y, pFirst.X, pSec.Y, pSec.X, ys, xs, pCross, pState)
                    If pCross = 1 Then
                        Return 0
                    Else

                        pFirst = pSec
                    End If
                Next
                pSec = CType(Me.Item(0), clsYXKoordinate)
                ' The closing edge is tested only when the last and first points differ by more
                ' than 0.001, so a ring stored with a repeated start point is not checked twice.
                If Math.Sqrt((pSec.Y - pFirst.Y) * (pSec.Y - pFirst.Y) + (pSec.X - pFirst.X) * (pSec.X - pFirst.X)) > 0.001 Then
                    modFB712EngTools.Geradenschnitt(ya, xa, ye, xe, pFirst.Y, pFirst.X, pSec.Y, pSec.X, ys, xs, pCross, pState)
                    If pCross = 1 Then
                        Return 0
                    End If
                End If

            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the smallest distance from the position to any edge, the closing edge included, and
    ''' puts that edge's endpoints in the ByRef arguments; on ties the earlier edge is kept. With
    ''' fewer than two points, it returns 0 and both points are Nothing.
    ''' </summary>
    Public Function GetPolyPunktVerbWithNearestDist(ByVal yPos As Double, ByVal xPos As Double, ByRef rPunktFirst As clsYXKoordinate, ByRef rPunktSec As clsYXKoordinate) As Double

        Dim pFirst As clsYXKoordinate = Nothing
        Dim pSec As clsYXKoordinate = Nothing
        Dim pDistSec As Double   ' Distanzwert zum zweiten Punkt
        Dim pDistance As Double  'kleinste Distanz

        rPunktFirst = Nothing
        rPunktSec = Nothing

        If Me.Count >= 2 Then
            pFirst = CType(Me.Item(0), clsYXKoordinate)
            pSec = CType(Me.Item(1), clsYXKoordinate)
            pDistance = GetDistanzToStrecke(yPos, xPos, pFirst.Y, pFirst.X, pSec.Y, pSec.X)
            rPunktFirst = pFirst
            rPunktSec = pSec
            If Me.Count >= 3 Then
                pFirst = pSec
                For i As Long = 2 To Me.Count - 1
                    pSec = CType(Me.Item(CInt(i)), clsYXKoordinate)
                    pDistSec = GetDistanzToStrecke(yPos, xPos, pFirst.Y, pFirst.X, pSec.Y, pSec.X)
                    If pDistSec < pDistance Then
                        pDistance = pDistSec
                        rPunktFirst = pFirst
                        rPunktSec = pSec
                    End If
                    pFirst = pSec
                Next
                ' letzter Punkt zu erstem Punkt 
                pSec = CType(Me.Item(0), clsYXKoordinate)
                If Math.Sqrt((pSec.Y - pFirst.Y) * (pSec.Y - pFirst.Y) + (pSec.X - pFirst.X) * (pSec.X - pFirst.X)) > 0.001 Then
                    pDistSec = GetDistanzToStrecke(yPos, xPos, pFirst.Y, pFirst.X, pSec.Y, pSec.X)
                    If pDistSec < pDistance Then
                        pDistance = pDistSec
                        rPunktFirst = pFirst
                        rPunktSec = pSec
                    End If
                End If

            End If
        End If

        Return pDistance

    End Function

    ''' <summary>
    ''' Overwrites the file with one "Y X" line per point, formatted by Format2 when strFormat is
    ''' not empty and by default conversion otherwise. It returns 0 on success and -1 after any
    ''' error, closing the file in both cases.
    ''' </summary>
    Public Function SaveFileAs(ByVal Filename As String, ByVal strFormat As String) As Integer

        Dim pF As Integer = FreeFile()

        On Error GoTo errhandler
        FileOpen(pF, Filename, OpenMode.Output, OpenAccess.Write)
        On Error GoTo errhandler

        For i As Long = 0 To Me.Count - 1
            Dim pKoor As clsYXKoordinate = CType(Me.Item(CInt(i)), clsYXKoordinate)
            If strFormat <> "" Then
                PrintLine(pF, Format2(pKoor.Y, strFormat) & " " & Format2(pKoor.X, strFormat))
            Else
                PrintLine(pF, (pKoor.Y) & " " & (pKoor.X))
            End If

        Next

        FileClose(pF)
        Exit Function
errhandler:
        FileClose(pF)
        SaveFileAs = -1
    End Function

End Class
''' <summary>
''' One point; the parameterless constructor leaves Y and X at 0.
''' </summary>
Public Class clsYXKoordinate

    Private mY As Double
    Private mX As Double

    Public Property Y() As Double
        Get
            Return mY

        End Get
        Set(ByVal Value As Double)
            mY = Value

        End Set

    End Property

    Public Property X() As Double
        Get
            Return mX
        End Get

        Set(ByVal Value As Double)
            mX = Value

        End Set

    End Property

    Public Sub New(ByVal yn As Double, ByVal xn As Double)

        mY = yn
        mX = xn

    End Sub

    Public Sub New()

    End Sub

End Class
