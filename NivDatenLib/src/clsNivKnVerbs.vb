''' <summary>
''' Holds one node's connections in ascending RichtSort order and inserts each new connection where
''' that order is kept. AddKnVerb handles a new connection whose direction exactly equals an
''' existing one's: toward another node it goes after the existing entry, toward the same node it
''' goes before or after it by comparing the departing directions of both sections and receives a
''' RichtSort 0.01 away. AddKnVerbDop instead puts a connection directly beside the existing one to
''' the same target.
''' </summary>
Public Class clsNivKnVerbs
    Inherits ArrayList

    ''' <summary>
    ''' Returns 0 unless an existing connection has the same direction and the same target, in which
    ''' case -1 or +1 means placed before or after it. The lookup compares the new RichtSort with
    ''' stored RichtKnoten values for exact equality.
    ''' </summary>
    Public Function AddKnVerb(ByVal rVerbNeu As clsNivKnVerb) As Integer
        Dim Idx As Integer
        Dim wert As Double
        Dim i As Integer
        Dim rVerb As clsNivKnVerb
        AddKnVerb = 0
        Dim rVerbFound As clsNivKnVerb = Nothing
        wert = rVerbNeu.RichtSort
        rVerbFound = FindVerbByRichtKn(wert, Idx)
        If Idx >= 0 Then
            If rVerbFound.PKZZiel = rVerbNeu.PKZZiel Then
                Dim ErgRS, R, Rneu, Rvorh As Double
                Dim insertbefore, insertbefore2 As Boolean
                insertbefore = False
                insertbefore2 = False
                'insertbefore2 -> eindeutige Richtung zwischen zwei Linien
                'Gabelung:  insertbefore = True = Linie A - C - B
                '                        = False = Linie A - B - C
                rVerb = CType(Me(Idx), clsNivKnVerb)
                Rvorh = rVerb.RichtKnoten
                R = rVerb.RichtStrecke
                Rneu = rVerbNeu.RichtStrecke
                ErgRS = R - Rvorh
                If ErgRS < 0.0 Then
                    ErgRS += 360.0
                End If
                ' The Boolean flags record whether each section leaves on the far half-turn, 180
                ' to 360 above the chord; chord 90 and first leg 100 give 10, so False.
                If ErgRS < 180.0 Then
                    insertbefore = 0
                Else
                    insertbefore = 1
                End If
                ErgRS = Rneu - Rvorh
                If ErgRS < 0.0 Then
                    ErgRS += 360.0
                End If
                If ErgRS < 180.0 Then
                    insertbefore2 = 0
                Else
                    insertbefore2 = 1
                End If
                ' On the same side the nearer-by-wrap comparison decides: R 100 and Rneu 120
                ' differ by 20 < 180 with Rneu larger, so +1 and a RichtSort of 90.01 right after
                ' a chord of 90.
                If insertbefore2 = insertbefore Then
                    If R > Rneu Then
                        If R - Rneu < 180.0 Then
                            AddKnVerb = -1
                        Else
                            AddKnVerb = 1
                        End If
                    Else
                        If Rneu - R < 180.0 Then
                            AddKnVerb = 1
                        Else
                            AddKnVerb = -1
                        End If
                    End If
                Else
                    If insertbefore Then
                        AddKnVerb = 1
                    Else
                        AddKnVerb = -1
                    End If
                End If
                ' A -1 result on a key below 0.01 wraps close to 360, e.g. Rvorh 0.005 gives
                ' 359.995, which the following scan places before the first larger key or at the
                ' end.
                wert = Rvorh + AddKnVerb * 0.01
                If wert < 0.0 Then
                    wert += 360.0
                End If
                rVerbNeu.RichtSort = wert
                If AddKnVerb = 1 Then
                    If Idx = Me.Count - 1 Then
                        Me.Add(rVerbNeu)
                    Else
                        Me.Insert(Idx + 1, rVerbNeu)
                    End If
                ElseIf wert > Rvorh Then
                    Idx = Me.Count
                    For i = 0 To Me.Count - 1
                        If wert < CType(Me(i), clsNivKnVerb).RichtSort Then
                            Idx = i
                            Exit For
                        End If
                    Next i
                    Me.Insert(Idx, rVerbNeu)
                Else
                    Me.Insert(Idx, rVerbNeu)
                End If
            Else 'Pkz nicht identisch
                Idx = -1
                ' Another target at the same direction: the scan uses direction + 0.01, so the new
                ' entry lands after every entry whose key is within 0.01 above, while its own
                ' RichtSort stays unchanged.
                wert += 0.01
                For i = 0 To Me.Count - 1
                    rVerb = CType(Me(i), clsNivKnVerb)
                    If wert < rVerb.RichtSort Then
                        Idx = i
                        Me.Insert(i, rVerbNeu)
                        Exit For
                    End If
                Next i
                If Idx = -1 Then
                    Me.Add(rVerbNeu)
                End If
            End If 'richtung gefunden pkznummer identisch
        Else
            'Richtung nicht gefunden
            If Me.Count = 0 Then
                Me.Add(rVerbNeu)
            Else
                Idx = -1
                For i = 0 To Me.Count - 1
                    rVerb = CType(Me(i), clsNivKnVerb)
                    If wert < rVerb.RichtSort Then
                        Idx = i
                        Me.Insert(i, rVerbNeu)
                        Exit For
                    End If
                Next i
                If Idx = -1 Then
                    Me.Add(rVerbNeu)
                End If
            End If
        End If 'Richtung gefunden
    End Function

    ''' <summary>
    ''' Inserts before the first connection to the same target when DopNeu is -1, otherwise right
    ''' after it, and returns the resulting index; returns -1 and adds nothing when no connection
    ''' leads to that target.
    ''' </summary>
    Public Function AddKnVerbDop(ByVal rVerbNeu As clsNivKnVerb, _
                                 ByVal DopNeu As Integer) As Integer
        Dim Idx As Integer
        Dim IdxPos As Integer = -1
        Idx = FindVerbByPKZZiel(rVerbNeu.PKZZiel)
        If Idx >= 0 Then
            If DopNeu = -1 Then
                Me.Insert(Idx, rVerbNeu)
                IdxPos = Idx
            Else
                IdxPos = Idx + 1
                If Idx = Me.Count - 1 Then
                    Me.Add(rVerbNeu)
                Else
                    Me.Insert(Idx + 1, rVerbNeu)
                End If
            End If
        End If
        AddKnVerbDop = IdxPos
    End Function

    Private Function FindVerbByPKZZiel(ByVal PKZZiel As String) As Integer
        Dim i As Integer
        Dim IdxFound As Integer = -1
        For i = 0 To Me.Count - 1
            If CType(Me(i), clsNivKnVerb).PKZZiel = PKZZiel Then
                IdxFound = i
                Exit For
            End If
        Next i
        FindVerbByPKZZiel = IdxFound
    End Function

    ''' <summary>
    ''' Index-only lookup by exact RichtKnoten match, -1 if none; the overload below also returns
    ''' the entry.
    ''' </summary>
    Private Function FindVerbByRichtKn(ByVal wert As Double) _
                As Integer
        Dim i As Integer
        Dim IdxFound As Integer = -1
        For i = 0 To Me.Count - 1
            If CType(Me(i), clsNivKnVerb).RichtKnoten = wert Then
                IdxFound = i
                Exit For
            End If
        Next i
        FindVerbByRichtKn = IdxFound
    End Function

    Private Function FindVerbByRichtKn(ByVal wert As Double, _
                                       ByRef IdxFound As Integer) As clsNivKnVerb
        Dim i As Integer
        Dim rv As clsNivKnVerb
        IdxFound = -1
        For i = 0 To Me.Count - 1
            rv = CType(Me(i), clsNivKnVerb)
            If rv.RichtKnoten = wert Then
                IdxFound = i
                FindVerbByRichtKn = rv
                Exit Function
            End If
        Next i
        FindVerbByRichtKn = Nothing
    End Function

End Class
