' Collects clsLinienabschnitt objects and builds longer chains from them. GetTeillinien tries each
' Abschnitt as a start, and GetTeillinie grows it through SucheNextAbschnitt by appending unmarked
' neighbours that share an end point. Each Abschnitt's Marker flag records that it has been used,
' so it enters a chain at most once until DeleteMarker or DeleteStichlinien clears the flags.
' SortByAPEP, GetAllStrecken, GetAbschnittsendepunkte and GetAbschnitteForKnAusgleichung return
' new collections that share the same objects.
Imports PelroRix

Public Class clsLinienabschnitte
    Inherits System.Collections.ArrayList

    Private mAktAbschnitt As clsLinienabschnitt


    Public Property AktAbschnitt() As clsLinienabschnitt
        Get
            Return mAktAbschnitt
        End Get
        Set(ByVal value As clsLinienabschnitt)
            mAktAbschnitt = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first Abschnitt that is unmarked, has this Verb, touches A at either end and
    ''' does not touch E, so the search never turns back onto the piece it came from. Returns
    ''' Nothing when none qualifies.
    ''' </summary>
    Private Function SucheNextAbschnitt(ByVal A As String, ByVal E As String, ByVal Verb As Long) As clsLinienabschnitt
        SucheNextAbschnitt = Nothing
        Dim Abschnitt As clsLinienabschnitt
        Dim SuchExtendFlag As Boolean
        Dim i As Integer
        For i = 0 To Count - 1
            Abschnitt = CType(Me(i), clsLinienabschnitt)

            If (Abschnitt.AP = A Or Abschnitt.EP = A) And Not Abschnitt.Marker And Abschnitt.Verb = Verb Then
                If Abschnitt.AP <> E And Abschnitt.EP <> E Then
                    SuchExtendFlag = True
                    Exit For
                End If

            End If
        Next

        ' Without this reset the loop variable would still hold the last Abschnitt checked.
        If Not SuchExtendFlag Then Abschnitt = Nothing

        SucheNextAbschnitt = Abschnitt

    End Function

    ''' <summary>
    ''' Re-orients the Strecken of every Abschnitt along its chain from AP via AktDirStrecken.
    ''' </summary>
    Public Sub AktDir()
        Dim Abschnitt As clsLinienabschnitt
        Dim i As Long
        For i = 0 To Count - 1
            Abschnitt = CType(Me(i), clsLinienabschnitt)
            Abschnitt.AktDirStrecken()
        Next
    End Sub
    ''' <summary>
    ''' Returns a new collection of the same Abschnitte ordered by SortedList on the AP text; the
    ''' original list is not reordered.
    ''' </summary>
    Public Function SortByAPEP() As clsLinienabschnitte

        Dim i As Long
        Dim Abschnitt As clsLinienabschnitt
        Dim sortedAbschnitte As New SortedList
        Dim res As New clsLinienabschnitte
        For i = 0 To Count - 1
            Abschnitt = CType(Me(i), clsLinienabschnitt)
            ' Appending the formatted index keeps keys distinct when several Abschnitte share an
            ' AP, because SortedList.Add throws on a duplicate key.
            sortedAbschnitte.Add(Abschnitt.AP + "-" + Format2(i, "0000000000"), Abschnitt)
        Next

        For i = 0 To sortedAbschnitte.Count - 1
            Abschnitt = CType(sortedAbschnitte.GetByIndex(i), clsLinienabschnitt)
            res.Add(Abschnitt)
        Next
        Return res
    End Function
    Public Sub DeleteMarker()
        Dim i As Long
        For i = 0 To Count - 1
            CType(Me(i), clsLinienabschnitt).Marker = False
        Next
    End Sub

    ''' <summary>
    ''' Builds one chain in TLinie starting from pAbschnitt. Returns its Strecken count, 0 if
    ''' pAbschnitt was already marked (nothing is assigned), or −1 on any runtime error through On
    ''' Error. The start Abschnitt is always appended, and with Verb 2 it stays alone.
    ''' </summary>
    Private Function GetTeillinie(ByVal pAbschnitt As clsLinienabschnitt, ByVal TLinie As clsLinienabschnitt, ByVal chgDirStrecke As Boolean) As Long
        Dim VerbAbschnitt As clsLinienabschnitt
        Dim aptemp As String
        Dim eptemp As String
        Dim epT As String
        Dim Verb As Long
        Dim isapknoten As Boolean

        On Error GoTo MyErr
        If pAbschnitt.Marker Then Exit Function

        pAbschnitt.Marker = True
        '-------------------------------------------------------------------------------
        aptemp = pAbschnitt.AP
        eptemp = pAbschnitt.EP
        epT = eptemp

        TLinie.AppendAbschnitt(pAbschnitt, chgDirStrecke)
        If pAbschnitt.Verb = 2 Then
            GetTeillinie = TLinie.Strecken.Count
            Exit Function
        End If
        '---------------- EP Extend ----------------------------------------------------
        isapknoten = pAbschnitt.IsAPKnoten

        ' Extends past EP only if more than two connections meet there. It keeps taking Verb 6
        ' neighbours at the free end eptemp, moving aptemp to the end just left each time. When
        ' none is left, it takes at most one Verb 4 neighbour, which ends this side.
        If pAbschnitt.IsEPKnoten Then
            Verb = 6
            Do While Verb = 6

                VerbAbschnitt = SucheNextAbschnitt(eptemp, aptemp, Verb)

                If VerbAbschnitt IsNot Nothing Then
                    aptemp = eptemp
                    ' The neighbour's other end becomes the new free end.
                    If VerbAbschnitt.AP = aptemp Then
                        eptemp = VerbAbschnitt.EP
                    Else
                        eptemp = VerbAbschnitt.AP
                    End If

                    TLinie.AppendAbschnitt(VerbAbschnitt, chgDirStrecke)
                    VerbAbschnitt.Marker = True

                Else
                    Verb = 4
                    VerbAbschnitt = SucheNextAbschnitt(eptemp, aptemp, Verb)
                    If VerbAbschnitt Is Nothing Then
                        Exit Do
                    Else
                        VerbAbschnitt.Marker = True
                        If VerbAbschnitt.AP = eptemp Then
                            eptemp = VerbAbschnitt.EP
                        Else
                            eptemp = VerbAbschnitt.AP
                        End If

                        TLinie.AppendAbschnitt(VerbAbschnitt, chgDirStrecke)
                        Exit Do
                    End If

                End If
            Loop

        End If

        '------------------ AP Extend ------------------------------------------------

        If isapknoten Then

            ' The AP side restarts from the chain's current AP. Setting aptemp to pAbschnitt's
            ' original EP keeps the first search from picking a piece that touches that end.
            Verb = 6
            aptemp = epT

            eptemp = TLinie.AP
            Do While Verb = 6
                VerbAbschnitt = SucheNextAbschnitt(eptemp, aptemp, Verb)


                If VerbAbschnitt IsNot Nothing Then
                    VerbAbschnitt.Marker = True
                    aptemp = eptemp
                    If VerbAbschnitt.AP = aptemp Then
                        eptemp = VerbAbschnitt.EP
                    Else
                        eptemp = VerbAbschnitt.AP
                    End If

                    TLinie.AppendAbschnitt(VerbAbschnitt, chgDirStrecke)

                Else

                    ' Even without Exit Do the loop ends here, because Verb is no longer 6, so
                    ' again at most one Verb 4 neighbour is added.
                    Verb = 4
                    VerbAbschnitt = SucheNextAbschnitt(eptemp, aptemp, Verb)
                    If VerbAbschnitt Is Nothing Then
                        Exit Do
                    Else
                        VerbAbschnitt.Marker = True
                        If VerbAbschnitt.AP = eptemp Then
                            eptemp = VerbAbschnitt.EP
                        Else
                            eptemp = VerbAbschnitt.AP
                        End If

                        TLinie.AppendAbschnitt(VerbAbschnitt, chgDirStrecke)
                    End If

                End If


            Loop
        End If


        GetTeillinie = TLinie.Strecken.Count
        Exit Function
' Strecken already appended before the error stay in TLinie, but GetTeillinien discards a TLinie
' whose result is not positive.
MyErr:
        GetTeillinie = -1

    End Function
    ''' <summary>
    ''' Tries every Abschnitt as a start; those already used by an earlier chain return 0 and yield
    ''' no TLinie. Markers are not reset before or after, so a second call finds every Abschnitt
    ''' marked unless DeleteMarker runs in between.
    ''' </summary>
    Public Function GetTeillinien(ByRef TLinien As ArrayList, ByVal ChgDirStrecke As Boolean) As Long

        Dim i As Long
        Dim j As Long
        Dim Abschnitt As clsLinienabschnitt
        Dim TLinie As clsLinienabschnitt

        For i = 0 To Count - 1

            Abschnitt = CType(Me(i), clsLinienabschnitt)

            TLinie = New clsLinienabschnitt

            j = GetTeillinie(Abschnitt, TLinie, ChgDirStrecke)
            If j > 0 Then
                TLinien.Add(TLinie)
            Else
                TLinie = Nothing
            End If

        Next


    End Function
    ''' <summary>
    ''' Merges each Abschnitt's point list into PL in list order and removes every Abschnitt after
    ''' the first whose list PL.AddPunktlisteStrict rejects with a negative result. The first
    ''' Abschnitt is never removed. Markers serve as the removal flag and are cleared at both ends.
    ''' </summary>
    Public Sub DeleteStichlinien()

        Dim PL As New clsPunktliste
        Dim tPL As clsPunktliste
        Dim i As Integer
        Dim Abschnitt As clsLinienabschnitt
        Dim j As Integer
        Me.DeleteMarker()
        If Me.Count > 1 Then

            Abschnitt = CType(Me(0), clsLinienabschnitt)
            Abschnitt.MakePunktliste(PL)

            For i = 1 To Me.Count - 1
                Abschnitt = CType(Me(i), clsLinienabschnitt)
                tPL = New clsPunktliste
                Abschnitt.MakePunktliste(tPL)
                If PL.AddPunktlisteStrict(tPL) < 0 Then
                    Abschnitt.Marker = True
                End If
                tPL = Nothing
            Next

            j = 1
            ' The For limit is evaluated once, so the loop runs the original Count−1 times. j
            ' advances only past kept entries, because RemoveAt shifts the next entry into
            ' position j.
            For i = 1 To Me.Count - 1
                Abschnitt = CType(Me(j), clsLinienabschnitt)
                If Abschnitt.Marker Then
                    Me.RemoveAt(j)
                Else
                    j = j + 1
                End If
            Next

        End If
        PL = Nothing
        DeleteMarker()
    End Sub
    ''' <summary>
    ''' Flattens all Strecken in Abschnitt order and then Strecke order; the result holds the same
    ''' Strecke objects.
    ''' </summary>
    Public Function GetAllStrecken() As ArrayList

        Dim i As Integer
        Dim j As Integer
        Dim tList As ArrayList
        Dim Strecke As ClsLINIVStrecke
        GetAllStrecken = New ArrayList

        For i = 0 To Me.Count - 1
            tList = CType(Me(i), clsLinienabschnitt).Strecken

            For j = 0 To tList.Count - 1

                Strecke = CType(tList(j), ClsLINIVStrecke)

                GetAllStrecken.Add(Strecke)

            Next

        Next

    End Function
    ''' <summary>
    ''' Collects the end points of all Abschnitte keyed by PKZ. Exceptions are swallowed, so a
    ''' rejected key, or an Abschnitt with no Strecken whose PunktA/PunktE throw, simply adds
    ''' nothing.
    ''' </summary>
    Public Function GetAbschnittsendepunkte() As clsLINIVPunktdaten

        Dim i As Integer
        Dim Abschnitt As clsLinienabschnitt
        GetAbschnittsendepunkte = New clsLINIVPunktdaten

        For i = 0 To Me.Count - 1
            Abschnitt = CType(Me(i), clsLinienabschnitt)
            Try
                GetAbschnittsendepunkte.Add(Abschnitt.PunktA.PKZ, Abschnitt.PunktA)
            Catch

            End Try
            Try
                GetAbschnittsendepunkte.Add(Abschnitt.PunktE.PKZ, Abschnitt.PunktE)
            Catch

            End Try

        Next


    End Function

    ''' <summary>
    ''' Keeps an Abschnitt unless one of its ends has exactly one connection and that end point is
    ''' not IsAP. OrElse reads PunktA/PunktE only when the count is 1. Example: AnzVerbAP 1 with
    ''' PunktA.IsAP False drops the Abschnitt, while AnzVerbAP 3 keeps it regardless.
    ''' </summary>
    Public Function GetAbschnitteForKnAusgleichung() As clsLinienabschnitte


        Dim i As Integer
        Dim Abschnitt As clsLinienabschnitt
        GetAbschnitteForKnAusgleichung = New clsLinienabschnitte

        For i = 0 To Me.Count - 1
            Abschnitt = CType(Me(i), clsLinienabschnitt)
            If Abschnitt.AnzVerbAP <> 1 OrElse Abschnitt.PunktA.IsAP Then
                If Abschnitt.AnzVerbEP <> 1 OrElse Abschnitt.PunktE.IsAP Then
                    GetAbschnitteForKnAusgleichung.Add(Abschnitt)
                End If
            End If
        Next

    End Function
    Public Function UniteLINIVAbschnitte() As clsLinienabschnitte


        UniteLINIVAbschnitte = New clsLinienabschnitte


    End Function

End Class
