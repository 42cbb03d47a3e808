Imports System.Math
Imports KoordtransLib

Public Module modUmrechnung

	Public Sub DHDNToETRS(ByVal geoBreiteDHDN As Double, ByVal geoLaengeDHDN As Double, ByRef geoBreite89 As Double, ByRef geoLaenge89 As Double, BeTa As ClsBeTaXXXX)

		' Transformiert die geographischen Koordinaten vom DHDN(Bessel 1841) nach ETRS89.

		' Parameter:
		' --> geoBreiteDHDN : Wert der Geographischen Breite in ° (positiv, da fix Nordhalbkugel)
		' --> geoLaengeDHDN : Wert der Geographischen Länge in ° (positiv, da fix östlich)

		' <-- geoBreite89 : Zugewiesene Geographische Breite. Parameter + nach Norden gezählt
		' <-- geoLaenge89 : Zugewiesene Geographische Länge. Parameter + nach Osten gezählt

		If Not (BeTa Is Nothing) Then
			' Transformationsparameter werden weitergereicht
			BeTa.Transform(geoBreiteDHDN, geoLaengeDHDN, geoBreite89, geoLaenge89, True)
		Else
			' Default gilt für GK-Transformation
			gKT.DHDN_ETRS_GEO(geoBreiteDHDN, geoLaengeDHDN, geoBreite89, geoLaenge89)
		End If

	End Sub

	Public Sub ETRSToDHDN(ByVal geoBreite89 As Double, ByVal geoLaenge89 As Double, ByRef geoBreiteDHDN As Double, ByRef geoLaengeDHDN As Double, BeTa As ClsBeTaXXXX)

		' Transformiert die geographischen Koordinaten von ETRS89 nach DHDN (Bessel 1841)

		' Parameter:
		' --> geoBreite89 : Geographische Breite. Parameter + nach Norden gezählt
		' --> geoLaenge89 : Geographische Länge. Parameter + nach Osten gezählt

		' <-- geoBreiteDHDN : Geographische Breite (auf Bessel-Ellipsoid). Parameter + nach Norden gezählt
		' <-- geoLaengeDHDN : Geographische Länge (auf Bessel-Ellipsoid). Parameter + nach Osten gezählt
		If Not (BeTa Is Nothing) Then
			' False selects ETRS89 to DHDN; DHDNToETRS passes True for the opposite direction.
			BeTa.Transform(geoBreite89, geoLaenge89, geoBreiteDHDN, geoLaengeDHDN, False)
		Else
			gKT.ETRS_DHDN_GEO(geoBreite89, geoLaenge89, geoBreiteDHDN, geoLaengeDHDN)
		End If

	End Sub
	''' <summary>
	''' Converts ETRS89/UTM to DHDN/Gauss-Krüger through geographic coordinates. If BetaXXXX is
	''' Nothing, the default shift is used.
	''' </summary>
	Public Function ETRSUTM_DHDNGK(ByVal y1 As Double, ByVal x1 As Double, ByRef y2 As Double, ByRef x2 As Double, merid As Integer, BetaXXXX As ClsBeTaXXXX) As Integer
		' Es sind vier Ellipsoide definiert. Für die einzelnen Gebiete müssen kundenspezifische Definitionen erfolgen.
		Dim geoBreite, geoLaenge, geoBreiteErzeugnis, geoLaengeErzeugnis As Double
		Dim iFehler As Integer

		' Es sind zwei Richtungen definiert
		gKT.DEFSYSTEM(3, 4, 2, iFehler)
		' Both systems are set up before any conversion, since the steps below refer to them by
		' the numbers 2 and 3.
		gKT.DEFSYSTEM(2, 1, 1, iFehler)
		'---die Einzelschritte erfolgen direkt hintereinander-----
		gKT.GKOGEG(3, y1, x1, geoBreite, geoLaenge, iFehler)
		If iFehler = 0 Then ' ok
			' ETRSToDHDN returns no code, so the datum shift adds nothing to the returned value.
			ETRSToDHDN(geoBreite, geoLaenge, geoBreiteErzeugnis, geoLaengeErzeugnis, BetaXXXX)
			gKT.GEGGKO(2, geoBreiteErzeugnis, geoLaengeErzeugnis, merid, y2, x2, 3, iFehler)
		End If
		' Returns the code of the last step that ran. If the first step fails, y2 and x2 keep the
		' values the caller passed in.
		Return iFehler
	End Function
	Public Function ETRSUTM_DHDNGK2(ByVal y1 As Double, ByVal x1 As Double, ByRef y2 As Double, ByRef x2 As Double, merid As Integer, BetaXXXX As ClsBeTaXXXX) As Integer
		' Es sind vier Ellipsoide definiert. Für die einzelnen Gebiete müssen kundenspezifische Definitionen erfolgen.
		Dim geoBreite, geoLaenge, geoBreiteErzeugnis, geoLaengeErzeugnis As Double
		Dim iFehler As Integer

		' Es sind zwei Richtungen definiert
		gKT.DEFSYSTEM(3, 4, 2, iFehler)
		gKT.DEFSYSTEM(2, 1, 1, iFehler)
		'---die Einzelschritte erfolgen direkt hintereinander-----

		gKT.GKGGEG(3, y1, x1, 32, geoBreite, geoLaenge, 0, iFehler)
		' Unlike ETRSUTM_DHDNGK, code 5 from GKGGEG also lets the chain continue. The returned
		' value then comes from GEGGKO.
		If iFehler = 0 OrElse iFehler = 5 Then
			ETRSToDHDN(geoBreite, geoLaenge, geoBreiteErzeugnis, geoLaengeErzeugnis, BetaXXXX)

			gKT.GEGGKO(2, geoBreiteErzeugnis, geoLaengeErzeugnis, _
			merid, y2, x2, 3, iFehler)
		End If

		Return iFehler
	End Function
	''' <summary>
	''' Longitude comes before latitude in this signature, while the call below fills latitude
	''' first, so callers must mind the order.
	''' </summary>
	Public Function ETRSUTM_GEO(y1 As Double, x1 As Double, ByRef geoLaenge As Double, ByRef geoBreite As Double) As Integer
		' Es sind vier Ellipsoide definiert. Für die einzelnen Gebiete müssen kundenspezifische Definitionen erfolgen.
		Dim iFehler As Integer

		gKT.DEFSYSTEM(3, 4, 2, iFehler)
		'---die Einzelschritte erfolgen direkt hintereinander-----
		gKT.GKOGEG(3, y1, x1, geoBreite, geoLaenge, iFehler)
		Return iFehler
	End Function
	''' <summary>
	''' Same as ETRSUTM_GEO but uses GKGGEG, with the same longitude-before-latitude order.
	''' </summary>
	Public Function ETRSUTM_GEO2(ByVal y1 As Double, ByVal x1 As Double, ByRef geoLaenge As Double, ByRef geoBreite As Double) As Integer
		' Es sind vier Ellipsoide definiert. Für die einzelnen Gebiete müssen kundenspezifische Definitionen erfolgen.
		Dim iFehler As Integer

		gKT.DEFSYSTEM(3, 4, 2, iFehler)
		'---die Einzelschritte erfolgen direkt hintereinander-----

		gKT.GKGGEG(3, y1, x1, 32, geoBreite, geoLaenge, 0, iFehler)
		Return iFehler
	End Function
	Public Function DHDNGK_ETRSUTM(ByVal y1 As Double, ByVal x1 As Double, ByRef y2 As Double, ByRef x2 As Double, merid As Integer, BetaXXXX As ClsBeTaXXXX) As Integer
		'Es sind vier Ellipsoide definiert. Für die einzelnen Gebiete müssen kundenspezifische Definitionen erfolgen.
		Dim geoBreite, geoLaenge, geoBreiteErzeugnis, geoLaengeErzeugnis As Double
		Dim iFehler As Integer

		'Es sind zwei Richtungen definiert
		gKT.DEFSYSTEM(3, 4, 2, iFehler)

		gKT.DEFSYSTEM(2, 1, 1, iFehler)
		'---die Einzelschritte erfolgen direkt hintereinander-----
		gKT.GKOGEG(2, y1, x1, geoBreite, geoLaenge, iFehler)
		If iFehler = 0 Then ' ok
			' Realisierung des 2. Transformationsschrittes
			DHDNToETRS(geoBreite, geoLaenge, geoBreiteErzeugnis, geoLaengeErzeugnis, BetaXXXX)
			' Realisierung des 3. Transformationsschrittes in die Gaussebene des ETRS 89
			gKT.GEGGKO(3, geoBreiteErzeugnis, geoLaengeErzeugnis, merid, y2, x2, 3, iFehler)
		End If
		' If the first step fails, its code is returned and y2 and x2 stay unchanged.
		Return iFehler

	End Function

End Module
