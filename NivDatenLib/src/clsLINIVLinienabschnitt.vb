''' <summary>
''' Splits a list of line segments into sections: runs of connected segments whose inner points are
''' not section ends. GetStrAbschnitte goes through the segments in list order and starts a new
''' section at each unmarked one. GetStrAbschnitt grows that section forward and backward through
''' SucheExStrecke until it reaches a section-end point or runs out of segments. The shared Marker
''' flag on each segment records which segments are already used. The point table mPunktVerb is
''' built from the segments on its first lookup.
''' </summary>
Public Class clsLINIVLinienabschnitt

    Private mStrecken As clsLINIVStrecken
    ''' <summary>
    ''' Per-point connection data keyed by point code; stays Nothing until GetAnzVerb2 or
    ''' IsPunktAbschnittende first fills it from mStrecken.
    ''' </summary>
    Private mPunktVerb As SortedList

    Public Property Strecken As clsLINIVStrecken
        Set(value As clsLINIVStrecken)
            mStrecken = value
        End Set
        Get
            Strecken = mStrecken
        End Get
    End Property

    Public Property PunktVerb As SortedList
        Set(value As SortedList)
            mPunktVerb = value
        End Set
        Get
            PunktVerb = mPunktVerb
        End Get
    End Property

    ''' <summary>
    ''' Returns the point's connection count, or -1 when the point code is not in the table.
    ''' </summary>
    Public Function GetAnzVerb2(PKZ As String) As Long
        Dim PV As clsPunktVerb

        If mPunktVerb Is Nothing Then
            mPunktVerb = mStrecken.GetPunktVerb
        End If

        PV = mPunktVerb(PKZ)
        If PV Is Nothing Then
            GetAnzVerb2 = -1
        Else
            GetAnzVerb2 = PV.AnzahlVerb
        End If
    End Function

    ''' <summary>
    ''' A point missing from the table counts as not being a section end, so a walk can continue
    ''' past it.
    ''' </summary>
    Public Function IsPunktAbschnittende(PKZ As String) As Boolean
        Dim PV As clsPunktVerb

        If mPunktVerb Is Nothing Then
            mPunktVerb = mStrecken.GetPunktVerb
        End If

        PV = mPunktVerb(PKZ)
        If PV Is Nothing Then
            IsPunktAbschnittende = False
        Else
            IsPunktAbschnittende = PV.IsAbschnittendeX
        End If
    End Function

    ''' <summary>
    ''' A segment already marked by an earlier section is skipped, so each segment ends up in at
    ''' most one section.
    ''' </summary>
    Public Function GetStrAbschnitte(ByRef Abschnitte As clsLinienabschnitte) As PelroRix.clsErrCol
        Dim Item As ClsLINIVStrecke
        Dim i As Long
        Dim j As Long
        Dim Abschnitt As clsLinienabschnitt
        Dim ErrCol As PelroRix.clsErrCol = Nothing
        Dim CT As Integer = 0

        For i = 0 To mStrecken.Count - 1
            Item = mStrecken(i)
            If Not Item.Marker Then
                Abschnitt = New clsLinienabschnitt
                If GetStrAbschnitt(Item, Abschnitt) > 0 Then
                    For j = 0 To Abschnitt.Strecken.Count - 1
                        Item = Abschnitt.Strecken(j)
                        Item.Marker = True
                    Next j
                    ' Sections are named by a running counter, so the first one added is "0", then
                    ' "1", and so on.
                    Abschnitt.Name = CT.ToString
                    Abschnitte.Add(Abschnitt)
                    CT = CT + 1
                Else
                    Abschnitt = Nothing
                End If
            End If
        Next i

        GetStrAbschnitte = ErrCol
    End Function

    Public Function GetStrAbschnitt(ByRef pStrecke As ClsLINIVStrecke, ByRef Abschnitt As clsLinienabschnitt) As Long
        Dim App As ClsLINIVStrecke
        Dim AP As String
        Dim EP As String
        Dim StartEP As String
        Dim AnzVerbA As Integer
        Dim AnzVerbE As Integer
        Dim IsAPsAnfang As Boolean
        Dim IsEPsAnfang As Boolean

        On Error GoTo ErrorHandler

        ' An already-used segment returns the default 0, which the caller treats as no section.
        If pStrecke.Marker Then Exit Function
        AP = pStrecke.AP
        EP = pStrecke.EP
        StartEP = EP
        Abschnitt.AP = AP
        Abschnitt.EP = EP
        Abschnitt.AddStrecke(pStrecke)
        pStrecke.Marker = True
        IsAPsAnfang = IsPunktAbschnittende(AP)
        IsEPsAnfang = IsPunktAbschnittende(EP)

        ' Walks forward from the end point, appending segments and moving the section's end point
        ' along.
        If Not IsEPsAnfang Then
            Do While Not IsEPsAnfang
                App = SucheExStrecke(EP, AP)
                If App Is Nothing Then Exit Do
                App.Marker = True
                AP = EP
                ' A segment can be stored in either direction, so its far end is whichever
                ' endpoint is not the shared point.
                If App.AP = AP Then
                    EP = App.EP
                Else
                    EP = App.AP
                End If
                Abschnitt.AddStrecke(App)
                Abschnitt.EP = EP
                IsEPsAnfang = IsPunktAbschnittende(EP)
            Loop
        End If

        ' Walks backward from the first segment's start point, inserting at the front, and skips
        ' segments that touch the first segment's end point.
        If Not IsAPsAnfang Then
            AP = StartEP
            EP = Abschnitt.AP
            IsEPsAnfang = IsPunktAbschnittende(EP)
            Do While Not IsEPsAnfang
                App = SucheExStrecke(EP, AP)
                If App Is Nothing Then Exit Do
                App.Marker = True
                AP = EP
                If App.AP = AP Then
                    EP = App.EP
                Else
                    EP = App.AP
                End If
                Abschnitt.InsertStrecke(0, App)
                Abschnitt.AP = EP
                IsEPsAnfang = IsPunktAbschnittende(EP)
            Loop
        End If

        AnzVerbA = GetAnzVerb2(Abschnitt.AP)
        AnzVerbE = GetAnzVerb2(Abschnitt.EP)
        Abschnitt.AnzVerbAP = AnzVerbA
        Abschnitt.AnzVerbEP = AnzVerbE
        ' Weight from the end-point connection counts: with AnzVerbA = 3 and AnzVerbE = 1, only
        ' one end has more than one connection, giving 4. Both ends give 6 and neither gives 2. A
        ' count of -1 counts as not more than one.
        If AnzVerbA > 1 Then
            If AnzVerbE > 1 Then
                Abschnitt.Verb = 6
            Else
                Abschnitt.Verb = 4
            End If
        Else
            If AnzVerbE > 1 Then
                Abschnitt.Verb = 4
            Else
                Abschnitt.Verb = 2
            End If
        End If

        GetStrAbschnitt = Abschnitt.Strecken.Count
        Exit Function

ErrorHandler:
        ' Any runtime error leaves the section partly built and returns -1.
        GetStrAbschnitt = -1
    End Function
    ''' <summary>
    ''' Returns the first unmarked segment in list order that touches A and has neither endpoint on
    ''' E, or Nothing if there is none.
    ''' </summary>
    Private Function SucheExStrecke(A As String, E As String) As ClsLINIVStrecke
        Dim Strecke As ClsLINIVStrecke
        Dim i As Integer

        For i = 0 To mStrecken.Count - 1
            Strecke = mStrecken(i)
            If (Strecke.AP = A Or Strecke.EP = A) And Not Strecke.Marker Then
                If Not (Strecke.AP = E) And Not (Strecke.EP = E) Then
                    SucheExStrecke = Strecke
                    Exit Function
                End If
            End If
        Next i

        SucheExStrecke = Nothing
    End Function
End Class
