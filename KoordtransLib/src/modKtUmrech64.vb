''' <summary>
''' Declares entry points of the native library koordtrans64.dll so a 64-bit process can call it; a
''' 32-bit process cannot load a 64-bit DLL. Each routine gets a _64 suffix and is tied to its
''' export name through Alias. Most routines take a reference-system index, the same one the DEFSYS
''' routines receive and the IST functions query. Apart from the string lengths, every argument is
''' passed ByRef, so the native code writes its results, and any fehlerkennung code, directly into
''' the caller's variables. Strings are marshalled as VBByRefStr, with their length passed
''' separately by value, and nothing here checks or converts any value.
''' </summary>
Module modKtUmrech64
    'Funktionen aus koordtrans64.dll für 64-Bit-Anwendungen

    '---------- Systemliste ------------------------------------------------------------

    '---------- Systemliste, übergebene Parameter, die Abbildungskennung
    '           legt fest, welche Parameter übergeben werden müssen (siehe DLL
    '           Dokumentation)

    'Aufruf für topograf. Systeme
    Public Declare Sub DEFSYSTEM_64 Lib "koordtrans64.dll" Alias "DEFSYSTEM" (ByRef bezsysindex As Integer, _
                                             ByRef ellipsoidkennung As Integer, _
                                             ByRef abbildungskennung As Integer, _
                                             ByRef fehlerkennung As Integer _
                                             )

    'Aufruf für benutzerspezifizierte cartesische Systeme
    Public Declare Sub DEFSYSENH_64 Lib "koordtrans64.dll" Alias "DEFSYSENH" (ByRef bezsysindex As Integer, _
                                                       ByRef ellipsoidkennung As Integer, _
                                                       ByRef abbildungskennung As Integer, _
                                                       ByRef ellipsa As Double, _
                                                       ByRef ellipsb As Double, _
                                                       ByRef abbildlaenge As Double, _
                                                       ByRef abbildbreite As Double, _
                                                       ByRef abbildzone As Double, _
                                                       ByRef abbildfaktor As Double, _
                                                       ByRef abbildconsty As Double, _
                                                       ByRef abbildconstx As Double, _
                                                       ByRef abbildmassmeri As Double, _
                                                       ByRef abbildmassquer As Double, _
                                                       ByRef abbildminE As Double, _
                                                       ByRef abbildmaxE As Double, _
                                                       ByRef abbildminN As Double, _
                                                       ByRef abbilsmaxN As Double, _
                                                       ByRef fehlerkennung As Integer _
                                                       )

    'fragt, ob in der Systemliste ein bestimmtes System vorhanden ist
    Public Declare Function ISTSYSTEM_64 Lib "koordtrans64.dll" Alias "ISTSYSTEM" (ByRef bezsysindex As Integer) As Integer

    '---------- Umrechnung geodätisch - geozentrisch --------------------------------------

    'Geogr. Breite, Länge, Ellipsoidhöhe -> kartes. Koordinaten
    Public Declare Sub GEGGEZ_64 Lib "koordtrans64.dll" Alias "GEGGEZ" (ByRef bezsysindex As Integer, _
                                                        ByRef geogr_breite As Double, _
                                                        ByRef geogr_laenge As Double, _
                                                        ByRef ellips_hoehe As Double, _
                                                        ByRef X As Double, _
                                                        ByRef Y As Double, _
                                                        ByRef Z As Double, _
                                                        ByRef fehlerkennung As Integer)

    'kartes. Koordinaten -> Geogr. Breite, Länge, Ellipsoidhöhe
    Public Declare Sub GEZGEG_64 Lib "koordtrans64.dll" Alias "GEZGEG" (ByRef bezsysindex As Integer, _
                                                        ByRef X As Double, _
                                                        ByRef Y As Double, _
                                                        ByRef Z As Double, _
                                                        ByRef geogr_breite As Double, _
                                                        ByRef geogr_laenge As Double, _
                                                        ByRef ellips_hoehe As Double, _
                                                        ByRef fehlerkennung As Integer)

    '---------- Umrechnung Gauss-Krüger - geodätisch, Untergrenze --------------------

    'Gaussabb. Rechts-, Hochwert -> Geogr. Breite, Länge
    Public Declare Sub GKOGEG_64 Lib "koordtrans64.dll" Alias "GKOGEG" (ByRef bezsysindex As Integer, _
                                                        ByRef rechtswert As Double, _
                                                        ByRef hochwert As Double, _
                                                        ByRef geogr_breite As Double, _
                                                        ByRef geogr_laenge As Double, _
                                                        ByRef fehlerkennung As Integer)

    'Gaussabb. Rechts-, Hochwert->Geogr. Breite, Länge (mit angegebener Meridiankennziffer)
    Public Declare Sub GKGGEG_64 Lib "koordtrans64.dll" Alias "GKGGEG" (ByRef bezsysindex As Integer, _
                                                        ByRef rechtswert As Double, _
                                                        ByRef hochwert As Double, _
                                                        ByRef meridiankennziffer As Integer, _
                                                        ByRef geogr_breite As Double, _
                                                        ByRef geogr_laenge As Double, _
                                                        ByRef umrechnungskennung As Integer, _
                                                        ByRef fehlerkennung As Integer)

    'Geogr. Breite, Länge -> Gaussabb. Rechts-, Hochwert (mit angegebener Meridiankennziffer)
    Public Declare Sub GEGGKO_64 Lib "koordtrans64.dll" Alias "GEGGKO" (ByRef bezsysindex As Integer, _
                                                        ByRef geogr_breite As Double, _
                                                        ByRef geogr_laenge As Double, _
                                                        ByRef meridiankennziffer As Integer, _
                                                        ByRef rechtswert As Double, _
                                                        ByRef hochwert As Double, _
                                                        ByRef umrechnungskennung As Integer, _
                                                        ByRef fehlerkennung As Integer)

    'Rechts-, Hochwert -> Rechts-, Hochwert eines Nachbarmeridians
    Public Declare Sub GKOMER_64 Lib "koordtrans64.dll" Alias "GKOMER" (ByRef bezsysindex As Integer, _
                                                        ByRef rechts_ein As Double, _
                                                        ByRef hoch_ein As Double, _
                                                        ByRef meridiankennziffer As Integer, _
                                                        ByRef rechts_aus As Double, _
                                                        ByRef hoch_aus As Double, _
                                                        ByRef umrechnungskennung As Integer, _
                                                        ByRef fehlerkennung As Integer)

    '---------- Umrechnung Gauss-Krüger - geodätisch, aus Doktor ---------------------

    'Rechts-, Hochwert -> Meridiankonvergenz, Streckenmaßstab
    Public Declare Sub GKOMEM_64 Lib "koordtrans64.dll" Alias "GKOMEM" (ByRef bezsysindex As Integer, _
                                                           ByRef rechtswert As Double, _
                                                           ByRef hochwert As Double, _
                                                           ByRef mkonvergenz As Double, _
                                                           ByRef massstab As Double, _
                                                           ByRef fehlerkennung As Integer)

    '---------- Umrechnung Gauss-Krüger - geodätisch, ---------------------- Obergrenze

    '---------- Umrechnung Parameterrektifizierte Kugelprojektion - geodätisch --------

    'Systemdefinition Parameterrektifizierte Kugelprojektion
    Public Declare Sub DEFSYSPRK_64 Lib "koordtrans64.dll" Alias "DEFSYSPRK" (ByRef bezsysindex As Integer, _
                                                              ByRef katsyskennung As Integer, _
                                                              ByRef ellipsoidkennung As Integer, _
                                                              ByRef ellipsa As Double, _
                                                              ByRef ellipsb As Double, _
                                                              ByRef geoBrei0 As Double, _
                                                              ByRef geoLaen0 As Double, _
                                                              ByRef constY As Double, _
                                                              ByRef constX As Double, _
                                                              ByRef abbildminE As Double, _
                                                              ByRef abbildmaxE As Double, _
                                                              ByRef abbildminN As Double, _
                                                              ByRef abbilsmaxN As Double, _
                                                              ByRef fehlerkennung As Integer)
    'fragt, ob in der Systemliste ein bestimmtes System vorhanden ist
    Public Declare Function ISTSYSPRK_64 Lib "koordtrans64.dll" Alias "ISTSYSPRK" (ByRef bezsysindex As Integer) As Integer

    'Geogr Breite, Länge -> Ysok, Xsok
    Public Declare Sub GEGPRK_64 Lib "koordtrans64.dll" Alias "GEGPRK" (ByRef bezsysindex As Integer, _
                                                        ByRef geoBrei As Double, _
                                                        ByRef geoLaen As Double, _
                                                        ByRef ysok As Double, _
                                                        ByRef xsok As Double, _
                                                        ByRef fehlerkennung As Integer)

    'Ysok, Xsok -> Geogr Breite, Länge
    Public Declare Sub PRKGEG_64 Lib "koordtrans64.dll" Alias "PRKGEG" (ByRef bezsysindex As Integer, _
                                                        ByRef ysok As Double, _
                                                        ByRef xsok As Double, _
                                                        ByRef geoBrei As Double, _
                                                        ByRef geoLaen As Double, _
                                                        ByRef fehlerkennung As Integer)

    'Codierung des Rechts - Hochwerts in BRS-Chiffre, detaillierte Kennung
    '(Operationskennung = 1 -> Rechts-Hochwert vom Standort nach binär
    '(Operationskennung = 2 -> Rechts-Hochwert von binär nach Standort
    'BRecht = Rechtswert in Binärdarstellung als String
    'BHochw = Hochwert in Binärdarstellung als String
    'Rewert = Rechtswert als String
    'Howert = Hochwert als String
    'Ysok = Rechtswert in Meter
    'Xsok = Hochwert in Meter
    Public Declare Sub PRKDEK_64 Lib "koordtrans64.dll" Alias "PRKDEK" (ByRef operakennung As Integer, _
                                                        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef rewert As String, _
                                                        ByVal rewertlaenge As Integer, _
                                                        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef howert As String, _
                                                        ByVal howertlaenge As Integer, _
                                                        ByRef ysok As Double, _
                                                        ByRef xsok As Double, _
                                                        ByRef anzNako As Integer, _
                                                        ByRef fehlerkennung As Integer)

    '---------- Umrechnung Lambert konform konisch - geodätisch, zweidimensional ------

    'Systemdefinition Lambert konform konisch
    Public Declare Sub DEFSYSLAC_64 Lib "koordtrans64.dll" Alias "DEFSYSLAC" (ByRef bezsysindex As Integer, _
                                                              ByRef abbildungskennung As Integer, _
                                                              ByRef ellipsoidkennung As Integer, _
                                                              ByRef ellipsa As Double, _
                                                              ByRef ellipsb As Double, _
                                                              ByRef anzBreiteP As Integer, _
                                                              ByRef geoBreiteP As Double, _
                                                              ByRef geoLänge0 As Double, _
                                                              ByRef geoBreiteK As Double, _
                                                              ByRef constX As Double, _
                                                              ByRef constY As Double, _
                                                              ByRef MaßstabInBP As Double, _
                                                              ByRef abbildminE As Double, _
                                                              ByRef abbildmaxE As Double, _
                                                              ByRef abbildminN As Double, _
                                                              ByRef abbilsmaxN As Double, _
                                                              ByRef fehlerkennung As Integer)
    'fragt, ob in der Systemliste ein bestimmtes System vorhanden ist
    Public Declare Function ISTSYSLAC_64 Lib "koordtrans64.dll" Alias "ISTSYSLAC" (ByRef bezsysindex As Integer) As Integer

    'Geogr Breite, Länge -> Xlac, Ylac
    Public Declare Sub GEGLAC_64 Lib "koordtrans64.dll" Alias "GEGLAC" (ByRef bezsysindex As Integer, _
                                                        ByRef geoBrei As Double, _
                                                        ByRef geoLaen As Double, _
                                                        ByRef xlac As Double, _
                                                        ByRef ylac As Double, _
                                                        ByRef fehlerkennung As Integer)

    'Xlac, Ylac -> Geogr Breite, Länge
    Public Declare Sub LACGEG_64 Lib "koordtrans64.dll" Alias "LACGEG" (ByRef bezsysindex As Integer, _
                                                        ByRef xlac As Double, _
                                                        ByRef ylac As Double, _
                                                        ByRef geoBrei As Double, _
                                                        ByRef geoLaen As Double, _
                                                        ByRef fehlerkennung As Integer)

    'LCC:Xlac, Ylac -> Meridiankonvergenz, Streckenmaßstab
    Public Declare Sub LACMEM_64 Lib "koordtrans64.dll" Alias "LACMEM" (ByRef bezsysindex As Integer, _
                                                           ByRef xlac As Double, _
                                                           ByRef ylac As Double, _
                                                           ByRef mkonvergenz As Double, _
                                                           ByRef massstab As Double, _
                                                           ByRef fehlerkennung As Integer)

    '---------- Umrechnung Neue Landesaufnahme (NLS) - geodätisch ---------------------

    'Systemdefinition Neue Landesaufnahme
    Public Declare Sub DEFSYSNLS_64 Lib "koordtrans64.dll" Alias "DEFSYSNLS" (ByRef bezsysindex As Integer, _
                                                              ByRef abbildungskennung As Integer, _
                                                              ByRef ellipsoidkennung As Integer, _
                                                              ByRef ellipsa As Double, _
                                                              ByRef ellipsb As Double, _
                                                              ByRef abbildbreite As Double, _
                                                              ByRef abbildlaenge As Double, _
                                                              ByRef abbildconstx As Double, _
                                                              ByRef abbildconsty As Double, _
                                                              ByRef abbildmass As Double, _
                                                              ByRef abbildminE As Double, _
                                                              ByRef abbildmaxE As Double, _
                                                              ByRef abbildminN As Double, _
                                                              ByRef abbilsmaxN As Double, _
                                                              ByRef fehlerkennung As Integer)
    'fragt, ob in der Systemliste ein bestimmtes System vorhanden ist
    Public Declare Function ISTSYSNLS_64 Lib "koordtrans64.dll" Alias "ISTSYSNLS" (ByRef bezsysindex As Integer) As Integer

    'Geogr Breite, Länge -> Xnls, Ynls
    Public Declare Sub GEGNLS_64 Lib "koordtrans64.dll" Alias "GEGNLS" (ByRef bezsysindex As Integer, _
                                                        ByRef geoBrei As Double, _
                                                        ByRef geoLaen As Double, _
                                                        ByRef xnls As Double, _
                                                        ByRef ynls As Double, _
                                                        ByRef fehlerkennung As Integer)

    'Xnls, Ynls -> Geogr Breite, Länge
    Public Declare Sub NLSGEG_64 Lib "koordtrans64.dll" Alias "NLSGEG" (ByRef bezsysindex As Integer, _
                                                        ByRef xnls As Double, _
                                                        ByRef ynls As Double, _
                                                        ByRef geoBrei As Double, _
                                                        ByRef geoLaen As Double, _
                                                        ByRef fehlerkennung As Integer)

    '---------- Gib die Ellipsenparameter -------------------------------------------

    'gibt halbe große und kleine Ellipsenachse zurück
    Public Declare Sub GIBELLPAR_64 Lib "koordtrans64.dll" Alias "GIBELLPAR" (ByRef bezsysindex As Integer, _
                                                              ByRef ellipA As Double, _
                                                              ByRef ellipB As Double, _
                                                              ByRef fehlerkennung As Integer)

    '---------- Umrechnung Grad in Grad, Minuten, Sekunden --------------------------

    'geogr. Breite, Länge in Dezimalsekunden -> geogr. Breite, Länge in Grad, ....
    Public Declare Sub GEODIM_64 Lib "koordtrans64.dll" Alias "GEODIM" (ByRef geogr_breite As Double, _
                                                           ByRef geogr_laenge As Double, _
                                                           ByRef breite_grad_ganz As Integer, _
                                                           ByRef breite_min_ganz As Integer, _
                                                           ByRef breite_sec_dezi As Double, _
                                                           ByRef laenge_grad_ganz As Integer, _
                                                           ByRef laenge_min_ganz As Integer, _
                                                           ByRef laenge_sec_dezi As Double, _
                                                           ByRef umrechnungskennung As Integer, _
                                                           ByRef vorzkennung_breite As Integer, _
                                                           ByRef vorzkennung_laenge As Integer)

    'geogr. Breite, Länge in Dezimalsekunden -> geogr. Breite, Länge in Grad, ....
    Public Declare Sub GEODIG_64 Lib "koordtrans64.dll" Alias "GEODIG" (ByRef geogr_breite As Double, _
                                                           ByRef geogr_laenge As Double, _
                                                           ByRef breite_grad_ganz As Integer, _
                                                           ByRef breite_min_dezi As Double, _
                                                           ByRef laenge_grad_ganz As Integer, _
                                                           ByRef laenge_min_dezi As Double, _
                                                           ByRef umrechnungskennung As Integer, _
                                                           ByRef vorzkennung_breite As Integer, _
                                                           ByRef vorzkennung_laenge As Integer)

    '---------- Umrechnung Meldegitterkoordinaten - ETRS89/UTM ----------------------

    'Meldegitterkoordinaten U/V ... in ETRS89/UTM-Koordinaten Zone 32 oder 33
    Public Declare Sub MELUTM_64 Lib "koordtrans64.dll" Alias "MELUTM" (<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef meldegitterkoord As String, _
                                                           ByVal meldegitterkoordlaenge As Integer, _
                                                           ByRef east As Double, _
                                                           ByRef north As Double, _
                                                           ByRef fehlerkennung As Integer)

    '---------- Umrechnung und Transformation ETRS89 - DHDN -------------------------

    'geodätische Koordinaten (Breite, Länge) ETRS89 -> geodätische Koordinaten (Breite, Länge) Potsdam
    Public Declare Sub ETRS2DHDN_N_64 Lib "koordtrans64.dll" Alias "ETRS2DHDN_N" (ByRef geoBreETRS As Double, _
                                                                 ByRef geoLenETRS As Double, _
                                                                 ByRef geoBreDHDN As Double, _
                                                                 ByRef geoLenDHDN As Double)

    'geodätische Koordinaten (Breite, Länge) Potsdam -> geodätische Koordinaten (Breite, Länge) ETRS89
    Public Declare Sub DHDN2ETRS_N_64 Lib "koordtrans64.dll" Alias "DHDN2ETRS_N" (ByRef geoBreDHDN As Double, _
                                                                 ByRef geoLenDHDN As Double, _
                                                                 ByRef geoBreETRS As Double, _
                                                                 ByRef geoLenETRS As Double)

    '---------- Umrechnung und Transformation ED50 - DHDN ---------------------------

    'geodätische Koordinaten (Breite, Länge) ED50 -> geodätische Koordinaten (Breite, Länge) Potsdam
    Public Declare Sub ED502DHDN_N_64 Lib "koordtrans64.dll" Alias "ED502DHDN_N" (ByRef geoBreED50 As Double, _
                                                                 ByRef geoLenED50 As Double, _
                                                                 ByRef geoBreDHDN As Double, _
                                                                 ByRef geoLenDHDN As Double)

    'geodätische Koordinaten (Breite, Länge) Potsdam -> geodätische Koordinaten (Breite, Länge) ED50
    Public Declare Sub DHDN2ED50_N_64 Lib "koordtrans64.dll" Alias "DHDN2ED50_N" (ByRef geoBreDHDN As Double, _
                                                                 ByRef geoLenDHDN As Double, _
                                                                 ByRef geoBreED50 As Double, _
                                                                 ByRef geoLenED50 As Double)

    '---------- Umrechnung Breite, Länge - Topographische Karten - Blattschnitt DK 25

    'geodätische Koordinaten (Breite, Länge) -> TK-Blatnummer DK 25
    Public Declare Sub BL2TK25_64 Lib "koordtrans64.dll" Alias "BL2TK25" (ByRef geoBreMin As Double, _
                                                                 ByRef geoLenMin As Double, _
                                                                 <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef TkNumm As String, _
                                                                 ByVal lenTkNumm As Integer)

    'TK-Blatnummer DK 25 -> geodätische Koordinaten (Breite, Länge)
    Public Declare Sub TK252BL_64 Lib "koordtrans64.dll" Alias "TK252BL" (<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef TkNumm As String, _
                                                                 ByVal lenTkNumm As Integer, _
                                                                 ByRef geoBreMin As Double, _
                                                                 ByRef geoLenMin As Double)

End Module
