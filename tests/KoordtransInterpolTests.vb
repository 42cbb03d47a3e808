Imports KoordtransLib
Imports Xunit

''' <summary>
''' Interpolation, Vermaschung und Umring der koordtrans-Routinen über clsKoordtrans, mit Feldern
''' und Indizes wie clsInterpol (0-basiert, Tabellen 4n) und clsUmring (Punkte ab Index 1).
''' </summary>
Public Class KoordtransInterpolTests

    Private ReadOnly kt As New clsKoordtrans
    ' Quadrat 100 m (Punkte 1-4) mit Mittelpunkt und zwei Punkten innen, UTM mit Zonenpräfix
    Private ReadOnly mY() As Double = {32500000, 32500100, 32500100, 32500000, 32500050, 32500030, 32500080}
    Private ReadOnly mX() As Double = {5800000, 5800000, 5800100, 5800100, 5800050, 5800020, 5800070}
    Private ReadOnly mU() As Double = {10, 12, 15, 11, 14, 9, 13}
    ' zwischen Punkt 6 (Wert 9) und Punkt 5 (Wert 14)
    Private Const YZW As Double = 32500040, XZW As Double = 5800035

    <Fact>
    Public Sub Multiquadratisch()
        Dim n As Integer = mY.Length
        Dim Y(n), X(n), U(n), USK(n + 3) As Double
        Dim HMX(n * n) As Single
        Dim err, phase, idx, i As Integer
        Dim wert As Double
        Array.Copy(mY, Y, n) : Array.Copy(mX, X, n) : Array.Copy(mU, U, n)

        kt.MQ2IN1(n, Y(0), X(0), U(0), USK(0), HMX(0), err)
        Assert.Equal(0, err)
        kt.MQFORS(phase, idx)
        Assert.Equal(6, phase)
        ' wie aus einer Koeffizientendatei (Modus 3): nur USK wird gebraucht
        Dim Koeff() As Double = CType(USK.Clone(), Double())
        For i = 0 To n - 1
            kt.MQ2PU1(n, Y(0), X(0), Koeff(0), Y(i), X(i), wert)
            Assert.Equal(U(i), wert, 6)
        Next
        kt.MQ2PU1(n, Y(0), X(0), Koeff(0), YZW, XZW, wert)
        Assert.InRange(wert, 9.0, 14.0)

        Y(1) = Y(0) : X(1) = X(0)
        kt.MQ2IN1(n, Y(0), X(0), U(0), USK(0), HMX(0), err)
        Assert.Equal(3, err)
        kt.MQ2IN1(2, Y(0), X(0), U(0), USK(0), HMX(0), err)
        Assert.Equal(1, err)
    End Sub

    <Fact>
    Public Sub NaturalNeighbour()
        ' Punkt 8 liegt auf Punkt 3; anzVMS bleibt wie in clsInterpol von Aufbau zu Aufbau stehen
        Dim n As Integer = mY.Length + 1
        Dim anzVMS As Integer = 0
        Dim err, fel, i, lauf As Integer
        Dim wert As Double
        For lauf = 1 To 2
            Dim Y(n), X(n), U(n), Lin(n) As Double
            Dim KST(4 * n), KSS(4 * n), KTJ(4 * n), KTI(4 * n) As Integer
            Dim STH(4 * n), ATH(4 * n), BTH(4 * n) As Double
            Array.Copy(mY, Y, n - 1) : Array.Copy(mX, X, n - 1) : Array.Copy(mU, U, n - 1)
            Y(n - 1) = Y(2) : X(n - 1) = X(2) : U(n - 1) = 99
            For i = 0 To n - 1
                Lin(i) = 3 + 0.02 * (Y(i) - 32500000) - 0.01 * (X(i) - 5800000)
                kt.NATNPEIN(i + 1, Y(0), X(0), KST(0), 4 * n, anzVMS, KTJ(0), KTI(0), STH(0), ATH(0), BTH(0), err, fel)
                Assert.Equal(If(i < n - 1, 0, 2), err)
            Next
            Assert.Equal(3, fel)

            For i = 0 To n - 2
                kt.NATNINT1(n, Y(0), X(0), U(0), KST(0), KSS(0), anzVMS, KTJ(0), KTI(0), STH(0), ATH(0), BTH(0), Y(i), X(i), wert, err)
                Assert.Equal(0, err)
                Assert.Equal(U(i), wert, 9)
            Next
            kt.NATNINT1(n, Y(0), X(0), U(0), KST(0), KSS(0), anzVMS, KTJ(0), KTI(0), STH(0), ATH(0), BTH(0), YZW, XZW, wert, err)
            Assert.InRange(wert, 9.0, 14.0)
            ' Sibson gibt lineare Werte genau wieder
            kt.NATNINT1(n, Y(0), X(0), Lin(0), KST(0), KSS(0), anzVMS, KTJ(0), KTI(0), STH(0), ATH(0), BTH(0), YZW, XZW, wert, err)
            Assert.Equal(3 + 0.02 * 40 - 0.01 * 35, wert, 9)
            ' außerhalb: Warnung 4, der Wert gilt am Umring (Mitte der Kante 2-3)
            kt.NATNINT1(n, Y(0), X(0), U(0), KST(0), KSS(0), anzVMS, KTJ(0), KTI(0), STH(0), ATH(0), BTH(0), 32500150, 5800050, wert, err)
            Assert.Equal(4, err)
            Assert.Equal(13.5, wert, 9)
        Next
    End Sub

    ''' <summary>
    ''' Natürlicher Umring wie clsUmring.BerechneUmringNatural: NNEIPEIN je Punkt, NNEIRAUS, dann
    ''' NNEIUMRI bis returnkennung 1. Gibt die Punktnummern zurück, bei einem Fehler Nothing.
    ''' </summary>
    Private Function NatUmring(ByVal anz As Integer, ByVal minAuWi As Integer, ByRef err As Integer, ByRef fel As Integer) As List(Of Integer)
        Dim Y(anz), X(anz) As Double
        Dim anzNei(anz), KTJ(4 * anz), KTI(4 * anz), KTL(4 * anz), KTR(4 * anz) As Integer
        Dim STH(4 * anz), ATH(4 * anz), BTH(4 * anz) As Double
        Dim NNei, i, indVMS, p1, p2, ret As Integer
        Dim ring As New List(Of Integer)
        For i = 1 To anz
            Y(i) = mY((i - 1) Mod mY.Length)
            X(i) = mX((i - 1) Mod mY.Length)
            kt.NNEIPEIN(i, Y(1), X(1), anzNei(1), 4 * anz, NNei, KTJ(1), KTI(1), KTL(1), KTR(1), STH(1), ATH(1), BTH(1), err, fel)
            If err <> 0 Then Return Nothing
        Next
        kt.NNEIRAUS(NNei, KTJ(1), KTI(1), KTL(1), KTR(1), STH(1), ATH(1), BTH(1), minAuWi, err)
        If err <> 0 Then Return Nothing
        ret = -1
        kt.NNEIUMRI(NNei, KTJ(1), KTI(1), KTL(1), KTR(1), indVMS, p1, p2, ret, err)
        ring.Add(p1)
        Do While err = 0 AndAlso ret <> 1 AndAlso ring.Count <= anz
            ring.Add(p2)
            kt.NNEIUMRI(NNei, KTJ(1), KTI(1), KTL(1), KTR(1), indVMS, p1, p2, ret, err)
        Loop
        Return ring
    End Function

    <Fact>
    Public Sub UmringUndPunktInPolygon()
        Dim err, fel, anzPOL, pruef As Integer
        ' Quadrat mit Mittelpunkt: der Umring ist das Quadrat, gegen den Uhrzeigersinn
        Assert.Equal(New Integer() {1, 2, 3, 4}, NatUmring(5, 150, err, fel).ToArray())
        ' Punkt 6 nahe der Kante 1-2: das flache Randdreieck 1-2-6 fällt weg
        mY(5) = 32500050 : mX(5) = 5800005
        Assert.Equal(New Integer() {1, 6, 2, 3, 4}, NatUmring(6, 150, err, fel).ToArray())
        Assert.Equal(New Integer() {1, 2, 3, 4}, NatUmring(6, 200, err, fel).ToArray())
        Assert.Null(NatUmring(6, 250, err, fel))
        Assert.Equal(5, err)
        ' Punkt 8 = Punkt 1
        Assert.Null(NatUmring(8, 150, err, fel))
        Assert.Equal(2, err)
        Assert.Equal(1, fel)

        ' bestimmender Umring wie clsUmring.BerechneUmring: Felder 0-basiert, Platz für 2n+1 Punkte
        Dim n As Integer = mY.Length
        Dim YUP(2 * n), XUP(2 * n) As Double
        kt.UMRPOL(n, mY(0), mX(0), anzPOL, YUP(0), XUP(0))
        Assert.Equal(4, anzPOL)
        Assert.Equal(New Double() {32500000, 32500100, 32500100, 32500000}, YUP.Take(4).ToArray())
        Assert.Equal(New Double() {5800000, 5800000, 5800100, 5800100}, XUP.Take(4).ToArray())
        kt.UMRPIP(32500060, 5800040, YUP(0), XUP(0), anzPOL, pruef, err)
        Assert.True(pruef > 0 AndAlso err = 0)
        kt.UMRPIP(32500100, 5800040, YUP(0), XUP(0), anzPOL, pruef, err)
        Assert.True(pruef > 0)
        kt.UMRPIP(32500150, 5800040, YUP(0), XUP(0), anzPOL, pruef, err)
        Assert.Equal(0, pruef)
    End Sub

End Class
