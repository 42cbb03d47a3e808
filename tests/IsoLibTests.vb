Imports System.IO
Imports IsoLib

''' <summary>
''' IsoLib: Interpolationspunktdateien (clsInterPunkte), Interpolation (clsInterpol), Gitter,
''' Isolinien und Isoflächen mit Iso-Datei (clsIso3) und die 3D-Ansicht (frmView3D).
''' </summary>
Public Class IsoLibTests

    Private Shared Function Punkt(Punkte As clsInterPunkte, PKZ As String) As clsInterPunkt
        Return CType(Punkte.Item(PKZ), clsInterPunkt)
    End Function

    <Fact>
    Public Sub PunktdateiMitUndOhneKoeffizienten()
        Dim Punkte As New clsInterPunkte
        Dim Datei As String = Path.GetTempFileName()
        Try
            Assert.Null(Punkte.LiesDatei(Daten("inter_koeff.txt"), True, True))
            Assert.Equal("20151110", Punkte.FileFormat)
            Assert.Equal("ETRS89", Punkte.SystemLage)
            Assert.Equal(4, Punkte.Count)
            Assert.Equal(3.5, Punkt(Punkte, "P3").InterWert)        ' Dezimalkomma
            Assert.Equal(-0.5, Punkt(Punkte, "P2").Koeff)
            Assert.Equal(0.25, Punkte.Koeff2)

            ' zurückgeschrieben ohne Kopf, aus den gelesenen Zeilen
            Assert.Null(Punkte.WriteFileAs(Datei, True))
            Dim Wieder As New clsInterPunkte
            Assert.Null(Wieder.LiesDatei(Datei, True, True))
            Assert.Equal(clsInterPunkte.FILEFORMAT_OLD, Wieder.FileFormat)
            Assert.Equal(4, Wieder.Count)
            Assert.Equal(32512100.0, Punkt(Wieder, "P2").Y)
            Assert.Equal(0.75, Punkt(Wieder, "P3").Koeff)
            Assert.Equal(3.5, Wieder.Koeff3)

            Assert.Null(Wieder.WriteFileAs(Datei, False))
            Assert.Null(Wieder.LiesDatei(Datei, True, False))
            Assert.Equal(4, Wieder.Count)
            Assert.Equal(1.5, Punkt(Wieder, "P1").InterWert)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub PunktdateiMitFehlerhafterZeile()
        ' Ein nicht numerischer Rechtswert verwirft nur seine Zeile.
        Dim Punkte As New clsInterPunkte
        Dim Err As PelroRix.clsErrCol = Punkte.LiesDatei(Daten("inter_fehler.txt"), True, False)
        Assert.NotNull(Err)
        Assert.Equal(-1, Err.ErrCode)
        Assert.Equal(3, Punkte.Count)
        Assert.False(Punkte.ContainsKey("P2"))
    End Sub

    <Fact>
    Public Sub InverseDistanz()
        ' A (0,0) 10, B (200,0) 40, C (0,200) 70; bei (100,0) wiegen A und B je 1/100², C 1/223,6²
        Dim Ip As New clsInterpol
        Dim Wert As Double
        Assert.Null(Ip.IniInterFirst(clsInterpol.ARTINT_DISTANZ, 3))
        Ip.AddSP(0, 0, 10, 0)
        Ip.AddSP(200, 0, 40, 0)
        Ip.AddSP(0, 200, 70, 0)
        Assert.Null(Ip.IniInterSec())
        Assert.Null(Ip.Konvert(100, 0, Wert))
        Assert.Equal(320 / 11, Wert, 9)
        Assert.Null(Ip.Konvert(0, 0, Wert))
        Assert.Equal(10.0, Wert, 9)
        ' Radius 150: C fällt heraus; weit draußen liegt kein Stützpunkt im Radius
        Ip.Radius = 150
        Assert.Null(Ip.Konvert(100, 0, Wert))
        Assert.Equal(25.0, Wert, 9)
        Assert.NotNull(Ip.Konvert(1000, 1000, Wert))
        Assert.Equal(0.0, Wert)
    End Sub

    <Fact>
    Public Sub MultiquadratischUndMitGespeichertenKoeffizienten()
        ' wie ELNOLIO: Koeffizienten rechnen, mit der Punktdatei speichern, später damit interpolieren
        Dim Punkte As New clsInterPunkte
        Dim Ip As New clsInterpol
        Dim Wert, Mitte As Double
        Dim Datei As String = Path.GetTempFileName()
        Try
            Punkte.LiesDatei(Daten("inter_koeff.txt"), True, True)
            Assert.Null(Ip.IniInterFirst(clsInterpol.ARTINT_MULTI, Punkte))
            Assert.True(Punkte.WithKoeff)
            Assert.Null(Ip.Konvert(32512100.0, 5612100.0, Wert))
            Assert.Equal(0.5, Wert, 6)      ' auf dem Stützpunkt P4, die Ebene hätte 1,5
            Assert.Null(Ip.Konvert(32512030.0, 5612020.0, Mitte))

            Assert.Null(Punkte.WriteFileAs(Datei, True))
            Dim Gelesen As New clsInterPunkte
            Assert.Null(Gelesen.LiesDatei(Datei, True, True))
            Dim Ip2 As New clsInterpol
            Assert.Null(Ip2.IniInterFirst(clsInterpol.ARTINT_MULTIKOEFF, Gelesen))
            Assert.Null(Ip2.Konvert(32512030.0, 5612020.0, Wert))
            Assert.Equal(Mitte, Wert, 6)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub NaturalNeighbour()
        ' Werte aus der Ebene 2 + 0,01 Y - 0,03 X: innerhalb des Umrings wird sie genau getroffen
        Dim Ip As New clsInterpol
        Dim Wert As Double
        Assert.Null(Ip.IniInterFirst(clsInterpol.ARTINT_NATURAL, 5))
        For Each P As Double() In {New Double() {0, 0}, New Double() {100, 0}, New Double() {0, 100}, New Double() {100, 100}, New Double() {40, 60}}
            Assert.Null(Ip.AddSP(P(0), P(1), 2 + 0.01 * P(0) - 0.03 * P(1), 0))
        Next
        Assert.Null(Ip.Konvert(30, 70, Wert))
        Assert.Equal(2 + 0.3 - 2.1, Wert, 9)
        ' außerhalb: nur eine Warnung; ein Punkt gleicher Lage wird abgewiesen
        Dim Err As PelroRix.clsErrCol = Ip.Konvert(200, 50, Wert)
        Assert.NotNull(Err)
        Assert.Equal(0, Err.ErrCode)
        Ip = New clsInterpol
        Assert.Null(Ip.IniInterFirst(clsInterpol.ARTINT_NATURAL, 3))
        Ip.AddSP(0, 0, 1, 0)
        Ip.AddSP(100, 0, 2, 0)
        Assert.NotNull(Ip.AddSP(0, 0, 3, 0))
    End Sub

    ''' <summary>
    ''' 3x3 Stützpunkte im Abstand 100 auf den Gitterpunkten, Werte aus der Ebene
    ''' H = 0,25 + dY/100 + 2*dX/100 (0,25 bis 6,25); die inverse Distanz trifft sie auf den Punkten.
    ''' </summary>
    Private Shared Function EbenenIso() As clsIso3
        Dim Ip As New clsInterpol
        Ip.IniInterFirst(clsInterpol.ARTINT_DISTANZ, 9)
        For dx As Integer = 0 To 200 Step 100
            For dy As Integer = 0 To 200 Step 100
                Ip.AddSP(1000 + dy, 5000 + dx, Ebene(1000 + dy, 5000 + dx), 0)
            Next
        Next
        Ip.IniInterSec()
        Dim Iso As New clsIso3
        Iso.Interpol = Ip
        Assert.Null(Iso.IniGitter(100.0))
        Return Iso
    End Function

    Private Shared Function Ebene(Y As Double, X As Double) As Double
        Return 0.25 + (Y - 1000) / 100 + 2 * (X - 5000) / 100
    End Function

    <Fact>
    Public Sub GitterIsolinienIsoflaechenUndIsoDatei()
        Dim Iso As clsIso3 = EbenenIso()
        Assert.Equal(9, Iso.Gitter.Count)
        Assert.Equal(0.25, Iso.Gitter.HMin, 9)
        Assert.Equal(6.25, Iso.Gitter.HMax, 9)

        ' bilinear in der Ebene: jede Isolinie ist eine Gerade H = Ebene(Y, X)
        Assert.Null(Iso.MakeIsolinien(1.0))
        Assert.Equal(6, Iso.IsoLinien.Count)
        For Each L As clsIso2Linie In Iso.IsoLinien
            Assert.True(L.AnzPunkte >= 2)
            For Each P As clsIso2Punkt In L.Punkte
                Assert.Equal(L.H, Ebene(P.Y, P.X), 9)
            Next
        Next

        ' 4 Zellen mit den Mittelwerten 1,75 bis 4,75; Stufen 1-2 bis 4-5
        Assert.Null(Iso.MakeIsoFlaechenByMinMax(1.0, Nothing))
        Assert.True(Iso.IsIsoFlaechenComplete)
        Dim Mittel As New List(Of Double), Idx As New List(Of Integer)
        For Each F As clsIso2Flaeche In Iso.IsoFlaechen
            Mittel.Add(Math.Round(F.Mittelwert, 9))
            Idx.Add(F.IdxItemScala)
        Next
        Assert.Equal({1.75, 2.75, 3.75, 4.75}, Mittel)
        Assert.Equal({0, 1, 2, 3}, Idx)
        Iso.IsoFlaechen.Colors = clsIsoColors.CreateByArray(New ArrayList From {System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue})

        Dim Datei As String = Path.GetTempFileName()
        Try
            Iso.FileBezug = Daten("inter_koeff.txt")
            Assert.Null(Iso.WriteToFile(Datei))
            Dim Gelesen As New clsIso3
            Gelesen.Interpol = Iso.Interpol
            Assert.Null(Gelesen.ReadFromFile(Datei))
            Assert.Equal(Iso.DatumBezug, Gelesen.DatumBezug)
            Assert.Equal(9, Gelesen.Gitter.Count)
            Assert.Equal(6.25, CType(Gelesen.Gitter(8), clsIso2Gitterpunkt).H, 9)
            Assert.Equal(6, Gelesen.IsoLinien.Count)
            Assert.True(Gelesen.IsIsoFlaechenComplete)
            Assert.Equal(2.75, CType(Gelesen.IsoFlaechen(1), clsIso2Flaeche).Mittelwert, 9)
            Assert.Equal(3, CType(Gelesen.IsoFlaechen(3), clsIso2Flaeche).IdxItemScala)
            Assert.Equal(4, Gelesen.IsoFlaechen.Scala.Count)
            Assert.Equal(3, Gelesen.IsoFlaechen.Colors.Count)

            ' eine andere Interpolationsart passt nicht zur Datei
            Dim Andere As New clsInterpol
            Andere.IniInterFirst(clsInterpol.ARTINT_MULTIKOEFF, 3)
            Gelesen = New clsIso3
            Gelesen.Interpol = Andere
            Assert.NotNull(Gelesen.ReadFromFile(Datei))
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub Schwellwertflaechen()
        ' Schwelle 3: die Zellen 1,75 und 2,75 liegen darunter und bilden eine Gruppe mit Umring
        Dim Iso As clsIso3 = EbenenIso()
        Assert.Null(Iso.MakeIsoFlaechenGrpBySchwellwert(3.0, clsIso2Flaechen.USESCHWELLWERT_WERT))
        Assert.True(Iso.IsSchwellFlaechenComplete)
        Assert.False(Iso.IsIsoFlaechenComplete)
        Assert.Equal(2, Iso.IsoFlaechen.AnzSchwellwertflaechen)
        ' beide Zellen liegen in einer Spalte übereinander: eine Gruppe, ein Umring 200 x 100
        Assert.Equal(1, Iso.IsoFlaechen.Gruppen.Count)
        Dim Umring As ArrayList = CType(Iso.IsoFlaechen.GrpPolygone(0), ArrayList)
        Dim Ys As New List(Of Double), Xs As New List(Of Double)
        For Each K As PelroRix.clsYXKoordinate In Umring
            Ys.Add(K.Y)
            Xs.Add(K.X)
        Next
        Assert.Equal(6, Umring.Count)
        Assert.Equal({1000.0, 1200.0}, {Ys.Min(), Ys.Max()})
        Assert.Equal({5000.0, 5100.0}, {Xs.Min(), Xs.Max()})
    End Sub

    ''' <summary>
    ''' Die Zellenliste der Isoflächen: Lage unter dem Gitter, Gruppen und Umringe über
    ''' Spaltengrenzen, Marken nach dem Begrenzen auf einen Umring und der Umring um Stützpunkte an
    ''' eine schon gefüllte Liste.
    ''' </summary>
    <Fact>
    Public Sub FlaechenlisteLageGruppenUndUmringe()
        Dim Iso As clsIso3 = EbenenIso()
        Assert.Null(Iso.IniGitter(50.0))
        Assert.Null(Iso.MakeIsoFlaechenGrpBySchwellwert(3.0, clsIso2Flaechen.USESCHWELLWERT_WERT))
        Dim F As clsIso2Flaechen = Iso.IsoFlaechen
        Assert.Equal(4, F.AnzY)
        ' unter dem Gitter liegt keine Zelle, auch nicht in der vorigen Spalte
        Assert.Equal(-1, F.GetIdxFlaecheByPos(990, 5060))

        ' Zellen (Spalte, Zeile) (0,2) und (1,3) hängen über Eck zusammen, (1,0) und (2,0) nebeneinander
        For i As Integer = 0 To F.Count - 1
            CType(F(i), clsIso2Flaeche).IdxItemScala = If({2, 4, 7, 8}.Contains(i), 0, 1)
        Next
        F.MakeGruppen2(0, False)
        Assert.Equal(2, F.Gruppen.Count)
        Assert.Equal(CType(F(4), clsIso2Flaeche).KeyGruppe, CType(F(8), clsIso2Flaeche).KeyGruppe)
        Assert.Equal(CType(F(2), clsIso2Flaeche).KeyGruppe, CType(F(7), clsIso2Flaeche).KeyGruppe)

        ' Umring der letzten Zelle der ersten und der ersten der zweiten Spalte: die Lücke
        ' zwischen ihnen wird mit den Zellen (1,1) und (0,2) gefüllt
        For Each i As Integer In {3, 4}
            CType(F(i), clsIso2Flaeche).AddMarker(2 ^ 12)
        Next
        Assert.Equal({4, 5, 2, 3}, F.GetFlaechenUmring(2 ^ 12, 2 ^ 13).Cast(Of Integer)())

        ' auf einen Umring um die linke untere Ecke begrenzt; die Marken lassen sich noch löschen
        Dim Dreieck As New PelroRix.clsYXKoordinaten
        For Each P As Double() In {New Double() {1000, 5000}, New Double() {1120, 5000}, New Double() {1000, 5120}, New Double() {1000, 5000}}
            Dreieck.Add(New PelroRix.clsYXKoordinate(P(0), P(1)))
        Next
        F.LimitByUmring(Dreieck)
        Assert.Null(F(15))
        F.SubMarker(2 ^ 12)
        Assert.False(CType(F(0), clsIso2Flaeche).IsMarker(2 ^ 12))

        ' Umring um fünf Stützpunkte, angehängt an eine Liste, die schon drei Punkte hält
        Dim Stuetz As New SortedList
        For Each P As Double() In {New Double() {0, 0}, New Double() {100, 0}, New Double() {0, 100}, New Double() {100, 100}, New Double() {40, 60}}
            Stuetz.Add(Stuetz.Count, New PelroRix.clsYXKoordinate(P(0), P(1)))
        Next
        Dim Liste As New PelroRix.clsYXKoordinaten
        For i As Integer = 1 To 3
            Liste.Add(New PelroRix.clsYXKoordinate(-i, -i))
        Next
        Assert.Null(clsIso2Flaechen.MakeUmringByNNEIUMRI(Stuetz, 100, Liste))
    End Sub

    ''' <summary>
    ''' Isoeinstellungen: ein Abstand, der keine Zahl ist, wird mit OK gemeldet, das Fenster bleibt
    ''' offen und die Werte bleiben, wie sie waren.
    ''' </summary>
    <Fact>
    Public Sub IsoeinstellungenNurMitZahlen()
        Using D As New frmEditIsoOptions With {.DHoeli = 1, .DGili = 100, .Schwellwert = 0, .DFlaeche = "1"}
            D.Show()
            Feld(D, "txtHoeli").Text = "x"
            Assert.Equal({"Isolinienabstand, Gitterlinienabstand oder Schwellwert nicht numerisch"},
                         MitDialogen(Sub()
                                         CType(Feld(D, "cmdOK"), Button).PerformClick()
                                         If D.Visible Then D.Close()
                                     End Sub))
            Assert.True(D.Visible)
            Assert.Equal(1.0, D.DHoeli)
        End Using
    End Sub

    <Fact>
    Public Sub DreiDAnsichtAufGelaendemodell()
        ' wie frmViewIsoGrafik.Show3D: Überhöhung auf 1000 Einheiten, Gitter aus clsIso3
        Dim Iso As clsIso3 = EbenenIso()
        Dim Modell As New clsGelaendepunkte
        Modell.FaktorZ = Math.Abs(1000 / (Iso.Gitter.HMax - Iso.Gitter.HMin))
        Modell.IniFromIsoGitter(Iso.Gitter)
        Using Frm As New frmView3D
            Frm.PrjName = "Test"
            Frm.DreiD = Modell
            Frm.IdSystemLage = -1
            Frm.Show()
            System.Windows.Forms.Application.DoEvents()
            Dim minY, minX, maxY, maxX As Double
            Assert.Equal(4, Frm.GetMinMaxYX(minY, minX, maxY, maxX))
            Assert.True(maxY > minY And maxX > minX)
            Assert.NotNull(Frm.Scala)
            ' gezeichnet: die Bitmap hat farbige Pixel
            Dim Farbig As Boolean = False
            For i As Integer = 0 To Frm.Bm.Width - 1 Step 4
                For j As Integer = 0 To Frm.Bm.Height - 1 Step 4
                    Dim c As System.Drawing.Color = Frm.Bm.GetPixel(i, j)
                    If c.R <> c.G Or c.G <> c.B Then Farbig = True
                Next
            Next
            Assert.True(Farbig)
            Frm.Close()
        End Using
    End Sub

End Class
