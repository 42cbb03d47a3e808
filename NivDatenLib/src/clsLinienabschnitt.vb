' Holds one section of a levelling line as an ordered chain of ClsLINIVStrecke objects between the
' end point names AP and EP, where each Strecke may be stored in either direction.
' AppendAbschnitt, AddAbschnittAfter, AddAbschnittBefore and ChangeDir keep the list order and
' AP/EP in step when sections are joined. GetDh, GetPunktfolge and BerechneHoehenzwischenpunkte
' start at AP and orient each Strecke by which of its ends matches the point reached so far.
' BerechneHoehenzwischenpunkte reads the two end points from rPunkte but writes into the point
' objects reached through the Strecken.
Imports PelroRix

Public Class clsLinienabschnitt

    ''' <summary>
    ''' Visit flag set and cleared by clsLinienabschnitte while chaining and pruning sections;
    ''' nothing in this class reads it.
    ''' </summary>
    Private mMarker As Boolean
    Private mAP As String ' Verbindungsstrecke AP
    Private mEP As String ' Verbindungsstrecke EP
    Private mVerb As Long ' Anzahl Verbindungsstrecken

    ''' <summary>
    ''' Connection counts at AP and EP, set from outside; more than two makes that end a node for
    ''' IsAPKnoten/IsEPKnoten.
    ''' </summary>
    Private mAnzVerbAP As Long
    Private mAnzVerbEP As Long
    ''' <summary>
    ''' Strecken in chain order from AP to EP; created in New, so it is never Nothing inside this
    ''' class.
    ''' </summary>
    Private mStrecken As ArrayList

    Public Property Name As String = ""

    Public ReadOnly Property Strecken As ArrayList
        Get
            Return mStrecken
        End Get
    End Property

    ''' <summary>
    ''' Needs at least one Strecke, since index 0 of an empty ArrayList throws. Returns the end of
    ''' the first Strecke named mAP, taking PunktE when that Strecke is stored reversed.
    ''' </summary>
    Public ReadOnly Property PunktA As clsLINIVPunkt
        Get
            Dim Strecke As ClsLINIVStrecke
            Strecke = CType(mStrecken(0), ClsLINIVStrecke)
            If mAP = Strecke.AP Then
                PunktA = CType(Strecke.PunktA, clsLINIVPunkt)
            Else
                PunktA = CType(Strecke.PunktE, clsLINIVPunkt)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mirror of PunktA on the last Strecke: its PunktE when its EP is mEP, otherwise its PunktA.
    ''' </summary>
    Public ReadOnly Property PunktE As clsLINIVPunkt
        Get
            Dim Strecke As ClsLINIVStrecke
            Strecke = CType(mStrecken(mStrecken.Count - 1), ClsLINIVStrecke)
            If mEP = Strecke.EP Then
                PunktE = CType(Strecke.PunktE, clsLINIVPunkt)
            Else
                PunktE = CType(Strecke.PunktA, clsLINIVPunkt)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Adds a single Strecke without touching AP or EP; the caller must keep those in step.
    ''' </summary>
    Public Sub AddStrecke(ByVal rStrecke As ClsLINIVStrecke)
        mStrecken.Add(rStrecke)
    End Sub
    Public Sub InsertStrecke(ByVal index As Integer, ByVal rStrecke As ClsLINIVStrecke)
        mStrecken.Insert(index, rStrecke)
    End Sub
    Public Property AnzVerbAP As Long
        Get
            Return mAnzVerbAP
        End Get
        Set(ByVal value As Long)
            mAnzVerbAP = value
        End Set
    End Property
    Public Property AnzVerbEP As Long
        Get
            Return mAnzVerbEP
        End Get
        Set(ByVal value As Long)
            mAnzVerbEP = value
        End Set
    End Property
    ''' <summary>
    ''' True when more than two connections meet at AP, e.g. AnzVerbAP 3 gives True and 2 gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsAPKnoten As Boolean
        Get
            If mAnzVerbAP > 2 Then
                IsAPKnoten = True
            Else
                IsAPKnoten = False
            End If
        End Get
    End Property
    Public ReadOnly Property IsEPKnoten As Boolean
        Get
            If mAnzVerbEP > 2 Then
                IsEPKnoten = True
            Else
                IsEPKnoten = False
            End If
        End Get
    End Property
    Public Property AP As String
        Get
            Return mAP
        End Get
        Set(value As String)
            mAP = value
        End Set
    End Property
    Public Property EP As String
        Get
            Return mEP
        End Get
        Set(value As String)
            mEP = value
        End Set
    End Property
    Public Property Marker As Boolean
        Get
            Return mMarker
        End Get
        Set(value As Boolean)
            mMarker = value
        End Set
    End Property
    Public Property Verb As Long
        Get
            Return mVerb
        End Get
        Set(value As Long)
            mVerb = value
        End Set
    End Property
    ''' <summary>
    ''' Joins Abschnitt at whichever of its ends touches this chain. EP to AP appends it as is, EP
    ''' to EP reverses it and appends, AP to EP prepends, and AP to AP reverses it and prepends.
    ''' Returns -1 when no end matches; otherwise no value is assigned, so the result is 0.
    ''' Abschnitt itself is reversed in place when needed.
    ''' </summary>
    Public Function AppendAbschnitt(ByRef Abschnitt As clsLinienabschnitt, ByVal chgDirStrecke As Boolean) As Long
        If mStrecken.Count > 0 Then
            If EP = Abschnitt.AP Then
                AddAbschnittAfter(Abschnitt)
            Else
                If EP = Abschnitt.EP Then
                    Abschnitt.ChangeDir(chgDirStrecke)
                    AddAbschnittAfter(Abschnitt)
                Else
                    If AP = Abschnitt.EP Then
                        AddAbschnittBefore(Abschnitt)
                    Else
                        If AP = Abschnitt.AP Then
                            Abschnitt.ChangeDir(chgDirStrecke)
                            AddAbschnittBefore(Abschnitt)
                        Else
                            Return -1
                        End If
                    End If
                End If
            End If
        Else
            ' An empty chain takes AP from the first Abschnitt joined; AddAbschnittAfter then sets
            ' EP.
            AP = Abschnitt.AP
            AddAbschnittAfter(Abschnitt)
        End If
    End Function
    ''' <summary>
    ''' Appends Abschnitt's Strecken in their order and moves EP to its far end, assuming
    ''' Abschnitt.AP already equals the current EP. AP is set only when the chain now holds exactly
    ''' one Strecke.
    ''' </summary>
    Public Sub AddAbschnittAfter(ByRef Abschnitt As clsLinienabschnitt)
        Dim Strecke As ClsLINIVStrecke
        Dim i As Long

        For i = 0 To Abschnitt.Strecken.Count - 1
            Strecke = CType(Abschnitt.Strecken(i), ClsLINIVStrecke)
            mStrecken.Add(Strecke)
        Next
        EP = Abschnitt.EP
        If mStrecken.Count = 1 Then AP = Abschnitt.AP
    End Sub
    ''' <summary>
    ''' Inserts Abschnitt's Strecken at positions 0, 1, 2… so they land in front of the existing
    ''' ones in their own order. Requires Abschnitt.EP to equal the current AP, and AP then moves to
    ''' Abschnitt.AP. An empty chain falls back to appending.
    ''' </summary>
    Public Sub AddAbschnittBefore(ByRef Abschnitt As clsLinienabschnitt)
        Dim Strecke As ClsLINIVStrecke
        Dim i As Long
        If mStrecken.Count > 0 Then
            For i = 0 To Abschnitt.Strecken.Count - 1
                Strecke = CType(Abschnitt.Strecken(i), ClsLINIVStrecke)
                mStrecken.Insert(i, Strecke)
            Next
            AP = Abschnitt.AP
        Else
            AddAbschnittAfter(Abschnitt)
        End If

    End Sub
    ''' <summary>
    ''' Reverses the chain by swapping AP with EP and reversing the Strecken order in place. The
    ''' Strecken keep their own direction unless chDirStrecke triggers AktDirStrecken afterwards.
    ''' </summary>
    Public Sub ChangeDir(ByVal chDirStrecke As Boolean)
        Dim Strecke As ClsLINIVStrecke
        Dim i As Long
        Dim j As Long
        Dim Temp As String
        Temp = mAP
        mAP = mEP
        mEP = Temp

        If mStrecken.Count > 1 Then

            j = mStrecken.Count - 1
            ' Count / 2 is a Double whose value is converted to the Long counter. Count 4 swaps
            ' (0,3) and (1,2); with an odd count the middle Strecke either stays put or is swapped
            ' with itself.
            For i = 0 To mStrecken.Count / 2 - 1
                Strecke = CType(Me.mStrecken(j), ClsLINIVStrecke)
                Me.mStrecken(j) = Me.mStrecken(i)
                Me.mStrecken(i) = Strecke
                j = j - 1
            Next

        End If
        If chDirStrecke Then AktDirStrecken()

    End Sub
    ''' <summary>
    ''' Walks from AP and calls ChangeDirection on each Strecke whose AP is not the point reached so
    ''' far. The next expected point is read from that Strecke's EP after any flip.
    ''' </summary>
    Public Sub AktDirStrecken()
        Dim Strecke As ClsLINIVStrecke
        Dim i As Long
        Dim AP As String
        AP = Me.AP
        For i = 0 To mStrecken.Count - 1
            Strecke = CType(Me.mStrecken(i), ClsLINIVStrecke)
            If Strecke.AP <> AP Then Strecke.ChangeDirection()
            AP = Strecke.EP
        Next
        
    End Sub
    ''' <summary>
    ''' Sums DHMNOK along the chain from AP, counting it from a Strecke's AP to its EP and negating
    ''' it for Strecken stored the other way. Example: AP 1 with Strecken 1→2 (0.3) and 3→2 (0.5)
    ''' gives +0.3; the second Strecke's AP 3 ≠ 2 then gives −0.5, for a total of −0.2. An empty
    ''' chain gives 0.
    ''' </summary>
    Public Function GetDh() As Double

        Dim Strecke As ClsLINIVStrecke
        Dim i As Long
        Dim AP As String
        Dim Dh As Double
        Dim summDh As Double
        AP = Me.AP
        summDh = 0.0#

        If mStrecken.Count > 0 Then
            Strecke = CType(Me.mStrecken(0), ClsLINIVStrecke)
            Dh = Strecke.DHMNOK

            ' A reversed Strecke is walked from its EP to its AP, so the point reached is its AP.
            If Strecke.AP <> AP Then
                Dh = -Strecke.DHMNOK
                AP = Strecke.AP
            Else
                AP = Strecke.EP
            End If
            summDh = summDh + Dh

            If mStrecken.Count > 1 Then
                For i = 1 To mStrecken.Count - 1
                    Strecke = CType(Me.mStrecken(i), ClsLINIVStrecke)
                    Dh = Strecke.DHMNOK

                    If Strecke.AP <> AP Then
                        Dh = -Strecke.DHMNOK
                        AP = Strecke.AP
                    Else
                        AP = Strecke.EP
                    End If
                    summDh = summDh + Dh
                Next
            End If
        End If
        Return summDh
    End Function
    ''' <summary>
    ''' Plain sum of WegKM over all Strecken; direction plays no part, and an empty chain gives 0.
    ''' </summary>
    Public Function GetWegKm() As Double
        Dim Strecke As ClsLINIVStrecke
        Dim i As Long
        For i = 0 To mStrecken.Count - 1
            Strecke = CType(Me.mStrecken(i), ClsLINIVStrecke)
            GetWegKm = GetWegKm + Strecke.WegKM
        Next
    End Function
    ''' <summary>
    ''' Passes both end names of each Strecke, in stored order, to Punktliste.AddPKZ. A point shared
    ''' by neighbouring Strecken is therefore passed twice.
    ''' </summary>
    Public Function MakePunktliste(ByRef Punktliste As clsPunktliste) As Long
        Dim Strecke As ClsLINIVStrecke
        Dim AP As String
        Dim Anz As Long
        Dim i As Long
        For i = 0 To mStrecken.Count - 1
            Strecke = CType(Me.mStrecken(i), ClsLINIVStrecke)
            Anz = Anz + 1
            AP = Strecke.AP
            Punktliste.AddPKZ(AP)
            AP = Strecke.EP
            Punktliste.AddPKZ(AP)
        Next
    End Function
    ''' <summary>
    ''' Lists the points in walking order, one more than there are Strecken. The first Strecke's
    ''' ends are swapped if needed so that the list starts at the point named AP. Each later Strecke
    ''' contributes the end that differs from the last point added.
    ''' </summary>
    Public Function GetPunktfolge() As ArrayList
        Dim Punkt As clsLINIVPunkt
        Dim Punkt1 As clsLINIVPunkt
        Dim Punkt2 As clsLINIVPunkt
        Dim PKZ As String
        Dim Strecke As ClsLINIVStrecke
        Dim i As Long
        GetPunktfolge = New ArrayList
        If mStrecken.Count > 0 Then
            Strecke = CType(Me.mStrecken(0), ClsLINIVStrecke)
            Punkt1 = CType(Strecke.PunktA, clsLINIVPunkt)
            Punkt2 = CType(Strecke.PunktE, clsLINIVPunkt)
            PKZ = Punkt2.PKZ
            ' AP here is this section's AP property.
            If Punkt1.PKZ <> AP Then
                Punkt = Punkt1
                Punkt1 = Punkt2
                Punkt2 = Punkt

                PKZ = Punkt2.PKZ
            End If
            GetPunktfolge.Add(Punkt1)
            GetPunktfolge.Add(Punkt2)
            If mStrecken.Count > 1 Then
                For i = 1 To mStrecken.Count - 1
                    Strecke = CType(Me.mStrecken(i), ClsLINIVStrecke)
                    Punkt1 = CType(Strecke.PunktA, clsLINIVPunkt)
                    Punkt2 = CType(Strecke.PunktE, clsLINIVPunkt)
                    ' Matching by PKZ instead of by Strecke.AP lets Strecken stored in either
                    ' direction join up.
                    If Punkt1.PKZ = PKZ Then
                        GetPunktfolge.Add(Punkt2)
                        PKZ = Punkt2.PKZ
                    Else
                        GetPunktfolge.Add(Punkt1)
                        PKZ = Punkt1.PKZ
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Averages YM and XM over the PunktA of each Strecke as stored, so one end of every Strecke is
    ''' left out. With no Strecken both results are NaN, because 0/0 in Double does not throw.
    ''' </summary>
    Public Sub GetKoordMittel(ByRef ym As Double, ByRef xm As Double)
        Dim i As Integer
        Dim punkt As clsLINIVPunkt
        Dim y As Double
        Dim x As Double
        For i = 0 To mStrecken.Count - 1
            punkt = CType(CType(mStrecken(i), ClsLINIVStrecke).PunktA, clsLINIVPunkt)
            y = y + punkt.YM
            x = x + punkt.XM
        Next
        ym = y / mStrecken.Count
        xm = x / mStrecken.Count
    End Sub
    Public Sub New()
        mStrecken = New ArrayList
    End Sub
    ''' <summary>
    ''' True if any Strecke starts or ends at the given name; direction is ignored.
    ''' </summary>
    Public Function IsPunktExist(ByVal PunktSearch As String) As Boolean

        Dim i As Integer
        Dim Strecke As ClsLINIVStrecke
        For i = 0 To mStrecken.Count - 1
            Strecke = CType(mStrecken(i), ClsLINIVStrecke)
            If Strecke.AP = PunktSearch Or Strecke.EP = PunktSearch Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Collects the end points of all Strecken keyed by PKZ. Any exception from Add, such as a
    ''' rejected key, is swallowed, so that point is skipped and the loop continues.
    ''' </summary>
    Public Function GetPunkte() As clsLINIVPunktdaten

        Dim i As Integer
        Dim Strecke As ClsLINIVStrecke
        GetPunkte = New clsLINIVPunktdaten
        For i = 0 To mStrecken.Count - 1
            Strecke = CType(mStrecken(i), ClsLINIVStrecke)
            If Strecke.PunktA IsNot Nothing Then
                Try
                    GetPunkte.Add(Strecke.PunktA.PKZ, Strecke.PunktA)
                Catch
                End Try
            End If
            If Strecke.PunktE IsNot Nothing Then
                Try
                    GetPunkte.Add(Strecke.PunktE.PKZ, Strecke.PunktE)
                Catch
                End Try
            End If
        Next

    End Function
    ''' <summary>
    ''' Spreads the height misclosure between the two fixed ends over the inner points. It requires
    ''' that rPunkte holds points named AP and EP, both with IsAP set, and that there are at least
    ''' two Strecken; otherwise a message is collected before anything is written. A forward pass
    ''' stores WegA/dhA from AP on each inner point, a backward pass stores WegE/dhE from EP, and
    ''' the last loop sets VerbTemp.
    ''' </summary>
    Public Function BerechneHoehenzwischenpunkte(rPunkte As clsLINIVPunktdaten) As clsErrCol
        Dim Strecke As ClsLINIVStrecke
        Dim PunktA As clsLINIVPunkt = Nothing
        Dim PunktE As clsLINIVPunkt = Nothing
        Dim Punkt As clsLINIVPunkt = Nothing
        Dim sumDh As Double = 0.0#
        Dim sumDist As Double = 0.0#
        Dim HMAP As Double
        Dim HMEP As Double
        Dim HM As Double
        Dim AP As String

        BerechneHoehenzwischenpunkte = New clsErrCol
        AP = Me.AP
        If mStrecken IsNot Nothing Then
            If mStrecken.Count = 0 Then
                BerechneHoehenzwischenpunkte.AddString("Keine Strecken im Abschnitt vorhanden")
            Else

                PunktA = CType(rPunkte.Item(mAP), clsLINIVPunkt)
                If Not PunktA.IsAP Then
                    BerechneHoehenzwischenpunkte.AddString("Abschnittsendepunkt " & mAP & " kein Anschlußpunkt", 0)
                Else

                    PunktE = CType(rPunkte.Item(mEP), clsLINIVPunkt)
                    If Not PunktE.IsAP Then
                        BerechneHoehenzwischenpunkte.AddString("Abschnittsendepunkt " & mEP & " kein Anschlußpunkt", 0)
                    Else

                        ' End heights include their current VerbTemp, so corrections already set
                        ' on the end points carry into the inner points.
                        HMAP = PunktA.HM + PunktA.VerbTemp
                        HMEP = PunktE.HM + PunktE.VerbTemp

                        If mStrecken.Count = 1 Then

                            BerechneHoehenzwischenpunkte.AddString("nicht genügend Strecken im Abschnitt vorhanden", 0)

                        Else

                            ' Zuerst alle Stationen von AP aus nummerieren

                            sumDist = 0.0#
                            sumDh = 0.0#
                            Strecke = CType(mStrecken.Item(0), ClsLINIVStrecke)
                            Dim dh As Double = Strecke.DHMNOK

                            ' Same orientation rule as GetDh: a Strecke whose AP is not the point
                            ' reached is walked backwards, its DHMNOK is negated, and its PunktA
                            ' becomes the point reached.
                            If Strecke.AP <> AP Then
                                dh = -Strecke.DHMNOK
                                AP = Strecke.AP
                                Punkt = CType(Strecke.PunktA, clsLINIVPunkt)
                            Else
                                AP = Strecke.EP
                                Punkt = CType(Strecke.PunktE, clsLINIVPunkt)
                            End If
                            sumDh = sumDh + dh
                            sumDist = sumDist + Strecke.WegKM
                            Punkt.dhA = sumDh
                            Punkt.WegA = sumDist
                            If mStrecken.Count > 1 Then
                                ' Runs only up to Count−2, because the far end of the last Strecke
                                ' is EP itself.
                                For i As Integer = 1 To mStrecken.Count - 2
                                    Strecke = CType(mStrecken.Item(i), ClsLINIVStrecke)
                                    dh = Strecke.DHMNOK

                                    If Strecke.AP <> AP Then
                                        dh = -Strecke.DHMNOK
                                        AP = Strecke.AP
                                        Punkt = CType(Strecke.PunktA, clsLINIVPunkt)
                                    Else
                                        AP = Strecke.EP
                                        Punkt = CType(Strecke.PunktE, clsLINIVPunkt)
                                    End If
                                    sumDh = sumDh + dh
                                    sumDist = sumDist + Strecke.WegKM
                                    Punkt.dhA = sumDh
                                    Punkt.WegA = sumDist
                                Next
                            End If

                            ' Zuerst alle Stationen von EP aus nummerieren

                            sumDist = 0.0#
                            sumDh = 0.0#
                            Dim EP As String
                            EP = Me.EP
                            Strecke = CType(mStrecken.Item(mStrecken.Count - 1), ClsLINIVStrecke)
                            ' Walking from EP the signs flip: a Strecke stored towards EP is
                            ' walked from its EP to its AP, so −DHMNOK is the height change, while
                            ' a reversed one uses +DHMNOK.
                            dh = -Strecke.DHMNOK

                            If Strecke.EP <> EP Then
                                dh = Strecke.DHMNOK
                                EP = Strecke.EP
                                Punkt = CType(Strecke.PunktE, clsLINIVPunkt)
                            Else
                                EP = Strecke.AP
                                Punkt = CType(Strecke.PunktA, clsLINIVPunkt)
                            End If
                            sumDh = sumDh + dh
                            sumDist = sumDist + Strecke.WegKM
                            Punkt.dhE = sumDh
                            Punkt.WegE = sumDist
                            If mStrecken.Count > 1 Then
                                ' Strecke 0 is not walked, because its far end is AP.
                                For i As Integer = mStrecken.Count - 2 To 1 Step -1
                                    Strecke = CType(mStrecken.Item(i), ClsLINIVStrecke)
                                    dh = -Strecke.DHMNOK

                                    If Strecke.EP <> EP Then
                                        dh = Strecke.DHMNOK
                                        EP = Strecke.EP
                                        Punkt = CType(Strecke.PunktE, clsLINIVPunkt)
                                    Else
                                        EP = Strecke.AP
                                        Punkt = CType(Strecke.PunktA, clsLINIVPunkt)
                                    End If
                                    sumDh = sumDh + dh
                                    sumDist = sumDist + Strecke.WegKM
                                    Punkt.dhE = sumDh
                                    Punkt.WegE = sumDist
                                Next
                            End If

                            ' Höhe berechnen
                            AP = Me.AP
                            For i As Integer = 0 To mStrecken.Count - 2
                                ' Takes the end reached walking from AP as the inner point, the
                                ' same way as the forward pass, so a Strecke may point either way.
                                Strecke = CType(mStrecken.Item(i), ClsLINIVStrecke)
                                If Strecke.AP <> AP Then
                                    AP = Strecke.AP
                                    Punkt = CType(Strecke.PunktA, clsLINIVPunkt)
                                Else
                                    AP = Strecke.EP
                                    Punkt = CType(Strecke.PunktE, clsLINIVPunkt)
                                End If
                                ' This is the weighted mean of the two estimates HMAP+dhA and
                                ' HMEP+dhE, each weighted by the distance to the other end. The
                                ' minus sign and the factor −1.0 cancel, so dhE·WegA is added.
                                ' Example: HMAP 100, dhA 0.5, WegA 1, HMEP 102, dhE −1.4 and WegE
                                ' 3 give (100.5·3 + 100.6·1)/4 = 100.525.
                                HM = (HMAP * Punkt.WegE + HMEP * Punkt.WegA + Punkt.dhA * Punkt.WegE - Punkt.dhE * Punkt.WegA * -1.0#) / (Punkt.WegA + Punkt.WegE)
                                ' Stores only the correction relative to the point's own HM, not
                                ' the new height.
                                Punkt.VerbTemp = HM - Punkt.HM
                            Next

                        End If
                    End If
                End If
            End If
        Else
            BerechneHoehenzwischenpunkte.AddString("Keine Strecken im Abschnitt vorhanden")
        End If
        ' Callers read Nothing as success.
        If BerechneHoehenzwischenpunkte.Count = 0 Then BerechneHoehenzwischenpunkte = Nothing
    End Function
End Class
