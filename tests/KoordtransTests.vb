''' <summary>
''' Geodätische Routinen der koordtrans-Bibliothek über clsKoordtrans, so wie das Programm sie ruft.
''' Sollwerte aus PROJ (cs2cs/cct) mit den EPSG-Definitionen 31468/31467 (DHDN Gauß-Krüger 4/3),
''' 4647 (ETRS89 UTM 32 mit Zonenpräfix) und 1776 (DHDN -> ETRS89).
''' </summary>
Public Class KoordtransTests

    Private ReadOnly KT As New KoordtransLib.clsKoordtrans
    ' München, Marienplatz, geographisch in Grad
    Private Const Breite As Double = 48.1372, Laenge As Double = 11.575

    <Fact>
    Public Sub GaussKruegerUndUtmHinUndZurueck()
        Dim err As Integer, y, x, b, l As Double
        KT.DEFSYSTEM(1, 1, 1, err)      ' DHDN: Bessel, Gauß-Krüger
        Assert.Equal(0, err)
        KT.GEGGKO(1, Breite, Laenge, 4, y, x, 3, err)
        Assert.Equal(0, err)
        Assert.Equal(4468372.2861, y, 0.001)
        Assert.Equal(5333226.3715, x, 0.001)
        KT.GKOGEG(1, y, x, b, l, err)
        Assert.Equal(Breite, b, 0.000000001)
        Assert.Equal(Laenge, l, 0.000000001)

        KT.DEFSYSTEM(3, 4, 2, err)      ' ETRS89: GRS80, UTM
        KT.GEGGKO(3, Breite, Laenge, 32, y, x, 3, err)
        Assert.Equal(32691566.5819, y, 0.001)
        Assert.Equal(5334756.5576, x, 0.001)
        KT.GKOGEG(3, y, x, b, l, err)
        Assert.Equal(0, err)
        Assert.Equal(Breite, b, 0.000000001)
        Assert.Equal(Laenge, l, 0.000000001)
    End Sub

    <Fact>
    Public Sub StreifenwechselMitDenselbenVariablen()
        ' wie clsVermPunkte.Streifenanpassen: Ein- und Ausgabe in denselben Variablen
        Dim err As Integer, y As Double = 4468372.2861, x As Double = 5333226.3715
        KT.DEFSYSTEM(1, 1, 1, err)
        KT.GKOMER(1, y, x, 3, y, x, 3, err)
        Assert.Equal(0, err)
        Assert.Equal(3691619.9417, y, 0.001)
        Assert.Equal(5336346.8444, x, 0.001)
        KT.GKOMER(1, y, x, 4, y, x, 3, err)
        Assert.Equal(4468372.2861, y, 0.001)
        Assert.Equal(5333226.3715, x, 0.001)
    End Sub

    <Fact>
    Public Sub TK25Blattnummer()
        Dim mm As String = "    "
        KT.BL2TK25(Breite * 60, Laenge * 60, mm, 4)
        Assert.Equal("7835", mm)
        ' Gitterpunkt wie in clsTKBlattschnitte.Ini (49°00', 8°10'): Südwestecke von Blatt 6915
        KT.BL2TK25(((490 * 6) / 60) * 60, ((49 * 10) / 60) * 60, mm, 4)
        Assert.Equal("6915", mm)
    End Sub

    <Fact>
    Public Sub DhdnNachEtrs89UndZurueck()
        Dim b, l, b2, l2 As Double
        KT.DHDN_ETRS_GEO(Breite, Laenge, b, l)
        Assert.Equal(48.136278774, b, 0.00000001)   ' rund 100 m nach Südwesten
        Assert.Equal(11.573612118, l, 0.00000001)
        KT.ETRS_DHDN_GEO(b, l, b2, l2)
        Assert.Equal(Breite, b2, 0.00000001)
        Assert.Equal(Laenge, l2, 0.00000001)
    End Sub

    <Fact>
    Public Sub Fehlerkennungen()
        ' DEFSYSTEM-Kennungen, wie modELNOLIO.SetSystemLage sie liest; ein undefiniertes System
        Dim err As Integer, b, l As Double
        KT.DEFSYSTEM(0, 1, 1, err)
        Assert.Equal(1, err)
        KT.DEFSYSTEM(1, 9, 1, err)
        Assert.Equal(2, err)
        KT.DEFSYSTEM(1, 1, 9, err)
        Assert.Equal(3, err)
        KT.GKOGEG(9, 4468372.2861, 5333226.3715, b, l, err)
        Assert.Equal(1, err)
    End Sub

End Class
