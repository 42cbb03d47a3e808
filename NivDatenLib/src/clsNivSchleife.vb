' Models levelling loops as ordered lists of node connections and derives each loop's closure
' error, allowed closure, circumference and mean position; the collection class computes these for
' every loop. Each connection carries a line section whose start and end point IDs (AP, EP),
' height difference and length are read. Direction along the loop is not stored per connection:
' each walk starts at StartPKZ and decides it again by matching the current point ID against AP or
' EP. Reordering the list with ChangeDir therefore changes the traversal of every later walk.
' FindNearestSchleife and GetIdxDrittelSchluss read cached values that BerechneWerte fills in a
' fixed order.
Imports PelroRix

''' <summary>
''' Klasse clsNivschleife und clsNivschleifen
''' enthält die Verbindungen in ArrayList KnVerb als Records von clsNivKnVerb.
''' Zu jedem Record können Referenzen (ObjID) abgelegt werden, z.B. zur ObjID der zugeh. Fläche
''' Die KnVerb-Records einer Schleife sind idR. so angeordnet, dass die Y-Koord. des jeweiligen Zielknotens
''' größer ist als die des Aktknotens, dass also Richtung Norden gezeichnet wird.
''' Ausgenommen hiervon sind Schleifen im Bereich des Äquators. Hier ist die obere Y-Koord. die des Zielknotens.
''' jedoch kann es auch sinnvoll sein, dass KnVerb in absolut entgegengesetzte Richtung traversiert wird, wenn man es
''' mit einer Ringschleife zu tun hat, wo ja nur eine Richtung möglich ist.
''' </summary>
''' <remarks></remarks>
Public Class clsNIVSchleife


    Private mKey As Integer
    ''' <summary>
    ''' Ordered connections (clsNivKnVerb). Each walk below follows the shared point ID from one
    ''' entry to the next, so consecutive entries are expected to share an end point.
    ''' </summary>
    Private mKnVerb As New ArrayList

    Private mStartPKZ As String           'PKZ des Start
    Private mSchlussMess As Double        'dh = Schlussfehler Gradientenlinie
    Private mSchlussMessZul As Double     'dh zul als ND unter Annahme Latsigma HK=1mm ND A3, anteilig a geschätzt
    Private mYMittel As Double            'Mittelwert Y
    Private mXMittel As Double            'Mittelwert X
    Private mUmfangKM As Double
    ''' <summary>
    ''' Only stored here; none of the calculations in this class read it.
    ''' </summary>
    Private mIsUmringSchleife As Boolean = False


    ReadOnly Property UmfangKM As Double
        Get
            Return mUmfangKM
        End Get
    End Property
    ReadOnly Property YMittel() As Double
        Get
            Return mYMittel
        End Get
    End Property
    ReadOnly Property XMittel() As Double
        Get
            Return mXMittel
        End Get
    End Property
    Property IsUmringSchleife As Boolean
        Get
            Return mIsUmringSchleife
        End Get
        Set(ByVal Value As Boolean)
            mIsUmringSchleife = Value
        End Set
    End Property
    ReadOnly Property SchleifenschlussMess() As Double
        Get
            Return mSchlussMess
        End Get
    End Property
    ReadOnly Property SchleifenschlussMessMM() As Double
        Get
            ' Multiplying by 1000 gives the millimetre value that GetIdxDrittelSchluss compares
            ' with the allowed closure.
            Return mSchlussMess * 1000.0!
        End Get
    End Property
    ''' <summary>
    ''' Schleifenschluss zulässig
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property SchleifenschlussMessZul() As Double
        Get
            Return mSchlussMessZul
        End Get
        Set(ByVal Value As Double)
            mSchlussMessZul = Value
        End Set
    End Property
    Property StartPKZ() As String
        Get
            Return mStartPKZ
        End Get
        Set(ByVal Value As String)
            mStartPKZ = Value
        End Set
    End Property
    Property Key() As Integer
        Get
            Return mKey
        End Get
        Set(ByVal Value As Integer)
            mKey = Value
        End Set
    End Property
    ReadOnly Property KnVerb() As ArrayList
        Get
            Return mKnVerb
        End Get
    End Property
    Sub AddKnVerb(ByVal knvb As clsNivKnVerb)
        mKnVerb.Add(knvb)
    End Sub
    ''' <summary>
    ''' Sets the Akt flag of every connection to the same value; an empty loop is left unchanged.
    ''' </summary>
    Sub AktVerb(ByVal status As Boolean)
        If mKnVerb.Count > 0 Then
            For i As Integer = 0 To mKnVerb.Count - 1
                CType(mKnVerb(i), clsNivKnVerb).Akt = status
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mittelwert Y und Mittelwert X der Stützpunkte
    ''' </summary>
    ''' <remarks></remarks>
    Sub BerechneKnKoordMittel()
        ' Uses the points of all Strecken, not only the connection end nodes. If no point is
        ' counted, the previous means stay, because the helper only writes its ByRef outputs when
        ' anz is above zero.
        GetKoordMittelStrecken(mYMittel, mXMittel)
    End Sub

    ''' <summary>
    ''' macht Mittelwert Y und Mittelwert X der Knoten aller Verbindungen
    ''' </summary>
    ''' <param name="ym">Mittelwert Y</param>
    ''' <param name="xm">Mittelwert X</param>
    ''' <remarks></remarks>
    Private Sub GetKoordMittelKnoten(ByRef ym As Double, ByRef xm As Double)
        Dim i As Integer
        Dim xsum, lng As Double
        Dim aktpn As clsLINIVPunkt
        Dim anz As Integer = 0


        ' Each connection adds both of its end nodes, so a node shared by two connections is
        ' counted twice. In a closed loop where every node joins exactly two connections, the
        ' result equals the plain node mean.
        lng = 0 : xsum = 0
        For i = 0 To mKnVerb.Count - 1
            With CType(mKnVerb(i), clsNivKnVerb)
                aktpn = .Aktknoten.pPunkt
                lng += aktpn.YM : xsum += aktpn.XM : anz = anz + 1
                aktpn = .Zielknoten.pPunkt
                lng += aktpn.YM : xsum += aktpn.XM : anz = anz + 1
            End With
        Next
        If anz > 0 Then
            ym = lng / anz
            xm = xsum / anz
        End If
    End Sub

    ''' <summary>
    ''' macht Mittelwert Y und Mittelwert X der Punkte aller Strecken
    ''' </summary>
    ''' <param name="ym">Mittelwert Y</param>
    ''' <param name="xm">Mittelwert X</param>
    ''' <remarks></remarks>
    Private Sub GetKoordMittelStrecken(ByRef ym As Double, ByRef xm As Double)
        Dim abschnitt As clsLinienabschnitt
        Dim strk As ClsLINIVStrecke
        Dim i, j As Integer
        Dim xsum, lng As Double
        Dim aktpn As clsLINIVPunkt
        Dim anz As Integer = 0


        ' Every Strecke adds its start and end point, so a point joining two consecutive Strecken
        ' is weighted twice; for example, Strecken A-B and B-C give (A+2B+C)/4.
        lng = 0 : xsum = 0
        For i = 0 To mKnVerb.Count - 1
            abschnitt = CType(mKnVerb(i), clsNivKnVerb).Abschnitt
            For j = 0 To abschnitt.Strecken.Count - 1
                strk = CType(abschnitt.Strecken(j), ClsLINIVStrecke)
                aktpn = strk.PunktA
                lng += aktpn.YM : xsum += aktpn.XM : anz = anz + 1
                aktpn = strk.PunktE
                lng += aktpn.YM : xsum += aktpn.XM : anz = anz + 1
            Next
        Next
        If anz > 0 Then
            ym = lng / anz
            xm = xsum / anz
        End If
    End Sub

    Sub BerechneUmfangKm()
        mUmfangKM = GetUmfangKm_()
    End Sub
    Private Function GetUmfangKm_() As Double
        Dim lng As Double
        Dim abschnitt As clsLinienabschnitt

        ' Sums the path length of each section in kilometres; an empty loop yields 0.
        For i As Integer = 0 To mKnVerb.Count - 1
            abschnitt = CType(mKnVerb(i), clsNivKnVerb).Abschnitt
            lng += abschnitt.GetWegKm()
        Next
        Return lng
    End Function


    Sub ChangeDir()
        Dim idxMitte As Integer
        Dim dumm As clsNivKnVerb
        Dim idxA, idxE As Integer

        If KnVerb.Count > 1 Then
            ' Swaps pairs from both ends toward the middle, reversing the order in place. With 5
            ' connections idxMitte is 2, so entries 0↔4 and 1↔3 swap and entry 2 stays. StartPKZ
            ' and the nodes inside each connection are untouched, so later walks start at the same
            ' point but pass the connections in the opposite sequence.
            idxMitte = CInt(Math.Floor(KnVerb.Count / 2))
            idxA = 0
            idxE = KnVerb.Count - 1
            For i As Integer = 0 To idxMitte - 1
                dumm = CType(KnVerb(idxA), clsNivKnVerb)
                KnVerb(idxA) = KnVerb(idxE)
                KnVerb(idxE) = dumm
                idxA = idxA + 1
                idxE = idxE - 1
            Next

        End If
    End Sub

    Sub BerechneSchlussMess()
        mSchlussMess = BerechneSchluss()
    End Sub

    ''' <summary>
    ''' setzt mSchlussMessZul = 2 sqrt(Umfang km), wenn keine amtl. Maßzahlen vorh. sind
    ''' </summary>
    ''' <param name="Land"></param>
    ''' <param name="Ordnung"></param>
    ''' <remarks></remarks>
    Sub BerechneSchlussMessZul(ByVal Land As Integer, ByVal Ordnung As Integer)
        Dim haupt, nachk As Double
        Dim invalid As Integer

        ' A negative Land or Ordnung (the collection's default is -1) skips the lookup and uses
        ' 2·√(circumference km); 16 km, for example, gives 8, which GetIdxDrittelSchluss treats as
        ' millimetres. BerechneUmfangKm must already have run.
        If Land < 0 Or Ordnung < 0 Then
            mSchlussMessZul = 2 * mUmfangKM ^ 0.5!
            Exit Sub
        End If
        ' ZulWiderspruchSchleife fills haupt, nachk and invalid; only nachk is used, and a
        ' negative invalid falls back to the same square-root rule.
        ZulWiderspruchSchleife(Land, Ordnung, mUmfangKM, haupt, nachk, invalid)
        If invalid < 0 Then
            'keine amtl. Maßzahlen vorh.
            mSchlussMessZul = 2 * mUmfangKM ^ 0.5!
        Else
            mSchlussMessZul = nachk
        End If

    End Sub

    ''' <summary>
    ''' macht ArrayList aller Strecken der Schleife in Richtung der Schleife; 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetStrecken() As ArrayList
        Dim arr As New ArrayList
        Dim aktarr As ArrayList
        Dim strecke As clsLINIVStrecke

        ' Appends sections in list order and each section's Strecken in their stored order; a
        ' section walked from EP to AP is not reversed here.
        For Wk As Integer = 0 To mKnVerb.Count - 1
            aktarr = CType(mKnVerb(Wk), clsNivKnVerb).Abschnitt.Strecken
            For i As Integer = 0 To aktarr.Count - 1
                strecke = aktarr(i)
                arr.Add(strecke)
            Next
        Next
        Return arr
    End Function

    Function GetKnoten() As ArrayList
        Dim arr As New ArrayList
        Dim knverb As clsNivKnVerb
        Dim idx As Integer
        Dim epkz As String
        Dim aktknoten, zielknoten As clsNIVKnoten

        If mKnVerb.Count > 0 Then
            ' Startknoten bestimmen
            knverb = CType(mKnVerb(0), clsNivKnVerb)
            aktknoten = knverb.Aktknoten
            zielknoten = knverb.Zielknoten
            epkz = zielknoten.PKZ
            ' Orientieren zum Start
            If aktknoten.PKZ <> Me.StartPKZ Then
                Dim kndum As clsNIVKnoten
                kndum = aktknoten : aktknoten = zielknoten : zielknoten = kndum
                epkz = zielknoten.PKZ
            End If
            arr.Add(aktknoten) : arr.Add(zielknoten)
            If mKnVerb.Count > 1 Then
                For idx = 1 To mKnVerb.Count - 1
                    knverb = CType(mKnVerb(idx), clsNivKnVerb)
                    aktknoten = knverb.Aktknoten
                    zielknoten = knverb.Zielknoten
                    ' Each later connection contributes only the end that does not match the
                    ' previous node ID. Three connections therefore give four nodes, and if the
                    ' loop closes, the last node equals the first.
                    If aktknoten.PKZ = epkz Then
                        arr.Add(zielknoten) : epkz = zielknoten.PKZ
                    Else
                        arr.Add(aktknoten) : epkz = aktknoten.PKZ
                    End If
                Next
            End If
        End If
        Return arr
    End Function

    Function GetPunktliste() As ArrayList
        Dim arr As ArrayList
        Dim lpn As clsLINIVPunkt
        Dim idx As Integer
        Dim apkz As String = StartPKZ
        Dim epkz As String
        Dim abschnitt As clsLinienabschnitt
        Dim punktfolge As ArrayList

        arr = New ArrayList
        If mKnVerb.Count > 0 Then
            abschnitt = CType(mKnVerb(0), clsNivKnVerb).Abschnitt
            punktfolge = abschnitt.GetPunktfolge()

            epkz = abschnitt.EP
            ' A section is added forward (AP to EP) when the current point ID is not its EP, and
            ' the walk continues from EP. Otherwise its points are added in reverse and the walk
            ' continues from AP. The same rule is applied to every following section.
            If apkz <> epkz Then
                For i As Integer = 0 To punktfolge.Count - 1
                    lpn = CType(punktfolge(i), clsLINIVPunkt)
                    arr.Add(lpn)
                Next
                apkz = epkz
            Else
                For i As Integer = punktfolge.Count - 1 To 0 Step -1
                    lpn = CType(punktfolge(i), clsLINIVPunkt)
                    arr.Add(lpn)
                Next
                apkz = abschnitt.AP
            End If
            If mKnVerb.Count > 1 Then
                For idx = 1 To mKnVerb.Count - 1
                    abschnitt = CType(mKnVerb(idx), clsNivKnVerb).Abschnitt
                    punktfolge = abschnitt.GetPunktfolge()

                    epkz = abschnitt.EP
                    If apkz <> epkz Then
                        For i As Integer = 0 To punktfolge.Count - 1
                            lpn = CType(punktfolge(i), clsLINIVPunkt)
                            arr.Add(lpn)
                        Next
                        apkz = epkz
                    Else
                        For i As Integer = punktfolge.Count - 1 To 0 Step -1
                            lpn = CType(punktfolge(i), clsLINIVPunkt)
                            arr.Add(lpn)
                        Next
                        apkz = abschnitt.AP
                    End If

                Next
            End If
        End If
        Return arr
    End Function

    Private Function BerechneSchluss() As Double

        Dim aktverb As clsNivKnVerb
        Dim apkz, epkz As String
        Dim dh As Double
        Dim lng As Double
        Dim i As Integer

        lng = 0.0!

        apkz = mStartPKZ
        For i = 0 To mKnVerb.Count - 1
            aktverb = CType(mKnVerb(i), clsNivKnVerb)
            dh = aktverb.Abschnitt.GetDh()
            epkz = aktverb.Abschnitt.AP
            ' When the current point is not the section's AP, the section is walked backwards: its
            ' height difference is negated and the walk continues at AP; otherwise it continues at
            ' EP. Example: start P1, section P1→P2 with dh +0.5, then section P3→P2 with dh +0.3,
            ' gives 0.5 − 0.3 = 0.2.
            If apkz <> epkz Then
                dh = -dh
                apkz = aktverb.Abschnitt.AP
            Else
                apkz = aktverb.Abschnitt.EP
            End If

            lng = lng + dh
        Next
        Return lng

    End Function
    ''' <summary>
    ''' 0 ... 2 hängt davon ab, in welchem Drittel des zulässigen Schlußfehlers der Schluß liegt.
    ''' Liegt auch sSchluß außerhalb der Toleranz, z.B. bei Bestand, wird 3 geliefert.
    ''' </summary>
    ''' <returns>0 ... 3</returns>
    ''' <remarks></remarks>
    Public Function GetIdxDrittelSchluss() As Integer
        ' The default 3 means outside the tolerance. Only absolute values are compared, so the
        ' sign of the closure does not matter.
        Dim idx As Integer = 3
        Dim zul As Double
        Dim ist As Double

        zul = Math.Abs(Me.SchleifenschlussMessZul)
        ist = Math.Abs(Me.SchleifenschlussMessMM)
        ' With an allowed closure of 6 mm, a closure of 1.5 gives 0, 4 gives 1, 5 gives 2, and 7
        ' stays at 3. With zul equal to 0, only an exact zero closure gets 0.
        If ist <= zul / 3 Then
            idx = 0
        ElseIf ist <= zul / 3 * 2 Then
            idx = 1
        ElseIf ist <= zul Then
            idx = 2
        End If

        Return idx

    End Function
    Function ExportToString() As String
        Dim ret As String = ""
        ' Builds one line of the form Key;StartPKZ;connection count;closure;circumference, with
        ' both numbers formatted to four decimals via Format2 and ChangePunktToKomma. If any step
        ' throws, the text built up to that point is returned.
        Try
            ret = mKey.ToString
            ret = ret + ";" + Me.StartPKZ
            ret = ret + ";" + CStr(Me.KnVerb.Count)
            ret = ret + ";" + modFB712EngTools.ChangePunktToKomma(modFB712EngTools.Format2(Me.SchleifenschlussMess, "##0.0000"))
            ret = ret + ";" + modFB712EngTools.ChangePunktToKomma(modFB712EngTools.Format2(Me.UmfangKM, "##0.0000"))
            ret = ret + vbNewLine
        Catch ex As Exception

        End Try

        Return ret
    End Function
End Class

Public Class clsNIVSchleifen
    Inherits ArrayList

    ''' <summary>
    ''' Both default to -1, which makes BerechneSchlussMessZul use the square-root fallback until
    ''' real values are set.
    ''' </summary>
    Private mLand As Integer = -1
    Private mOrdnung As Integer = -1

    Property Land() As Integer
        Get
            Return mLand
        End Get
        Set(ByVal Value As Integer)
            mLand = Value
        End Set
    End Property
    Property Ordnung() As Integer
        Get
            Return mOrdnung
        End Get
        Set(ByVal Value As Integer)
            mOrdnung = Value
        End Set
    End Property


    ''' <summary>
    ''' Dreht alle Schleifen ab StartIdx um.
    ''' </summary>
    ''' <param name="StartIdx"></param>
    ''' <remarks></remarks>
    Sub ChangeDirStartBy(ByVal StartIdx As Integer)
        ' Loops from StartIdx up to the last one are reversed only when StartIdx is at most Count -
        ' 1.
        If StartIdx <= Me.Count - 1 Then

            For i As Integer = StartIdx To Me.Count - 1
                CType(Me(i), clsNIVSchleife).ChangeDir()
            Next
        End If
    End Sub
    ''' <summary>
    ''' AbstandMin is both threshold and result: only loops strictly closer than the incoming value
    ''' are taken, so the caller must preset it, for example to Double.MaxValue. Distances are
    ''' measured to the cached YMittel/XMittel. The method returns Nothing if no loop qualifies, and
    ''' on equal distances the earlier loop is kept.
    ''' </summary>
    Function FindNearestSchleife(ByVal Y As Double, ByVal x As Double, ByRef AbstandMin As Double) As clsNIVSchleife
        Dim Punkt As clsNIVSchleife = Nothing
        Dim aktSchleife As clsNIVSchleife
        Dim abstand As Double

        For i As Long = 0 To Me.Count - 1
            aktSchleife = CType(Me(CInt(i)), clsNIVSchleife)
            abstand = Math.Sqrt((aktSchleife.YMittel - Y) ^ 2 + (aktSchleife.XMittel - x) ^ 2)
            If abstand < AbstandMin Then
                AbstandMin = abstand
                Punkt = aktSchleife
            End If
        Next
        Return Punkt
    End Function

    Sub BerechneWerte()
        Dim Schleife As clsNIVSchleife

        For i As Integer = 0 To Me.Count - 1
            Schleife = CType(Me(i), clsNIVSchleife)
            ' The order matters: BerechneUmfangKm must come before BerechneSchlussMessZul, which
            ' reads the stored circumference. The closure walk starts at each loop's StartPKZ, so
            ' that must be set beforehand.
            Schleife.BerechneSchlussMess()
            Schleife.BerechneKnKoordMittel()
            Schleife.BerechneUmfangKm()
            Schleife.BerechneSchlussMessZul(mLand, mOrdnung)
        Next
    End Sub

    Public Function ExportToString() As String
        Dim ret As String = ""
        Dim data As String
        Dim Schleife As clsNIVSchleife
        Dim flnr As Integer

        flnr = FreeFile()

        ' Concatenates the per-loop lines in collection order; an empty collection returns an
        ' empty string.
        If Me.Count > 0 Then
            For i As Integer = 0 To Me.Count - 1
                Schleife = CType(Me.Item(i), clsNIVSchleife)
                data = Schleife.ExportToString
                ret = ret + data
            Next
        End If
        Return ret
    End Function
End Class
