''' <summary>
''' Declares the routines of the native library koordtrans32.dll so that managed code can call them
''' as ordinary subs. Every declaration here is a Sub with no return value, so results have to come
''' back through the arguments. Each VB name ends in _32 and the Alias gives the exported name, so
''' the same exports can also be declared with a _64 suffix for koordtrans64.dll in the same
''' assembly. A 32-bit library loads only into a 32-bit process. The library is loaded on the first
''' call rather than at startup, so a missing file or export shows up then as DllNotFoundException
''' or EntryPointNotFoundException.
''' </summary>
Module modKtUmform1D32

    ''' <summary>
    ''' Each string goes by value as a pointer to ANSI text, which is the default for Declare
    ''' without a charset keyword. Its length follows as a ByVal Integer. Every other argument is
    ''' ByRef, so the native code receives an address and can write into the caller's variable.
    ''' Arguments bind by position alone, so the order and each ByVal or ByRef have to match the
    ''' export exactly.
    ''' </summary>
    Declare Sub BISPANA1_32 Lib "koordtrans32.dll" Alias "BISPANA1" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef raps As Double, ByRef anzGIP As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)
    ''' <summary>
    ''' GIP is a ByRef Single, so passing the first element of a Single array hands the native
    ''' routine the address of contiguous storage. That array must be Single and not Double, because
    ''' each element is 4 bytes on both sides.
    ''' </summary>
    Declare Sub BISPLES1_32 Lib "koordtrans32.dll" Alias "BISPLES1" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIP As Single, ByRef anzSU As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)

    ''' <summary>
    ''' This declaration has 21 positional parameters and three string-plus-length pairs. A dropped
    ''' or swapped argument still compiles if the types line up, so check any edit against the
    ''' export's parameter list one by one.
    ''' </summary>
    Declare Sub BINTBANA_32 Lib "koordtrans32.dll" Alias "BINTBANA" (ByRef indMOD As Integer, ByVal gitterdateinam As String, ByVal gitterdatnamlaenge As Integer, ByRef gitterdatkanal As Integer, ByRef breSued As Double, ByRef lenWest As Double, ByRef breNord As Double, ByRef lenOst As Double, ByRef delBre As Double, ByRef delLen As Double, ByRef anzGIP As Integer, ByRef ellipAStart As Double, ByRef ellipBStart As Double, ByRef ellipAZiel As Double, ByRef ellipBZiel As Double, ByVal bezsysStart As String, ByVal bezsysStartLaenge As Integer, ByVal bezsysZiel As String, ByVal bezsysZielLaenge As Integer, ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)
    Declare Sub BINTB1MLES_32 Lib "koordtrans32.dll" Alias "BINTB1MLES" (ByRef indMOD As Integer, ByRef maxanzGIP As Integer, ByRef GIV As Single, ByRef fehlerkennung As Integer)
    Declare Sub BINTPSEU_32 Lib "koordtrans32.dll" Alias "BINTPSEU" (ByRef indMOD As Integer, ByRef rapY As Double, ByRef rapX As Double, ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' BISPINI takes the same first nine arguments as BISPPAR below, then rapY and rapX before
    ''' fehlerkennung. Integer is 32 bits in both this module and the _64 one, so anzY and anzX keep
    ''' their width either way.
    ''' </summary>
    Declare Sub BISPINI_32 Lib "koordtrans32.dll" Alias "BISPINI" (ByRef indMOD As Integer, ByRef YMIN As Double, ByRef XMIN As Double, ByRef YMAX As Double, ByRef XMAX As Double, ByRef DYRA As Double, ByRef DXRA As Double, ByRef anzY As Integer, ByRef anzX As Integer, ByRef rapY As Double, ByRef rapX As Double, ByRef fehlerkennung As Integer)
    Declare Sub BISPPAR_32 Lib "koordtrans32.dll" Alias "BISPPAR" (ByRef indMOD As Integer, ByRef YMIN As Double, ByRef XMIN As Double, ByRef YMAX As Double, ByRef XMAX As Double, ByRef DYRA As Double, ByRef DXRA As Double, ByRef anzY As Integer, ByRef anzX As Integer, ByRef fehlerkennung As Integer)
    ''' <summary>
    ''' BILIPUN1 and BISPPUN1 have identical signatures and differ only in their Alias, so the
    ''' compiler cannot catch a call to the wrong one.
    ''' </summary>
    Declare Sub BILIPUN1_32 Lib "koordtrans32.dll" Alias "BILIPUN1" (ByRef indMOD As Integer, ByRef GIP As Single, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)
    Declare Sub BISPPUN1_32 Lib "koordtrans32.dll" Alias "BISPPUN1" (ByRef indMOD As Integer, ByRef GIP As Single, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' YSU, XSU, USU, RSU, YSP and XSP are Double while GMX is Single, so any buffers passed for
    ''' them need exactly these element types.
    ''' </summary>
    Declare Sub UNDLES_32 Lib "koordtrans32.dll" Alias "UNDLES" (ByRef indMOD As Integer, ByVal unduldateiname As String, ByVal unduldatnamelaenge As Integer, ByRef unduldatkanal As Integer, ByRef indSystUndu As Integer, ByRef indSystVerf As Integer, ByRef kenMeriVerf As Integer, ByVal skenTransParam As String, ByVal skenTPLaenge As Integer, ByRef maxanzSU As Integer, ByRef YSU As Double, ByRef XSU As Double, ByRef USU As Double, ByRef RSU As Double, ByRef YSP As Double, ByRef XSP As Double, ByRef maxanzXU As Integer, ByRef GMX As Single, ByRef anzSU As Integer, ByRef anzSP As Integer, ByRef fehlerkennung As Integer)
    ''' <summary>
    ''' lenMeldung is passed by value, so the native routine cannot hand a length back through it.
    ''' </summary>
    Declare Sub UNDINF_32 Lib "koordtrans32.dll" Alias "UNDINF" (ByRef indUSA As Integer, ByRef fehlerkennung As Integer, ByVal strMeldung As String, ByVal lenMeldung As Integer)
    Declare Sub UNDPUN_32 Lib "koordtrans32.dll" Alias "UNDPUN" (ByRef indMOD As Integer, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UNDU As Double, ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' HMX is the only Single among the 23 parameters.
    ''' </summary>
    Declare Sub INTPIN1_32 Lib "koordtrans32.dll" Alias "INTPIN1" (ByRef kennArtRl As Integer, ByRef expo As Double, ByRef kennZusRl As Integer, ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef UST As Double, ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double, ByRef KST As Integer, ByRef KSS As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef USK As Double, ByRef HMX As Single, ByRef fehlerkennung As Integer, ByRef anzSTI As Integer)
    Declare Sub INTPPU1_32 Lib "koordtrans32.dll" Alias "INTPPU1" (ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' INTSN1, MQ2PU1 and BILIISO1 are the only three declarations here with no fehlerkennung
    ''' argument.
    ''' </summary>
    Declare Sub INTSN1_32 Lib "koordtrans32.dll" Alias "INTSN1" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef UST As Double, ByRef expo As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double)
    Declare Sub MQ2IN1_32 Lib "koordtrans32.dll" Alias "MQ2IN1" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef UST As Double, ByRef USK As Double, ByRef HMX As Single, ByRef fehlerkennung As Integer)
    Declare Sub MQ2PU1_32 Lib "koordtrans32.dll" Alias "MQ2PU1" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef USK As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double)

    ''' <summary>
    ''' NATNAEIN takes maxanzVMS as well as anzVMS, while NATNINT1 takes anzVMS without maxanzVMS.
    ''' NNEINEXS adds KTL and KTR to the KTJ, KTI, STH, ATH and BTH arguments that the other two
    ''' share.
    ''' </summary>
    Declare Sub NATNAEIN_32 Lib "koordtrans32.dll" Alias "NATNAEIN" (ByRef anzPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef KST As Integer, ByRef maxanzVMS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef fehlerkennung As Integer, ByRef anzPASfel As Integer)
    Declare Sub NATNINT1_32 Lib "koordtrans32.dll" Alias "NATNINT1" (ByRef anzPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef UST As Double, ByRef KST As Integer, ByRef KSS As Integer, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)
    Declare Sub NNEINEXS_32 Lib "koordtrans32.dll" Alias "NNEINEXS" (ByRef indPAS As Integer, ByRef YST As Double, ByRef XST As Double, ByRef anzVMS As Integer, ByRef KTJ As Integer, ByRef KTI As Integer, ByRef KTL As Integer, ByRef KTR As Integer, ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double, ByRef indVMS As Integer, ByRef yp1 As Double, ByRef xp1 As Double, ByRef yp2 As Double, ByRef xp2 As Double, ByRef indvorPAS As Integer, ByRef ind2PAS As Integer, ByRef ind2nextPAS As Integer, ByRef ind2lastPAS As Integer, ByRef returnkennung As Integer, ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' BILIINT1, BIQUINT1 and BIKUINT1 share one nine-parameter signature, so only the Alias
    ''' decides which routine runs.
    ''' </summary>
    Declare Sub BILIINT1_32 Lib "koordtrans32.dll" Alias "BILIINT1" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef URAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)
    Declare Sub BILIISO1_32 Lib "koordtrans32.dll" Alias "BILIISO1" (ByRef U4S As Double, ByRef UWER As Double, ByRef anzLOE As Integer, ByRef K4S As Integer, ByRef S4S As Double)

    Declare Sub BIQUINT1_32 Lib "koordtrans32.dll" Alias "BIQUINT1" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef URAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)
    Declare Sub BIKUINT1_32 Lib "koordtrans32.dll" Alias "BIKUINT1" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef URAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)
    ''' <summary>
    ''' BISPINT1 extends that signature with maxanzRY and maxanzRX after XINT, and with URHY, URHX,
    ''' URHB, URHC and URHD after URAS.
    ''' </summary>
    Declare Sub BISPINT1_32 Lib "koordtrans32.dll" Alias "BISPINT1" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef maxanzRY As Integer, ByRef maxanzRX As Integer, ByRef URAS As Double, ByRef URHY As Double, ByRef URHX As Double, ByRef URHB As Double, ByRef URHC As Double, ByRef URHD As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef UPUN As Double, ByRef fehlerkennung As Integer)

End Module
