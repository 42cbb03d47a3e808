Imports System.IO
Imports System.Windows.Forms
Imports NivDatenLib

''' <summary>
''' ZWIRN-Nivellementdaten über clsZWIRNStrecken (lesen, dh, speichern), die Schlüsseltabelle im
''' Format von SchluesseldateiLib über clsNivSchlTab (Abgleich, Protokollkopf), Hin- und
''' Rückmessungen über clsZWIRNHRStrecken (Widersprüche gegen die zulässigen Werte aus NivFG)
''' und die Fenster dazu.
''' zwirn.dat: 125→126 hin und zurück (2 Aufstellungen, Widerspruch 0,3 mm), 126→127 hin und
''' zurück (1 Aufstellung, Widerspruch 1,2 mm).
''' </summary>
Public Class NivZwirnTests

    ''' <summary>
    ''' Each test that needs data calls this for a fresh collection, so headers changed in one test
    ''' never reach another; ReadFromFile returns Nothing when the file was read without errors and
    ''' an error tree otherwise, and Dh and Weg are only asserted after BerechneDHWeg has run.
    ''' </summary>
    Private Shared Function Lesen() As clsZWIRNStrecken
        Dim Strecken As New clsZWIRNStrecken
        Assert.Null(Strecken.ReadFromFile(Daten("zwirn.dat")))
        Strecken.BerechneDHWeg()
        Return Strecken
    End Function

    <Fact>
    Public Sub ZwirnDateiLesenUndSpeichern()
        Dim Strecken As clsZWIRNStrecken = Lesen()
        ' Four Strecken for the two point pairs: index 1 is the return run from 126 to 125, which
        ' the key-table test and the pair test both rely on.
        Assert.Equal(4, Strecken.Count)
        Dim S As clsZWIRNStrecke = Strecken(0)
        Assert.Equal("35129001251", S.AP)
        Assert.Equal("3512-9-00126-1", S.EPStrich)
        Assert.Equal(13, S.version)
        Assert.Equal("0830", S.ZeitB)
        Assert.Equal(2, S.BeobAufSt.Count)
        ' Raw readings are integers in 0.01 mm; for the height difference below, -1544 and -1560
        ' sum to -3104, i.e. -31.04 mm, halved to -15.52 mm or -0.01552 m.
        Assert.Equal(115020, CType(S.BeobAufSt(1), clsZWIRNAufSt).V2)
        ' (233456 - 235000 + 233470 - 235030) * 0,01 mm, bei VERSION 13 halbiert
        Assert.Equal(-0.01552, S.Dh, 9)
        ' Weg is in metres: the pair test turns these 110 into 0.11 km for the tolerance.
        Assert.Equal(110, S.Weg)
        ' ein zweiter Lauf rechnet den Weg neu, statt ihn aufzuaddieren
        Strecken.BerechneDHWeg()
        Assert.Equal(110, S.Weg)

        Dim Datei As String = Path.GetTempFileName()
        Try
            Assert.Null(Strecken.SaveFileAs(Datei))
            Dim Neu As New clsZWIRNStrecken
            ' Round trip: the saved file is read and recomputed like the original, and EP and Dh
            ' must agree to nine decimals for all four Strecken, so rounding the readings on save
            ' would fail this loop.
            Assert.Null(Neu.ReadFromFile(Datei))
            Neu.BerechneDHWeg()
            Assert.Equal(4, Neu.Count)
            For i As Integer = 0 To 3
                Assert.Equal(CType(Strecken(i), clsZWIRNStrecke).EP, CType(Neu(i), clsZWIRNStrecke).EP)
                Assert.Equal(CType(Strecken(i), clsZWIRNStrecke).Dh, CType(Neu(i), clsZWIRNStrecke).Dh, 9)
            Next
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub ZwirnFehlerhafterSatzUndFehlenderSchluessel()
        ' erste Strecke mit nicht numerischem BODEN: der Satz wird in seiner Zeile gemeldet, die
        ' Strecke ohne BODEN als unvollständig abgewiesen (Fehler, nicht Warnung)
        Dim Datei As String = Path.GetTempFileName()
        Try
            File.WriteAllLines(Datei, File.ReadAllLines(Daten("zwirn.dat")).Take(13).Select(Function(z) z.Replace("BODEN 2", "BODEN x")))
            Dim Err As PelroRix.clsErrCol = New clsZWIRNStrecken().ReadFromFile(Datei)
            ' ErrCode -1 marks a failed read; the two top-level nodes come in order: first the
            ' faulty line with its cause nested, then the rejected Strecke, named by AP, EP and
            ' its starting line.
            Assert.Equal(-1, Err.ErrCode)
            Assert.Equal(2, Err.Count)
            Dim Satz As PelroRix.clsErrCol = Err(0)
            Assert.Equal("Fehler in Zeile 9", Satz.Name)
            Assert.Equal("Wert x des Schlüssel BODEN nicht numerisch", CType(Satz(0), PelroRix.clsErrCol).Name)
            Dim Str As PelroRix.clsErrCol = Err(1)
            Assert.Equal("Strecke von 35129001251 nach 35129001261 (ab Zeile 1) unvollständig", Str.Name)
            Dim Kopf As PelroRix.clsErrCol = Str(0)
            Assert.Equal("Headerdaten unvollständig", Kopf.Name)
            Assert.Equal("Schlüssel BODEN nicht vorhanden", CType(Kopf(0), PelroRix.clsErrCol).Name)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub SchluesseltabelleAbgleichUndProtokollkopf()
        Dim Tab As New clsNivSchlTab
        ' LiesSchluesselTabelle also returns Nothing on success; the lookups below go by numeric
        ' key, and the protocol lines at the end show the same keys padded to four digits, such as
        ' 42 as 0042.
        Assert.Null(Tab.LiesSchluesselTabelle(Daten("SchlTab.txt")))
        Assert.Equal("Mustermann, Max", Tab.GetBeob(42))
        Assert.Equal("Vermessungsstelle Muster", Tab.GetStelleByBeob(42))
        Assert.Equal(5, Tab.GetInstrTypNr(12))
        Assert.Equal("12346", Tab.GetLatte2Nr(5))
        Assert.Equal(3, Tab.GetKeyLINIVAblFolge(3))

        Dim Strecken As clsZWIRNStrecken = Lesen()
        Assert.Null(Strecken.CheckBySchlTab(Tab))
        ' unbekanntes Instrument und Lufttemperatur außerhalb von -20..40 (80 = -20)
        Dim Hd As clsZWIRNHeader = CType(Strecken(1), clsZWIRNStrecke).Hd
        ' Hd is indexed by key and holds values as strings; the change goes straight into the
        ' Strecke, as the next check sees it.
        Hd("INSTR") = "13"
        Hd("LU_TEMP") = "60"
        Dim Err As PelroRix.clsErrCol = Strecken.CheckBySchlTab(Tab)
        ' Only Strecke 1 was changed, so one group comes back, named start-end with a dash, and it
        ' holds both findings rather than stopping at the first.
        Assert.Single(Err)
        Dim Str As PelroRix.clsErrCol = Err(0)
        Assert.Equal("Strecke 35129001261-35129001251", Str.Name)
        Assert.Equal(2, Str.Count)
        Assert.Equal("Schlüssel 13 nicht in der Tabelle Instrumente gefunden", CType(Str(0), PelroRix.clsErrCol).Name)
        Assert.Contains("ausserhalb", CType(Str(1), PelroRix.clsErrCol).Name)

        Strecken = Lesen()
        ' 50 (Temperatur fehlt) in der ersten Strecke zählt nicht für den Bereich
        CType(Strecken(0), clsZWIRNStrecke).Hd("LU_TEMP") = "50"
        ' Each heading line is followed by its value line indented two spaces, which is why the
        ' values are looked up at IndexOf(heading) + 1.
        Dim Kopf As ArrayList = MakeProtHeaderdaten(Strecken, Tab, False)
        Dim Zeilen As List(Of String) = Kopf.Cast(Of String).ToList()
        Assert.Equal("  3512 ", Zeilen(Zeilen.IndexOf("Arbeitsbereich(e):") + 1))
        Assert.Equal("  -5 bis 18 Grad Celsius", Zeilen(Zeilen.IndexOf("Temperatur (Luft):") + 1))
        Assert.Equal("  (1)100j", Zeilen(Zeilen.IndexOf("Linien- Schleifennummer(n):") + 1))
        Assert.Contains("  0042 = Mustermann, Max / Vermessungsstelle Muster", Zeilen)
        Assert.Contains("  Mustermann, Max : 0012 = Leica DNA03, Nr.345678", Zeilen)
        Assert.Contains("  Mustermann, Max : 0005 = GPCL3 Invar, Nr.12345", Zeilen)
        Assert.Contains("  Mustermann, Max = RVVR RVVR", Zeilen)
        Assert.Equal("  Mustermann, Max = 15.05.2019 bis 16.05.2019", Zeilen.Last())
    End Sub

    <Fact>
    Public Sub HinUndRueckmessungWidersprueche()
        Dim HR As New clsZWIRNHRStrecken
        ' AddStrecken and EndAufbereitung both return Nothing on success; the four Strecken end up
        ' as two pairs, forward and return run joined.
        Assert.Null(HR.AddStrecken(Lesen()))
        Assert.Null(HR.EndAufbereitung())
        Assert.Equal(2, HR.Count)
        HR.BerechneZulWidersprueche(5, -1)

        ' 125→126: hin -0,01552 m, zurück +0,01522 m, Widerspruch -0,3 mm (in 0,1 mm), zulässig
        ' ±2 mm * Wurzel(0,11 km)
        Dim P As clsZWIRNHRStrecke = HR(0)
        Assert.Equal(2, P.hr)
        Assert.Equal("35129001261", P.Rueck.AP)
        ' Dh is the mean of forward and negated return: (-0.01552 - 0.01522) / 2 = -0.01537 m;
        ' DiffDh is their sum in 0.1 mm, -0.00030 m = -3.0, and the upper bound 20 * sqrt(0.11) is
        ' about 6.63, i.e. 0.66 mm.
        Assert.Equal(-0.01537, P.Dh, 9)
        Assert.Equal(-3.0, P.DiffDh, 6)
        Assert.Equal(20 * Math.Sqrt(0.11), P.ErlDiffdHO, 6)
        Assert.False(P.ErlDiffNo)
        Assert.InRange(P.DiffDh, P.ErlDiffdHU, P.ErlDiffdHO)

        ' 126→127: Widerspruch 1,2 mm bei ±2 mm * Wurzel(0,1 km) = ±0,63 mm
        P = HR(1)
        ' 0.4994 is again the mean of both runs; the difference of 12.0 tenths exceeds the bound
        ' of about 6.32, so this pair is outside tolerance, and only the upper side is checked
        ' because the difference is positive.
        Assert.Equal(0.4994, P.Dh, 9)
        Assert.Equal(12.0, P.DiffDh, 6)
        Assert.Equal(20 * Math.Sqrt(0.1), P.ErlDiffdHO, 6)
        Assert.True(P.DiffDh > P.ErlDiffdHO)
    End Sub

    <Fact>
    Public Sub ZwirnFensterZeigenDieStrecken()
        Dim Strecken As clsZWIRNStrecken = Lesen()
        Using Frm As New frmViewZWIRNStrecken
            ' Strecken is assigned before Show, because the list is read right after Show without
            ' any further call.
            Frm.Strecken = Strecken
            Frm.Show()
            Dim Liste As ListView = Feld(Frm, "viewStrecken")
            Assert.Equal(4, Liste.Items.Count)
            ' Column 3 shows the end point with its last digit split off by a slash.
            Assert.Equal("3512900126/1", Liste.Items(1).SubItems(3).Text)
            Assert.Equal("2", Liste.Items(1).SubItems(5).Text)
            Frm.Close()
        End Using
        Using Frm As New frmViewZWIRNStrecke
            Frm.Strecken = Strecken
            Frm.Show()
            Assert.Equal("35129001251", Feld(Frm, "txtAP").Text)
            Assert.Equal("110010", Feld(Frm, "txtLinieS").Text)
            Assert.Equal(2, CType(Feld(Frm, "viewAufst"), ListView).Items.Count)
            Assert.Equal("123460", CType(Feld(Frm, "viewAufst"), ListView).Items(0).SubItems(5).Text)
            CType(Feld(Frm, "cmdNext"), Button).PerformClick()
            Assert.Equal("2", Feld(Frm, "txtNrStrecke").Text)
            Assert.Equal("35129001261", Feld(Frm, "txtAP").Text)
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub HinRueckFensterZeigenDiePaare()
        Dim HR As New clsZWIRNHRStrecken
        ' EndAufbereitung is not called here; AddStrecken alone already yields the two pairs the
        ' form lists.
        HR.AddStrecken(Lesen())
        Using Frm As New frmViewZWIRNHRStrecken
            Frm.HRStrecken = HR
            Frm.Show()
            Dim Liste As ListView = Feld(Frm, "viewStrecken")
            Assert.Equal(2, Liste.Items.Count)
            Assert.Equal("3512900126/1", Liste.Items(1).SubItems(2).Text)
            Assert.Equal("ja", Liste.Items(1).SubItems(4).Text)
            Frm.Close()
        End Using
        Using Frm As New frmViewZWIRNHRStrecke
            Frm.Strecke = HR(0)
            Frm.Show()
            ' Dh is shown with a dot and five decimals, the same -0.01537 m the pair test
            ' computes; cmdRueck is enabled for a pair that has a return run.
            Assert.Equal("-0.01537", Feld(Frm, "txtDh").Text)
            Assert.Equal("110", Feld(Frm, "txtWeg").Text)
            Assert.True(Feld(Frm, "cmdRueck").Enabled)
            Frm.Close()
        End Using
    End Sub

End Class
