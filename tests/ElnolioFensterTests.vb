Imports System.IO
Imports System.Reflection
Imports ELNOLIO

''' <summary>
''' Die Fenster von ELNOLIO auf dem kleinen Verfahren data/elnolio/fenster.ini (fünf Stützpunkte, zwei
''' Neupunkte; Kopie in einem eigenen Ordner), geladen wie im Programm mit FrmMain.PrjOpenNeu.
''' </summary>
Public Class ElnolioFensterTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, named with a fresh GUID, so two runs never
    ''' share copied project files; Dispose deletes it with everything written into it.
    ''' </summary>
    Private ReadOnly Verz As String = Path.Combine(Path.GetTempPath(), "elnolio_fenster_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The options file is read before any test can change it, and Dispose writes these bytes back,
    ''' so program settings changed by a test (Ordnung and editor in
    ''' ProgrammeinstellungenGeltenFuerDasNaechsteVerfahren) do not reach later tests.
    ''' </summary>
    Private ReadOnly Optionen() As Byte = File.ReadAllBytes(Ini.Dateipfad)
    Private ReadOnly Frm As New FrmMain

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts with this main window showing
    ''' the project fenster.ini opened from the copy in Verz.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Verz)
        For Each Datei As String In Directory.GetFiles("data/elnolio")
            File.Copy(Datei, Path.Combine(Verz, Path.GetFileName(Datei)))
        Next
        MitDialogen(Sub() Frm.Show())
        ' The copy is opened, not data/elnolio itself, so whatever closing the project saves lands
        ' in Verz; an empty result means opening raised no dialog.
        Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Path.Combine(Verz, "fenster.ini"))))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Fragen beim Schließen (Isowerte, Verfahren geändert) mit Ja: weiter und speichern;
        ' das Schließen des Verfahrens schließt alle Fenster darin
        MitDialogen(Sub() Frm.Close(), Antwort:=DialogResult.Yes)
        ' Disposal comes before the options are restored, so anything written to Ini.Dateipfad
        ' while closing is overwritten by the bytes saved in the constructor.
        Frm.Dispose()
        File.WriteAllBytes(Ini.Dateipfad, Optionen)
        ' The folder goes last, after closing has saved into it; the recursive delete also removes
        ' files the tests create there (grafik.jpg, isolinien.txt, the scripts).
        Directory.Delete(Verz, True)
    End Sub

    ''' <summary>
    ''' Depth-first search by exact text through items and their submenus, returning the first match
    ''' or Nothing; OfType skips separators and other non-menu items. Callers use the result
    ''' directly, so a missing text fails with a NullReferenceException.
    ''' </summary>
    Private Shared Function Menue(ByVal Items As ToolStripItemCollection, ByVal Text As String) As ToolStripMenuItem
        For Each Item As ToolStripMenuItem In Items.OfType(Of ToolStripMenuItem)()
            If Item.Text = Text Then Return Item
            Dim Unter As ToolStripMenuItem = Menue(Item.DropDownItems, Text)
            If Unter IsNot Nothing Then Return Unter
        Next
        Return Nothing
    End Function

    Private Function Fenster(Of T As Form)(ByVal Titel As String) As T
        ' Single throws if there is no MDI child of that type and title or more than one, so a
        ' test that opens the same window twice fails here.
        Return Frm.MdiChildren.OfType(Of T)().Single(Function(f) f.Text = Titel)
    End Function

    ''' <summary>Geschützte Ereignismethode eines Steuerelements aufrufen (Klick, Doppelklick usw.).</summary>
    Private Shared Sub Ereignis(ByVal Ziel As Control, ByVal Methode As String, ByVal Args As EventArgs)
        ' GetMethod with NonPublic and Instance also finds protected methods inherited from
        ' Control, such as OnClick; it raises the event exactly as a user action would.
        Ziel.GetType().GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ziel, {Args})
    End Sub

    ''' <summary>Datei-Dialog von Mono: Dateinamen eintragen und bestätigen.</summary>
    Private Shared Sub Datei(ByVal d As Form, ByVal Name As String)
        ' Only a file dialog has a button labelled Save or Open; other dialogs are left as they
        ' are, so Datei can be called on every dialog a Pruefe callback sees.
        Dim Knopf As Button = d.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Save" Or b.Text = "Open")
        If Knopf IsNot Nothing Then
            ' The exact type check excludes classes derived from ComboBox; of the plain combo
            ' boxes the last one is taken as the file name box.
            d.Controls.OfType(Of ComboBox)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = Name
            Knopf.PerformClick()
        End If
    End Sub

    ''' <summary>Interpolation über das Menü.</summary>
    Private Sub Interpolieren()
        ' A successful interpolation shows exactly one dialog, with this text.
        Assert.Equal({"Interpolation erfolgreich beendet"}, MitDialogen(Sub() Frm.menInterpolation.PerformClick()))
    End Sub

    Private Function Grafik() As frmViewELNOLIOGrafik
        ' Opening the graphic must raise no dialog; the window is then found by its title.
        Assert.Empty(MitDialogen(Sub() Frm.menViewGrafik.PerformClick()))
        Return Fenster(Of frmViewELNOLIOGrafik)("Grafik")
    End Function

    Private Shared Sub Klicke(ByVal G As frmViewELNOLIOGrafik, ByVal Text As String)
        ' Entries may sit in submenus of the context menu, which Menue searches as well.
        Menue(G.ConMen1.Items, Text).PerformClick()
    End Sub

    ''' <summary>Bildpunkt eines Punktes in der Grafik.</summary>
    Private Shared Function Bildpunkt(ByVal G As frmViewELNOLIOGrafik, ByVal Y As Double, ByVal X As Double) As Drawing.Point
        ' Pixel column = Y * MassY - YUr, pixel row = -X * MassX - XUr; the minus turns northings,
        ' which grow upward, into rows, which grow downward. With MassY 0.001 and YUr 32500, Y =
        ' 32515000 gives column 32515 - 32500 = 15.
        Return New Drawing.Point(CInt(Y * G.OptView.MassY - G.OptView.YUr), CInt(-X * G.OptView.MassX - G.OptView.XUr))
    End Function

    Private Shared Function Farbe(ByVal G As frmViewELNOLIOGrafik, ByVal P As Drawing.Point) As Integer
        ' Requires the picture to hold a Bitmap; GetPixel throws for points outside it.
        Return CType(G.Pic.Image, Drawing.Bitmap).GetPixel(P.X, P.Y).ToArgb()
    End Function

    ''' <summary>Zahl der nicht weißen Bildpunkte (jeder zweite in beiden Richtungen) der Grafik.</summary>
    Private Shared Function Gezeichnet(ByVal G As PelroRix.FrmViewVermGrafik) As Integer
        ' Only every second pixel in both directions is read, a quarter of the image: 400 x 300
        ' pixels give 200 x 150 = 30000 samples. The count is only compared before and after a
        ' view change, so the sampling need not be complete.
        Dim Bild As Drawing.Bitmap = CType(G.Pic.Image, Drawing.Bitmap)
        Dim n As Integer = 0
        For i As Integer = 0 To Bild.Width - 1 Step 2
            For j As Integer = 0 To Bild.Height - 1 Step 2
                ' Any colour other than pure white counts, including light shades.
                If Bild.GetPixel(i, j).ToArgb() <> Drawing.Color.White.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

    Private Shared Function Spalte(ByVal L As frmViewELNOLIOPunkte, ByVal Titel As String) As List(Of String)
        ' First throws if no column has this header text, naming the column in the failure.
        Dim i As Integer = L.viewPunkte.Columns.Cast(Of ColumnHeader)().First(Function(c) c.Text = Titel).Index
        ' Cell texts are trimmed, so padded numbers compare with plain strings.
        Return L.viewPunkte.Items.Cast(Of ListViewItem)().Select(Function(it) it.SubItems(i).Text.Trim()).ToList()
    End Function

    <Fact>
    Public Sub StuetzpunktlisteSortiertZeigtPunktUndPunktlage()
        ' The graphic is opened first because Punktlage anzeigen centres the point in it further
        ' down.
        Dim G As frmViewELNOLIOGrafik = Grafik()
        Frm.menViewSP.PerformClick()
        Dim L As frmViewELNOLIOPunkte = Fenster(Of frmViewELNOLIOPunkte)("Stützpunkte")
        Assert.Equal({"4807000001", "4807000002", "4807000003", "4807000004", "4807000005"}, Spalte(L, "PKZ"))
        Assert.Equal({"5.000", "-3.000", "12.000", "8.000", "1.500"}, Spalte(L, "Schwereanomalie"))
        Assert.Equal("5", L.txtAnzPunkte.Text)

        ' Sorting by Schwereanomalie is ascending: -3 (…02), 1.5 (…05), 5 (…01), 8 (…04), 12
        ' (…03), which is the expected PKZ order.
        Ereignis(L.viewPunkte, "OnColumnClick", New ColumnClickEventArgs(L.viewPunkte.Columns.Cast(Of ColumnHeader)().First(Function(c) c.Text = "Schwereanomalie").Index))
        Assert.Equal({"4807000002", "4807000005", "4807000001", "4807000004", "4807000003"}, Spalte(L, "PKZ"))

        ' Doppelklick: das Fenster des Punktes
        L.viewPunkte.Items(4).Selected = True
        Dim Punkt As String = ""
        ' After sorting, item 4 is the point with anomaly 12; the double click opens the
        ' Punktinformation dialog, and Pruefe reads its PKZ and name while it is still open.
        Assert.Equal({"Punktinformation"}, MitDialogen(Sub() Ereignis(L.viewPunkte, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)),
                                                   Pruefe:=Sub(d) Punkt = Feld(d, "txtPKZ").Text & " " & Feld(d, "txtName").Text.Trim()))
        Assert.Equal("4807000003 Hochbehaelter", Punkt)

        ' Punktlage anzeigen: der Punkt rückt in die Mitte der Grafik und wird markiert
        Ereignis(L.viewPunkte, "OnClick", EventArgs.Empty)
        ' The point selected above, 4807000003, is still selected when its location is shown.
        L.menShowPunktlage.PerformClick()
        Dim Lage As Drawing.Point = Bildpunkt(G, 32515000, 5717500)
        ' Up to one pixel off is allowed, from the rounding of CInt in Bildpunkt and from the
        ' integer halving of the size.
        Assert.InRange(Lage.X - G.Pic.Width \ 2, -1, 1)
        Assert.InRange(Lage.Y - G.Pic.Height \ 2, -1, 1)
        Assert.Equal(Drawing.Color.GreenYellow.ToArgb(), Farbe(G, Lage))
    End Sub

    <Fact>
    Public Sub NeupunktlisteNachDerInterpolation()
        ' New points have interpolated values only after the interpolation.
        Interpolieren()
        Frm.menViewNP.PerformClick()
        Dim L As frmViewELNOLIOPunkte = Fenster(Of frmViewELNOLIOPunkte)("Neupunkte")
        Assert.Equal({"4807000010", "4807000011"}, Spalte(L, "PKZ"))
        ' interpolierte Anomalie zwischen denen der Stützpunkte, Schwere = Normalschwere + Anomalie
        Dim Normal As List(Of String) = Spalte(L, "Normalschwere"), Ano As List(Of String) = Spalte(L, "Schwereanomalie")
        For i As Integer = 0 To 1
            Dim a As Double = Double.Parse(Ano(i), Globalization.CultureInfo.InvariantCulture)
            ' Interpolated anomalies must stay between the smallest (-3) and largest (12) anomaly
            ' of the support points.
            Assert.InRange(a, -3.0, 12.0)
            ' Schwere is Normalschwere plus anomaly rounded to whole units: 981234.56 + 4.3 =
            ' 981238.86 shows as 981239. Math.Round rounds halves to even.
            Assert.Equal(Math.Round(Double.Parse(Normal(i), Globalization.CultureInfo.InvariantCulture) + a).ToString(), Spalte(L, "Schwere")(i))
        Next
    End Sub

    <Fact>
    Public Sub GrafikZeigtPunkteZoomtSuchtUndSpeichert()
        Dim G As frmViewELNOLIOGrafik = Grafik()
        ' Stützpunkte blau; Neupunkte (rot) erst nach dem Einschalten
        Assert.Equal(Drawing.Color.Blue.ToArgb(), Farbe(G, Bildpunkt(G, 32512345.678, 5712345.678)))
        Dim Neupunkt As Drawing.Point = Bildpunkt(G, 32514800, 5714600)
        ' The new point's pixel stays white until Neupunkte is switched on in the context menu.
        Assert.Equal(Drawing.Color.White.ToArgb(), Farbe(G, Neupunkt))
        Klicke(G, "Neupunkte")
        Assert.Equal(Drawing.Color.Red.ToArgb(), Farbe(G, Neupunkt))

        ' Gitterkreuze und TK25-Blattschnitte kommen dazu
        Dim n As Integer = Gezeichnet(G)
        Klicke(G, "Gitterkreuze")
        ' Each overlay must add non-white pixels to the previous count.
        Assert.True(Gezeichnet(G) > n)
        n = Gezeichnet(G)
        Klicke(G, "TK25-Blattschnitte")
        Assert.True(Gezeichnet(G) > n)

        ' Zoom: doppelter und halber Maßstab, Einpassen
        Dim Mass As Double = G.OptView.MassY
        Klicke(G, "Zoom In")
        ' Zoom In doubles MassY and Zoom Out halves it again, compared to 9 decimals.
        Assert.Equal(2 * Mass, G.OptView.MassY, 9)
        Klicke(G, "Zoom Out")
        Assert.Equal(Mass, G.OptView.MassY, 9)

        ' Legende: die Grafik rückt neben die Werkzeugleiste
        Dim Breite As Integer = G.Pic.Width
        Klicke(G, "Legende")
        Assert.True(G.panTools.Visible)
        ' With the legend shown, the picture starts right of the tool panel and is narrower than
        ' before.
        Assert.True(G.Pic.Left >= G.panTools.Right And G.Pic.Width < Breite)
        Klicke(G, "Einpassen")
        ' Einpassen resets the scale, which is the base for the Ausschnitt check below.
        Mass = G.OptView.MassY

        ' Ausschnitt: Fadenkreuz an der Maus, dann ein Rahmen von 100 x 80 Bildpunkten
        G.WorkMouseDown(100, 50, MouseButtons.Right)
        Klicke(G, "Ausschnitt")
        ' Column 99 at the top edge and row 49 at the left edge lie on the crosshair's vertical
        ' and horizontal lines.
        Assert.Equal(Drawing.Color.Black.ToArgb(), Farbe(G, New Drawing.Point(99, 0)))
        Assert.Equal(Drawing.Color.Black.ToArgb(), Farbe(G, New Drawing.Point(0, 49)))
        ' Dragging from (150, 80) to (250, 160) spans a frame of 100 x 80 pixels.
        G.WorkMouseMove(150, 80)
        G.WorkMouseDown(150, 80, MouseButtons.Left)
        G.WorkMouseMove(250, 160)
        G.WorkMouseUp(250, 160, MouseButtons.Left)
        ' The frame is enlarged until its tighter side fills the picture: a 500 x 320 picture
        ' gives min(5, 4) = 4, four times the previous scale.
        Assert.Equal(Mass * Math.Min(G.Pic.Width / 100, G.Pic.Height / 80), G.OptView.MassY, 6)
        Klicke(G, "Einpassen")

        ' Punktinformation zum Punkt unter der Maus
        Dim P As Drawing.Point = Bildpunkt(G, 32518000, 5711000)
        ' A right click on the point's pixel makes it the point for Punktinformation.
        G.WorkMouseDown(P.X, P.Y, MouseButtons.Right)
        Dim Info As String = ""
        Assert.Equal({"Punktinfo"}, MitDialogen(Sub() Klicke(G, "Punktinformation"), Pruefe:=Sub(d) Info = Feld(d, "txtPKZ").Text & " " & Feld(d, "txtY").Text & " " & Feld(d, "txtX").Text))
        Assert.Equal("4807000002 32518000 5711000", Info)

        ' Punkt suchen: markiert ihn in der Mitte; ein unbekannter wird gemeldet
        Dim Suche = Function(PKZ As String) MitDialogen(Sub() Klicke(G, "Punkt suchen"),
            Pruefe:=Sub(d)
                        ' Only the PKZ entry dialog is filled in; the message about an unknown
                        ' point passes through untouched and is returned with the others.
                        If TypeOf d Is PelroRix.frmEditPKZ Then
                            Feld(d, "txtString").Text = PKZ
                            CType(Feld(d, "cmdOK"), Button).PerformClick()
                        End If
                    End Sub)
        Assert.Equal({"Bitte PKZ eingeben"}, Suche("4807000004"))
        ' The point found is marked GreenYellow at its coordinates.
        Assert.Equal(Drawing.Color.GreenYellow.ToArgb(), Farbe(G, Bildpunkt(G, 32510500, 5718000)))
        Assert.Equal({"Bitte PKZ eingeben", "Punkt 4807000099 nicht gefunden"}, Suche("4807000099"))

        ' Druckeinstellungen: neuer Maßstab für den Druck
        Assert.Equal({"Druckereinstellungen"}, MitDialogen(Sub() Klicke(G, "Druckeinstellungen"), Pruefe:=Sub(d)
                                                                                                                    Feld(d, "txtMass").Text = "25000"
                                                                                                                    CType(Feld(d, "cmdOK"), Button).PerformClick()
                                                                                                                End Sub))
        ' The scale typed into the print settings becomes the print scale.
        Assert.Equal(25000, G.OptPrint.MassYWert)

        ' Druckvorschau: nach der Wahl des Druckers die gezeichnete Seite, geschlossen ohne Druck
        Dim Seiten As Integer = 0
        ' Counting PrintPage events shows that the preview really drew a page.
        AddHandler G.PrintDoc.PrintPage, Sub(s, e) Seiten += 1
        ' Expected are the printer dialog titled Print, then the preview with an empty title,
        ' which Pruefe closes so that nothing is printed.
        Assert.Equal({"Print", ""}, MitDialogen(Sub() Klicke(G, "Druckvorschau"), Pruefe:=Sub(d) If TypeOf d Is PrintPreviewDialog Then d.Close()))
        Assert.True(Seiten > 0)

        ' Grafik speichern: JPEG in Größe des Bildes
        Dim Jpeg As String = Path.Combine(Verz, "grafik.jpg")
        Assert.Equal({"Save As"}, MitDialogen(Sub() Klicke(G, "Grafik speichern"), Pruefe:=Sub(d) Datei(d, Jpeg)))
        Using Bild As Drawing.Image = Drawing.Image.FromFile(Jpeg)
            ' The format is checked by the image's raw format GUID, not by the file name
            ' extension.
            Assert.Equal(Drawing.Imaging.ImageFormat.Jpeg.Guid, Bild.RawFormat.Guid)
            Assert.Equal(G.Pic.Image.Size, Bild.Size)
        End Using
    End Sub

    <Fact>
    Public Sub IsoAnsichtenNachDerInterpolation()
        ' Interpolation comes first so the graphic can build isolines from the interpolated grid.
        Interpolieren()
        Dim G As frmViewELNOLIOGrafik = Grafik()
        ' Isolinien im Abstand 1 über die interpolierten Werte des Gitters, gezeichnet
        Dim n As Integer = Gezeichnet(G)
        Klicke(G, "Isolinien")
        Assert.Equal(1.0, G.Iso.DIsoHoeli)
        Assert.NotEmpty(G.Iso.IsoLinien)
        ' Each line height is a whole multiple of the spacing 1 and lies strictly between the
        ' lowest and highest grid value.
        Assert.True(G.Iso.IsoLinien.Cast(Of IsoLib.clsIso2Linie)().All(Function(L) L.H Mod 1 = 0 And L.H > G.Iso.Gitter.HMin And L.H < G.Iso.Gitter.HMax))
        Assert.True(Gezeichnet(G) > n)
        For Each Ansicht As String In {"Gitter", "Isolinienwerte", "Interpolationswerte anzeigen", "Vektor", "Umring"}
            n = Gezeichnet(G)
            ' Neupunkte is switched on just before Interpolationswerte anzeigen, as this test
            ' expects that view to add pixels with the new points shown.
            If Ansicht = "Interpolationswerte anzeigen" Then Klicke(G, "Neupunkte")
            Klicke(G, Ansicht)
            ' Ansicht is the failure message, naming the view that added nothing.
            Assert.True(Gezeichnet(G) > n, Ansicht)
        Next

        ' Isoflächen mit Legende, Flächenanomalie unter der Maus
        Klicke(G, "Isoflächen")
        Assert.True(G.Iso.IsIsoFlaechenComplete)
        Assert.NotNull(G.PicColors.Image)
        Dim M As Drawing.Point = Bildpunkt(G, 32515000, 5714000)
        ' The right click sets the mouse position whose area Flächenanomalie reports.
        G.WorkMouseDown(M.X, M.Y, MouseButtons.Right)
        Dim Wert As String = ""
        Assert.Equal({"IsoFlaecheninformation"}, MitDialogen(Sub() Klicke(G, "Flächenanomalie"), Pruefe:=Sub(d) Wert = Feld(d, "txtMittelwert").Text))
        ' The dialog's mean must match the current area's Mittelwert to 6 decimals; CDbl reads the
        ' text with the current culture.
        Assert.Equal(G.GetAktFlaeche().Mittelwert, CDbl(Wert), 6)

        ' Isoeinstellungen: Isolinien im Abstand 2
        Assert.Equal({"Isoeinstellungen"}, MitDialogen(Sub() Klicke(G, "Isoeinstellungen"),
            Pruefe:=Sub(d)
                        Feld(d, "txtHoeli").Text = "2"
                        CType(Feld(d, "cmdOK"), Button).PerformClick()
                    End Sub))
        Assert.Equal(2.0, G.Iso.DIsoHoeli)
        ' With spacing 2 every isoline height must be even.
        Assert.True(G.Iso.IsoLinien.Cast(Of IsoLib.clsIso2Linie)().All(Function(L) L.H Mod 2 = 0))

        ' 3D-Ansicht der Isoflächen, Schwellwertflächen unter 0
        Assert.Empty(MitDialogen(Sub() Klicke(G, "3D")))
        ' The 3D window is closed so that only one view of each title is left for later lookups.
        Fenster(Of IsoLib.frmView3D)("3D-Darstellung").Close()
        Klicke(G, "Schwellwertfläche")
        Assert.True(G.Iso.IsSchwellFlaechenComplete)
        Assert.True(G.Iso.IsoFlaechen.AnzSchwellwertflaechen > 0)
        n = Gezeichnet(G)
        Klicke(G, "auf Umring begrenzen")
        Dim Begrenzt As Integer = Gezeichnet(G)
        ' Limiting the threshold areas to the outline must leave fewer drawn pixels.
        Assert.True(Begrenzt < n)
        ' ein Umring, dessen Berechnung fehlschlug, ist leer: dann wird nichts begrenzt
        G.Umring = New PelroRix.clsYXKoordinaten
        G.AktView()
        ' With an empty outline, redrawing must draw more again than the limited view.
        Assert.True(Gezeichnet(G) > Begrenzt)

        ' Isolinien für DigiAtlas: Koordinaten der Linien für einen MULTILINESTRING (UTM ohne Zone)
        Dim Sql As String = Path.Combine(Verz, "isolinien.txt")
        Assert.Equal({"Save As"}, MitDialogen(Sub() Klicke(G, "Isolinien für DigiAtlas exportieren"), Pruefe:=Sub(d) Datei(d, Sql)))
        ' Splitting on "),(" gives one piece per line. For example "((1 2, 3 4),(5 6, 7 8))"
        ' splits into "((1 2, 3 4" and "5 6, 7 8))".
        Dim Linien() As String = File.ReadAllText(Sql).Trim().Split({"),("}, StringSplitOptions.None)
        Assert.Equal(G.Iso.IsoLinien.Count, Linien.Length)
        ' Joining with ", " and trimming parentheses turns the pieces above into "1 2, 3 4, 5 6, 7
        ' 8", one "y x" pair per comma.
        For Each Paar As String In String.Join(", ", Linien).Trim("("c, ")"c).Split({", "}, StringSplitOptions.None)
            Dim YX() As Double = Array.ConvertAll(Paar.Split(" "c), Function(z) Double.Parse(z, Globalization.CultureInfo.InvariantCulture))
            ' Eastings lie between 509000 and 521000, so without the zone number 32 in front.
            Assert.InRange(YX(0), 509000, 521000)
            Assert.InRange(YX(1), 5710000, 5719000)
        Next

        ' Geländemodell des Ausschnitts aus der Grafik und des Verfahrens aus dem Menü
        Assert.Empty(MitDialogen(Sub() Klicke(G, "Geländemodell (Ausschnitt)")))
        Assert.Empty(MitDialogen(Sub() Frm.menShowGelaendemodell.PerformClick()))
        For Each Titel As String In {"Geländemodell(Ausschnitt)", "Geländemodell"}
            Dim Modell As IsoLib.frmView3D = Fenster(Of IsoLib.frmView3D)(Titel)
            Dim minY, minX, maxY, maxX As Double
            ' Each terrain model window must report a positive result from GetMinMaxYX.
            Assert.True(Modell.GetMinMaxYX(minY, minX, maxY, maxX) > 0, Titel)
        Next
    End Sub

    <Fact>
    Public Sub DreiDAusDerMaximiertenGrafik()
        Interpolieren()
        Dim G As frmViewELNOLIOGrafik = Grafik()
        ' The 3D view is opened here from a maximized graphic, which must still draw something.
        G.WindowState = FormWindowState.Maximized
        Klicke(G, "Isoflächen")
        Assert.Empty(MitDialogen(Sub() Klicke(G, "3D")))
        Dim Modell As IsoLib.frmView3D = Fenster(Of IsoLib.frmView3D)("3D-Darstellung")
        Assert.True(Gezeichnet(Modell) > 0)
        Modell.Close()
    End Sub

    <Fact>
    Public Sub GrafikMitGespeichertenIsolinienOhneIsodatei()
        Dim Ini As String = Path.Combine(Verz, "isolinien.ini")
        ' The copy differs from fenster.ini only in its ViewsIso value.
        File.WriteAllText(Ini, File.ReadAllText(Path.Combine(Verz, "fenster.ini")).Replace("ViewsIso=131072", "ViewsIso=131088"))
        Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Ini)))
        ' die Grafik vor der Interpolation baut keine Iso, das Projekt behält seine Ansichten
        Assert.False(Menue(Grafik().ConMen1.Items, "Isolinien").Checked)
        Interpolieren()
        Dim G As frmViewELNOLIOGrafik = Grafik()
        Assert.True(G.Iso.IsoLinien.Count > 0)
        ' Once interpolated, the stored view setting takes effect and the entry is checked.
        Assert.True(Menue(G.ConMen1.Items, "Isolinien").Checked)
    End Sub

    <Fact>
    Public Sub KarteZeigtDasBildDesKartenserversFuerDenAusschnitt()
        ' The server listens on port 8792 instead of 8765 from the shipped layers. Closing it in
        ' Finally frees the port and ends its background loop, whose GetContext then fails.
        Dim Server As Net.HttpListener = StubServer.StubServer.Start("http://localhost:8792/", "1.0.0.0")
        Try
            ' die mitgelieferten Ebenen, auf den Port des Tests umgestellt
            Assert.Equal(3, gOptPrg.WMSLayers.Count)
            For Each Ebene As PelroRix.clsWMSLayer In gOptPrg.WMSLayers.Values
                Ebene.BasisUrl = Ebene.BasisUrl.Replace("localhost:8765", "localhost:8792")
            Next
            Dim G As frmViewELNOLIOGrafik = Grafik()
            Klicke(G, "Karte hinterlegen")
            Dim Karte As PelroRix.clsWebMap = G.Map
            ' The map image has the same size as the graphic's picture.
            Assert.Equal(G.Pic.Image.Size, Karte.ImgKarte.Size)
            ' UTM-Rechtswerte mit Zone 32, auch bei einer zweiten Anfrage
            Assert.Contains("&SRS=EPSG:25832&", Karte.GetUrl())
            ' Gitterlinie des Servers beim ersten vollen Kilometer des verlangten Ausschnitts
            ' (Rechtswerte ohne Zone), in der Karte und darunter in der Grafik
            Dim Linie As Integer = CInt((Math.Ceiling(Karte.Ya / 1000) * 1000 - Karte.Ya) / (Karte.Ye - Karte.Ya) * Karte.Breite)
            ' The server spaces its grid at the power of ten nearest a tenth of the larger side,
            ' with the same pixel formula as here. Ya 514321, Ye 520321 and width 600 give spacing
            ' 1000 and column (515000 - 514321) / 6000 * 600 = 67.9, rounded to 68. Column Linie +
            ' 4 must stay mostly white.
            For Each Spalte As Integer In {Linie, Linie + 4}
                Dim InKarte As Integer = 0, InGrafik As Integer = 0
                For Zeile As Integer = 0 To Karte.ImgKarte.Height - 1
                    ' Dark means red below 128; the grid line must cover every row of the map,
                    ' while the graphic only needs 90 percent non-white rows.
                    If Karte.ImgKarte.GetPixel(Spalte, Zeile).R < 128 Then InKarte += 1
                    If Farbe(G, New Drawing.Point(Spalte, Zeile)) <> Drawing.Color.White.ToArgb() Then InGrafik += 1
                Next
                If Spalte = Linie Then
                    Assert.Equal(Karte.ImgKarte.Height, InKarte)
                    Assert.True(InGrafik > Karte.ImgKarte.Height * 0.9)
                Else
                    ' Four columns to the side, under 10 percent dark rows shows that the line is
                    ' narrow.
                    Assert.True(InKarte < Karte.ImgKarte.Height * 0.1)
                End If
            Next
            ' Drucken mit Karte: die Karte kommt in Kacheln für die Auflösung des Druckers
            Assert.Equal({"Print"}, MitDialogen(Sub() Klicke(G, "Drucken")))
        Finally
            Server.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProgrammeinstellungenGeltenFuerDasNaechsteVerfahren()
        ' The project shows the Ordnung it was opened with, 7.
        Assert.Equal("7", Fenster(Of frmEditPrj)("Verfahrenseinstellungen").ctrlVerw.txtOrdnung.Text)
        Assert.Equal({"Programmeinstellungen"}, MitDialogen(Sub() Frm.menEditPrg.PerformClick(),
            Pruefe:=Sub(d)
                        Dim E As FrmEditPrg = CType(d, FrmEditPrg)
                        E.ctrlVerw.txtOrdnung.Text = "3"
                        E.txtEditor.Text = "mousepad"
                        E.cmdOK.PerformClick()
                    End Sub))
        ' OK in the program settings writes Ordnung and editor to the options file at once.
        Assert.Equal("3", Ini.Read("ELNOLIO", "Ordnung", "", ""))
        Assert.Equal("mousepad", Ini.Read("ELNOLIO", "Name Editor", "", ""))
        ' eine Ordnung, die keine Zahl ist, wird gemeldet und nicht übernommen
        Using E As New FrmEditPrg
            E.Show()
            E.ctrlVerw.txtOrdnung.Text = "x"
            Assert.Equal({"Ordnung, Schwerestatus oder Genauigkeitsart nicht numerisch"}, MitDialogen(Sub() E.cmdOK.PerformClick()))
        End Using
        ' After the rejection the program keeps Ordnung 3.
        Assert.Equal(3, gOptPrg.Ordnung)
        Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Path.Combine(Verz, "fenster.ini"))))
        ' Reopening the project shows that the program's Ordnung now applies to it.
        Assert.Equal("3", Fenster(Of frmEditPrj)("Verfahrenseinstellungen").ctrlVerw.txtOrdnung.Text)
    End Sub

    Private Shared Function Baum(ByVal Knoten As TreeNodeCollection) As List(Of String)
        Dim Texte As New List(Of String)
        ' Pre-order walk: each node's text comes before those of its children, in tree order.
        For Each K As TreeNode In Knoten
            Texte.Add(K.Text)
            Texte.AddRange(Baum(K.Nodes))
        Next
        Return Texte
    End Function

    <Fact>
    Public Sub LetzteMeldungenSpeichernUndOeffnen()
        ' With no messages yet, the menu only reports that there are none.
        Assert.Equal({"keine Meldungen vorhanden"}, MitDialogen(Sub() Frm.LetzteMeldungenToolStripMenuItem.PerformClick()))
        ' ein Verfahren ohne Punktdatei: die Meldungen stehen im Infofenster und bleiben die letzten
        Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Path.Combine(Verz, "fehlt.ini"))))
        Fenster(Of PelroRix.frmErrCol)("Infofenster").Close()
        ' After that window is closed, the menu reopens it with the last messages.
        Frm.LetzteMeldungenToolStripMenuItem.PerformClick()
        Dim Info As PelroRix.frmErrCol = Fenster(Of PelroRix.frmErrCol)("Infofenster")
        Dim Meldungen As List(Of String) = Baum(CType(Feld(Info, "mTree"), TreeView).Nodes)
        Assert.Contains("Verfahren " & Path.Combine(Verz, "fehlt.ini") & " nicht gefunden", Meldungen)
        ' Saving and opening messages both sit in the context menu of the message tree.
        Dim Menu As ContextMenuStrip = Feld(Info, "mTree").ContextMenuStrip

        Dim Ablage As String = Path.Combine(Verz, "meldungen.txt")
        Assert.Equal({"Save As"}, MitDialogen(Sub() Menue(Menu.Items, "Speichern").PerformClick(), Pruefe:=Sub(d) Datei(d, Ablage)))
        Assert.Contains(Meldungen.Last(), File.ReadAllText(Ablage))
        Dim Gelesen As New List(Of String)
        MitDialogen(Sub() Menue(Menu.Items, "Öffnen").PerformClick(),
            Pruefe:=Sub(d)
                        ' Datei fills in only the file dialog; the Infofenster opened afterwards
                        ' gives the read tree.
                        Datei(d, Ablage)
                        If TypeOf d Is PelroRix.frmErrCol Then Gelesen = Baum(CType(Feld(d, "mTree"), TreeView).Nodes)
                    End Sub)
        ' Reading the saved file back must restore the whole tree, in the same order.
        Assert.Equal(Meldungen, Gelesen)
        Info.Close()
    End Sub

    <Fact>
    Public Sub EditorDokumentationUndWebseiteStartenIhreProgramme()
        ' Der Editor aus den Programmeinstellungen und xdg-open, dem der explorer (stubs/explorer)
        ' Dokumentation und Webseite übergibt, sind hier Skripte, die ihren Aufruf festhalten
        Dim Aufrufe As String = Path.Combine(Verz, "aufrufe.txt")
        For Each Programm As String In {"editor.sh", "xdg-open"}
            ' Each script appends its name and arguments as one line to aufrufe.txt.
            File.WriteAllText(Path.Combine(Verz, Programm), "#!/bin/sh" & vbLf & "echo """ & Programm & " $*"" >> '" & Aufrufe & "'" & vbLf)
            ' Without the executable bit the scripts cannot be started.
            Process.Start("chmod", "+x " & Path.Combine(Verz, Programm)).WaitForExit()
        Next
        gOptPrg.FileEditor = Path.Combine(Verz, "editor.sh")
        Dim Pfad As String = Environment.GetEnvironmentVariable("PATH")
        ' Verz comes first in PATH so that this xdg-open is found before the system one.
        Environment.SetEnvironmentVariable("PATH", Verz & ":" & Pfad)
        Try
            ' The four menu clicks start programs that run on their own, so their lines may arrive
            ' late and in any order.
            Frm.menShowFilePrj.PerformClick()
            Frm.menShowFileIn.PerformClick()
            Frm.MenDoku.PerformClick()
            Frm.ELNOLIOImWebToolStripMenuItem.PerformClick()
            Dim Ende As Date = Now.AddSeconds(10)
            ' The check waits up to 10 seconds, polling every 50 ms, for all four lines.
            Do Until (File.Exists(Aufrufe) AndAlso File.ReadAllLines(Aufrufe).Length = 4) Or Now > Ende
                Threading.Thread.Sleep(50)
            Loop
        Finally
            ' PATH is restored in Finally, even when a click or the wait fails.
            Environment.SetEnvironmentVariable("PATH", Pfad)
        End Try
        ' Sorting removes the arbitrary order in which the four programs finished.
        Assert.Equal({"editor.sh " & Path.Combine(Verz, "fenster.ini"), "editor.sh " & Path.Combine(Verz, "fenster.psi170"),
                      "xdg-open " & Path.Combine(Application.StartupPath, "ELNOLIODokumentation.pdf"), "xdg-open http://localhost:8765/"},
                     File.ReadAllLines(Aufrufe).OrderBy(Function(z) z).ToArray())
    End Sub
End Class
