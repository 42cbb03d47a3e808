''' <summary>
''' Every routine here is bound with Declare, which uses the Winapi calling convention: stdcall in a
''' 32-bit process. The native entry points must match it, or the stack is left unbalanced after
''' each call.
''' </summary>
Module modKtUmform2D32

    'Umformungsroutinen fuer die 32-Bit-DLL

    Public Declare Sub TRFUMP_32 Lib "koordtrans32.dll" Alias "TRFUMP" (ByRef umrechnungskennung As Integer,
                      ByRef paramwer2d_ein As Double,
                      ByRef yinp As Double, ByRef xinp As Double,
                      ByRef yout As Double, ByRef xout As Double,
                      ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' grwtKonv is the only argument passed by value; every other one, scalar inputs included, goes
    ''' by reference. Each passing mode has to stay as declared to keep in step with the native
    ''' argument list.
    ''' </summary>
    Public Declare Sub TR2PAR_32 Lib "koordtrans32.dll" Alias "TR2PAR" (ByRef kennAnsatz2d As Integer, ByRef anzPAS As Integer,
                     ByRef YSS As Double, ByRef XSS As Double, ByRef YSZ As Double, ByRef XSZ As Double,
                     ByRef pllk As Double,
                     ByRef kennKonv As Integer, ByVal grwtKonv As Double,
                     ByRef paramsta2d_aus As Integer, ByRef paramwer2d_aus As Double,
                     ByRef paramfehl2d_aus As Double,
                     ByRef summepvv As Double, ByRef m0 As Double,
                     ByRef redundanz As Integer,
                     ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' Same argument list as RKLINI, minus VSK, WSK and HMX. A call copied from RKLINI must drop
    ''' those three, or everything after BTH shifts.
    ''' </summary>
    Public Declare Sub RKLINIR_32 Lib "koordtrans32.dll" Alias "RKLINIR" (ByRef kennArtRl As Integer,
                       ByRef expo As Double,
                       ByRef kennZusRl As Integer, ByRef kennRedu As Integer,
                       ByRef indBezStrt As Integer, ByRef indBezRedu As Integer,
                       ByRef meriKzRedu As Integer, ByRef kennAusg As Integer,
                       ByRef indBezZiel As Integer, ByRef meriKzAusg As Integer,
                       ByRef anzST As Integer,
                       ByRef YST As Double, ByRef XST As Double,
                       ByRef VST As Double, ByRef WST As Double,
                       ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double,
                       ByRef KST As Integer, ByRef KSS As Integer,
                       ByRef maxanzVMS As Integer, ByRef anzVMS As Integer,
                       ByRef KTJ As Integer, ByRef KTI As Integer,
                       ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double,
                       ByRef fehlerkennung As Integer,
                       ByRef anzSTI As Integer)

    ''' <summary>
    ''' RKLPUNR_32 takes the same five arguments in the same order as RKLPUN_32. The DLL and the
    ''' alias are looked up on the first call, not when the module loads. A missing koordtrans32.dll
    ''' therefore throws DllNotFoundException at that call, and a missing alias throws
    ''' EntryPointNotFoundException. A 64-bit process cannot load a 32-bit DLL at all and gets
    ''' BadImageFormatException instead.
    ''' </summary>
    Public Declare Sub RKLPUNR_32 Lib "koordtrans32.dll" Alias "RKLPUNR" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double,
                        ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' HMX is Single while every other floating argument is Double. Its buffer has to be Single()
    ''' to match.
    ''' </summary>
    Public Declare Sub RKLINI_32 Lib "koordtrans32.dll" Alias "RKLINI" (ByRef kennArtRl As Integer,
                      ByRef expo As Double,
                      ByRef kennZusRl As Integer, ByRef kennRedu As Integer,
                      ByRef indBezStrt As Integer, ByRef indBezRedu As Integer,
                      ByRef meriKzRedu As Integer, ByRef kennAusg As Integer,
                      ByRef indBezZiel As Integer, ByRef meriKzAusg As Integer,
                      ByRef anzST As Integer,
                      ByRef YST As Double, ByRef XST As Double,
                      ByRef VST As Double, ByRef WST As Double,
                      ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double,
                      ByRef KST As Integer, ByRef KSS As Integer,
                      ByRef maxanzVMS As Integer, ByRef anzVMS As Integer,
                      ByRef KTJ As Integer, ByRef KTI As Integer,
                      ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double,
                      ByRef VSK As Double, ByRef WSK As Double,
                      ByRef HMX As Single,
                      ByRef fehlerkennung As Integer,
                      ByRef anzSTI As Integer)


    ''' <summary>
    ''' The four coordinates are ByRef Doubles, so any value the routine writes reaches the caller
    ''' only if a variable, array element or field is passed. A literal or an expression is copied
    ''' into a hidden temporary, and whatever the native side stores there is lost. fehlerkennung is
    ''' last, as in RKLPUNR, TR2AVA and TR2ANA.
    ''' </summary>
    Public Declare Sub RKLPUN_32 Lib "koordtrans32.dll" Alias "RKLPUN" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double,
                       ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' No error code is returned. Both counts are passed by reference and must be variables.
    ''' </summary>
    Public Declare Sub RKLEXP_32 Lib "koordtrans32.dll" Alias "RKLEXP" (ByRef anzEXP As Integer,
                       ByRef anzFUM As Integer)


    ''' <summary>
    ''' Same arguments as RKLINI from STH onwards. It lacks the reduction and output block that
    ''' RKLINI has between kennZusRl and anzST.
    ''' </summary>
    Public Declare Sub INTPIN2_32 Lib "koordtrans32.dll" Alias "INTPIN2" (ByRef kennArtRl As Integer,
                       ByRef expo As Double,
                       ByRef kennZusRl As Integer,
                       ByRef anzST As Integer,
                       ByRef YST As Double, ByRef XST As Double,
                       ByRef VST As Double, ByRef WST As Double,
                       ByRef anzPOL As Integer, ByRef YPOL As Double, ByRef XPOL As Double,
                       ByRef KST As Integer, ByRef KSS As Integer,
                       ByRef maxanzVMS As Integer, ByRef anzVMS As Integer,
                       ByRef KTJ As Integer, ByRef KTI As Integer,
                       ByRef STH As Double, ByRef ATH As Double, ByRef BTH As Double,
                       ByRef VSK As Double, ByRef WSK As Double,
                       ByRef HMX As Single,
                       ByRef fehlerkennung As Integer,
                       ByRef anzSTI As Integer)


    ''' <summary>
    ''' YPUN, XPUN, VPUN and WPUN come in the same order as in INTSN2, MQ2PU2, BILIPUN2, BISPPUN2,
    ''' NATNINT2 and the three *INT2 interpolators. The same four variables can therefore be handed
    ''' to any of these routines. fehlerkennung follows as the fifth argument.
    ''' </summary>
    Public Declare Sub INTPPU2_32 Lib "koordtrans32.dll" Alias "INTPPU2" (ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double,
                        ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' VBByRefStr passes the String as a writable ANSI buffer and copies the result back into the
    ''' String afterwards. No length travels with it, so gitterdatnamlaenge is the native side's
    ''' only bound and must not exceed the string's length.
    ''' </summary>
    Public Declare Sub BISPANA2_32 Lib "koordtrans32.dll" Alias "BISPANA2" (ByRef indMOD As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef gitterdateinam As String, ByVal gitterdatnamlaenge As Integer,
                         ByRef gitterdatkanal As Integer,
                         ByRef rapY As Double, ByRef rapX As Double,
                         ByRef anzGIP As Integer,
                         ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)


    ''' <summary>
    ''' GIV and GIW are Single, so the buffers passed in must be Single() as well. A Double()
    ''' element would give the routine 8-byte slots where it writes 4-byte values.
    ''' </summary>
    Public Declare Sub BISPLES2_32 Lib "koordtrans32.dll" Alias "BISPLES2" (ByRef indMOD As Integer,
                         ByRef maxanzGIP As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef anzSU As Integer,
                         ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)


    ''' <summary>
    ''' Each of the three strings is followed by its own length, passed by value. Keep every length
    ''' next to its string when editing the list.
    ''' </summary>
    Public Declare Sub BINTAANA_32 Lib "koordtrans32.dll" Alias "BINTAANA" (ByRef indMOD As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef gitterdateinam As String, ByVal gitterdatnamlaenge As Integer,
                         ByRef gitterdatkanal As Integer,
                         ByRef breSued As Double, ByRef lenWest As Double,
                         ByRef breNord As Double, ByRef lenOst As Double,
                         ByRef delBre As Double, ByRef delLen As Double,
                         ByRef anzGIP As Integer,
                         ByRef ellipAStart As Double, ByRef ellipBStart As Double,
                         ByRef ellipAZiel As Double, ByRef ellipBZiel As Double,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef bezsysStart As String, ByVal bezsysStartLaenge As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef bezsysZiel As String, ByVal bezsysZielLaenge As Integer,
                         ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)


    ''' <summary>
    ''' Unlike BISPLES2, this routine and the other LES readers take neither anzSU nor indFehlsatz.
    ''' Only fehlerkennung reports a failure.
    ''' </summary>
    Public Declare Sub BINTALES_32 Lib "koordtrans32.dll" Alias "BINTALES" (ByRef indMOD As Integer,
                         ByRef maxanzGIP As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' The argument list is identical to BINTAANA_32: 21 parameters with three VBByRefStr strings,
    ''' each followed by its ByVal length. The first eleven arguments, from indMOD to anzGIP, match
    ''' BITCDANA and BILSKANA exactly. The four ellip Doubles and the two strings are what set this
    ''' pair apart.
    ''' </summary>
    Public Declare Sub BINTBANA_32 Lib "koordtrans32.dll" Alias "BINTBANA" (ByRef indMOD As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef gitterdateinam As String, ByVal gitterdatnamlaenge As Integer,
                         ByRef gitterdatkanal As Integer,
                         ByRef breSued As Double, ByRef lenWest As Double,
                         ByRef breNord As Double, ByRef lenOst As Double,
                         ByRef delBre As Double, ByRef delLen As Double,
                         ByRef anzGIP As Integer,
                         ByRef ellipAStart As Double, ByRef ellipBStart As Double,
                         ByRef ellipAZiel As Double, ByRef ellipBZiel As Double,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef bezsysStart As String, ByVal bezsysStartLaenge As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef bezsysZiel As String, ByVal bezsysZielLaenge As Integer,
                         ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)


    ''' <summary>
    ''' The signature is identical to BINTALES, BILSKLES and BITCDLES. GIV and GIW are declared as
    ''' single Singles by reference, so the declaration carries no array length. Nothing on the
    ''' managed side checks the buffers against maxanzGIP; the caller has to size them.
    ''' </summary>
    Public Declare Sub BINTBLES_32 Lib "koordtrans32.dll" Alias "BINTBLES" (ByRef indMOD As Integer,
                         ByRef maxanzGIP As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' Same list as BITCDANA with richtungskennung added after the model name and its length.
    ''' </summary>
    Public Declare Sub BILSKANA_32 Lib "koordtrans32.dll" Alias "BILSKANA" (ByRef indMOD As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef gitterdateinam As String, ByVal gitterdatnamlaenge As Integer,
                         ByRef gitterdatkanal As Integer,
                         ByRef breSued As Double, ByRef lenWest As Double,
                         ByRef breNord As Double, ByRef lenOst As Double,
                         ByRef delBre As Double, ByRef delLen As Double,
                         ByRef anzGIP As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef bezModell As String, ByVal bezModellLaenge As Integer,
                         ByRef richtungskennung As Integer,
                         ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)


    ''' <summary>
    ''' indMOD, maxanzGIP, GIV, GIW and fehlerkennung come in the same order as the other LES
    ''' readers. A call can switch between BINTALES, BINTBLES, BILSKLES and BITCDLES by changing
    ''' only the name. The Single element type must still be kept for both buffers.
    ''' </summary>
    Public Declare Sub BILSKLES_32 Lib "koordtrans32.dll" Alias "BILSKLES" (ByRef indMOD As Integer,
                         ByRef maxanzGIP As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' This declaration has 15 parameters. Its first eleven match BINTAANA_32. BINTAANA's four
    ''' ellip Doubles and its two reference-system strings are replaced here by one VBByRefStr,
    ''' bezModell, with its ByVal length. fehlerkennung and indFehlsatz follow, both ByRef Integers
    ''' in the same final position as in the other ANA readers.
    ''' </summary>
    Public Declare Sub BITCDANA_32 Lib "koordtrans32.dll" Alias "BITCDANA" (ByRef indMOD As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef gitterdateinam As String, ByVal gitterdatnamlaenge As Integer,
                         ByRef gitterdatkanal As Integer,
                         ByRef breSued As Double, ByRef lenWest As Double,
                         ByRef breNord As Double, ByRef lenOst As Double,
                         ByRef delBre As Double, ByRef delLen As Double,
                         ByRef anzGIP As Integer,
                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                         ByRef bezModell As String, ByVal bezModellLaenge As Integer,
                         ByRef fehlerkennung As Integer, ByRef indFehlsatz As Integer)


    ''' <summary>
    ''' This reader has the shared LES signature. The only type trap is GIV and GIW: an element of a
    ''' Double() passed here converts through a temporary, or is rejected under Option Strict On.
    ''' Either way the native side would not write into that array.
    ''' </summary>
    Public Declare Sub BITCDLES_32 Lib "koordtrans32.dll" Alias "BITCDLES" (ByRef indMOD As Integer,
                         ByRef maxanzGIP As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' Shares its first ten arguments with BISPPAR and adds rapY and rapX before fehlerkennung.
    ''' </summary>
    Public Declare Sub BISPINI_32 Lib "koordtrans32.dll" Alias "BISPINI" (ByRef indMOD As Integer,
                        ByRef YMIN As Double, ByRef XMIN As Double,
                        ByRef YMAX As Double, ByRef XMAX As Double,
                        ByRef DYRA As Double, ByRef DXRA As Double,
                        ByRef anzY As Integer, ByRef anzX As Integer,
                        ByRef rapY As Double, ByRef rapX As Double,
                        ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' BISPPAR_32 has ten arguments, nine of them before fehlerkennung. YMIN to DXRA are six
    ''' Doubles in y-then-x pairs, followed by the Integers anzY and anzX. Every one of them is
    ''' ByRef, so any value the routine writes back replaces the caller's inputs. rapY and rapX
    ''' appear only in BISPINI and BISPANA2.
    ''' </summary>
    Public Declare Sub BISPPAR_32 Lib "koordtrans32.dll" Alias "BISPPAR" (ByRef indMOD As Integer,
                        ByRef YMIN As Double, ByRef XMIN As Double,
                        ByRef YMAX As Double, ByRef XMAX As Double,
                        ByRef DYRA As Double, ByRef DXRA As Double,
                        ByRef anzY As Integer, ByRef anzX As Integer,
                        ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' The signature is identical to BISPPUN2_32. GIV and GIW are Single here, the same type the
    ''' LES readers and BISPLES2 use, so one pair of Single() buffers fits all of these
    ''' declarations. The point values YPUN to WPUN are Double and by reference.
    ''' </summary>
    Public Declare Sub BILIPUN2_32 Lib "koordtrans32.dll" Alias "BILIPUN2" (ByRef indMOD As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef YPUN As Double, ByRef XPUN As Double,
                         ByRef VPUN As Double, ByRef WPUN As Double,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' Here yzie and xzie come before ysta and xsta, the reverse of RKLPUN, TR2AVA and TR2ANA. All
    ''' four are Double, so a call with the pairs swapped compiles and runs without complaint.
    ''' </summary>
    Public Declare Sub BILIINV2_32 Lib "koordtrans32.dll" Alias "BILIINV2" (ByRef indMOD As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef faktdim As Double, ByRef grenzit As Double,
                         ByRef yzie As Double, ByRef xzie As Double,
                         ByRef ysta As Double, ByRef xsta As Double,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' BISPPUN2_32 and BILIPUN2_32 can be swapped at a call site without touching the arguments.
    ''' BILIINV2 also starts with indMOD, GIV and GIW. It then inserts faktdim and grenzit and takes
    ''' two coordinate pairs instead of four point values, so a call copied from this one does not
    ''' fit it.
    ''' </summary>
    Public Declare Sub BISPPUN2_32 Lib "koordtrans32.dll" Alias "BISPPUN2" (ByRef indMOD As Integer,
                         ByRef GIV As Single, ByRef GIW As Single,
                         ByRef YPUN As Double, ByRef XPUN As Double,
                         ByRef VPUN As Double, ByRef WPUN As Double,
                         ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' Four Doubles come in the order Y2S, X2S, Y2Z, X2Z, with y before x in each pair as
    ''' everywhere in this module. paramwer2d is a single ByRef Double, like paramwer2d_ein in
    ''' TRFUMP and TR2INI and paramwer2d_aus in TR2PAR and TR2LOE. fehlerkennung comes last.
    ''' </summary>
    Public Declare Sub TR2NAE_32 Lib "koordtrans32.dll" Alias "TR2NAE" (ByRef Y2S As Double, ByRef X2S As Double, ByRef Y2Z As Double, ByRef X2Z As Double, ByRef paramwer2d As Double, ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' Every argument, the counts included, is passed by reference. The order is three Integers,
    ''' then the Double paramwer2d_ein, then fehlerkennung. If an element of a Double() is passed to
    ''' one of the Integer slots, VB goes through a converted temporary (or rejects it under Option
    ''' Strict On), and the native side never sees the array.
    ''' </summary>
    Public Declare Sub TR2INI_32 Lib "koordtrans32.dll" Alias "TR2INI" (ByRef ansatzkennung2d As Integer, ByRef anzpar2d_ein As Integer, ByRef paramind2d_ein As Integer, ByRef paramsta2d_ein As Integer, ByRef paramwer2d_ein As Double, ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' TR2AVA_32 is TR2ANA_32 cut off after pllx: the same first six Doubles in the same order,
    ''' then fehlerkennung. Code switching from TR2ANA to TR2AVA has to drop the eight Doubles from
    ''' very to gflx. It keeps fehlerkennung as the last argument.
    ''' </summary>
    Public Declare Sub TR2AVA_32 Lib "koordtrans32.dll" Alias "TR2AVA" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double, ByRef plly As Double, ByRef pllx As Double,
                      ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' This list has ten arguments. It shares paramsta2d_aus, paramwer2d_aus, paramfehl2d_aus,
    ''' summepvv, m0, redundanz and fehlerkennung with TR2PAR_32, but inserts paramzuschl2d_aus
    ''' between the first two. It also adds paramwerzs2d_aus before summepvv and puts the Integer
    ''' paramindex after fehlerkennung. Both Integers are ByRef, so swapping the last two compiles
    ''' silently.
    ''' </summary>
    Public Declare Sub TR2LOE_32 Lib "koordtrans32.dll" Alias "TR2LOE" (ByRef paramsta2d_aus As Integer, ByRef paramzuschl2d_aus As Double, ByRef paramwer2d_aus As Double,
                       ByRef paramfehl2d_aus As Double, ByRef paramwerzs2d_aus As Double,
                       ByRef summepvv As Double, ByRef m0 As Double, ByRef redundanz As Integer,
                       ByRef fehlerkennung As Integer, ByRef paramindex As Integer)


    ''' <summary>
    ''' The routine takes two Double pairs, ysta and xsta, then efuy and efux, each with y first.
    ''' Both pairs are by reference, so only variables receive anything the routine writes. A
    ''' literal passed for efuy or efux leaves the caller with nothing. fehlerkennung is the fifth
    ''' and last argument.
    ''' </summary>
    Public Declare Sub TR2EDU_32 Lib "koordtrans32.dll" Alias "TR2EDU" (ByRef ysta As Double, ByRef xsta As Double, ByRef efuy As Double, ByRef efux As Double, ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' TR2ANA_32 has 15 parameters: seven y/x Double pairs, each with y first, then fehlerkennung.
    ''' Since 14 consecutive arguments share one type, a call that drops or repeats one pair still
    ''' compiles and only shifts the rest. The first six arguments match TR2AVA_32.
    ''' </summary>
    Public Declare Sub TR2ANA_32 Lib "koordtrans32.dll" Alias "TR2ANA" (ByRef ysta As Double, ByRef xsta As Double, ByRef yzie As Double, ByRef xzie As Double,
                       ByRef plly As Double, ByRef pllx As Double,
                       ByRef very As Double, ByRef verx As Double,
                       ByRef riny As Double, ByRef rinx As Double,
                       ByRef wnvy As Double, ByRef wnvx As Double,
                       ByRef gfly As Double, ByRef gflx As Double,
                       ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' Unlike TRFUMP, this routine receives no parameter values. Whatever it applies is not
    ''' supplied through this call.
    ''' </summary>
    Public Declare Sub TR2UMP_32 Lib "koordtrans32.dll" Alias "TR2UMP" (ByRef umrechnungskennung As Integer, ByRef yinp As Double, ByRef xinp As Double, ByRef yout As Double, ByRef xout As Double, ByRef fehlerkennung As Integer)

    'Sonstige Programme

    Public Declare Sub INTSN2_32 Lib "koordtrans32.dll" Alias "INTSN2" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef expo As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double)


    ''' <summary>
    ''' The first five arguments, anzST, YST, XST, VST and WST, open INTSN2 in the same order. VSK,
    ''' WSK and the Single HMX then precede fehlerkennung, just as they close RKLINI and INTPIN2.
    ''' VSK and WSK appear again in MQ2PU2 after anzST, YST and XST.
    ''' </summary>
    Public Declare Sub MQ2IN2_32 Lib "koordtrans32.dll" Alias "MQ2IN2" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VST As Double, ByRef WST As Double, ByRef VSK As Double, ByRef WSK As Double,
                        ByRef HMX As Single, ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' There is no fehlerkennung here, and none in INTSN2, so a failure cannot be reported through
    ''' the arguments.
    ''' </summary>
    Public Declare Sub MQ2PU2_32 Lib "koordtrans32.dll" Alias "MQ2PU2" (ByRef anzST As Integer, ByRef YST As Double, ByRef XST As Double, ByRef VSK As Double, ByRef WSK As Double, ByRef YPUN As Double, ByRef XPUN As Double,
                       ByRef VPUN As Double, ByRef WPUN As Double)
    ''' <summary>
    ''' No error code is returned. Both values are passed by reference, so each must be a variable.
    ''' </summary>
    Public Declare Sub MQFORS_32 Lib "koordtrans32.dll" Alias "MQFORS" (ByRef fortskenn As Integer, ByRef indST As Integer)

    ''' <summary>
    ''' NATNAEIN_32 has 13 parameters. The run from KST to BTH matches RKLINI and INTPIN2 except
    ''' that KSS is missing between KST and maxanzVMS. A call copied from RKLINI therefore shifts
    ''' every argument after KST by one. The first and last parameters, anzPAS and anzPASfel, are
    ''' ByRef Integers.
    ''' </summary>
    Public Declare Sub NATNAEIN_32 Lib "koordtrans32.dll" Alias "NATNAEIN" (ByRef anzPAS As Integer,
                         ByRef YST As Double, ByRef XST As Double,
                         ByRef KST As Integer, ByRef maxanzVMS As Integer,
                         ByRef anzVMS As Integer, ByRef KTJ As Integer,
                         ByRef KTI As Integer, ByRef STH As Double,
                         ByRef ATH As Double, ByRef BTH As Double,
                         ByRef fehlerkennung As Integer, ByRef anzPASfel As Integer)


    ''' <summary>
    ''' The argument list equals NATNAEIN_32 apart from its first and last parameters, which are
    ''' indPAS and indPASfel here. Every argument is passed by reference, indPAS included. VST and
    ''' WST do not appear; NATNINT2 adds them.
    ''' </summary>
    Public Declare Sub NATNPEIN_32 Lib "koordtrans32.dll" Alias "NATNPEIN" (ByRef indPAS As Integer,
                         ByRef YST As Double, ByRef XST As Double,
                         ByRef KST As Integer, ByRef maxanzVMS As Integer,
                         ByRef anzVMS As Integer, ByRef KTJ As Integer,
                         ByRef KTI As Integer, ByRef STH As Double,
                         ByRef ATH As Double, ByRef BTH As Double,
                         ByRef fehlerkennung As Integer, ByRef indPASfel As Integer)


    ''' <summary>
    ''' NATNINT2_32 has 18 parameters. VST and WST follow YST and XST, and KSS follows KST. There is
    ''' no maxanzVMS, so anzVMS sits directly after KSS, unlike RKLINI, where maxanzVMS comes
    ''' between them. The list ends with YPUN, XPUN, VPUN, WPUN and fehlerkennung.
    ''' </summary>
    Public Declare Sub NATNINT2_32 Lib "koordtrans32.dll" Alias "NATNINT2" (ByRef anzPAS As Integer,
                         ByRef YST As Double, ByRef XST As Double,
                         ByRef VST As Double, ByRef WST As Double,
                         ByRef KST As Integer, ByRef KSS As Integer,
                         ByRef anzVMS As Integer, ByRef KTJ As Integer,
                         ByRef KTI As Integer, ByRef STH As Double,
                         ByRef ATH As Double, ByRef BTH As Double,
                         ByRef YPUN As Double, ByRef XPUN As Double,
                         ByRef VPUN As Double, ByRef WPUN As Double,
                         ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' Same arguments as NATNPEIN with KTL and KTR inserted after KTI. A call copied from NATNPEIN
    ''' shifts every later argument by two.
    ''' </summary>
    Public Declare Sub NNEIPEIN_32 Lib "koordtrans32.dll" Alias "NNEIPEIN" (ByRef indPAS As Integer,
                         ByRef YST As Double, ByRef XST As Double,
                         ByRef KST As Integer, ByRef maxanzVMS As Integer,
                         ByRef anzVMS As Integer, ByRef KTJ As Integer,
                         ByRef KTI As Integer, ByRef KTL As Integer,
                         ByRef KTR As Integer, ByRef STH As Double,
                         ByRef ATH As Double, ByRef BTH As Double,
                         ByRef fehlerkennung As Integer, ByRef indPASfel As Integer)


    ''' <summary>
    ''' NNEINEXS_32 has 22 parameters. Compared with NNEIPEIN, KST and maxanzVMS are dropped, so
    ''' anzVMS follows XST directly. After BTH come indVMS, two y/x Double pairs, and four Integer
    ''' indices. returnkennung and fehlerkennung are adjacent ByRef Integers, so a swap between them
    ''' compiles and runs without complaint.
    ''' </summary>
    Public Declare Sub NNEINEXS_32 Lib "koordtrans32.dll" Alias "NNEINEXS" (ByRef indPAS As Integer,
                         ByRef YST As Double, ByRef XST As Double,
                         ByRef anzVMS As Integer, ByRef KTJ As Integer,
                         ByRef KTI As Integer, ByRef KTL As Integer,
                         ByRef KTR As Integer, ByRef STH As Double,
                         ByRef ATH As Double, ByRef BTH As Double,
                         ByRef indVMS As Integer, ByRef yp1 As Double,
                         ByRef xp1 As Double, ByRef yp2 As Double,
                         ByRef xp2 As Double, ByRef indvorPAS As Integer,
                         ByRef ind2PAS As Integer, ByRef ind2nextPAS As Integer,
                         ByRef ind2lastPAS As Integer, ByRef returnkennung As Integer,
                         ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' The routine opens with anzVMS and then KTJ, KTI, KTL, KTR, STH, ATH and BTH, the sequence
    ''' that also appears in NNEIPEIN and NNEINEXS. It takes no point coordinates. The extra Double
    ''' minAuwi sits just before fehlerkennung, so it must be passed by reference like the rest.
    ''' </summary>
    Public Declare Sub NNEIRAUS_32 Lib "koordtrans32.dll" Alias "NNEIRAUS" (ByRef anzVMS As Integer,
                         ByRef KTJ As Integer, ByRef KTI As Integer,
                         ByRef KTL As Integer, ByRef KTR As Integer,
                         ByRef STH As Double, ByRef ATH As Double,
                         ByRef BTH As Double, ByRef minAuwi As Double,
                         ByRef fehlerkennung As Integer)


    ''' <summary>
    ''' This declaration has the same opening five Integers as NNEIRAUS but no STH, ATH or BTH.
    ''' indVMS, indPAS1, indPAS2, returnkennung and fehlerkennung follow. All ten parameters are
    ''' ByRef Integers, so misordered arguments cannot be caught by type.
    ''' </summary>
    Public Declare Sub NNEIUMRI_32 Lib "koordtrans32.dll" Alias "NNEIUMRI" (ByRef anzVMS As Integer,
                         ByRef KTJ As Integer, ByRef KTI As Integer,
                         ByRef KTL As Integer, ByRef KTR As Integer,
                         ByRef indVMS As Integer, ByRef indPAS1 As Integer,
                         ByRef indPAS2 As Integer, ByRef returnkennung As Integer,
                         ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' BILIINT2, BIQUINT2 and BIKUINT2 share one signature. Switching between them changes nothing
    ''' at the call site.
    ''' </summary>
    Public Declare Sub BILIINT2_32 Lib "koordtrans32.dll" Alias "BILIINT2" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef VRAS As Double, ByRef WRAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double,
                       ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' This routine takes eleven arguments: ten Doubles, YRAS to WPUN, then fehlerkennung. Because
    ''' the first ten share one type, an argument inserted or left out in the middle still compiles.
    ''' Every later value then lands in the wrong slot.
    ''' </summary>
    Public Declare Sub BIQUINT2_32 Lib "koordtrans32.dll" Alias "BIQUINT2" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef VRAS As Double, ByRef WRAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double,
                       ByRef fehlerkennung As Integer)

    ''' <summary>
    ''' The order is raster coordinates YRAS and XRAS, then YINT, XINT, VRAS and WRAS, then the
    ''' point values YPUN, XPUN, VPUN and WPUN. The last four close the list in the same order as in
    ''' INTPPU2, BILIPUN2 and BISPPUN2. The same variables can therefore be passed to any of these
    ''' routines.
    ''' </summary>
    Public Declare Sub BIKUINT2_32 Lib "koordtrans32.dll" Alias "BIKUINT2" (ByRef YRAS As Double, ByRef XRAS As Double, ByRef YINT As Double, ByRef XINT As Double, ByRef VRAS As Double, ByRef WRAS As Double, ByRef YPUN As Double, ByRef XPUN As Double, ByRef VPUN As Double, ByRef WPUN As Double,
                       ByRef fehlerkennung As Integer)

    'Darstellung verschiedener Polygone
    Public Declare Sub UMRPOL_32 Lib "koordtrans32.dll" Alias "UMRPOL" (ByRef anzALL As Integer,
                       ByRef YALL As Double, ByRef XALL As Double,
                       ByRef anzPOL As Integer,
                       ByRef YPOL As Double, ByRef XPOL As Double)

    ''' <summary>
    ''' anzPOL follows YPOL and XPOL here. RKLINI, INTPIN2 and UMRPOL take the count before the
    ''' arrays.
    ''' </summary>
    Public Declare Sub UMRPIP_32 Lib "koordtrans32.dll" Alias "UMRPIP" (ByRef YWHO As Double, ByRef XWHO As Double,
                       ByRef YPOL As Double, ByRef XPOL As Double,
                       ByRef anzPOL As Integer,
                       ByRef pruefkennung As Integer,
                       ByRef fehlerkennung As Integer)


End Module
