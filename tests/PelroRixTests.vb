''' <summary>
''' PelroRix: Meldungsbaum und seine Anzeige, Polygon- und PKZ-Listendateien, INI-Dateien über die
''' kernel32-Funktionen, DHDN/ETRS89-Umrechnung und das Grafikfenster.
''' </summary>
Public Class PelroRixTests

    ''' <summary>
    ''' Fixed names under the temp folder, so each run overwrites the same files; tests that need a
    ''' file to be absent delete it first or use a name never written.
    ''' </summary>
    Private Shared Function Temp(ByVal Name As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "PelroRixTests_" & Name)
    End Function

    ''' <summary>
    ''' Two levels below the root: one file node holding an error and a warning, then a plain
    ''' message at root level; both tree tests compare against this shape.
    ''' </summary>
    Private Shared Function Beispielbaum() As PelroRix.clsErrCol
        Dim col As New PelroRix.clsErrCol("Fehler beim Lesen des Verfahren: test")
        Dim datei As New PelroRix.clsErrCol("Fehler beim Lesen der Datei test.p170")
        datei.AddString("Zeile 3: Koordinaten fehlen")
        datei.AddWarnString("Zeile 7: Schwerewert fehlt")
        col.Add(datei)
        col.AddString("Keine Punktdaten importiert")
        Return col
    End Function

    <Fact>
    Public Sub MeldungsbaumSpeichernUndLesen()
        Dim datei As String = Temp("meldungen.txt")
        Dim col As PelroRix.clsErrCol = Beispielbaum()
        col.SaveTo(datei)

        Dim gelesen As New PelroRix.clsErrCol
        ' The tree is rebuilt from the saved text by tab indentation depth; Nothing means success,
        ' while a missing file yields a collection with ErrCode -1.
        Assert.Null(gelesen.LoadFromFileByEinzug(datei, ControlChars.Tab))
        Assert.Equal(col.Name, gelesen.Name)
        Assert.Equal(2, gelesen.Count)
        Assert.Equal(2, gelesen.GetAnzahlEbenen())
        ' The warning comes back as the second child of the file node, in the order it was added,
        ' and GetStringAll4 then compares the whole text.
        Assert.Equal("Zeile 7: Schwerewert fehlt", CType(CType(gelesen(0), PelroRix.clsErrCol)(1), PelroRix.clsErrCol).Name)
        Assert.Equal(col.GetStringAll4, gelesen.GetStringAll4)

        ' fehlende Datei: Meldung statt Baum
        Assert.Equal(-1, New PelroRix.clsErrCol().LoadFromFileByEinzug(Temp("fehlt.txt"), ControlChars.Tab).ErrCode)
    End Sub

    <Fact>
    Public Sub ShowErrColZeigtDenBaum()
        Dim knoten As New List(Of String)
        Dim Ergebnis As Boolean = True
        ' The call runs with its dialog answered by Cancel after Pruefe has collected the tree;
        ' Assert.Single expects exactly one dialog, and the False result belongs to the Cancel.
        Assert.Single(MitDialogen(Sub() Ergebnis = PelroRix.modFB712EngTools.ShowErrCol(Beispielbaum()),
                                  Antwort:=DialogResult.Cancel,
                                  Pruefe:=Sub(d) SammleKnoten(CType(Feld(d, "mTree"), TreeView).Nodes, "", knoten)))
        Assert.False(Ergebnis)
        Assert.Equal({"Fehler beim Lesen des Verfahren: test",
                      "-Fehler beim Lesen der Datei test.p170",
                      "--Zeile 3: Koordinaten fehlen",
                      "--Zeile 7: Schwerewert fehlt",
                      "-Keine Punktdaten importiert"}, knoten)
    End Sub

    ''' <summary>
    ''' Depth-first walk in display order that prefixes each node with one dash per level, so the
    ''' expected list above mirrors the tree; a warning shows up as plain text with no marker.
    ''' </summary>
    Private Shared Sub SammleKnoten(ByVal Knoten As TreeNodeCollection, ByVal Einzug As String, ByVal Liste As List(Of String))
        For Each k As TreeNode In Knoten
            Liste.Add(Einzug & k.Text)
            SammleKnoten(k.Nodes, Einzug & "-", Liste)
        Next
    End Sub

    <Fact>
    Public Sub FormulareMitRessourcenOeffnen()
        For Each frm As Form In New Form() {New PelroRix.frmErrColBox, New PelroRix.frmFileToFile, New PelroRix.frmTwoFileToFile}
            frm.Show()
            ' ein Dateiname ohne Ordner: die Ausgabe wird daneben vorgeschlagen, nicht im Wurzelordner
            If TypeOf frm Is PelroRix.frmFileToFile Then
                ' Setting the input name fills txtFileOut at once with the extension swapped to
                ' .txt.
                Feld(frm, "txtFileIn").Text = "probe.dat"
                Assert.Equal("probe.txt", Feld(frm, "txtFileOut").Text)
            End If
            frm.Close()
        Next
    End Sub

    <Fact>
    Public Sub PolygondateiLesenUndSchreiben()
        Dim poly As New PelroRix.clsYXKoordinaten
        ' Relative path, resolved against the working directory; the bad third line is reported
        ' and skipped, leaving three points.
        Dim err As PelroRix.clsErrCol = poly.ReadFromFileOri("data/grenze.txt")
        ' die unvollständige Zeile wird gemeldet und übergangen, Komma gilt als Dezimalzeichen
        Assert.Equal("Zeile 3:Koordinaten nicht vollständig", CType(err(0), PelroRix.clsErrCol).Name)
        Assert.Equal(3, poly.Count)

        Dim datei As String = Temp("grenze.txt")
        ' SaveFileAs returns 0 on success, not Nothing; each line is Y then X, separated by one
        ' space and formatted with the given pattern to three decimals.
        Assert.Equal(0, poly.SaveFileAs(datei, "0.000"))
        Assert.Equal({"32509000.000 5709000.000", "32521000.000 5709000.000", "32521000.000 5720000.000"},
                     IO.File.ReadAllLines(datei))
        Dim wieder As New PelroRix.clsYXKoordinaten
        Assert.Null(wieder.ReadFromFileOri(datei))
        Assert.Equal(5720000.0, CType(wieder(2), PelroRix.clsYXKoordinate).X)
        ' eine Linie über die erste Kante schneidet das Polygon dort
        Dim ys, xs As Double
        ' The vertical line at Y 32515000 from X 5708000 to 5710000 meets the first edge, which
        ' runs along X 5709000 from Y 32509000 to 32521000, so xs is 5709000; the intersection
        ' comes back through the ByRef ys and xs and the result is 0.
        Assert.Equal(0, wieder.GetCrossByLine(32515000, 5708000, 32515000, 5710000, ys, xs))
        Assert.Equal(5709000.0, xs, 3)

        ' eine Zeile ohne Zahl bricht das Lesen ab, die Datei bleibt nicht offen
        IO.File.WriteAllText(datei, "abc 5")
        ' Writing to the same path again right after the exception shows the reader released the
        ' file.
        Assert.ThrowsAny(Of Exception)(Function() New PelroRix.clsYXKoordinaten().ReadFromFileOri(datei))
        Assert.Equal(0, poly.SaveFileAs(datei, "0.000"))
    End Sub

    <Fact>
    Public Sub PunkteZuNahBeieinander()
        ' derselbe Punkt doppelt und ein dritter an derselben Stelle: jedes Paar einmal gemeldet
        Dim liste As New ArrayList
        ' All three points share one position: the index pairs 0/1, 0/2 and 1/2 would name A-A,
        ' A-B and A-B, but the expected result lists A-B only once.
        For Each pkz As String In {"A", "A", "B"}
            liste.Add(New PelroRix.clsVermPunkt With {.PKZ = pkz, .YStr = "100", .XStr = "200"})
        Next
        Dim err As PelroRix.clsErrCol = New IsoLib.clsInterPunkte().CheckLageDoppelt(liste, 0.1)
        Assert.Equal({"A-A", "A-B"}, err.Cast(Of PelroRix.clsErrCol).Select(Function(e) e.Name))
    End Sub

    <Fact>
    Public Sub PunktlisteLesenUndSchreiben()
        Dim liste As New PelroRix.clsPunktliste
        ' ReadFromFile and WriteListeAs report with Long codes: 0 for success, -1 for a missing
        ' file.
        Assert.Equal(0L, liste.ReadFromFile("data/pkz.txt"))
        Dim datei As String = Temp("pkz.txt")
        Assert.Equal(0L, liste.WriteListeAs(datei))
        ' getrimmt, ohne Doppelte, aufsteigend
        Assert.Equal({"3512900125", "3512900126"}, IO.File.ReadAllLines(datei))
        Assert.Equal(-1L, liste.ReadFromFile(Temp("fehlt.txt")))
    End Sub

    <Fact>
    Public Sub IniSchreibenUndLesen()
        ' wie ClsOptPrg.SaveOptions und LoadOptions
        Dim ini As String = Temp("neu.ini")
        ' Delete first, so the expected text below describes a file created by these calls alone.
        IO.File.Delete(ini)
        Dim dirDaten As String = "/home/jörg/Daten"
        ' A nonzero result means the value was written; the next assertion checks that the passed
        ' string is left unchanged.
        Assert.NotEqual(0, PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "DirDaten", dirDaten, ini))
        Assert.Equal("/home/jörg/Daten", dirDaten)
        PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "Modus", "1", ini)
        PelroRix.modFB712EngTools.WritePrivateProfileString("RecentFiles", "1", "/tmp/a.ini", ini)
        PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "Modus", "3", ini)
        PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "Ordnung", "7", ini)
        ' Sections keep the order in which they were created, separated by a blank line with CRLF
        ' endings; Modus stays in its place with the new value 3, and Ordnung follows as a new
        ' key.
        Assert.Equal("[ELNOLIO]" & vbCrLf & "DirDaten=/home/jörg/Daten" & vbCrLf & "Modus=3" & vbCrLf & "Ordnung=7" & vbCrLf & vbCrLf &
                     "[RecentFiles]" & vbCrLf & "1=/tmp/a.ini" & vbCrLf, IO.File.ReadAllText(ini))
        ' Schlüssel Nothing löscht den Abschnitt, Wert Nothing den Schlüssel
        PelroRix.modFB712EngTools.WritePrivateProfileString("RecentFiles", Nothing, Nothing, ini)
        PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "Ordnung", Nothing, ini)

        ' The buffer is preset with 260 null characters and the result is the number of characters
        ' copied, so Left(puffer, size) is the value.
        Dim puffer As String = New String(vbNullChar, 260)
        Dim size As Integer = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "DirDaten", "", puffer, 260, ini)
        Assert.Equal(dirDaten, Left(puffer, size))
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "Modus", "0", puffer, 260, ini)
        Assert.Equal("3", Left(puffer, size))
        ' The deleted section yields size 0 with an empty default, and the deleted key below falls
        ' back to the default 5.
        Assert.Equal(0, PelroRix.modFB712EngTools.GetPrivateProfileString("RecentFiles", "1", "", puffer, 260, ini))
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "Ordnung", "5", puffer, 260, ini)
        Assert.Equal("5", Left(puffer, size))
    End Sub

    <Fact>
    Public Sub IniVonWindowsLesen()
        Dim ini As String = Temp("win.ini")
        ' The file mixes a comment line, blanks around key and value, a key containing a space and
        ' a quoted value containing a space.
        IO.File.WriteAllText(ini, "; Einstellungen" & vbCrLf & "[ELNOLIO]" & vbCrLf & "  Modus = 1 " & vbCrLf &
                             "Name Koeff=""C:\Daten\ges amt.koeff""" & vbCrLf & "FormatNP=#####0" & vbCrLf &
                             "[IsoScala]" & vbCrLf & "1=@" & vbCrLf)
        Dim puffer As String = New String(vbNullChar, 260)
        Dim size As Integer
        ' Abschnitt und Schlüssel ohne Rücksicht auf Groß-/Kleinschreibung, Leerraum und Anführungszeichen fallen weg
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("elnolio", "MODUS", "0", puffer, 260, ini)
        Assert.Equal("1", Left(puffer, size))
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "Name Koeff", "", puffer, 260, ini)
        Assert.Equal("C:\Daten\ges amt.koeff", Left(puffer, size))
        ' ein Schlüssel eines anderen Abschnitts zählt nicht; ohne Datei gilt die Vorgabe
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "1", "", puffer, 260, ini)
        Assert.Equal(0, size)
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "Modus", "150", puffer, 260, Temp("fehlt.ini"))
        Assert.Equal("150", Left(puffer, size))
        ' gekürzt auf nSize - 1 Zeichen
        size = PelroRix.modFB712EngTools.GetPrivateProfileString("ELNOLIO", "FormatNP", "", puffer, 4, ini)
        Assert.Equal("###", Left(puffer, size))

        ' Ändern lässt die übrigen Zeilen, wie sie sind; ein neuer Schlüssel kommt ans Ende des Abschnitts
        PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "Modus", "3", ini)
        PelroRix.modFB712EngTools.WritePrivateProfileString("ELNOLIO", "Genau", "8", ini)
        ' Only the changed line is rewritten, as Modus=3 without the blanks; Genau=8 is placed
        ' before the next section header.
        Assert.Equal({"; Einstellungen", "[ELNOLIO]", "Modus=3", "Name Koeff=""C:\Daten\ges amt.koeff""", "FormatNP=#####0",
                      "Genau=8", "[IsoScala]", "1=@"}, IO.File.ReadAllLines(ini))
    End Sub

    <Fact>
    Public Sub DhdnGkNachEtrsUtmUndZurueck()
        ' Sollwerte aus PROJ (Gauß-Krüger 4 Bessel, Helmert EPSG:1776, UTM 32 GRS80)
        Dim y, x, y2, x2 As Double
        ' Result 0 means success; the target zone 32 ends up as the leading digits of the easting,
        ' as the leading 4 of the input easting marks its zone, and the reverse step must return
        ' to the start within 1 mm.
        Assert.Equal(0, PelroRix.modUmrechnung.DHDNGK_ETRSUTM(4468372.2861, 5333226.3715, y, x, 32, Nothing))
        Assert.Equal(32691466.7654, y, 0.001)
        Assert.Equal(5334650.7189, x, 0.001)
        Assert.Equal(0, PelroRix.modUmrechnung.ETRSUTM_DHDNGK(y, x, y2, x2, 4, New PelroRix.ClsBeTaXXXX))
        Assert.Equal(4468372.2861, y2, 0.001)
        Assert.Equal(5333226.3715, x2, 0.001)
    End Sub

    <Fact>
    Public Sub UmringUndPunktImUmring()
        ' wie ClsELNOLIODoc: Umring der Stützpunkte (natürlich oder bestimmend), als Grenze geladen,
        ' dann IsExSP je Neupunkt; der Mittelpunkt des Quadrats gehört nicht zum Umring
        Dim sp As New PelroRix.clsYXKoordinaten
        ' Corners of a 100 m square plus its centre point, which lies inside and must not become
        ' part of either ring.
        Dim y() As Double = {32500000, 32500100, 32500100, 32500000, 32500050}
        Dim x() As Double = {5800000, 5800000, 5800100, 5800100, 5800050}
        For i As Integer = 0 To 4
            sp.Add(New PelroRix.clsYXKoordinate(y(i), x(i)))
        Next
        For Each natuerlich As Boolean In {True, False}
            Dim umring As New PelroRix.clsUmring With {.bNatural = natuerlich}
            umring.IniBySP(sp)
            ' BerechneUmring returns Nothing on success in both modes, and each mode yields the
            ' four corners.
            Assert.Null(umring.BerechneUmring(natuerlich, 150))
            Dim ring As PelroRix.clsYXKoordinaten = umring.GetUmring()
            Assert.Equal(4, ring.Count)
            Assert.DoesNotContain(ring.Cast(Of PelroRix.clsYXKoordinate), Function(p) p.Y = 32500050)

            Dim grenze As New PelroRix.clsUmring
            grenze.IniByUmringPunkte(ring)
            ' IsExSP returns an empty string for a point inside the square and a message for one
            ' 50 m east of its edge.
            Assert.Equal("", grenze.IsExSP(32500060, 5800040))
            Assert.Equal(" liegt ausserhalb des Stützpunktfeldes", grenze.IsExSP(32500150, 5800040))
        Next
    End Sub

    ''' <summary>
    ''' Wie frmViewIsoGrafik: GetMinMaxYX und ZeichneGrafik überschrieben, Daten gesetzt, Show.
    ''' </summary>
    Private Class PunktGrafik
        Inherits PelroRix.FrmViewVermGrafik
        Public Punkte As New PelroRix.clsYXKoordinaten
        ''' <summary>
        ''' Bounding box of the points and their count; Min and Max throw on an empty sequence, so
        ''' points are added before Show.
        ''' </summary>
        Public Overrides Function GetMinMaxYX(ByRef minY As Double, ByRef minX As Double, ByRef maxY As Double, ByRef maxX As Double) As Integer
            minY = Punkte.Cast(Of PelroRix.clsYXKoordinate).Min(Function(p) p.Y)
            maxY = Punkte.Cast(Of PelroRix.clsYXKoordinate).Max(Function(p) p.Y)
            minX = Punkte.Cast(Of PelroRix.clsYXKoordinate).Min(Function(p) p.X)
            maxX = Punkte.Cast(Of PelroRix.clsYXKoordinate).Max(Function(p) p.X)
            Return Punkte.Count
        End Function
        ''' <summary>
        ''' X is negated because northing grows upward while screen coordinates grow downward; the
        ''' red brush is what the pixel count below looks for.
        ''' </summary>
        Public Overrides Sub ZeichneGrafik(ByRef graph As Drawing.Graphics, ByRef opt As PelroRix.clsOptGrafik)
            For Each p As PelroRix.clsYXKoordinate In Punkte
                DrawSignaturSingle(graph, CSng(p.Y * opt.MassY), CSng(-p.X * opt.MassX), Drawing.Brushes.Red, PenBlack, opt)
            Next
        End Sub
    End Class

    <Fact>
    Public Sub GrafikfensterZeigtPunkteUndBlattschnitte()
        Dim frm As New PunktGrafik
        frm.Punkte.Add(New PelroRix.clsYXKoordinate(32691000, 5330000))
        frm.Punkte.Add(New PelroRix.clsYXKoordinate(32705000, 5342000))
        frm.Punkte.Add(New PelroRix.clsYXKoordinate(32698000, 5336000))
        ' System, views and WithData are set before Show, so the first paint already uses them.
        frm.IdSystemLage = PelroRix.modFB712EngTools.ID_SYSTEMLAGE_ETRS89
        frm.mViews = PelroRix.FrmViewVermGrafik.VIEW_SIGNATUR Or PelroRix.FrmViewVermGrafik.VIEW_TKBLATTSCHNITTE
        frm.WithData = True
        frm.Show()
        ' DoEvents lets the pending paint run, so Bm holds the drawn image before it is scanned.
        Application.DoEvents()
        Try
            Dim rot As Integer = 0
            ' Scanning every pixel for strong red shows that at least one point signature was
            ' drawn.
            For i As Integer = 0 To frm.Bm.Width - 1
                For j As Integer = 0 To frm.Bm.Height - 1
                    Dim c As Drawing.Color = frm.Bm.GetPixel(i, j)
                    If c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80 Then rot += 1
                Next
            Next
            Assert.True(rot > 0)
            ' der Maßstab der Legende folgt dem Einpassen
            Assert.Equal(frm.OptView.MassfaktorY, frm.OptView.MassYWert * frm.OptView.MassY, 6)
            ' TK25-Blattlinien über SchnitteY/SchnitteX (Ini2 im ETRS89)
            Dim blatt As PelroRix.clsTKBlattschnitte = frm.OptView.Blattschnitte
            Assert.Contains(blatt.SchnitteY.Cast(Of PelroRix.clsGitterlinie), Function(l) l.IsTKLinie)
            Assert.Contains(blatt.SchnitteX.Cast(Of PelroRix.clsGitterlinie), Function(l) l.IsTKLinie)
            Assert.Contains(blatt.Schnitte.Cast(Of PelroRix.clsGitterlinienpunkt), Function(p) p.TK25Nr = "7835")
        Finally
            frm.Close()
        End Try
    End Sub

End Class
