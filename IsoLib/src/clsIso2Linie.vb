' Models one iso line as an ordered list of clsIso2Punkt sharing a single value H. The line grows
' from segments through AddLinie, or by merging another line through AddIsoLinie. Once the line
' has points, a new piece attaches only where one of its ends lies within 0.01 of the current
' first or last point, as tested by IsA, IsE and IsAE, and the shared point is not stored twice.
' GetNearestDist measures a point's distance to the polyline, and GetZentrumslinie returns its
' middle segment. GetTeillinienByMarkedPoints cuts the line into runs of marked points, closing
' each run at a polygon crossing.
Imports PelroRix.modFB712EngTools
Imports PelroRix

Public Class clsIso2Linie

    ' Klasse für eine Isolinie
    ' Hinzufügen weiterer Gitterpunkte 
    Private Const MP = 1 ' Pufferpuntke sind -1
    Private mH As Double ' Interpolierter Wert auf der Linie
    Private mColPunkte As ArrayList ' Alle Isopunkte
    Const M_NO = 0
    Const M_UP = 1
    Const M_DOWN = 2
    ''' <summary>
    ''' AddLinie sets this only from the first segment of an empty line.
    ''' </summary>
    Private mSteigung As Integer
    Private mUsed As Boolean
    Private mMarker As Integer
    Public Property Marker() As Integer
        Get
            Return mMarker
        End Get
        Set(ByVal value As Integer)
            mMarker = value
        End Set
    End Property
    Public Property Used() As Boolean
        Get
            Return mUsed
        End Get
        Set(ByVal value As Boolean)
            mUsed = value
        End Set
    End Property
    Public Property Steigung() As Integer
        Get
            Return mSteigung
        End Get
        Set(ByVal value As Integer)
            mSteigung = value
        End Set
    End Property
    Public Property H() As Double
        Get
            Return mH
        End Get
        Set(ByVal Value As Double)
            mH = Value
        End Set
    End Property

    ReadOnly Property AnzPunkte() As Long
        Get
            Return mColPunkte.Count
        End Get
    End Property

    ReadOnly Property Punkte() As ArrayList
        Get
            Return mColPunkte
        End Get
    End Property
    ''' <summary>
    ''' An index outside the list returns Nothing instead of throwing, so callers must check for
    ''' Nothing.
    ''' </summary>
    Default ReadOnly Property IsoPunkt(ByVal idx As Long) As clsIso2Punkt
        Get
            Try
                Return mColPunkte.Item(idx)
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Returns -1 when the other line is empty or none of its ends touches ours. Returns 0 when
    ''' this line was empty and has taken over all of the other's points and its H. Otherwise it
    ''' returns the IsAE code of the joint: 1 for our start, 2 for our end. Points are added as
    ''' clones, skipping the other line's shared end point, and the two H values are not compared.
    ''' </summary>
    Public Function AddIsoLinie(rIsoL As clsIso2Linie) As Long
        On Error GoTo Err
        If (rIsoL.AnzPunkte > 0) Then
            Dim YA As Double
            Dim XA As Double
            Dim YE As Double
            Dim XE As Double
            Dim i As Long
            If mColPunkte.Count > 0 Then
                YA = rIsoL.IsoPunkt(0).Y
                XA = rIsoL.IsoPunkt(0).X
                YE = rIsoL.IsoPunkt(rIsoL.AnzPunkte - 1).Y
                XE = rIsoL.IsoPunkt(rIsoL.AnzPunkte - 1).X
                AddIsoLinie = IsAE(YA, XA)
                If (AddIsoLinie > 0) Then
                    ' Inserting points 1 to n-1 one by one at index 0 reverses them, so the other
                    ' line's far end becomes our new start.
                    If (AddIsoLinie = 1) Then ' rückwärts anfügen
                        For i = 1 To rIsoL.AnzPunkte - 1
                            mColPunkte.Insert(0, rIsoL.IsoPunkt(i).Clone)
                        Next
                    Else ' Vorwärts anfügen
                        For i = 1 To rIsoL.AnzPunkte - 1
                            mColPunkte.Add(rIsoL.IsoPunkt(i).Clone)
                        Next
                    End If
                    Return AddIsoLinie
                End If
                ' Example: ours is (0,0)-(1,0) and the other is (2,0)-(1,0). Its start matches
                ' neither of our ends, but its end matches our end, so IsAE gives 2 and (2,0) is
                ' appended, walking back from index n-2.
                AddIsoLinie = IsAE(YE, XE)
                If (AddIsoLinie > 0) Then
                    If (AddIsoLinie = 1) Then ' vorwärts anfügen
                        For i = rIsoL.AnzPunkte - 2 To 0 Step -1
                            mColPunkte.Insert(0, rIsoL.IsoPunkt(i).Clone)
                        Next
                    Else ' rückwärts anfügen
                        For i = rIsoL.AnzPunkte - 2 To 0 Step -1
                            mColPunkte.Add(rIsoL.IsoPunkt(i).Clone)
                        Next
                    End If
                    Return AddIsoLinie
                End If
            Else
                mH = rIsoL.H
                For i = 0 To rIsoL.AnzPunkte - 1
                    mColPunkte.Add(rIsoL.IsoPunkt(i).Clone)
                Next i
                Return AddIsoLinie
            End If
        End If
Err:
        Return -1
    End Function
    ''' <summary>
    ''' On an empty line both points are stored and 0 is returned. Otherwise one endpoint of the
    ''' segment must touch the current start or end, and the other endpoint is inserted at the front
    ''' (1) or appended (2). A zero-length segment returns -1 and changes nothing. So does a segment
    ''' that touches nothing, or one whose far end would also touch the opposite end.
    ''' </summary>
    Public Function AddLinie(ya As Double, xa As Double, ye As Double, xe As Double, Steigung As Integer) As Long
        ' Gibt -1 zurück wenn Fehler
        ' Gibt 1 zurück wenn vorne angehängt
        ' Gibt 2 zurück wenn hinten angehängt
        ' Nichts hinzufügen wenn es bereits einen Endpunkt gibt
        Dim lRet As Long
        Dim RP As clsIso2Punkt
        If (ya = ye And xa = xe) Then Return -1
        If (mColPunkte.Count > 0) Then
            lRet = -1
            If (IsA(ya, xa)) Then
                If (IsE(ye, xe) = False) Then
                    RP = New clsIso2Punkt
                    With RP
                        .Y = ye
                        .X = xe
                    End With
                    mColPunkte.Insert(0, RP)
                    lRet = 1
                End If
            ElseIf (IsE(ya, xa)) Then
                If (IsA(ye, xe) = False) Then
                    RP = New clsIso2Punkt
                    With RP
                        .Y = ye
                        .X = xe
                    End With
                    mColPunkte.Add(RP)
                    lRet = 2
                End If
            ElseIf (IsA(ye, xe)) Then
                If (IsE(ya, xa) = False) Then
                    RP = New clsIso2Punkt
                    With RP
                        .Y = ya
                        .X = xa
                    End With
                    mColPunkte.Insert(0, RP)
                    lRet = 1
                End If
            ElseIf (IsE(ye, xe)) Then
                If (IsA(ya, xa) = False) Then
                    RP = New clsIso2Punkt
                    With RP
                        .Y = ya
                        .X = xa
                    End With
                    mColPunkte.Add(RP)
                    lRet = 2
                End If
            End If
        Else
            mSteigung = Steigung
            RP = New clsIso2Punkt
            With RP
                .Y = ya
                .X = xa
            End With
            mColPunkte.Add(RP)
            RP = New clsIso2Punkt
            With RP
                .Y = ye
                .X = xe
            End With
            mColPunkte.Add(RP)
        End If
        Return lRet
    End Function
    ''' <summary>
    ''' True when (Y,X) lies within a Euclidean distance of 0.01 of the last point, and false on an
    ''' empty line. IsA does the same for the first point.
    ''' </summary>
    Private Function IsE(Y As Double, X As Double) As Long
        Dim r As Boolean
        If (mColPunkte.Count > 0) Then
            Dim rPE As clsIso2Punkt
            rPE = mColPunkte(mColPunkte.Count - 1)
            If (Math.Sqrt((rPE.Y - Y) * (rPE.Y - Y) + (rPE.X - X) * (rPE.X - X)) < 0.01) Then
                r = True
            End If
        End If
        Return r
    End Function
    Private Function IsA(Y As Double, X As Double) As Long
        Dim r As Boolean
        If (mColPunkte.Count > 0) Then
            Dim rPA As clsIso2Punkt
            rPA = mColPunkte(0)
            If (Math.Sqrt((rPA.Y - Y) * (rPA.Y - Y) + (rPA.X - X) * (rPA.X - X)) < 0.01) Then
                r = True
            End If
        End If
        Return r
    End Function
    ''' <summary>
    ''' The start is tested before the end, so on a one-point line a match returns 1. An empty line,
    ''' no match or an error all end in -1.
    ''' </summary>
    Private Function IsAE(Y As Double, X As Double) As Long
        ' Gibt 1 zurück wenn Anfangspunkt
        ' Gibt 2 zurück wenn Endpunkt
        ' gibt -1 zurück
        On Error GoTo Err
        If (mColPunkte.Count > 0) Then
            Dim rPA As clsIso2Punkt
            rPA = mColPunkte(0)
            If (Math.Sqrt((rPA.Y - Y) * (rPA.Y - Y) + (rPA.X - X) * (rPA.X - X)) < 0.01) Then
                Return 1
            End If
            Dim rPE As clsIso2Punkt
            rPE = mColPunkte(mColPunkte.Count - 1)
            If (Math.Sqrt((rPE.Y - Y) * (rPE.Y - Y) + (rPE.X - X) * (rPE.X - X)) < 0.01) Then
                Return 2
            End If
        End If
Err:
        Return -1
    End Function

    ''' <summary>
    ''' Returns the segment from point Int(Count/2)-1 to the next point through the ByRef arguments,
    ''' and always returns 0. Example: 5 points and 4 points both give the segment from index 1 to
    ''' 2. Fewer than two points give an invalid index.
    ''' </summary>
    Function GetZentrumslinie(ByRef ya As Double, ByRef xa As Double, ByRef ye As Double, ByRef xe As Double) As Long
        Dim i As Long
        i = Int(mColPunkte.Count / 2) - 1
        Dim rP As clsIso2Punkt
        rP = CType(mColPunkte(i), clsIso2Punkt)
        ya = rP.Y
        xa = rP.X

        rP = CType(mColPunkte(i + 1), clsIso2Punkt)
        ye = rP.Y
        xe = rP.X
        Return 0
    End Function
    Sub New()
        mMarker = M_NO
        mColPunkte = New ArrayList()
    End Sub
    ''' <summary>
    ''' Returns the smallest of StreckeNearAll and each segment's distance to (yPos,xPos), so
    ''' callers can pass a running minimum across several lines. With fewer than two points, the
    ''' input comes back unchanged.
    ''' </summary>
    Function GetNearestDist(ByVal yPos As Double, ByVal xPos As Double, ByVal StreckeNearAll As Double) As Double
        Dim i As Long
        Dim rPen As clsIso2Punkt = Nothing
        Dim rPan As clsIso2Punkt = Nothing
        Dim Hf As Double, A As Double, AN As Double, B As Double, C As Double
        For i = 0 To mColPunkte.Count - 2
            rPan = mColPunkte(i)
            rPen = mColPunkte(i + 1)
            B = Math.Sqrt((rPen.Y - rPan.Y) * (rPen.Y - rPan.Y) + (rPen.X - rPan.X) * (rPen.X - rPan.X))
            A = Math.Sqrt((rPen.Y - yPos) * (rPen.Y - yPos) + (rPen.X - xPos) * (rPen.X - xPos))
            C = Math.Sqrt((rPan.Y - yPos) * (rPan.Y - yPos) + (rPan.X - xPos) * (rPan.X - xPos))
            ' When the point is closer to both segment ends than the segment is long,
            ' GetHFusspunkt supplies the distance; otherwise the nearer end is used. Example:
            ' segment (0,0)-(10,0) and point (12,1) give A≈2.24 and C≈12.04, so Hf=2.24.
            If (A < B And C < B) Then
                Hf = GetHFusspunkt(rPan.Y, rPan.X, rPen.Y, rPen.X, yPos, xPos)
            Else
                Hf = A
                If C < A Then Hf = C
            End If
            If Hf < StreckeNearAll Then StreckeNearAll = Hf
        Next
        GetNearestDist = StreckeNearAll
    End Function

    ''' <summary>
    ''' Walks forward from index i. A marked-to-unmarked step closes the current run with its
    ''' polygon crossing and restarts at the unmarked point through GoTo NextLinie. An
    ''' unmarked-to-marked step opens a new run starting with the crossing, and two unmarked points
    ''' simply restart. A crossing is only added when GetCrossByLine returns 0. Returns Nothing when
    ''' no run results.
    ''' </summary>
    Public Function GetTeillinienByMarkedPoints(IdMarkerIn As Integer, ByVal rPolygon As clsYXKoordinaten) As ArrayList
        ' Allgmeine Hilfsvariablen
        Dim i As Integer
        Dim j As Integer
        ' Hilfsvariablen für die Punkte - Zwischenpunkte der Isolinienschnitte
        Dim ZPY As Double
        Dim ZPX As Double
        Dim r As New ArrayList
        Dim rL As clsIso2Linie
        Dim rP1 As clsIso2Punkt
        Dim rP2 As clsIso2Punkt
        Dim rPZ As clsIso2Punkt
        i = 0
        r = New ArrayList
        If (Me.mColPunkte.Count >= 2) Then
NextLinie:
            Do
                rL = Nothing
                If i < mColPunkte.Count - 1 Then
                    rP1 = CType(mColPunkte(i), clsIso2Punkt)
                    Dim r1 As Boolean
                    If (rP1.Marker = IdMarkerIn) Then
                        r1 = True
                        rL = New clsIso2Linie
                        rL.H = Me.H
                        rL.Punkte.Add(rP1)
                    Else
                        r1 = False

                    End If
                    For j = i + 1 To mColPunkte.Count - 1
                        rP2 = CType(mColPunkte(j), clsIso2Punkt)
                        Dim r2 As Boolean
                        If (rP2.Marker = IdMarkerIn) Then
                            r2 = True
                        Else
                            r2 = False
                        End If
                        If r1 And r2 Then ' immer anfügen
                            rL.Punkte.Add(rP2)
                            rP1 = rP2
                        ElseIf r1 And Not r2 Then ' Schnittfeld anfügen und dann beenden
                            If rPolygon.GetCrossByLine(rP1.Y, rP1.X, rP2.Y, rP2.X, ZPY, ZPX) = 0 Then

                                rPZ = New clsIso2Punkt
                                rPZ.Y = ZPY
                                rPZ.X = ZPX
                                rL.Punkte.Add(rPZ)
                                ' A run opened at a crossing is already in r, so Contains keeps it
                                ' from being added twice.
                                If Not r.Contains(rL) Then r.Add(rL)
                            End If
                            i = j
                            GoTo NextLinie
                        ElseIf Not r1 And r2 Then ' Schnittpunkt anfügen und weiter
                            rL = New clsIso2Linie

                            rL.H = Me.H
                            If rPolygon.GetCrossByLine(rP1.Y, rP1.X, rP2.Y, rP2.X, ZPY, ZPX) = 0 Then
                                rPZ = New clsIso2Punkt
                                rPZ.Y = ZPY
                                rPZ.X = ZPX
                                rL.Punkte.Add(rPZ)
                                rL.Punkte.Add(rP2)
                                r.Add(rL)
                            End If
                            rP1 = rP2
                            r1 = True
                        Else ' Ende erreicht
                            i = j
                            GoTo NextLinie
                        End If
                    Next
                    ' Example: markers no, yes, yes, no, no yield one run: crossing(P0,P1), P1,
                    ' P2, crossing(P2,P3). A run still open at the last point is kept here if it
                    ' has at least two points.
                    If rL.mColPunkte.Count > 1 AndAlso Not r.Contains(rL) Then r.Add(rL)
                End If
                Exit Do
            Loop
        End If
        If r.Count = 0 Then r = Nothing
        GetTeillinienByMarkedPoints = r
    End Function

End Class
