Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports NivDatenLib

''' <summary>
''' LINIV-Streckendateien (.s) über clsLINIVStrecken: lesen, schreiben, nach Linienverlauf sortieren,
''' Doppelmessungen mitteln, Normalhöhenkorrektion; Schleifenbildung mit Schleifenschlüssen
''' (clsNIVMultiSchleifen); Lattenpaar-Kalibrierdatei und CCD-Projektdatei (clsKalLatte); die
''' Fenster dazu. netz.s und netz.p beschreiben ein Netz aus den Knoten 101, 102, 103 (Dreieck) und
''' 104 (innen), die Linie 101-102 läuft über den Zwischenpunkt 105, 101-104 ist doppelt gemessen.
''' </summary>
Public Class NivLinivTests

    ''' <summary>
    ''' The number is padded to five digits after the prefix, so PKZ(101) gives the ten-character
    ''' "3512900101".
    ''' </summary>
    Private Shared Function PKZ(ByVal Nr As Integer) As String
        Return "35129" & Nr.ToString("00000")
    End Function

    ''' <summary>Strecken und Punkte, wie ein Aufrufer sie für die Schleifenbildung vorbereitet.</summary>
    Private Shared Function LiesNetz(ByRef Pd As clsLINIVPunktdaten) As clsLINIVStrecken
        ' Order matters: the lines are opened, the points read, and then AttachPunktInfos links
        ' the points to the lines. Pd is ByRef because BerechneNOK and BildeSchleifen need the
        ' point set too.
        Dim Str As New clsLINIVStrecken
        Assert.Null(Str.OpenFile(Daten("netz.s")))
        Pd = New clsLINIVPunktdaten
        Assert.Null(Pd.ReadFromFile(Daten("netz.p")))
        Str.AttachPunktInfos(Pd)
        Return Str
    End Function

    <Fact>
    Public Sub StreckendateiLesenUndUnveraendertSchreiben()
        Dim Str As New clsLINIVStrecken
        Assert.Null(Str.OpenFile(Daten("netz.s")))
        ' Eight records, because 101-104 is measured twice; after MittleStrecken there are seven.
        Assert.Equal(8, Str.Count)
        Assert.Equal("Steuerzeile 1", Str.Steuerzeile1.TrimEnd("%"c, " "c))
        Dim S As ClsLINIVStrecke = Str(3)
        Assert.Equal(PKZ(103), S.AP)
        Assert.Equal(PKZ(101), S.EP)
        ' DHM is in metres and WegKM in kilometres. The line form later shows these 8.6 km as
        ' "0860", that is, in units of 10 m.
        Assert.Equal(-10.0004, S.DHM, 9)
        Assert.Equal(8.6, S.WegKM, 9)
        Assert.Equal(New Date(2019, 5, 15), S.Datum)
        Assert.Equal("1003a", S.NrLiSchl)
        ' Steuerzeilen, Strecken, "-88", Kontrollstrecke und "-99" kommen Zeichen für Zeichen zurück
        Dim Datei As String = Path.GetTempFileName()
        Try
            Assert.Null(Str.WriteToFile(Datei, "8"))
            ' Comparing all lines shows that reading and writing lose nothing, not even the
            ' control lines or the end markers.
            Assert.Equal(File.ReadAllLines(Daten("netz.s")), File.ReadAllLines(Datei))
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub NachLinienverlaufSortiertSchreiben()
        Dim Str As New clsLINIVStrecken
        Assert.Null(Str.OpenFile(Daten("netz.s")))
        Dim Datei As String = Path.GetTempFileName()
        Try
            Assert.Null(Str.WriteSortedByOrdLiVerlaufToFile(Datei, "8", False))
            Dim Zeilen() As String = File.ReadAllLines(Datei)
            ' Linie 1001a steht in der Datei als 105-102 vor 101-105 und wird von 101 aus durchlaufen;
            ' jede Linie endet mit einem Leersatz
            Assert.Equal(PKZ(101) & PKZ(105), Zeilen(2).Substring(45, 20).Replace(" ", "0"))
            Assert.Equal(PKZ(105) & PKZ(102), Zeilen(3).Substring(45, 20).Replace(" ", "0"))
            Assert.Equal("%", Zeilen(4).Trim())
            Assert.Equal("-88", Zeilen(Zeilen.Length - 3).Substring(52, 3))
            Str = New clsLINIVStrecken
            Assert.Null(Str.OpenFile(Datei))
            ' Reading the sorted file back gives 8 lines again, so the inserted empty records are
            ' not counted as lines.
            Assert.Equal(8, Str.Count)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub DoppelmessungenWerdenGemittelt()
        Dim Pd As clsLINIVPunktdaten = Nothing
        Dim Str As clsLINIVStrecken = LiesNetz(Pd)
        ' The two measurements of 101-104 merge into one record, so Count drops from 8 to 7.
        Assert.Null(Str.MittleStrecken())
        Assert.Equal(7, Str.Count)
        ' 101-104 mit +4,0001 m (500 * 10 m) und 104-101 mit -4,0003 m (510 * 10 m)
        Dim S As ClsLINIVStrecke = Str.Cast(Of ClsLINIVStrecke)().Single(Function(x) x.EP = PKZ(104) And x.AP = PKZ(101))
        Assert.Equal(4.0002, S.DHM, 9)
        Assert.Equal(-2, CInt(S.Diff))
        Assert.Equal(5.05, S.WegKM, 9)
        ' eine einzelne Messung bleibt, wie sie ist
        Assert.Equal(1.001, Str.Cast(Of ClsLINIVStrecke)().Single(Function(x) x.EP = PKZ(105)).DHM, 9)

        ' drei Messungen einer Strecke werden gemeldet, nichts wird gemittelt
        Str.Add(S.CloneMe())
        Str.Add(S.CloneMe())
        Dim Err As PelroRix.clsErrCol = Str.MittleStrecken()
        Assert.Contains("mehr als 2x vorhanden", CType(Err(0), PelroRix.clsErrCol).Name)
        Assert.Equal(9, Str.Count)
    End Sub

    <Fact>
    Public Sub NormalhoehenkorrektionMitUndOhneSchwere()
        Dim Pd As clsLINIVPunktdaten = Nothing
        Dim Str As clsLINIVStrecken = LiesNetz(Pd)
        Assert.Equal("DHHN2016", CType(Pd.Item(PKZ(103)), clsLINIVPunkt).SystemHoehe)
        Assert.Equal("DHSN2016", CType(Pd.Item(PKZ(103)), clsLINIVPunkt).SystemSchwere)
        ' 103-101 (UTM 32, ETRS89): Breiten 50,614716° und 50,551847°, mittlere Höhe 105 m + 1,5 m:
        ' -0,00531 * (sin² 50,551847° - sin² 50,614716°) * 106,5 m = 0,00060878 m
        Dim S As ClsLINIVStrecke = Str(3)
        ' VerbNOK is the correction, and DHMNOK is the measured DHM plus that correction.
        Str.BerechneNOK(False, Pd.SystemLage)
        Assert.Equal(0.00060878, S.VerbNOK, 8)
        Assert.Equal(S.DHM + S.VerbNOK, S.DHMNOK, 12)
        ' mit beobachteter Schwere (981102/981100 mGal) gegen Normalschwere in Punkthöhe, mal dh
        Str.BerechneNOK(True, Pd.SystemLage)
        ' Observed gravity gives a smaller correction than normal gravity alone: 0.0004963 m
        ' against 0.00060878 m.
        Assert.Equal(0.0004963, S.VerbNOK, 8)
    End Sub

    <Fact>
    Public Sub SchleifenschlussIstSummeDerAbschnitte()
        Dim Pd As clsLINIVPunktdaten = Nothing
        Dim Str As clsLINIVStrecken = LiesNetz(Pd)
        Assert.Null(Str.MittleStrecken())
        ' Land and Ordnung must be set before BildeSchleifen, because they choose the allowed
        ' misclosure. Order 2 gives 3 mm times the square root of the perimeter in km.
        Str.Land = 5
        Str.Ordnung = 2
        Dim Sch As New clsNIVMultiSchleifen
        Assert.Null(Str.BildeSchleifen(Pd, Sch))

        ' dh der Linienabschnitte zwischen den Knoten, von Hand aus netz.s (101-104 gemittelt)
        Dim Dh As New Dictionary(Of String, Double) From {
            {"101>102", 1.001 + 0.9995}, {"102>103", 8.0002}, {"103>101", -10.0004},
            {"101>104", 4.0002}, {"102>104", 1.9998}, {"103>104", -5.9997}}
        Assert.Equal(1, Sch.Count)
        Dim Block As clsNIVSchleifen = Sch(0)
        Dim Knotenmengen As New List(Of String)
        Dim Aussen As clsNIVSchleife = Nothing
        For Each Schleife As clsNIVSchleife In Block
            ' Substring(7) keeps the last three digits, for example "101". Each loop is closed, so
            ' its first and last nodes are the same.
            Dim Kn = Schleife.GetKnoten().Cast(Of clsNIVKnoten)().Select(Function(k) k.PKZ.Substring(7)).ToList()
            Assert.Equal(Kn(0), Kn(Kn.Count - 1))
            Dim Summe As Double = 0
            For i As Integer = 0 To Kn.Count - 2
                ' Each step takes the forward key, or the reverse key with its sign flipped. If
                ' neither key exists, the dictionary throws, so every step must be a known
                ' section.
                Summe += If(Dh.ContainsKey(Kn(i) & ">" & Kn(i + 1)), Dh(Kn(i) & ">" & Kn(i + 1)), -Dh(Kn(i + 1) & ">" & Kn(i)))
            Next
            Assert.Equal(Summe, Schleife.SchleifenschlussMess, 9)
            ' Skip(1) drops the repeated start node. Sorting the rest names a loop regardless of
            ' where it starts and which way it runs.
            Knotenmengen.Add(String.Join(",", Kn.Skip(1).OrderBy(Function(k) k)))
            If Knotenmengen.Last() = "101,102,103" Then Aussen = Schleife
        Next
        ' drei Innenschleifen und das äußere Dreieck
        Assert.Equal({"101,102,103", "101,102,104", "101,103,104", "102,103,104"}, Knotenmengen.OrderBy(Function(k) k))
        ' äußeres Dreieck 8,17 + 8,06 + 8,60 km; zulässig nach NivFG, 2. Ordnung: 3 mm * Wurzel(km)
        Assert.Equal(24.83, Aussen.UmfangKM, 9)
        ' Worked example: 3 times sqrt(24.83) is about 3 times 4.983, which gives about 14.95.
        Assert.Equal(3 * Math.Sqrt(24.83), Aussen.SchleifenschlussMessZul, 9)

        ' je Schleife: Nr;Startpunkt;Anzahl Abschnitte;Schleifenschluss [m];Umfang [km]
        Dim Datei As String = Path.GetTempFileName()
        Try
            Assert.Null(Sch.ExportToFile(Datei))
            Dim Zeilen() As String = File.ReadAllLines(Datei).Where(Function(z) z <> "").ToArray()
            Assert.Equal(4, Zeilen.Length)
            ' Loop 0 is 101-103-104. Its closure is 10.0004 - 5.9997 - 4.0002 = 0.0005, and its
            ' perimeter is 8.60 + 4.70 + 5.05 = 18.35 km.
            Assert.Equal("0;3512900101;3;  0,0005; 18,3500", Zeilen(0))
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    ''' <summary>Zeile Index der Liste anklicken und doppelklicken, wie der Anwender es tut.</summary>
    Private Shared Sub Doppelklick(ByVal Frm As Form, ByVal Name As String, ByVal Index As Integer)
        ' The row is selected first, then the private handlers Name_Click and Name_DoubleClick are
        ' invoked in the order a user produces. If a handler name is missing, GetMethod returns
        ' Nothing and Invoke throws.
        Dim View As ListView = Liste(Frm, Name)
        View.Items(Index).Selected = True
        For Each Handler As String In {"_Click", "_DoubleClick"}
            Frm.GetType().GetMethod(Name & Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Frm, {View, EventArgs.Empty})
        Next
    End Sub

    ''' <summary>Schließt die Unterfenster vor dem Fenster, damit keines erst vom Finalizer abgeräumt wird.</summary>
    Private Shared Sub Schliessen(ByVal Frm As Form)
        ' Owned forms are closed depth-first, each subtree before its owner.
        For Each Unter As Form In Frm.OwnedForms
            Schliessen(Unter)
        Next
        Frm.Close()
    End Sub

    Private Shared Function Liste(ByVal Frm As Form, ByVal Name As String) As ListView
        ' The cast throws if the control named is not a ListView.
        Return CType(Testhilfen.Feld(Frm, Name), ListView)
    End Function

    Private Shared Function Feld(ByVal Frm As Form, ByVal Name As String) As String
        Return Testhilfen.Feld(Frm, Name).Text
    End Function

    <Fact>
    Public Sub StreckenfensterZeigenDieStrecken()
        Dim Pd As clsLINIVPunktdaten = Nothing
        Dim Str As clsLINIVStrecken = LiesNetz(Pd)
        ' NOK is computed before the form opens, so the last column holds 0.00060878 rounded to
        ' five decimals.
        Str.BerechneNOK(False, Pd.SystemLage)
        Using Frm As New frmViewLINIVStrecken With {.Strecken = Str}
            Frm.Show()
            Dim View As ListView = Liste(Frm, "viewStrecken")
            Assert.Equal(8, View.Items.Count)
            ' Skip(1) drops the first subitem. DH is shown with a decimal comma, while NOK uses a
            ' point.
            Assert.Equal({"", PKZ(103), PKZ(101), "-10,0004", "8,6", "  0.00061"},
                         View.Items(3).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(x) x.Text))
            Frm.Close()
        End Using
        ' frmViewLINIVStrecken und frmViewAbschnitt öffnen es modal; hier ohne Modus
        Using Frm As New frmViewLINIVStrecke With {.Strecke = Str(3)}
            Frm.Show()
            Assert.Equal(PKZ(103), Feld(Frm, "txtPKZA"))
            Assert.Equal("-10,0004", Feld(Frm, "txtDH"))
            ' 8.6 km appears as four digits in units of 10 m.
            Assert.Equal("0860", Feld(Frm, "txtWeg"))
            Assert.Equal("  0.00061", Feld(Frm, "txtNOK"))
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SchleifenfensterUndIhreUnterfenster()
        Dim Pd As clsLINIVPunktdaten = Nothing
        Dim Str As clsLINIVStrecken = LiesNetz(Pd)
        ' MittleStrecken runs before BildeSchleifen, as in the loop-closure test, so there are
        ' four loops.
        Assert.Null(Str.MittleStrecken())
        Dim Sch As New clsNIVMultiSchleifen
        Assert.Null(Str.BildeSchleifen(Pd, Sch))
        Using Frm As New frmViewSchleifen With {.Schleifen = Sch}
            Frm.Show()
            Assert.Equal(4, Liste(Frm, "viewAbschnitte").Items.Count)
            Assert.Equal("4", Feld(Frm, "txtAnzahl"))
            Assert.Equal("1", Feld(Frm, "txtAnzNetze"))

            ' Schleife 0 -> ihre Abschnitte -> Abschnitt 0 mit seinen Strecken
            Doppelklick(Frm, "viewAbschnitte", 0)
            Dim Schleife As clsNIVSchleife = Sch(0)(0)
            ' Single also asserts that the double click opened exactly one form of this type.
            Dim FrmS As Form = Frm.OwnedForms.Single(Function(f) TypeOf f Is frmViewSchleife)
            Assert.Equal("Schleife 0", FrmS.Text)
            Assert.Equal(3, Liste(FrmS, "viewAbschnitte").Items.Count)
            Assert.Equal(6, Liste(FrmS, "viewPunkte").Items.Count)   ' je Abschnitt Anfang und Ende
            Assert.Equal(Schleife.StartPKZ, Feld(FrmS, "txtStartPKZ"))
            ' Format2 with "##0.0000" gives the text the form is expected to show.
            Assert.Equal(PelroRix.Format2(Schleife.SchleifenschlussMess, "##0.0000"), Feld(FrmS, "txtSchluss"))
            Doppelklick(FrmS, "viewAbschnitte", 0)
            Dim Abschnitt As clsLinienabschnitt = CType(Schleife.KnVerb(0), clsNivKnVerb).Abschnitt
            Dim FrmA As Form = FrmS.OwnedForms.Single(Function(f) TypeOf f Is frmViewAbschnitt)
            Assert.Equal(Abschnitt.Strecken.Count, Liste(FrmA, "viewStrecken").Items.Count)
            Assert.Equal(Abschnitt.AP, Feld(FrmA, "txtAP"))
            Assert.Equal(PelroRix.Format2(Abschnitt.GetDh(), "##0.0000"), Feld(FrmA, "txtDH"))

            ' Knotenpunkte -> Knoten 101 mit seinen drei Verbindungen
            CType(Testhilfen.Feld(Frm, "cmdKnoten"), Button).PerformClick()
            Dim FrmK As Form = Frm.OwnedForms.Single(Function(f) TypeOf f Is frmViewKnotenpunkte)
            Assert.Equal(4, Liste(FrmK, "viewAbschnitte").Items.Count)
            Doppelklick(FrmK, "viewAbschnitte", 0)
            Dim FrmK1 As Form = FrmK.OwnedForms.Single(Function(f) TypeOf f Is frmViewKnotenpunkt)
            Assert.Equal(PKZ(101), Feld(FrmK1, "txtPKZ"))
            ' Node 101 connects to 102, 103 and 104.
            Assert.Equal(3, Liste(FrmK1, "viewAbschnitte").Items.Count)

            ' Linienabschnitte und LINIV-Punkte
            CType(Testhilfen.Feld(Frm, "cmdAbschnitte"), Button).PerformClick()
            Dim FrmL As Form = Frm.OwnedForms.Single(Function(f) TypeOf f Is frmViewLinienabschnitte)
            ' Six sections, matching the six node pairs in the loop-closure test.
            Assert.Equal(6, Liste(FrmL, "viewAbschnitte").Items.Count)
            CType(Testhilfen.Feld(Frm, "cmdPunkte"), Button).PerformClick()
            Dim FrmP As Form = Frm.OwnedForms.Single(Function(f) TypeOf f Is frmViewLINIVPunkte)
            ' Five points: the four nodes plus the intermediate point 105.
            Assert.Equal(5, Liste(FrmP, "viewPunkte").Items.Count)
            ' Owned forms are closed before Frm, and Using then disposes it.
            Schliessen(Frm)
        End Using
    End Sub

    <Fact>
    Public Sub LattenpaarKaldateiLesenUndSchreiben()
        ' wie clsZWIRNKalPaar.LiesKalibrierDatei: beide Latten mit kleiner und großer Teilung
        Dim L1 As New clsZWIRNKalLatte, L2 As New clsZWIRNKalLatte, Paar As Integer
        ' ReadKaldatei fills both rods and Paar through its arguments and returns Nothing on
        ' success.
        Assert.Null(New clsKalLatte().ReadKaldatei(Daten("lattenpaar.kal"), L1.KalLatte, L2.KalLatte, Paar))
        Assert.Equal(5, Paar)
        Dim K As clsKalLatte = L1.KalLatte
        Assert.Equal("12345", K.KalTKl.Lattennummer)
        Assert.Equal(New Date(2019, 3, 1), K.Datum)
        Assert.Equal("LAMUST", K.Eichstelle)
        Assert.Equal("10", K.KoeffWert)
        Assert.Equal("I", K.KoeffArt)
        Assert.Equal("P", L2.KalLatte.KoeffArt)
        Assert.Equal("-3.2", K.KalTKl.Lattenmeter)
        Assert.Equal("-3.0", K.KalTGr.Lattenmeter)
        Assert.Equal("", K.KalTKl.DLattenmeter)
        Assert.Equal("k", K.KalTKl.Teilung)
        ' vier Teilstriche: die erste Hälfte zur kleinen, die zweite zur großen Teilung
        Assert.Equal(4, K.AnzTeilStriche)
        ' The four strokes split two and two between the small and the large division.
        Assert.Equal({3.0, -2.0}, K.KalTKl.StrichVerb.Cast(Of clsKalStrichVerb)().Select(Function(s) s.VerbMM1000))
        Assert.Equal({0.0, 5.0}, K.KalTGr.StrichVerb.Cast(Of clsKalStrichVerb)().Select(Function(s) s.VerbMM1000))
        Assert.Equal(0, L2.KalLatte.AnzTeilStriche)

        ' zurückgeschrieben ergibt sich dieselbe Datei, und sie liest sich wieder
        L1.KalLatte.Latte = New clsNivLatte With {.Nr = "12345"}
        L2.KalLatte.Latte = New clsNivLatte With {.Nr = "12346"}
        Dim Datei As String = Path.GetTempFileName()
        Try
            Assert.Null(clsKalLatte.WriteKaldatei(Datei, L1.KalLatte, L2.KalLatte, Paar))
            Assert.Equal(File.ReadAllLines(Daten("lattenpaar.kal")), File.ReadAllLines(Datei))
            Dim M1 As New clsZWIRNKalLatte, M2 As New clsZWIRNKalLatte
            Assert.Null(New clsKalLatte().ReadKaldatei(Datei, M1.KalLatte, M2.KalLatte, Paar))
            Assert.Equal(4, M1.KalLatte.AnzTeilStriche)
            Assert.Equal("12346", M2.KalLatte.KalTKl.Lattennummer)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub CCDProjektdateiLesen()
        Dim K As New clsKalLatte
        Assert.Null(K.ReadFileFromCCD(Daten("ccd_projekt.txt")))
        ' rechte Teilung (Striche 1-4) ist die kleine, linke (5-8) die große; Kopfdaten gelten für beide
        Assert.Equal("12345", K.KalTGr.Lattennummer)
        Assert.Equal("GPCL3", K.KalTGr.LattenTyp)
        Assert.Equal("LA Muster", K.KalTKl.Auftraggeber)
        Assert.Equal(New Date(2019, 3, 1), K.KalTGr.Datum)
        Assert.Equal("-3.2", K.KalTKl.Lattenmeter)
        Assert.Equal("-3.0", K.KalTGr.Lattenmeter)
        Assert.Equal("k", K.KalTKl.Teilung)
        Assert.Equal("g", K.KalTGr.Teilung)
        ' Eight strokes in all, four for each division.
        Assert.Equal(8, K.AnzTeilStriche)
        ' NaN bleibt als leerer Wert an seiner Stelle, die Striche sind ab dem ersten gezählt
        Dim Gr = K.KalTGr.StrichVerb.Cast(Of clsKalStrichVerb)()
        ' The empty value keeps its place at index 1. LfdNr runs 5 to 8 because the large
        ' division's strokes follow the small division's strokes 1 to 4.
        Assert.Equal({"0.001", "", "0.002", "0.004"}, Gr.Select(Function(s) s.Verb))
        Assert.Equal({5, 6, 7, 8}, Gr.Select(Function(s) CInt(s.LfdNr)))
    End Sub

End Class
