''' <summary>
''' Each Declare binds an export of koordtrans64.dll, named by Alias, to a VB name with a _64
''' suffix. The DLL is looked up only on the first call. A missing file raises DllNotFoundException
''' there, and a missing export raises EntryPointNotFoundException. A 64-bit library can only load
''' into a 64-bit process; a 32-bit process gets BadImageFormatException.
''' </summary>
Partial Module modKtUmform2D64

  ''' <summary>
  ''' Scalars are passed ByRef, so the DLL gets their addresses and can write back into them. Where
  ''' a routine wants an array, pass its first element, e.g. arr(0), which hands over the start of
  ''' the array's storage. VB copies a property, an expression or (with Option Strict Off) a
  ''' variable of another type into a temporary. The DLL then sees one value only, and its writes
  ''' are lost.
  ''' </summary>
  Public Declare Sub TRFUMP_64 Lib "koordtrans64.dll" Alias "TRFUMP" (ByRef umrechnungskennung As Integer, ByRef paramwer2d_ein As Double, ByRef yinp As Double, ByRef xinp As Double, ByRef yout As Double, ByRef xout As Double, ByRef fehlerkennung As Integer)

    'Umformungsroutinen fuer die 64-Bit-DLL
    'Transformationen
  Public Declare Sub TR2PAR_64 Lib "koordtrans64.dll" Alias "TR2PAR" (ByRef kennAnsatz2d As Integer, ByRef anzPAS As Integer, ByRef YSS As Double, ByRef XSS As Double, ByRef YSZ As Double, ByRef XSZ As Double, ByRef pllk As Double, ByRef kennKonv As Integer, ByVal grwtKonv As Double, ByRef paramsta2d_aus As Integer, ByRef paramwer2d_aus As Double, ByRef paramfehl2d_aus As Double, ByRef summepvv As Double, ByRef m0 As Double, ByRef redundanz As Integer, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' Same parameters as RKLINI except that VSK, WSK and HMX are absent.
  ''' </summary>
  Public Declare Sub RKLINIR_64 Lib "koordtrans64.dll" Alias "RKLINIR" (ByRef kennArtRl As Integer, ByRef expo As Double, ByRef kennZusRl As Integer, ByRef kennRedu As Integer, ByRef indBezStrt As Integer, ByRef indBezRedu As Integer, ByRef meriKzRedu As Integer, ByRef kennAusg As Integer, ByRef indBezZiel As Integer, ByRef meriKzAusg As Integer, ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double, ByRef KST As Integer, ByRef KSS As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef anzSTI As Integer)

    'Verbesserungen
  Public Declare Sub RKLPUNR_64 Lib "koordtrans64.dll" Alias "RKLPUNR" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' HMX is Single (4 bytes), unlike the Double coordinates around it. The variable or array passed
  ''' for it must be declared Single, or VB substitutes a temporary copy.
  ''' </summary>
  Public Declare Sub RKLINI_64 Lib "koordtrans64.dll" Alias "RKLINI" (ByRef kennArtRl As Integer, ByRef expo As Double, ByRef kennZusRl As Integer, ByRef kennRedu As Integer, ByRef indBezStrt As Integer, ByRef indBezRedu As Integer, ByRef meriKzRedu As Integer, ByRef kennAusg As Integer, ByRef indBezZiel As Integer, ByRef meriKzAusg As Integer, ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double, ByRef KST As Integer, ByRef KSS As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef VSK As Double, ByRef WSK As Double, ByRef HMX As Single, ByRef fehlerkennung As Integer, ByRef anzSTI As Integer)

  Public Declare Sub RKLPUN_64 Lib "koordtrans64.dll" Alias "RKLPUN" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' Has no fehlerkennung, so a failure inside this call is not reported back.
  ''' </summary>
  Public Declare Sub RKLEXP_64 Lib "koordtrans64.dll" Alias "RKLEXP" (ByRef anzEXP As Integer, ByRef anzFUM As Integer)

  Public Declare Sub INTPIN2_64 Lib "koordtrans64.dll" Alias "INTPIN2" (ByRef kennArtRl As Integer, ByRef expo As Double, ByRef kennZusRl As Integer, ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double, ByRef KST As Integer, ByRef KSS As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef VSK As Double, ByRef WSK As Double, ByRef HMX As Single, ByRef fehlerkennung As Integer, ByRef anzSTI As Integer)

  Public Declare Sub INTPPU2_64 Lib "koordtrans64.dll" Alias "INTPPU2" (ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

    'Interpolation
  ''' <summary>
  ''' With a Declare, a ByVal String goes across as a pointer to a zero-terminated ANSI copy.
  ''' Characters outside the current code page are altered in that copy. The name's length travels
  ''' separately as a ByVal Integer.
  ''' </summary>
  Public Declare Sub BISPANA2_64 Lib "koordtrans64.dll" Alias "BISPANA2" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef rapY As Double, ByRef rapX As Double, ByRef anzGIP As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

  ''' <summary>
  ''' GIV and GIW are Single, as in all the grid read and grid point routines below. A Double array
  ''' passed here would not match the element size the DLL writes.
  ''' </summary>
  Public Declare Sub BISPLES2_64 Lib "koordtrans64.dll" Alias "BISPLES2" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef anzSU As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

  ''' <summary>
  ''' Identical parameter list to BINTBANA. Beside the file name, two more strings are passed, each
  ''' with its own ByVal length.
  ''' </summary>
  Public Declare Sub BINTAANA_64 Lib "koordtrans64.dll" Alias "BINTAANA" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef breSued As Double, ByRef lenWest As Double, ByRef breNord As Double, ByRef lenOst As Double, ByRef delBre As Double, ByRef delLen As Double, ByRef anzGIP As Integer, ByRef ellipAStart As Double, ByRef ellipBStart As Double, ByRef ellipAZiel As Double, ByRef ellipBZiel As Double, ByVal bezsysStart As String, ByVal bezsysStartLaenge As Integer, ByVal bezsysZiel As String, ByVal bezsysZielLaenge As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

  Public Declare Sub BINTALES_64 Lib "koordtrans64.dll" Alias "BINTALES" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef fehlerkennung As Integer)

  Public Declare Sub BINTBANA_64 Lib "koordtrans64.dll" Alias "BINTBANA" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef breSued As Double, ByRef lenWest As Double, ByRef breNord As Double, ByRef lenOst As Double, ByRef delBre As Double, ByRef delLen As Double, ByRef anzGIP As Integer, ByRef ellipAStart As Double, ByRef ellipBStart As Double, ByRef ellipAZiel As Double, ByRef ellipBZiel As Double, ByVal bezsysStart As String, ByVal bezsysStartLaenge As Integer, ByVal bezsysZiel As String, ByVal bezsysZielLaenge As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

  Public Declare Sub BINTBLES_64 Lib "koordtrans64.dll" Alias "BINTBLES" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' Like BITCDANA, but with an extra richtungskennung after the model name.
  ''' </summary>
  Public Declare Sub BILSKANA_64 Lib "koordtrans64.dll" Alias "BILSKANA" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef breSued As Double, ByRef lenWest As Double, ByRef breNord As Double, ByRef lenOst As Double, ByRef delBre As Double, ByRef delLen As Double, ByRef anzGIP As Integer, ByVal bezModell As String, ByVal bezModellLaenge As Integer, ByRef richtungskennung As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

  Public Declare Sub BILSKLES_64 Lib "koordtrans64.dll" Alias "BILSKLES" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef fehlerkennung As Integer)

    'Transformationen
  Public Declare Sub BITCDANA_64 Lib "koordtrans64.dll" Alias "BITCDANA" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef breSued As Double, ByRef lenWest As Double, ByRef breNord As Double, ByRef lenOst As Double, ByRef delBre As Double, ByRef delLen As Double, ByRef anzGIP As Integer, ByVal bezModell As String, ByVal bezModellLaenge As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

  Public Declare Sub BITCDLES_64 Lib "koordtrans64.dll" Alias "BITCDLES" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' BISPPAR has the same leading parameters, but without rapY and rapX.
  ''' </summary>
  Public Declare Sub BISPINI_64 Lib "koordtrans64.dll" Alias "BISPINI" (ByRef indMOD As Integer, ByRef YMIN As Double, ByRef XMIN As Double, ByRef YMAX As Double, ByRef XMAX As Double, ByRef DYRA As Double, ByRef DXRA As Double, ByRef anzY As Integer, ByRef anzX As Integer, ByRef rapY As Double, ByRef rapX As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub BISPPAR_64 Lib "koordtrans64.dll" Alias "BISPPAR" (ByRef indMOD As Integer, ByRef YMIN As Double, ByRef XMIN As Double, ByRef YMAX As Double, ByRef XMAX As Double, ByRef DYRA As Double, ByRef DXRA As Double, ByRef anzY As Integer, ByRef anzX As Integer, ByRef fehlerkennung As Integer)

  Public Declare Sub BILIPUN2_64 Lib "koordtrans64.dll" Alias "BILIPUN2" (ByRef indMOD As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' Unlike BILIPUN2, this takes the target point (yzie, xzie) as input alongside faktdim and
  ''' grenzit, and returns ysta and xsta.
  ''' </summary>
  Public Declare Sub BILIINV2_64 Lib "koordtrans64.dll" Alias "BILIINV2" (ByRef indMOD As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef faktdim As Double, ByRef grenzit As Double, ByRef yzie As Double, ByRef xzie As Double, ByRef ysta As Double, ByRef xsta As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub BISPPUN2_64 Lib "koordtrans64.dll" Alias "BISPPUN2" (ByRef indMOD As Integer, ByRef GIV As Single, ByRef GIW As Single, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub TR2NAE_64 Lib "koordtrans64.dll" Alias "TR2NAE" (ByRef Y2S As Double, ByRef X2S As Double, ByRef Y2Z As Double, ByRef X2Z As Double, ByRef paramwer2d As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub TR2INI_64 Lib "koordtrans64.dll" Alias "TR2INI" (ByRef ansatzkennung2d As Integer, ByRef anzpar2d_ein As Integer, ByRef paramind2d_ein As Integer, ByRef paramsta2d_ein As Integer, ByRef paramwer2d_ein As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub TR2AVA_64 Lib "koordtrans64.dll" Alias "TR2AVA" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double, ByRef plly As Double, ByRef pllx As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub TR2LOE_64 Lib "koordtrans64.dll" Alias "TR2LOE" (ByRef paramsta2d_aus As Integer, ByRef paramzuschl2d_aus As Double, ByRef paramwer2d_aus As Double, ByRef paramfehl2d_aus As Double, ByRef paramwerzs2d_aus As Double, ByRef summepvv As Double, ByRef m0 As Double, ByRef redundanz As Integer, ByRef fehlerkennung As Integer, ByRef paramindex As Integer)

  Public Declare Sub TR2EDU_64 Lib "koordtrans64.dll" Alias "TR2EDU" (ByRef ysta As Double, ByRef xsta As Double, ByRef efuy As Double, ByRef efux As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub TR2ANA_64 Lib "koordtrans64.dll" Alias "TR2ANA" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double, ByRef plly As Double, ByRef pllx As Double, ByRef very As Double, ByRef verx As Double, ByRef riny As Double, ByRef rinx As Double, ByRef wnvy As Double, ByRef wnvx As Double, ByRef gfly As Double, ByRef gflx As Double, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' Unlike TRFUMP, no parameter array is passed here; only the conversion code and one point go
  ''' in.
  ''' </summary>
  Public Declare Sub TR2UMP_64 Lib "koordtrans64.dll" Alias "TR2UMP" (ByRef umrechnungskennung As Integer, ByRef yinp As Double, ByRef xinp As Double, ByRef yout As Double, ByRef xout As Double, ByRef fehlerkennung As Integer)

    'Sonstige Programme
  ''' <summary>
  ''' No fehlerkennung, so this call has no way to report a failure.
  ''' </summary>
  Public Declare Sub INTSN2_64 Lib "koordtrans64.dll" Alias "INTSN2" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef expo As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double)

  Public Declare Sub MQ2IN2_64 Lib "koordtrans64.dll" Alias "MQ2IN2" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef VSK As Double, ByRef WSK As Double, ByRef HMX As Single, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' No fehlerkennung. Takes VSK and WSK, the same names that MQ2IN2 carries beside HMX.
  ''' </summary>
  Public Declare Sub MQ2PU2_64 Lib "koordtrans64.dll" Alias "MQ2PU2" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VSK As Double, ByRef WSK As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double)

  ''' <summary>
  ''' No fehlerkennung; only a continuation code and a station index are exchanged.
  ''' </summary>
  Public Declare Sub MQFORS_64 Lib "koordtrans64.dll" Alias "MQFORS" (ByRef fortskenn As Integer, ByRef indST As Integer)

  Public Declare Sub NATNAEIN_64 Lib "koordtrans64.dll" Alias "NATNAEIN" (ByRef anzPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef KST As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef anzPASfel As Integer)

  Public Declare Sub NATNPEIN_64 Lib "koordtrans64.dll" Alias "NATNPEIN" (ByRef indPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef KST As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef indPASfel As Integer)

  Public Declare Sub NATNINT2_64 Lib "koordtrans64.dll" Alias "NATNINT2" (ByRef anzPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef KST As Integer, ByRef KSS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub NNEIPEIN_64 Lib "koordtrans64.dll" Alias "NNEIPEIN" (ByRef indPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef KST As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef indPASfel As Integer)

  ''' <summary>
  ''' KTL and KTR appear here and in the other NNEI routines, but not in the NATN routines.
  ''' </summary>
  Public Declare Sub NNEINEXS_64 Lib "koordtrans64.dll" Alias "NNEINEXS" (ByRef indPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef indVMS As Integer, ByRef yp1 As Double, ByRef xp1 As Double, ByRef yp2 As Double, ByRef xp2 As Double, ByRef indvorPAS As Integer, ByRef ind2PAS As Integer, ByRef ind2nextPAS As Integer, ByRef ind2lastPAS As Integer, ByRef returnkennung As Integer, ByRef fehlerkennung As Integer)

  Public Declare Sub NNEIRAUS_64 Lib "koordtrans64.dll" Alias "NNEIRAUS" (ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef minAuwi As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub NNEIUMRI_64 Lib "koordtrans64.dll" Alias "NNEIUMRI" (ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef indVMS As Integer, ByRef indPAS1 As Integer, ByRef indPAS2 As Integer, ByRef returnkennung As Integer, ByRef fehlerkennung As Integer)

  ''' <summary>
  ''' BILIINT2, BIQUINT2 and BIKUINT2 share one signature. Swapping one for another compiles and
  ''' still matches the native call, so only the name picks the method.
  ''' </summary>
  Public Declare Sub BILIINT2_64 Lib "koordtrans64.dll" Alias "BILIINT2" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef VRAS As Double, ByRef WRAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub BIQUINT2_64 Lib "koordtrans64.dll" Alias "BIQUINT2" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef VRAS As Double, ByRef WRAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

  Public Declare Sub BIKUINT2_64 Lib "koordtrans64.dll" Alias "BIKUINT2" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef VRAS As Double, ByRef WRAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double, ByRef fehlerkennung As Integer)

    'Darstellung verschiedener Polygone
  ''' <summary>
  ''' No fehlerkennung; the only outputs are the polygon arrays and anzPOL.
  ''' </summary>
  Public Declare Sub UMRPOL_64 Lib "koordtrans64.dll" Alias "UMRPOL" (ByRef anzALL As Integer, ByRef YALL As Double, ByRef XALL As Double, ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double)

  ''' <summary>
  ''' The result comes back in pruefkennung, and fehlerkennung is set separately.
  ''' </summary>
  Public Declare Sub UMRPIP_64 Lib "koordtrans64.dll" Alias "UMRPIP" (ByRef YWHO As Double, ByRef XWHO As Double, ByRef YPOL As Double, ByRef XPOL As Double, ByRef anzPOL As Integer, ByRef pruefkennung As Integer, ByRef fehlerkennung As Integer)

End Module
