' Models one node of a point network together with the connections leaving it, kept in a list
' ordered by direction so that index order is angular order. AddVerbNeu measures a new
' connection's directions with GetRichtung from the imported module and lets that list choose its
' position. GetKnMinWinkelNix, GetKnMinWinkel2 and GetKnMinWinkelUhr2 walk that ordering with
' wrap-around from one connection to the nearest one flagged Akt, reporting through Uhrzeiger
' whether it lies toward higher indices.
Imports PelroRix.modFB712EngTools

Public Class clsNIVKnoten
    ''' <summary>
    ''' Point giving this node its coordinates (YM, XM) and its PKZ; PKZ and AddVerbNeu dereference
    ''' it, so it has to be assigned before either is used.
    ''' </summary>
    Private mPI As clsLINIVPunkt
    Private mPunktVerb As clsPunktVerb
    ''' <summary>
    ''' Created with the node and ordered ascending by RichtSort; the neighbour searches treat the
    ''' next higher index as the next larger direction and wrap from the last index to 0.
    ''' </summary>
    Private mVerb As New clsNivKnVerbs
    Private mUsed As Boolean

#Region "Properties"
    Public Property Used() As Boolean
        Get
            Return mUsed
        End Get
        Set(ByVal value As Boolean)
            mUsed = value
        End Set
    End Property

    Public Property pPunkt() As clsLINIVPunkt
        Get
            Return mPI
        End Get
        Set(ByVal value As clsLINIVPunkt)
            mPI = value
        End Set
    End Property

    Public Property PunktVerb() As clsPunktVerb
        Get
            Return mPunktVerb
        End Get
        Set(ByVal value As clsPunktVerb)
            mPunktVerb = value
        End Set
    End Property

    Public ReadOnly Property PKZ() As String
        Get
            Return Me.mPI.PKZ
        End Get
    End Property

    Public ReadOnly Property Verb() As clsNivKnVerbs
        Get
            Return mVerb
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Compares by object reference, not by PKZ, and removes only the first match; leaving the loop
    ''' right after RemoveAt stops it indexing the shortened list. Does nothing when no connection
    ''' leads to Zielknoten.
    ''' </summary>
    Public Sub DeleteVerb(ByVal Zielknoten As clsNIVKnoten)
        Dim i As Integer
        Dim rVerb As clsNivKnVerb
        For i = 0 To mVerb.Count - 1
            rVerb = CType(mVerb(i), clsNivKnVerb)
            If rVerb.Zielknoten Is Zielknoten Then
                mVerb.RemoveAt(i)
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Builds a connection from this node to Zielknoten along rAbschnitt and stores it in mVerb.
    ''' Dop = 0 inserts by direction and returns AddKnVerb's result, which is -1 or +1 only when a
    ''' connection to the same target with the same direction already exists; any other Dop places
    ''' it beside the existing connection to that target and returns 0.
    ''' </summary>
    Public Function AddVerbNeu(ByVal Zielknoten As clsNIVKnoten, ByVal rAbschnitt As clsLinienabschnitt, ByVal Dop As Integer) As Integer

        Dim rVerb As New clsNivKnVerb
        AddVerbNeu = 0
        Dim neuRichtKnZiel As Double
        Dim rP As clsLINIVPunkt
        With rVerb
            .Aktknoten = Me
            .Zielknoten = Zielknoten
            .Abschnitt = rAbschnitt
            rP = Zielknoten.pPunkt
            neuRichtKnZiel = GetRichtung(Me.mPI.YM, Me.mPI.XM, rP.YM, rP.XM)
            .RichtKnoten = neuRichtKnZiel 'Richtung von Knoten zu Knoten
            ' A section with a single segment leaves the node along the chord itself, so the
            ' departing direction equals RichtKnoten.
            If rAbschnitt.Strecken.Count < 2 Then
                .RichtStrecke = .RichtKnoten
            Else 'andere Richtung
                Dim rS As ClsLINIVStrecke
                ' When this node is the section's AP the first segment touches it, otherwise the
                ' last one does; that segment's far endpoint gives the direction of the first leg,
                ' which differs from the chord when the section bends.
                If Me.PKZ = rAbschnitt.AP Then
                    rS = CType(rAbschnitt.Strecken(0), ClsLINIVStrecke)
                Else
                    rS = CType(rAbschnitt.Strecken(rAbschnitt.Strecken.Count - 1), ClsLINIVStrecke)
                End If
                If rS.PunktA.PKZ = Me.PKZ Then
                    rP = CType(rS.PunktE, clsLINIVPunkt)
                Else
                    rP = CType(rS.PunktA, clsLINIVPunkt)
                End If
                Dim rr As Double
                rr = GetRichtung(Me.mPI.YM, Me.mPI.XM, rP.YM, rP.XM)
                ' AddKnVerb uses RichtStrecke to order two sections that join the same pair of
                ' nodes and therefore share one RichtKnoten.
                .RichtStrecke = rr
            End If
        End With
        If Dop = 0 Then
            AddVerbNeu = mVerb.AddKnVerb(rVerb)
        Else
            mVerb.AddKnVerbDop(rVerb, Dop)
            AddVerbNeu = 0
        End If

    End Function

    ''' <summary>
    ''' Linear search on the section name; returns the first matching connection, or Nothing.
    ''' </summary>
    Public Function GetKnVerbByName(ByVal VerbName As String) As clsNivKnVerb
        Dim i As Integer
        Dim rVerb As clsNivKnVerb
        For i = 0 To Me.mVerb.Count - 1
            rVerb = CType(mVerb(i), clsNivKnVerb)
            If rVerb.Name = VerbName Then
                GetKnVerbByName = rVerb
                Exit Function
            End If
        Next i
        GetKnVerbByName = Nothing
    End Function

    ''' <summary>
    ''' Uses the connection leading to KnPrev as the arrival direction and returns the target node
    ''' of the nearest active connection on either side of it, setting Uhrzeiger True when that one
    ''' sits at a higher index. Returns Nothing and leaves Uhrzeiger untouched with fewer than two
    ''' connections or no active neighbour.
    ''' </summary>
    Public Function GetKnMinWinkelNix(ByVal KnPrev As clsNIVKnoten, ByRef Uhrzeiger As Boolean) As clsNIVKnoten
        Dim rKn As clsNIVKnoten = Nothing
        Dim i As Integer
        Dim rVerb As clsNivKnVerb = Nothing
        Dim IdxPrev As Integer
        If Me.mVerb.Count < 2 Then
            Exit Function
        End If
        For i = 0 To Me.mVerb.Count - 1
            rVerb = CType(mVerb(i), clsNivKnVerb)
            If rVerb.PKZZiel = KnPrev.PKZ Then
                IdxPrev = i
                Exit For
            End If
        Next
        If rVerb Is Nothing Then Exit Function
        ' Arrival direction, brought below 360 so the angle differences below stay within one
        ' turn.
        Dim Richt As Double = rVerb.RichtKnoten
        If Richt >= 360.0 Then
            Richt -= 360.0
        End If
        Dim j As Integer
        Dim IdxReST, IdxREcht, Idx2 As Integer
        Dim DwRE, DwLI As Double
        IdxReST = -1
        ' Count-1 steps downward from IdxPrev-1, wrapping to the last index, visit every index
        ' except IdxPrev once; the first Akt entry met is the nearest active one below. The next
        ' loop does the same upward.
        j = IdxPrev - 1
        For i = 0 To Me.mVerb.Count - 2
            If j < 0 Then
                j = Me.mVerb.Count - 1
            End If
            rVerb = CType(mVerb(j), clsNivKnVerb)
            If rVerb.Akt Then
                IdxReST = j
                Exit For
            End If
            j -= 1
        Next i

        IdxREcht = -1
        j = IdxPrev + 1
        For i = 0 To Me.mVerb.Count - 2
            If j > Me.mVerb.Count - 1 Then
                j = 0
            End If
            rVerb = CType(mVerb(j), clsNivKnVerb)
            If rVerb.Akt Then
                IdxREcht = j
                Exit For
            End If
            j += 1
        Next i

        ' Both searches hit the same index when only one other connection is active, and both stay
        ' -1 when none is.
        If IdxREcht = IdxReST Then
            Idx2 = IdxREcht
        Else
            ' Winkel rechts
            If IdxREcht >= 0 Then
                rVerb = CType(mVerb(IdxREcht), clsNivKnVerb)
                ' Angles are measured with wrap: Richt 350 and a higher neighbour at 10 give
                ' 10-350+360 = 20, a lower neighbour at 300 gives DwLI 350-300 = 50, so the higher
                ' one wins.
                DwRE = rVerb.RichtKnoten - Richt
                If DwRE < 0.0 Then
                    DwRE = DwRE + 360.0
                End If
            Else
                Idx2 = IdxReST
                GoTo r100
            End If
            ' Winkel links
            If IdxReST >= 0 Then
                rVerb = CType(mVerb(IdxReST), clsNivKnVerb)
                DwLI = Richt - rVerb.RichtKnoten
                If DwLI < 0.0 Then
                    DwLI = DwLI + 360.0
                End If
            Else
                Idx2 = IdxREcht
                GoTo r100
            End If
            ' Winkel vergleichen
            If DwRE < DwLI Then
                Idx2 = IdxREcht
            Else
                Idx2 = IdxReST
            End If
        End If
r100:
        If Idx2 = -1 Then Exit Function
        If Idx2 = IdxPrev Then Exit Function

        If IdxREcht <> IdxReST Then
            If Idx2 = IdxREcht Then
                Uhrzeiger = True
            Else
                Uhrzeiger = False
            End If
        Else 'IdxREcht = IdxReST
            ' With a single candidate Uhrzeiger follows its side of the arrival direction: Richt
            ' 10 and candidate 200 give DwRE 190, not below 180, so False.
            rVerb = CType(mVerb(Idx2), clsNivKnVerb)
            DwRE = rVerb.RichtKnoten - Richt
            If DwRE < 0.0 Then
                DwRE = DwRE + 360.0
            End If
            If DwRE < 180.0 Then
                Uhrzeiger = True
            Else
                Uhrzeiger = False
            End If
        End If
        rVerb = CType(mVerb(Idx2), clsNivKnVerb)
        rKn = rVerb.Zielknoten

        Return rKn
    End Function

    ''' <summary>
    ''' Same neighbour search as GetKnMinWinkelNix, but the reference connection is found by section
    ''' name and the chosen connection itself is returned. Returns Nothing for an empty list or when
    ''' no active neighbour exists; Uhrzeiger is assigned only when a different connection is
    ''' chosen.
    ''' </summary>
    Public Function GetKnMinWinkel2(ByVal VerbName As String, ByRef Uhrzeiger As Boolean) As clsNivKnVerb
        Dim i As Integer
        Dim rVerb As clsNivKnVerb = Nothing
        Dim rVerbX As clsNivKnVerb = Nothing
        Dim IdxX As Integer
        For i = 0 To Me.mVerb.Count - 1
            rVerb = CType(mVerb(i), clsNivKnVerb)
            If rVerb.Name = VerbName Then
                IdxX = i
                Exit For
            End If
        Next
        If rVerb Is Nothing Then Exit Function
        If Me.mVerb.Count < 2 Then
            Exit Function
        End If
        Dim Richt As Double = rVerb.RichtKnoten
        If Richt >= 360.0 Then
            Richt -= 360.0
        End If
        Dim Idx, IdxReST, IdxREcht, Idx2 As Integer
        Dim DwRE, DwLI As Double
        IdxReST = -1
        Idx = IdxX - 1
        For i = 0 To Me.mVerb.Count - 2
            If Idx < 0 Then
                Idx = Me.mVerb.Count - 1
            End If
            rVerbX = CType(mVerb(Idx), clsNivKnVerb)
            If rVerbX.Akt Then
                IdxReST = Idx
                Exit For
            End If
            Idx -= 1
        Next i
        IdxREcht = -1
        Idx = IdxX + 1
        For i = 0 To Me.mVerb.Count - 2
            If Idx > Me.mVerb.Count - 1 Then
                Idx = 0
            End If
            rVerbX = CType(mVerb(Idx), clsNivKnVerb)
            If rVerbX.Akt Then
                IdxREcht = Idx
                Exit For
            End If
            Idx += 1
        Next i
        If IdxREcht = IdxReST Then
            Idx2 = IdxREcht
        Else
            'Winkel rechts
            If IdxREcht >= 0 Then
                rVerbX = CType(mVerb(IdxREcht), clsNivKnVerb)
                DwRE = rVerbX.RichtKnoten - Richt
                If DwRE < 0.0 Then
                    DwRE += 360.0
                End If
            Else
                Idx2 = IdxReST
                GoTo r100
            End If
            ' Winkel links
            If IdxReST >= 0 Then
                rVerbX = CType(mVerb(IdxReST), clsNivKnVerb)
                DwLI = Richt - rVerbX.RichtKnoten
                If DwLI < 0.0 Then
                    DwLI += 360.0
                End If
            Else
                Idx2 = IdxREcht
                GoTo r100
            End If
            ' Winkel vergleichen
            If DwRE < DwLI Then
                Idx2 = IdxREcht
            Else
                Idx2 = IdxReST
            End If
        End If
r100:
        If Idx2 = -1 Then
            rVerbX = Nothing
        Else
            If Idx2 = IdxX Then
            Else
                If IdxREcht <> IdxReST Then
                    If Idx2 = IdxREcht Then
                        Uhrzeiger = True
                    Else
                        Uhrzeiger = False
                    End If
                Else 'IdxREcht = IdxReST
                    rVerbX = CType(mVerb(Idx2), clsNivKnVerb)
                    DwRE = rVerbX.RichtKnoten - Richt
                    If DwRE < 0.0 Then
                        DwRE = DwRE + 360.0
                    End If
                    If DwRE < 180.0 Then
                        Uhrzeiger = True
                    Else
                        Uhrzeiger = False
                    End If
                End If
                rVerbX = CType(mVerb(Idx2), clsNivKnVerb)
            End If
        End If
        GetKnMinWinkel2 = rVerbX
    End Function

    ''' <summary>
    ''' Steps from the named connection to the next active one without comparing angles: Uhrzeiger
    ''' True moves to higher indices, False to lower ones, both wrapping. The named connection
    ''' itself is never returned; Nothing comes back for an empty list or no other active entry.
    ''' </summary>
    Public Function GetKnMinWinkelUhr2(ByVal VerbName As String, ByVal Uhrzeiger As Boolean) As clsNivKnVerb
        Dim i As Integer
        Dim rVerb As clsNivKnVerb = Nothing
        Dim rVerbX As clsNivKnVerb
        Dim IdxX, Idx As Integer
        For i = 0 To Me.mVerb.Count - 1
            rVerb = CType(mVerb(i), clsNivKnVerb)
            If rVerb.Name = VerbName Then
                IdxX = i
                Exit For
            End If
        Next
        If rVerb Is Nothing Then Exit Function
        Dim Richt As Double = rVerb.RichtKnoten
        If Richt >= 360.0 Then
            Richt -= 360.0
        End If
        Dim IdxNew As Integer = -1
        If Uhrzeiger Then
            Idx = IdxX + 1
            For i = 0 To Me.mVerb.Count - 2
                If Idx > Me.mVerb.Count - 1 Then
                    Idx = 0
                End If
                rVerbX = CType(mVerb(Idx), clsNivKnVerb)
                If rVerbX.Akt Then
                    IdxNew = Idx
                    Exit For
                End If
                Idx = Idx + 1
            Next i
        Else
            Idx = IdxX - 1
            For i = 0 To Me.mVerb.Count - 2
                If Idx < 0 Then
                    Idx = Me.mVerb.Count - 1
                End If
                rVerbX = CType(mVerb(Idx), clsNivKnVerb)
                If rVerbX.Akt Then
                    IdxNew = Idx
                    Exit For
                End If
                Idx = Idx - 1
            Next i
        End If
        If IdxNew = -1 Then
            GetKnMinWinkelUhr2 = Nothing
        Else
            GetKnMinWinkelUhr2 = CType(mVerb(IdxNew), clsNivKnVerb)
        End If
    End Function

End Class
