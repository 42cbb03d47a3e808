''' <summary>
''' Zugang zu den Routinen der koordtrans-DLL: jede Methode ruft die Declare der 64-Bit- oder der
''' 32-Bit-DLL, je nach Prozess. Eingaben, die nur gelesen werden, gehen ByVal herein (Aufrufer
''' übergeben Properties und dieselbe Variable als Ein- und Ausgabe); Felder werden mit ihrem
''' ersten Element ByRef durchgereicht.
''' </summary>
Public Class clsKoordtrans

    ''' <summary>
    ''' Read once, when the class is first used. A process's bitness cannot change while it runs, so
    ''' every later call takes the same branch without asking Environment again. The class has no
    ''' instance field, so all instances behave alike.
    ''' </summary>
    Private Shared ReadOnly Is64 As Boolean = Environment.Is64BitProcess

    '---------- Systemliste
    Public Sub DEFSYSTEM(ByVal bezsysindex As Integer, ByVal ellipsoidkennung As Integer, ByVal abbildungskennung As Integer, ByRef fehlerkennung As Integer)
        ' Neither branch checks fehlerkennung or catches exceptions. The code written by the DLL
        ' and any failure of the call itself reach the caller unchanged, and the same holds for
        ' every method below.
        If Is64 Then
            DEFSYSTEM_64(bezsysindex, ellipsoidkennung, abbildungskennung, fehlerkennung)
        Else
            DEFSYSTEM_32(bezsysindex, ellipsoidkennung, abbildungskennung, fehlerkennung)
        End If
    End Sub

    '---------- Gauß-Krüger/UTM <-> geographische Koordinaten (Grad)
    Public Sub GKOGEG(ByVal bezsysindex As Integer, ByVal rechtswert As Double, ByVal hochwert As Double, ByRef geogr_breite As Double, ByRef geogr_laenge As Double, ByRef fehlerkennung As Integer)
        ' Results come back only through the ByRef parameters. Because rechtswert and hochwert
        ' arrive ByVal, the DLL works on the wrapper's copies, and a property or variable the
        ' caller uses as input is never written back.
        If Is64 Then
            GKOGEG_64(bezsysindex, rechtswert, hochwert, geogr_breite, geogr_laenge, fehlerkennung)
        Else
            GKOGEG_32(bezsysindex, rechtswert, hochwert, geogr_breite, geogr_laenge, fehlerkennung)
        End If
    End Sub

    ''' <summary>
    ''' Differs from GKOGEG by the extra ByVal inputs meridiankennziffer and umrechnungskennung.
    ''' Both are handed to the DLL unchanged, in the same order as in this signature.
    ''' </summary>
    Public Sub GKGGEG(ByVal bezsysindex As Integer, ByVal rechtswert As Double, ByVal hochwert As Double, ByVal meridiankennziffer As Integer, ByRef geogr_breite As Double, ByRef geogr_laenge As Double, ByVal umrechnungskennung As Integer, ByRef fehlerkennung As Integer)
        If Is64 Then
            GKGGEG_64(bezsysindex, rechtswert, hochwert, meridiankennziffer, geogr_breite, geogr_laenge, umrechnungskennung, fehlerkennung)
        Else
            GKGGEG_32(bezsysindex, rechtswert, hochwert, meridiankennziffer, geogr_breite, geogr_laenge, umrechnungskennung, fehlerkennung)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors GKGGEG: latitude and longitude go in ByVal, and rechtswert and hochwert come out
    ''' ByRef. The same two extra control values are passed through.
    ''' </summary>
    Public Sub GEGGKO(ByVal bezsysindex As Integer, ByVal geogr_breite As Double, ByVal geogr_laenge As Double, ByVal meridiankennziffer As Integer, ByRef rechtswert As Double, ByRef hochwert As Double, ByVal umrechnungskennung As Integer, ByRef fehlerkennung As Integer)
        If Is64 Then
            GEGGKO_64(bezsysindex, geogr_breite, geogr_laenge, meridiankennziffer, rechtswert, hochwert, umrechnungskennung, fehlerkennung)
        Else
            GEGGKO_32(bezsysindex, geogr_breite, geogr_laenge, meridiankennziffer, rechtswert, hochwert, umrechnungskennung, fehlerkennung)
        End If
    End Sub

    '---------- Meridianstreifenwechsel
    Public Sub GKOMER(ByVal bezsysindex As Integer, ByVal rechts_ein As Double, ByVal hoch_ein As Double, ByVal meridiankennziffer As Integer, ByRef rechts_aus As Double, ByRef hoch_aus As Double, ByVal umrechnungskennung As Integer, ByRef fehlerkennung As Integer)
        ' The inputs rechts_ein/hoch_ein and the outputs rechts_aus/hoch_aus are separate
        ' parameters, so a caller may pass the same variable for input and output. The input is
        ' copied on entry, and the DLL writes only the ByRef output, which lands in the caller's
        ' variable on return.
        If Is64 Then
            GKOMER_64(bezsysindex, rechts_ein, hoch_ein, meridiankennziffer, rechts_aus, hoch_aus, umrechnungskennung, fehlerkennung)
        Else
            GKOMER_32(bezsysindex, rechts_ein, hoch_ein, meridiankennziffer, rechts_aus, hoch_aus, umrechnungskennung, fehlerkennung)
        End If
    End Sub

    '---------- TK25-Blattnummer aus Breite und Länge in Minuten
    Public Sub BL2TK25(ByVal geoBreMin As Double, ByVal geoLenMin As Double, ByRef TkNumm As String, ByVal lenTkNumm As Integer)
        'die DLL schreibt lenTkNumm Zeichen: der Puffer muss so lang sein
        If Len(TkNumm) < lenTkNumm Then TkNumm = TkNumm & Space(lenTkNumm - Len(TkNumm))
        ' After the padding, a TkNumm of "AB" with lenTkNumm 8 is passed as "AB" followed by six
        ' spaces. A string already at least lenTkNumm long is passed as it is. The wrapper trims
        ' nothing, so whatever the DLL leaves in TkNumm reaches the caller through ByRef, trailing
        ' spaces included.
        If Is64 Then
            BL2TK25_64(geoBreMin, geoLenMin, TkNumm, lenTkNumm)
        Else
            BL2TK25_32(geoBreMin, geoLenMin, TkNumm, lenTkNumm)
        End If
    End Sub

    '---------- DHDN <-> ETRS89, geographische Koordinaten in Grad
    Public Sub DHDN_ETRS_GEO(ByVal geoBreiteDHDN As Double, ByVal geoLaengeDHDN As Double, ByRef geoBreite89 As Double, ByRef geoLaenge89 As Double)
        ' There is no fehlerkennung here, so the caller gets no error code from this wrapper, only
        ' the two ByRef results.
        If Is64 Then
            DHDN2ETRS_N_64(geoBreiteDHDN, geoLaengeDHDN, geoBreite89, geoLaenge89)
        Else
            DHDN2ETRS_N_32(geoBreiteDHDN, geoLaengeDHDN, geoBreite89, geoLaenge89)
        End If
    End Sub

    Public Sub ETRS_DHDN_GEO(ByVal geoBreite89 As Double, ByVal geoLaenge89 As Double, ByRef geoBreiteDHDN As Double, ByRef geoLaengeDHDN As Double)
        If Is64 Then
            ETRS2DHDN_N_64(geoBreite89, geoLaenge89, geoBreiteDHDN, geoLaengeDHDN)
        Else
            ETRS2DHDN_N_32(geoBreite89, geoLaenge89, geoBreiteDHDN, geoLaengeDHDN)
        End If
    End Sub

    '---------- Multiquadratische Interpolation
    Public Sub MQ2IN1(ByVal anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef UST As Double, ByRef USK As Double, ByRef HMX As Single, ByRef fehlerkennung As Integer)
        ' YST, XST, UST, USK and HMX are all ByRef, so the DLL can write into USK and HMX for the
        ' caller. Only anzST goes in ByVal.
        If Is64 Then
            MQ2IN1_64(anzST, YST, XST, UST, USK, HMX, fehlerkennung)
        Else
            MQ2IN1_32(anzST, YST, XST, UST, USK, HMX, fehlerkennung)
        End If
    End Sub

    ''' <summary>
    ''' Takes the station arrays and USK but not UST, and evaluates a single point. YPUN and XPUN go
    ''' in ByVal, and the one result comes back in UPUN.
    ''' </summary>
    Public Sub MQ2PU1(ByVal anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef USK As Double, ByVal YPUN As Double, ByVal XPUN As Double, ByRef UPUN As Double)
        If Is64 Then
            MQ2PU1_64(anzST, YST, XST, USK, YPUN, XPUN, UPUN)
        Else
            MQ2PU1_32(anzST, YST, XST, USK, YPUN, XPUN, UPUN)
        End If
    End Sub

    ''' <summary>
    ''' Both parameters are ByRef, so the values the caller holds in fortskenn and indST are passed
    ''' in and may be replaced by the DLL.
    ''' </summary>
    Public Sub MQFORS(ByRef fortskenn As Integer, ByRef indST As Integer)
        If Is64 Then
            MQFORS_64(fortskenn, indST)
        Else
            MQFORS_32(fortskenn, indST)
        End If
    End Sub

    '---------- Natural-Neighbour-Interpolation
    Public Sub NATNPEIN(ByVal indPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef KST As Integer, ByVal maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef indPASfel As Integer)
        ' maxanzVMS goes in ByVal, while anzVMS comes back ByRef. NATNINT1 and NNEIUMRI take
        ' anzVMS ByVal, so the count returned here can be passed straight on. indPASfel is a
        ' second ByRef output next to fehlerkennung.
        If Is64 Then
            NATNPEIN_64(indPAS, YST, XST, KST, maxanzVMS, anzVMS, KTJ, KTI, STH, ATH, BTH, fehlerkennung, indPASfel)
        Else
            NATNPEIN_32(indPAS, YST, XST, KST, maxanzVMS, anzVMS, KTJ, KTI, STH, ATH, BTH, fehlerkennung, indPASfel)
        End If
    End Sub

    ''' <summary>
    ''' Uses KST, KTJ, KTI, STH, ATH and BTH in the same order as NATNPEIN, adds UST and KSS, and
    ''' returns the value for point YPUN/XPUN in UPUN.
    ''' </summary>
    Public Sub NATNINT1(ByVal anzPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef UST As Double, ByRef KST As Integer, ByRef KSS As Integer, ByVal anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByVal YPUN As Double, ByVal XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)
        If Is64 Then
            NATNINT1_64(anzPAS, YST, XST, UST, KST, KSS, anzVMS, KTJ, KTI, STH, ATH, BTH, YPUN, XPUN, UPUN, fehlerkennung)
        Else
            NATNINT1_32(anzPAS, YST, XST, UST, KST, KSS, anzVMS, KTJ, KTI, STH, ATH, BTH, YPUN, XPUN, UPUN, fehlerkennung)
        End If
    End Sub

    '---------- Natürlicher Umring
    Public Sub NNEIPEIN(ByVal indPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef KST As Integer, ByVal maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef indPASfel As Integer)
        If Is64 Then
            NNEIPEIN_64(indPAS, YST, XST, KST, maxanzVMS, anzVMS, KTJ, KTI, KTL, KTR, STH, ATH, BTH, fehlerkennung, indPASfel)
        Else
            NNEIPEIN_32(indPAS, YST, XST, KST, maxanzVMS, anzVMS, KTJ, KTI, KTL, KTR, STH, ATH, BTH, fehlerkennung, indPASfel)
        End If
    End Sub

    ''' <summary>
    ''' Unlike NATNINT1 and NNEIUMRI, this method takes anzVMS ByRef, so the DLL may change the
    ''' count the caller holds. minAuwi is the only ByVal input.
    ''' </summary>
    Public Sub NNEIRAUS(ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByVal minAuwi As Double, ByRef fehlerkennung As Integer)
        If Is64 Then
            NNEIRAUS_64(anzVMS, KTJ, KTI, KTL, KTR, STH, ATH, BTH, minAuwi, fehlerkennung)
        Else
            NNEIRAUS_32(anzVMS, KTJ, KTI, KTL, KTR, STH, ATH, BTH, minAuwi, fehlerkennung)
        End If
    End Sub

    ''' <summary>
    ''' indVMS, indPAS1, indPAS2 and returnkennung are all ByRef. Values the caller sets in them
    ''' reach the DLL, and whatever the DLL writes comes back.
    ''' </summary>
    Public Sub NNEIUMRI(ByVal anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef indVMS As Integer, ByRef indPAS1 As Integer, ByRef indPAS2 As Integer, ByRef returnkennung As Integer, ByRef fehlerkennung As Integer)
        If Is64 Then
            NNEIUMRI_64(anzVMS, KTJ, KTI, KTL, KTR, indVMS, indPAS1, indPAS2, returnkennung, fehlerkennung)
        Else
            NNEIUMRI_32(anzVMS, KTJ, KTI, KTL, KTR, indVMS, indPAS1, indPAS2, returnkennung, fehlerkennung)
        End If
    End Sub

    '---------- Umringpolygon und Punkt-in-Polygon
    Public Sub UMRPOL(ByVal anzALL As Integer, ByRef YALL As Double, ByRef XALL As Double, ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double)
        ' anzPOL is ByRef here and ByVal in UMRPIP, whose YPOL/XPOL parameters take the same form.
        ' The polygon built here can therefore be handed to UMRPIP together with its point count.
        If Is64 Then
            UMRPOL_64(anzALL, YALL, XALL, anzPOL, YPOL, XPOL)
        Else
            UMRPOL_32(anzALL, YALL, XALL, anzPOL, YPOL, XPOL)
        End If
    End Sub

    ''' <summary>
    ''' The point to test, YWHO/XWHO, goes in ByVal. The test result comes back in pruefkennung, and
    ''' a separate error code in fehlerkennung.
    ''' </summary>
    Public Sub UMRPIP(ByVal YWHO As Double, ByVal XWHO As Double, ByRef YPOL As Double, ByRef XPOL As Double, ByVal anzPOL As Integer, ByRef pruefkennung As Integer, ByRef fehlerkennung As Integer)
        If Is64 Then
            UMRPIP_64(YWHO, XWHO, YPOL, XPOL, anzPOL, pruefkennung, fehlerkennung)
        Else
            UMRPIP_32(YWHO, XWHO, YPOL, XPOL, anzPOL, pruefkennung, fehlerkennung)
        End If
    End Sub

End Class
