' Builds a boundary polygon around a set of support points through the gKT library and then tests
' positions against it. IniByAnzSP sizes the buffers and AddStuetzpunkt fills mpy/mpx. Points are
' stored from index 0 for the determining polygon and from index 1 when bNatural is set, so
' bNatural must be set before the buffers are sized. BerechneUmring hands the support points and
' the polygon buffers mYUP/mXUP/mAnzUP to gKT. IsExSP, GetLageByKoord, GetByIndex and GetUmring
' then read those buffers. IniByUmringPunkte loads a known polygon straight into them instead.
Option Explicit On
Imports KoordtransLib

Public Class clsUmring
    ''' <summary>
    ''' Number of polygon points in mYUP/mXUP; DimUmring resets it to 0, and every query method
    ''' reads it.
    ''' </summary>
    Dim mAnzUP As Integer
    ''' <summary>
    ''' Number of support points added so far; in natural mode the last one sits at index mAnzP, not
    ''' mAnzP - 1.
    ''' </summary>
    Dim mAnzP As Integer
    Dim mYUP() As Double
    Dim mXUP() As Double
    Dim mpy() As Double
    Dim mpx() As Double
    ''' <summary>
    ''' Chooses the support point layout: False stores from index 0, True from index 1 with index 0
    ''' unused. Set it before IniByAnzSP, since DimFirst sizes the arrays from it.
    ''' </summary>
    Public bNatural As Boolean = False

    Public Sub IniByAnzSP(ByVal anzP As Integer)
        DimFirst(anzP)
    End Sub
    ''' <summary>
    ''' Sizes the buffers for rPunkte.Count points and copies each coordinate's Y and X in list
    ''' order.
    ''' </summary>
    Public Sub IniBySP(ByVal rPunkte As clsYXKoordinaten)
        Dim i As Integer
        Dim p As clsYXKoordinate
        IniByAnzSP(rPunkte.Count)
        For i = 0 To rPunkte.Count - 1
            p = rPunkte.Item(i)
            AddStuetzpunkt(p.Y, p.X)
        Next
    End Sub
    ''' <summary>
    ''' Same as IniBySP but takes clsYXKoordinate values from a SortedList, so the points arrive in
    ''' key order.
    ''' </summary>
    Public Sub IniBySPSorted(ByVal rPunkte As SortedList)
        Dim i As Integer
        Dim v As clsYXKoordinate
        IniByAnzSP(rPunkte.Count)
        For i = 0 To rPunkte.Count - 1
            v = rPunkte.GetByIndex(i)
            AddStuetzpunkt(v.Y, v.X)
        Next
    End Sub
    ''' <summary>
    ''' Loads an existing polygon directly, without support points, so the point-in-polygon queries
    ''' can run without a calculation.
    ''' </summary>
    Public Sub IniByUmringPunkte(ByVal rPunkte As clsYXKoordinaten)
        Dim i As Integer
        Dim p As clsYXKoordinate
        DimUmring(rPunkte.Count)
        For i = 0 To rPunkte.Count - 1
            p = rPunkte.Item(i)
            AddUmringPunkt(p.Y, p.X)
        Next
    End Sub
    ''' <summary>
    ''' Writes at mAnzP + 1 in natural mode so the first point lands at index 1; e.g. the third call
    ''' stores at index 3 there and at index 2 otherwise. Calling it more often than the count given
    ''' to IniByAnzSP runs past the array.
    ''' </summary>
    Public Sub AddStuetzpunkt(ByVal Y As Double, ByVal X As Double)
        Dim i As Integer
        If bNatural Then
            i = mAnzP + 1
        Else
            i = mAnzP
        End If
        mpy(i) = Y
        mpx(i) = X
        mAnzP = mAnzP + 1
    End Sub
    Private Sub AddUmringPunkt(ByVal Y As Double, ByVal X As Double)
        mYUP(mAnzUP) = Y
        mXUP(mAnzUP) = X
        mAnzUP = mAnzUP + 1
    End Sub

    ''' <summary>Berechnet den Umringpolygon aus den Stützpunkten
    ''' </summary>
    ''' <param name="bNatural">True: "natürlicher Umring", False: Bestimmender Umring</param>
    ''' <param name="minAuWi">Minimaler Winkel für natürlicher Umring</param>
    ''' <returns>Fehlercollection (Nothing wenn ok)</returns>
    Public Function BerechneUmring(ByVal bNatural As Boolean, ByVal minAuWi As Integer) As clsErrCol
        ' The parameter, not the field, picks the method here; the field alone decided at which
        ' index AddStuetzpunkt stored the points.
        If bNatural Then
            Return BerechneUmringNatural(minAuWi)
        Else
            Return BerechneUmring()
        End If
    End Function
    ''' <summary>Berechnet den bestimmenden Umringpolygon aus den Stützpunkten
    ''' </summary>
    ''' <returns>Fehlercollection (Nothing wenn ok)</returns>
    Public Function BerechneUmring() As clsErrCol
        Dim err As clsErrCol = Nothing
        Try
            ' Only the first element of each array is passed, with the support points starting at
            ' index 0; GetUmring later reads the polygon from mYUP/mXUP.
            gKT.UMRPOL(mAnzP, mpy(0), mpx(0), mAnzUP, mYUP(0), mXUP(0))
            ' The support points are released only after a call that did not throw, so another
            ' calculation needs them added again through IniByAnzSP and AddStuetzpunkt.
            mpy = Nothing
            mpx = Nothing
        Catch ex As Exception
            err = New clsErrCol(ex.Message)
        End Try
        Return err
    End Function
    ''' <summary>Berechnet den natürlichen Umringpolygon aus den Stützpunkten
    ''' </summary>
    ''' <param name="MinAuWi">Minimaler Winkel für natürlicher Umring</param>
    ''' <returns>Fehlercollection (Nothing wenn ok)</returns>
    Public Function BerechneUmringNatural(ByVal MinAuWi As Integer) As clsErrCol
        Dim ok As Integer
        Dim NNei As Integer
        Dim MaxAnzNei As Integer
        Dim func As Integer

        Dim indAktPas As Integer
        Dim indPas1 As Integer
        Dim indPas2 As Integer

        Dim MaxProzessOK As Integer
        Dim anzNei() As Integer
        Dim ptIdxNachbnNN() As Integer
        Dim aktRWNachb() As Integer
        Dim ptIdxPos() As Integer
        Dim aktRWPos() As Integer
        Dim DistNachbNN() As Double
        Dim RichWink() As Double
        Dim DistNachb() As Double

        Dim ii As Integer
        Dim idxAkt, idxNaechster As Integer
        Dim UmringAktiv As Boolean = False
        Dim AnzUP As Integer
        Dim err2 As clsErrCol
        Dim err As clsErrCol = Nothing

        ' The neighbour buffers allow four entries per support point, e.g. 10 points give indices
        ' 0 to 40; each buffer is handed to the library from index 1.
        MaxAnzNei = mAnzP * 4
        ReDim anzNei(0 To mAnzP)
        ReDim ptIdxNachbnNN(0 To MaxAnzNei)
        ReDim aktRWNachb(0 To MaxAnzNei)
        ReDim ptIdxPos(0 To MaxAnzNei)
        ReDim aktRWPos(0 To MaxAnzNei)
        ReDim DistNachbNN(0 To MaxAnzNei)
        ReDim RichWink(0 To MaxAnzNei)
        ReDim DistNachb(0 To MaxAnzNei)

        ' Nachbarn der Punkte feststellen
        err = New clsErrCol
        err.AddString("Punktfeld für NNEINPEIN")
        ' Feeds the points to NNEIPEIN one at a time: each call passes index ii with the whole
        ' coordinate and neighbour arrays from index 1, and NNei goes back in on every call.
        For ii = 1 To mAnzP
            err.AddString(mpy(ii) & " " & mpx(ii))
            Try
                gKT.NNEIPEIN(ii, mpy(1), mpx(1), anzNei(1), MaxAnzNei, NNei, _
                        ptIdxNachbnNN(1), aktRWNachb(1), ptIdxPos(1), aktRWPos(1), _
                        DistNachbNN(1), RichWink(1), DistNachb(1), MaxProzessOK, ok)
                ' A nonzero MaxProzessOK replaces the whole log with one message and returns at
                ' once, leaving mpy/mpx in place.
                If MaxProzessOK <> 0 Then
                    err = New clsErrCol("Fehler beim Aufruf von NNEIPEIN: " & MaxProzessOK.ToString)
                    GoTo L0
                End If
            Catch ex As Exception
                err = New clsErrCol("Systemfehler beim " & ii.ToString & " .Aufruf von NNEIPEIN: " & ex.Message)
                GoTo L0
            End Try
        Next
        Try
            ' Runs once over the collected neighbours, with MinAuWi as the angle limit.
            gKT.NNEIRAUS(NNei, ptIdxNachbnNN(1), aktRWNachb(1), ptIdxPos(1), aktRWPos(1), _
                        DistNachbNN(1), RichWink(1), DistNachb(1), MinAuWi, MaxProzessOK)
            If MaxProzessOK <> 0 Then
                err = New clsErrCol("Fehler beim Aufruf von NNEIRAUS: " & MaxProzessOK.ToString)
                GoTo L0
            End If
        Catch ex As Exception
            err = New clsErrCol("Systemfehler beim Aufruf von NNEIRAUS: " & ex.Message)
            GoTo L0
        End Try

        Try
            ' func is -1 only for this first NNEIUMRI call, whose indPas1 and indPas2 become the
            ' first two polygon points below.
            func = -1
            gKT.NNEIUMRI(NNei, ptIdxNachbnNN(1), aktRWNachb(1), ptIdxPos(1), aktRWPos(1), indAktPas, indPas1, indPas2, func, MaxProzessOK)
            If MaxProzessOK <> 0 Then
                err = New clsErrCol("Fehler beim Aufruf von NNEIUMRI: " & MaxProzessOK.ToString)
                GoTo L0
            End If

        Catch ex As Exception
            err = New clsErrCol("Systemfehler beim Aufruf von NNEIUMRI: " & ex.Message)
            GoTo L0
        End Try
        idxAkt = 0
        ' indPas1 and indPas2 index mpy/mpx directly, matching the one-based natural layout.
        mYUP(idxAkt) = mpy(indPas1)
        mXUP(idxAkt) = mpx(indPas1)
        err2 = New clsErrCol("indPas1: " & indPas1 & " (erster Punkt)", 0)
        err.Add(err2)
        idxAkt = idxAkt + 1
        mYUP(idxAkt) = mpy(indPas2)
        mXUP(idxAkt) = mpx(indPas2)
        err2 = New clsErrCol("indPas2: " & indPas2 & " (zweiter Punkt)", 0)
        err.Add(err2)
        ' Each further NNEIUMRI call appends its indPas2 as the next polygon point; the loop ends
        ' when func comes back as 1, which sets UmringAktiv, or on an error.
        Do
            Try
                gKT.NNEIUMRI(NNei, ptIdxNachbnNN(1), aktRWNachb(1), ptIdxPos(1), aktRWPos(1), indAktPas, indPas1, indPas2, func, MaxProzessOK)
                err2 = New clsErrCol("indPas1: " & indPas1 & " indPas2: " & indPas2, 0)
                err.Add(err2)
                If MaxProzessOK <> 0 Then
                    err = New clsErrCol("Fehler beim Aufruf von NNEIUMRI: " & MaxProzessOK.ToString & " beim Punkt mit dem Idx " & idxAkt)
                    GoTo L0
                End If

            Catch ex As Exception
                ' Unlike the checks above, an exception here is appended to the log rather than
                ' replacing it.
                err2 = New clsErrCol("Systemfehler beim " & (idxAkt + 1).ToString & " .Aufruf von NNEIUMRI: " & ex.Message)
                err.Add(err2)
                GoTo L0
            End Try
            err.AddString("Umringpunkte:")
            Try
                If func <> 1 Then
                    ' An index past 2 * anzP, the upper bound of mYUP, throws and is caught below.
                    idxAkt = idxAkt + 1
                    mYUP(idxAkt) = mpy(indPas2)
                    mXUP(idxAkt) = mpx(indPas2)
                Else
                    UmringAktiv = True
                    Exit Do
                End If
            Catch ex As Exception
                err2 = New clsErrCol("Systemfehler beim Speichern des " & (idxAkt + 1).ToString & " .PP (insgesamt " & mAnzP & " Punkte) : " & ex.Message)
                err.Add(err2)
                ' Steps back so that mAnzUP below counts only the points actually stored.
                idxAkt = idxAkt - 1
                Exit Do
            End Try
        Loop

        ' Set on both outcomes, so a failed trace still leaves its partial polygon readable
        ' through GetUmring.
        mAnzUP = idxAkt + 1
        If UmringAktiv Then
            err = Nothing
        Else
            ' Without a closed polygon the stored points are added to the log for diagnosis.
            For ii = 0 To mAnzUP - 1
                err.AddString(mYUP(ii) & " " & mXUP(ii))
            Next
        End If

        ' Reached only when the loop ends; the early error exits jump past this release to L0.
        mpy = Nothing
        mpx = Nothing
L0:
        Return err
    End Function
    ''' <summary>
    ''' Resets the support count and sizes mpy/mpx: anzP slots from 0 in the determining mode, anzP
    ''' + 1 in natural mode with index 0 unused; e.g. anzP = 5 gives 0..4 or 0..5.
    ''' </summary>
    Private Sub DimFirst(ByVal anzP As Integer)
        mAnzP = 0
        If Not bNatural Then
            ReDim mpy(0 To anzP - 1)
            ReDim mpx(0 To anzP - 1)
        Else
            ReDim mpy(0 To anzP)
            ReDim mpx(0 To anzP)
        End If
        DimUmring(anzP)
    End Sub
    Private Sub DimUmring(ByVal anzP As Integer)
        mAnzUP = 0
        ' The polygon buffers hold 2 * anzP + 1 points, e.g. 11 for 5 support points.
        ReDim mYUP(0 To anzP * 2)
        ReDim mXUP(0 To anzP * 2)
    End Sub
    ''' <summary>
    ''' Returns an empty string when UMRPIP reports no error and a nonzero inUmring; otherwise it
    ''' returns a message that begins with a space.
    ''' </summary>
    Public Function IsExSP(ByVal yPos As Double, ByVal xPos As Double) As String
        Dim inUmring As Integer
        Dim err As Integer = 0
        Dim ret As String = ""

        ' Tests against the polygon currently held in mYUP/mXUP, so BerechneUmring or
        ' IniByUmringPunkte must have run first.
        gKT.UMRPIP(yPos, xPos, mYUP(0), mXUP(0), mAnzUP, inUmring, err)
        If err <> 0 Then
            ret = " allgemeiner Fehler beim Aufruf der Funktion UMRPIP"
        ElseIf inUmring = 0 Then
            ret = " liegt ausserhalb des Stützpunktfeldes"
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns -1 on a library error, otherwise UMRPIP's inUmring as given, where 0 means outside
    ''' as in IsExSP.
    ''' </summary>
    Public Function GetLageByKoord(ByVal yPos As Double, ByVal xPos As Double) As Integer
        Dim inUmring As Integer
        Dim err As Integer = 0
        Dim ret As Integer = -1
        gKT.UMRPIP(yPos, xPos, mYUP(0), mXUP(0), mAnzUP, inUmring, err)
        If err <> 0 Then
            ret = -1
        Else
            ret = inUmring
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Expects idx from 0 to mAnzUP - 1 and does not check it.
    ''' </summary>
    Public Sub GetByIndex(ByVal idx As Integer, ByRef yp As Double, ByRef xp As Double)
        yp = mYUP(idx)
        xp = mXUP(idx)
    End Sub
    ''' <summary>
    ''' Copies the first mAnzUP points into new clsYXKoordinate objects, so changing the returned
    ''' list leaves this polygon untouched.
    ''' </summary>
    Public Function GetUmring() As clsYXKoordinaten
        Dim i As Integer
        Dim Start As Integer = 0
        Dim YXK As clsYXKoordinaten = New clsYXKoordinaten
        Dim UP As clsYXKoordinate
        For i = Start To mAnzUP + Start - 1
            UP = New clsYXKoordinate
            UP.Y = mYUP(i)
            UP.X = mXUP(i)
            YXK.Add(UP)
        Next
        Return YXK
    End Function
End Class
