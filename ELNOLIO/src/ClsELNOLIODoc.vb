' Holds one gravity-interpolation project: its file names and settings, kept in an INI file
' through the kernel32 profile functions, the points read from an input file, and the run that
' computes gravity values for new points. The expected order is OpenProjekt to load settings, then
' OpenFiles to load and prepare the points, then StartBerechnung. OpenFiles in turn calls
' LiesPunkte, DoForInterpolAfterReadPunkte and, when an iso file is set, IniInterpolBySP.
' StartBerechnung interpolates anomalies at the new points and writes the result file and a text
' protocol. It can also write a continuation file and update a LINIV file, and both of these
' refuse to run unless the success flag it sets is on. Each step reports through a clsErrCol that
' is Nothing when there is nothing to report; ErrCode -1 is treated as fatal and 0 as a warning.
Imports System.IO
Imports PelroRix
Imports IsoLib
Imports KoordtransLib
Imports NivDatenLib

Public Class ClsELNOLIODoc
    ''' <summary>
    ''' Written under the INI key "Version" on every save; OpenProjekt does not read this key back.
    ''' </summary>
    Const VERSION_PRJFILEINTERPOL As String = "20110729"

    ''' <summary>
    ''' Bit flags that IsFilesChanged adds together and StartBerechnung tests with And. FILECHG_SPNP
    ''' is used when no separate support-point file is set, so the single input file holds both
    ''' kinds of point.
    ''' </summary>
    Public Const FILECHG_SP As Integer = 1 ' Stützpunktdatei verändert
    Public Const FILECHG_NP As Integer = 2 ' neupunktdatei verändert
    Public Const FILECHG_SPNP As Integer = 4

    Const PROT_ZL_HOCH As Integer = 80
    Const PROT_ZL_QUER As Integer = 132
    Const PROT_ZL_LINIV As Integer = 84
    ''' <summary>
    ''' Width of protocol lines in characters. StartBerechnung also uses PROT_ZL - 15 (65) as the
    ''' row counter limit before a table continues under a new header.
    ''' </summary>
    Const PROT_ZL As Integer = 80
    Const PROT_ANZSEITE As Integer = 60
    Const PROT_RAND As Integer = 6

    ''' <summary>
    ''' Mode codes held in mArtInterpol and stored under the INI key "Modus". The protocol texts
    ''' show 1 as multiquadratic and 2 as Natural Neighbour; the literal 3 is used throughout for
    ''' multiquadratic interpolation from a coefficient file.
    ''' </summary>
    Const MODELL_SHOCH2 As Integer = 2
    Const MODELL_S As Integer = 1
    Const SPSTRECKEMIN As Double = 0.001

    ''' <summary>
    ''' These are 1-based column positions and field lengths for the fixed 80-character record built
    ''' by MakeFFString. StartBerechnung also reuses FF_LAENGE_BEM (14), FF_POS_DATUMBER (32) and
    ''' FF_POS_SST (41) as column numbers in protocol rows, so changing them moves those protocol
    ''' columns too.
    ''' </summary>
    Const FFSATZLAENGE As Integer = 80 'Satzlänge für Fortführungsdatei
    Const FF_POS_PKZ As Integer = 1 'Position und Länge der einzelnen Felder für die
    Const FF_POS_SCHWERE As Integer = 12 'Fortführungsdatei
    Const FF_POS_ARCHIVNR As Integer = 22
    Const FF_POS_ORDNUNG As Integer = 30
    Const FF_POS_DATUMBER As Integer = 32
    Const FF_POS_SST As Integer = 41
    Const FF_POS_SGA As Integer = 45
    Const FF_POS_BEM As Integer = 47

    Const FF_LAENGE_PKZ As Integer = 10
    Const FF_LAENGE_SCHWERE As Integer = 9
    Const FF_LAENGE_ARCHIVNR As Integer = 7
    Const FF_LAENGE_ORDNUNG As Integer = 1
    Const FF_LAENGE_DATUMBER As Integer = 8
    Const FF_LAENGE_SST As Integer = 3
    Const FF_LAENGE_SGA As Integer = 1
    Const FF_LAENGE_BEM As Integer = 14

    Dim mPrjName As String

    ''' <summary>
    ''' OpenProjekt turns these into full paths next to the project file. Until then the constructor
    ''' leaves bare names derived from "unbenannt".
    ''' </summary>
    Dim mFileProjekt As String
    Dim mFileIn As String
    Dim mFileSP As String 'PKT
    Dim mFileOut As String
    Dim mFileProtokoll As String
    Dim mFileLINIV As String
    Dim mFileAFIS As String
    ''' <summary>
    ''' Starting these at "" means the first INI read gets an empty default. It also lets tests such
    ''' as FileIso &lt;&gt; "" work before anything is loaded.
    ''' </summary>
    Dim mFileGrenze As String = ""
    Dim mFileIso As String = ""
    Dim mFileKoeff As String = ""
    Dim mDirPrjX2 As String
    Dim mDirPrjName2 As String

    ''' <summary>
    ''' Set by the ViewsGrafik and ViewsIso setters and by SetChanged, but only when a value really
    ''' differs. Cleared again by OpenProjekt and SaveProjektAs.
    ''' </summary>
    Dim mChanged As Boolean

    ''' <summary>
    ''' Taken with Now at the start of StartBerechnung. It is printed in the protocol header and the
    ''' continuation-file header, and it fills the date field of every continuation record.
    ''' </summary>
    Dim mDatumBer As Date
    ''' <summary>
    ''' mLPunkte holds every point of the input file, mLSP those with a gravity value and mLNP those
    ''' without one, which are to be interpolated. In mode 3, OpenFiles replaces mLSP with points
    ''' imported from the coefficient file.
    ''' </summary>
    Dim mLPunkte As clsELNOLIOPunkte
    Dim mLSP As clsELNOLIOPunkte
    Dim mLNP As clsELNOLIOPunkte
    ''' <summary>
    ''' Built by IniInterpolBySP. StartBerechnung reuses it as it is and rebuilds it only when it is
    ''' Nothing.
    ''' </summary>
    Dim mInterpol As clsInterpol
    Dim mIso As clsIso3
    ''' <summary>
    ''' The polygon that CheckNPInPolygon tests new points against. The UmringGrenze getter builds
    ''' it lazily from the support points, or OpenFiles sets it from a boundary file or from the
    ''' support-point hull.
    ''' </summary>
    Dim mUmringGrenze As clsUmring
    Dim mIsUmringGrenze As Boolean = False
    Dim mArtInterpol As Integer
    ''' <summary>
    ''' Bit 1 requests the continuation file and bit 2 the LINIV update; the value is stored under
    ''' the INI key "Ablauf".
    ''' </summary>
    Dim mWorkmodus As Integer
    Dim mModell As Integer
    Dim mDIsoHoeli As Double
    Dim mDIsoGili As Double
    Dim mDIsoFlaeche As String
    Dim mIsoSchwellwert As Double
    Dim mArchivJahr As String
    Dim mArchivAktNr As String
    Dim mArbeitsname As String
    Dim mOrdnung As Integer
    ''' <summary>
    ''' Held as text and written into the one-character SGA field of each continuation record. The
    ''' Integer property Genau converts it implicitly on every get and set.
    ''' </summary>
    Dim mGenau As String
    Dim mSchwerestatus As Integer
    ''' <summary>
    ''' Format used for interpolated gravity, both in protocol rows and when InterpolationNP calls
    ''' SetNPMGal.
    ''' </summary>
    Dim mStrFormatNPMGal As String = STRFORMAT_SCHWERE_NP
    Dim mHoehenstatus As Integer
    Dim mViewsGrafik As Long = 1
    Dim mViewsIso As Integer = 131072
    ''' <summary>
    ''' Cleared at the start of StartBerechnung and set once the result file has been written.
    ''' MakeFortfuehrung and AktLINIVPktDatei stop with an error message while it is False.
    ''' </summary>
    Dim mbOK As Boolean
    ''' <summary>
    ''' Added to the protocol in place of the point tables when the mode is none of 1, 2 or 3.
    ''' </summary>
    Dim mProtNP_Distanz As clsErrCol
    ''' <summary>
    ''' Both hold the last-write time of the input file, recorded by LiesPunkte. IsFilesChanged
    ''' compares the file's current time against them to catch edits made after loading.
    ''' </summary>
    Dim mLastWriteSP As Date
    Dim mLastWriteNP As Date
    Dim mFormatInterwert As String = "##0.0"
    Dim mErrCol As clsErrCol = Nothing 'dient bei Protokoll über Fehler beim Berechnen von Geländepunkten, die nicht im Gelände liegen, wird sonst nicht verwendet!


    'GetPrivateProfileString stellt Profileinformationen aus der angegebenen
    'Initialisierungsdatei zur Verfügung
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpSelectionName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpKeyName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Under a Declare, a ByVal String can be written back by the API. Callers therefore pass a
    ''' preallocated 260-character buffer and keep only Left(buffer, return value), the count of
    ''' characters copied.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpSectionName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpKeyName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Only this setter and the ViewsIso setter flag the project as changed, and only when the new
    ''' value differs; all other setters here leave mChanged alone.
    ''' </summary>
    Public Property ViewsGrafik() As Long
        Get
            Return mViewsGrafik
        End Get
        Set
            If Value <> mViewsGrafik Then mChanged = True
            mViewsGrafik = Value
        End Set
    End Property
    Public Property ViewsIso() As Integer
        Get
            Return mViewsIso
        End Get
        Set
            If Value <> mViewsIso Then mChanged = True
            mViewsIso = Value
        End Set
    End Property
    Public Property StrFormatNPMGal() As String
        Get
            Return mStrFormatNPMGal
        End Get
        Set
            mStrFormatNPMGal = Value
        End Set
    End Property
    Public Property ErrCol() As clsErrCol
        Get
            Return mErrCol
        End Get
        Set
            mErrCol = Value
        End Set
    End Property

    Public Property FormatInterwert() As String
        Get
            Return mFormatInterwert
        End Get
        Set

            mFormatInterwert = Value
        End Set
    End Property


    Public ReadOnly Property PrjName() As String
        Get
            Return mPrjName
        End Get
    End Property
    Public Property Interpol() As clsInterpol
        Get
            Return mInterpol
        End Get
        Set
            mInterpol = Value
        End Set
    End Property
    Public Property Iso() As clsIso3
        Get
            Return mIso
        End Get
        Set
            mIso = Value
        End Set
    End Property


    Public Property Arbeitsname() As String
        Get
            Return mArbeitsname
        End Get
        Set
            mArbeitsname = Value
        End Set
    End Property
    Public Property ArchivJahr() As String
        Get
            Return mArchivJahr
        End Get
        Set
            mArchivJahr = Value
        End Set
    End Property
    Public Property ArchivAktNr() As String
        Get
            Return mArchivAktNr
        End Get
        Set
            mArchivAktNr = Value
        End Set
    End Property

    Public Property Hoehenstatus() As Integer
        Get
            Return mHoehenstatus
        End Get
        Set
            mHoehenstatus = Value
        End Set
    End Property

    Public Property Workmodus() As Integer
        Get
            Return mWorkmodus
        End Get
        Set
            mWorkmodus = Value
        End Set
    End Property

    Public Property Genau() As Integer
        Get
            Return mGenau
        End Get
        Set
            mGenau = Value
        End Set
    End Property
    Public Property Ordnung() As Integer
        Get
            Return mOrdnung
        End Get
        Set
            mOrdnung = Value
        End Set
    End Property

    Public Property Schwerestatus() As Integer
        Get
            Return mSchwerestatus
        End Get
        Set
            mSchwerestatus = Value
        End Set
    End Property
    ''' <summary>
    ''' On first read the polygon is built from the support points through MakeUmring2, so mLSP must
    ''' already be loaded. After that the same object is returned until the setter replaces it.
    ''' </summary>
    Public Property UmringGrenze() As clsUmring
        Get
            If mUmringGrenze Is Nothing Then mUmringGrenze = MakeUmring2()
            Return mUmringGrenze
        End Get
        Set
            mUmringGrenze = Value
        End Set
    End Property

    Public ReadOnly Property FilePrj() As String
        Get
            Return mFileProjekt
        End Get
    End Property
    Public Property FileSP() As String
        Get
            Return mFileSP
        End Get
        Set
            mFileSP = Value
        End Set
    End Property
    Public Property FileKoeff() As String
        Get
            Return mFileKoeff
        End Get
        Set
            mFileKoeff = Value
        End Set
    End Property

    Public ReadOnly Property FileOut() As String
        Get
            Return mFileOut
        End Get
    End Property
    Public Property FileIn() As String
        Get
            Return mFileIn
        End Get
        Set
            mFileIn = Value
        End Set
    End Property
    Public ReadOnly Property FileProtokoll() As String
        Get
            Return mFileProtokoll
        End Get
    End Property
    Public Property FileLINIV() As String
        Get
            Return mFileLINIV
        End Get
        Set
            mFileLINIV = Value
        End Set
    End Property

    Public Property FileGrenze() As String
        Get
            Return mFileGrenze
        End Get
        Set
            mFileGrenze = Value
        End Set
    End Property
    Public Property FileIso() As String
        Get
            Return mFileIso
        End Get
        Set
            mFileIso = Value
        End Set
    End Property

    Public Property IsUmringGrenze() As Boolean
        Get
            Return mIsUmringGrenze
        End Get
        Set(ByVal value As Boolean)
            mIsUmringGrenze = value
        End Set
    End Property

    Public ReadOnly Property FileAFIS() As String
        Get
            Return mFileAFIS
        End Get
    End Property

    Public ReadOnly Property Changed() As Boolean
        Get
            Return mChanged
        End Get
    End Property

    Public Property SPunkte() As clsELNOLIOPunkte
        Get
            Return mLSP
        End Get
        Set(ByVal value As clsELNOLIOPunkte)
            mLSP = value
        End Set
    End Property

    Public ReadOnly Property NPunkte() As clsELNOLIOPunkte
        Get
            Return mLNP
        End Get
    End Property



    ''' <summary>
    ''' Once an iso object is loaded, its grid spacing takes precedence. The setter only writes the
    ''' local field, which shows again as soon as mIso is Nothing; DIsoHoeli below works the same
    ''' way.
    ''' </summary>
    Public Property DIsoGili() As Double
        Get
            If Not mIso Is Nothing Then
                Return mIso.DIsoGili
            Else
                Return mDIsoGili
            End If
        End Get
        Set
            mDIsoGili = Value
        End Set
    End Property
    Public Property DIsoHoeli() As Double
        Get
            If Not mIso Is Nothing Then
                Return mIso.DIsoHoeli
            Else
                Return mDIsoHoeli
            End If
        End Get
        Set
            mDIsoHoeli = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the iso object's Abstufung only when both the iso object and its IsoFlaechen exist;
    ''' otherwise it returns the value read from the project.
    ''' </summary>
    Public Property DIsoFlaeche() As String
        Get
            If Not mIso Is Nothing AndAlso Not mIso.IsoFlaechen Is Nothing Then
                Return mIso.IsoFlaechen.Abstufung
            Else
                Return mDIsoFlaeche
            End If
        End Get
        Set
            mDIsoFlaeche = Value
        End Set
    End Property


    ''' <summary>
    ''' A non-empty AbstufungBBG on the loaded iso surfaces wins. It passes through
    ''' ChangePunktToKomma and is then converted implicitly to Double; otherwise the stored
    ''' threshold is returned.
    ''' </summary>
    Public Property IsoSchwellwert() As Double
        Get
            If Not mIso Is Nothing AndAlso Not mIso.IsoFlaechen Is Nothing AndAlso mIso.IsoFlaechen.AbstufungBBG <> "" Then
                Return ChangePunktToKomma(mIso.IsoFlaechen.AbstufungBBG)
            Else
                Return mIsoSchwellwert
            End If
        End Get
        Set
            mIsoSchwellwert = Value
        End Set
    End Property
    Public Property ArtInt() As Integer
        Get
            Return mArtInterpol
        End Get
        Set
            mArtInterpol = Value
        End Set
    End Property

    ''' <summary>
    ''' Sizes the polygon builder for the number of support points, feeds it each point's YM/XM pair
    ''' and lets BerechneUmring compute the outline. mLSP must not be Nothing.
    ''' </summary>
    Public Function MakeUmring2() As clsUmring
        Dim i As Integer
        Dim pds As ClsELNOLIOPunkt
        Dim purUmring As New clsUmring

        purUmring.IniByAnzSP(mLSP.Count)

        For i = 0 To mLSP.Count - 1
            pds = mLSP.GetByIndex(i)
            purUmring.AddStuetzpunkt(pds.YM, pds.XM)
        Next
        purUmring.BerechneUmring()
        MakeUmring2 = purUmring
    End Function

    ''' <summary>
    ''' Accepts either the INI file or a data file. It derives the sibling file names by appending
    ''' an extension plus a status code, then overrides them and the settings from INI keys, using
    ''' each current value as the default.
    ''' </summary>
    Public Function OpenProjekt(ByVal Filename As String) As clsErrCol
        Dim lRet As Long
        Dim ParaValue, ParaName, Datei As String
        Dim purErrCol As New clsErrCol
        Dim ProjektExt As String
        Dim PathProject, FilenameProjekt As String
        Dim UeberschriftIniString As String
        Dim bOK As Boolean

        ProjektExt = Path.GetExtension(Filename)
        mPrjName = Path.GetFileNameWithoutExtension(Filename)
        PathProject = Path.GetDirectoryName(Filename)
        FilenameProjekt = PathProject & "\" & mPrjName

        ' The test matches exactly ".ini" or ".INI", so a name ending in ".Ini" is taken as a data
        ' file. For example, "C:\p\a.ini" becomes the project file with input "C:\p\a.psi" &
        ' mHoehenstatus, while "C:\p\a.txt" becomes the input file with project file "C:\p\a.ini".
        If ProjektExt = ".ini" Or ProjektExt = ".INI" Then
            bOK = True
            mFileProjekt = Filename
            mFileIn = FilenameProjekt & ".psi" & mHoehenstatus
        Else
            mFileIn = Filename
            mFileProjekt = FilenameProjekt & ".ini"
        End If
        ' Status codes become part of the extension. With the constructor's mSchwerestatus of 130,
        ' the protocol is "a.spr130", the continuation file "a.sbr130" and the result file
        ' "a.npsi130". mHoehenstatus starts at 0, which gives "a.p0".
        mFileProtokoll = FilenameProjekt & ".spr" & mSchwerestatus
        mFileLINIV = FilenameProjekt & ".p" & mHoehenstatus
        mFileAFIS = FilenameProjekt & ".sbr" & mSchwerestatus
        mFileOut = FilenameProjekt & ".npsi" & mSchwerestatus
        mFileKoeff = FilenameProjekt & ".koeff"

        ' The product name is the INI section. Files written under another product name show no
        ' keys here, so every field keeps its default.
        UeberschriftIniString = System.Windows.Forms.Application.ProductName
        ParaValue = ""
        ParaName = ""
        ' Builds a 260-character null buffer that matches the nSize passed below. It is reused for
        ' every key, and Left(Datei, lRet) keeps only what the latest call copied, so longer
        ' leftovers from an earlier value are ignored.
        Datei = vbNullChar
        Dim i As Integer
        For i = 1 To 259
            Datei = Datei & vbNullChar
        Next
        Dim IniFilename As String

        IniFilename = mFileProjekt

        ' A missing INI is reported, with ErrCode 2, only when the caller named the INI itself.
        ' When a data file was given, the derived names stand and nothing is reported.
        If Not File.Exists(mFileProjekt) Then
            If bOK Then
                purErrCol.Add("Verfahren " & mFileProjekt & " nicht gefunden")
                purErrCol.ErrCode = 2
            End If
        Else
            ' bOK is always True from here on, so every key below is read whenever the INI exists.
            bOK = True

            If bOK Then 'Dateinamen aus Projektdatei lesen
                ParaValue = mFileIn
                ParaName = "Name PunktDateiIn"
                ' Passing the current field as the default keeps its value when the key is absent.
                ' A stored name with no directory part is taken as relative to the INI's
                ' directory, which mirrors what GetShortFile does on save.
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mFileIn = Left(Datei, lRet)
                If mFileIn <> "" Then
                    If Path.GetDirectoryName(mFileIn) = "" Then
                        'Relative Angabe in bezug auf Projektdatei
                        mFileIn = PathProject & "\" & mFileIn
                    End If
                End If


                ParaValue = mFileLINIV
                ParaName = "Name LINIVPunktDatei"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mFileLINIV = Left(Datei, lRet)
                If mFileLINIV <> "" Then
                    If Path.GetDirectoryName(mFileLINIV) = "" Then
                        'Relative Angabe in bezug auf Projektdatei
                        mFileLINIV = PathProject & "\" & mFileLINIV
                    End If
                End If

                ParaValue = mFileGrenze
                ParaName = "FileGrenze"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                ' The boundary file name is used exactly as stored and is not resolved against the
                ' project directory.
                mFileGrenze = Left(Datei, lRet)

                ' Numeric settings go out as text defaults. The result passes through
                ' ChangePunktToKomma and is then converted implicitly to Double. Text that cannot
                ' be converted throws, and there is no handler in this method.
                ParaValue = mDIsoGili
                ParaName = "Abstand Gitterlinien"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                ParaValue = Left(Datei, lRet)
                ParaValue = ChangePunktToKomma(ParaValue)
                mDIsoGili = ParaValue

                ParaValue = mDIsoHoeli
                ParaName = "Abstand Isolinien"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                ParaValue = Left(Datei, lRet)
                ParaValue = ChangePunktToKomma(ParaValue)
                mDIsoHoeli = ParaValue

                ParaValue = mArbeitsname
                ParaName = "Arbeitsname"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mArbeitsname = Left(Datei, lRet)

                ParaValue = mArchivJahr
                ParaName = "ArchivJahr"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mArchivJahr = Left(Datei, lRet)
                ParaValue = mArchivAktNr
                ParaName = "ArchivAktNr"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mArchivAktNr = Left(Datei, lRet)

                ParaValue = mArtInterpol
                ParaName = "Modus"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                ' In mode 3 the iso default comes from the global options before the FileIso key
                ' is read, so an INI entry still overrides it.
                mArtInterpol = Left(Datei, lRet)
                If mArtInterpol = 3 Then
                    mFileIso = gOptPrg.FileIso
                End If
                ParaValue = mFileIso
                ParaName = "FileIso"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mFileIso = Left(Datei, lRet)
                If mFileIso <> "" Then
                    If Path.GetDirectoryName(mFileIso) = "" Then
                        'Relative Angabe in bezug auf Projektdatei
                        mFileIso = PathProject & "\" & mFileIso
                    End If
                End If

                ParaValue = mFileKoeff
                ParaName = "FileKoeff"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mFileKoeff = Left(Datei, lRet)
                If mFileKoeff <> "" Then
                    If Path.GetDirectoryName(mFileKoeff) = "" Then
                        'Relative Angabe in bezug auf Projektdatei
                        mFileKoeff = PathProject & "\" & mFileKoeff
                    End If
                End If
                ParaValue = mGenau
                ParaName = "Genau"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                ' The value passes through CInt and is then stored back as text, so "08" in the
                ' INI becomes "8". An empty or non-numeric entry throws.
                mGenau = CInt(Left(Datei, lRet))

                ParaValue = mWorkmodus
                ParaName = "Ablauf"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mWorkmodus = Left(Datei, lRet)

                ' The flag is stored as "1" or "0"; any other text read back counts as False.
                If mIsUmringGrenze Then
                    ParaValue = "1"
                Else
                    ParaValue = "0"
                End If
                ParaName = "QuelleUmring"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                ParaValue = Left(Datei, lRet)
                If ParaValue = "1" Then
                    mIsUmringGrenze = True
                Else
                    mIsUmringGrenze = False
                End If

                ParaValue = mViewsGrafik
                ParaName = "ViewsGrafik"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mViewsGrafik = Left(Datei, lRet)

                ParaValue = mViewsIso
                ParaName = "ViewsIso"
                lRet = GetPrivateProfileString(UeberschriftIniString, ParaName, ParaValue, Datei, 260, IniFilename)
                mViewsIso = Left(Datei, lRet)

            End If
        End If

        ' A freshly loaded project counts as unchanged, even when some keys fell back to defaults.
        mChanged = False
        'Fehlermeldungen sammeln in einer ArrayList
        If purErrCol.Count > 0 Then
            ' Only ErrCode -1 gets the error title. The 2 set for a missing INI therefore ends up
            ' titled as a warning.
            If purErrCol.ErrCode = -1 Then
                purErrCol.Name = "Fehler beim Lesen des Verfahren: " & mPrjName
            Else
                purErrCol.Name = "Warnung beim Lesen des Verfahren: " & mPrjName
            End If
        Else
            purErrCol = Nothing
        End If
        OpenProjekt = purErrCol
    End Function

    ''' <summary>
    ''' Writes to the INI path set by OpenProjekt, or to the constructor's bare default
    ''' "unbenannt.ini".
    ''' </summary>
    Public Function SaveProjekt() As clsErrCol
        SaveProjekt = SaveProjektAs(mFileProjekt)
    End Function

    ''' <summary>
    ''' Writes every key into the section named by the product name. File names that sit directly in
    ''' the target's directory are shortened to bare names. mFileProjekt is not updated, so a later
    ''' SaveProjekt still writes to the old path.
    ''' </summary>
    Public Function SaveProjektAs(ByVal pfad As String) As clsErrCol
        Dim retLong As Long
        Dim ParaValue, ParaName As String
        Dim purErrCol As New clsErrCol
        Dim PathPrj, UeberschriftIniString As String

        PathPrj = Path.GetDirectoryName(pfad)
        UeberschriftIniString = System.Windows.Forms.Application.ProductName

        ParaValue = GetShortFile(mFileIn, PathPrj)
        ParaName = "Name PunktdateiIn"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)
        ParaValue = GetShortFile(mFileLINIV, PathPrj)
        ParaName = "Name LINIVPunktDatei"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)

        ParaName = "Version"
        ParaValue = VERSION_PRJFILEINTERPOL
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)

        ParaName = "ArchivJahr"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, mArchivJahr, pfad)
        ParaName = "ArchivAktNr"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, mArchivAktNr, pfad)


        ParaName = "Arbeitsname"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, mArbeitsname, pfad)

        ParaName = "Modus"
        ParaValue = mArtInterpol
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)
        ParaValue = mGenau
        ParaName = "Genau"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)
        ParaName = "Ablauf"
        ParaValue = mWorkmodus
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)

        ParaName = "FileGrenze"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, mFileGrenze, pfad)

        ParaValue = GetShortFile(mFileIso, PathPrj)
        ParaName = "FileIso"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)

        ParaValue = GetShortFile(mFileKoeff, PathPrj)
        ParaName = "FileKoeff"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)
        ParaName = "ViewsGrafik"
        ParaValue = mViewsGrafik
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)
        ParaName = "ViewsIso"
        ParaValue = mViewsIso
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)

        If mIsUmringGrenze Then
            ParaValue = "1"
        Else
            ParaValue = "0"
        End If
        ' The error entry depends on the result of this last write alone.
        ParaName = "QuelleUmring"
        retLong = WritePrivateProfileString(UeberschriftIniString, ParaName, ParaValue, pfad)
        If retLong = 0 Then purErrCol.AddString("Datei konnte nicht geschrieben werden")

        ' A save always clears the changed flag, even when an error entry was added.
        mChanged = False

        'Fehlermeldungen sammeln in einer ArrayList
        If purErrCol.Count > 0 Then
            purErrCol.Name = "Fehler beim Schreiben der Verfahrensdatei " & pfad
        Else
            purErrCol = Nothing
        End If
        SaveProjektAs = purErrCol
    End Function
    ''' <summary>
    ''' Strips the directory only when it equals DirPrj character for character. For example,
    ''' "C:\prj\a.psi" with "C:\prj" gives "a.psi", while "C:\prj\sub\a.psi" stays a full path.
    ''' OpenProjekt later prefixes the project directory back onto bare names.
    ''' </summary>
    Private Function GetShortFile(ByVal FileLong As String, ByVal DirPrj As String) As String
        GetShortFile = FileLong
        If FileLong <> "" Then
            If Path.GetDirectoryName(FileLong) = DirPrj Then
                'Relative Angabe in bezug auf Projektdatei
                GetShortFile = Path.GetFileName(FileLong)
            End If
        End If
    End Function
    ''' <summary>
    ''' The three point lists are replaced before the file check, so points loaded earlier are
    ''' dropped even when the input file is missing.
    ''' </summary>
    Public Function LiesPunkte() As clsErrCol
        '***** Stützpunkte und Neupunkte lesen *****
        Dim purErrCol As New clsErrCol(0)
        Dim pds As ClsELNOLIOPunkt
        Dim currErrCol As clsErrCol

        mLPunkte = New clsELNOLIOPunkte
        mLSP = New clsELNOLIOPunkte
        mLNP = New clsELNOLIOPunkte
        If Not File.Exists(mFileIn) Then
            purErrCol.AddString("Eingabedatei nicht gefunden", 0)

        Else
            ' Only the support list is flagged as having gravity. InterpolationNP sets the flag on
            ' the new-point list after it has computed values.
            mLSP.IsSP = True
            mLSP.IsSchwere = True
            mLNP.IsSP = False
            mLNP.IsSchwere = False

            currErrCol = mLPunkte.ReadFromFile(mFileIn)
            If Not currErrCol Is Nothing Then
                purErrCol.Add(currErrCol)
            Else
                ' Both lists copy the reference systems of the whole file, so the system
                ' comparisons in DoForInterpolAfterReadPunkte agree for points from one input
                ' file.
                mLSP.SystemLage = mLPunkte.SystemLage
                mLSP.SystemHoehe = mLPunkte.SystemHoehe
                mLSP.SystemSchwere = mLPunkte.SystemSchwere
                mLSP.LINIVFormat = mLPunkte.LINIVFormat
                mLNP.SystemLage = mLPunkte.SystemLage
                mLNP.SystemHoehe = mLPunkte.SystemHoehe
                mLNP.SystemSchwere = mLPunkte.SystemSchwere
                mLNP.LINIVFormat = mLPunkte.LINIVFormat

                ' Both timestamps come from the one input file, because support and new points
                ' share it here.
                mLastWriteSP = File.GetLastWriteTime(mFileIn)
                mLastWriteNP = mLastWriteSP
                Dim i As Integer
                For i = 0 To mLPunkte.Count - 1
                    pds = mLPunkte.GetByIndex(i)
                    ' The split rule: gravity that is blank after Trim makes a new point, and any
                    ' other text makes a support point.
                    If Trim(pds.Schwere) = "" Then
                        mLNP.Add(pds.PKZ, pds)
                    Else
                        mLSP.Add(pds.PKZ, pds)
                    End If
                Next
                ' Normal gravity is computed for all points. Support-point anomalies are computed
                ' only if that step returned no messages.
                currErrCol = mLPunkte.BerechneNormalSchwere()
                If Not currErrCol Is Nothing Then
                    purErrCol.Add(currErrCol)
                Else
                    mLSP.BerechneSchwereAnomalie()
                End If


            End If
        End If

        ' Nothing means a clean read. ErrCode 0 is titled as a warning, any other code as an
        ' error.
        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        ElseIf purErrCol.ErrCode = 0 Then
            purErrCol.Name = "Warnung beim Lesen der Eingabedatei " & mFileIn
        Else
            purErrCol.Name = "Fehler beim Lesen der Eingabedatei " & mFileIn
        End If

        LiesPunkte = purErrCol

    End Function

    ''' <summary>
    ''' Runs one complete interpolation and protocol. After the start checks it builds the
    ''' interpolator if needed, writes the protocol head, runs the boundary check and interpolates.
    ''' It then builds the point tables, saves the new points and handles the optional outputs.
    ''' Every path ends at FehlerExit, which writes the protocol file and names the returned
    ''' collection.
    ''' </summary>
    Public Function StartBerechnung() As clsErrCol
        Dim purStartErrCol As New clsErrCol(0)
        Dim purGesamtErrCol, purProtErrCol, purNPStatusErrCol,
        purProtokollErrCol As clsErrCol
        Dim currErrCol As clsErrCol = Nothing
        Dim sInfo As String
        Dim pds As ClsELNOLIOPunkt
        Dim iz As Integer
        Dim lPunkt As Integer
        Dim bSWDeltaLand As Boolean
        Dim proterrcolKopf As clsErrCol


        purProtErrCol = New clsErrCol
        purNPStatusErrCol = New clsErrCol
        purProtokollErrCol = New clsErrCol
        purGesamtErrCol = New clsErrCol
        mDatumBer = Now

        ' Reset first, so the follow-up outputs stay blocked unless this run gets past saving the
        ' result file.
        mbOK = False

        ' Only ErrCode -1 stops here. An empty new-point list is just a warning, but that entry
        ' still makes the protocol report the run as aborted and leaves out the tables.
        If mLSP Is Nothing Then
            purStartErrCol.AddErrString("Keine Stützpunktdaten vorhanden")
        End If
        If mLNP Is Nothing Then
            purStartErrCol.AddErrString("Keine zu interpolierenden Punkte vorhanden")
        ElseIf mLNP.Count = 0 Then
            purStartErrCol.AddWarnString("Keine zu interpolierenden Punkte vorhanden")
        End If
        If purStartErrCol.Count > 0 AndAlso purStartErrCol.ErrCode = -1 Then
            GoTo FehlerExit
        End If

        ' For example, a return of 3 (support file and input file both changed) adds both
        ' messages, and 4 adds only the input-file message. Any flag at all stops the run before
        ' interpolation.
        Dim iFileChg As Integer = IsFilesChanged()
        If iFileChg <> 0 Then
            If ((iFileChg And FILECHG_SPNP) Or (iFileChg And FILECHG_NP)) <> 0 Then
                purStartErrCol.AddErrString("Die Eingabepunktdatei wurde verändert.")
            End If
            If (iFileChg And FILECHG_SP) <> 0 Then
                purStartErrCol.AddErrString(" Die Stützpunktdatei wurde verändert.")
            End If

            GoTo FehlerExit
        End If


        ' An existing interpolator is kept, even if it was built for earlier support points.
        ' OpenFiles already builds it when an iso file is configured.
        If mInterpol Is Nothing Then
            currErrCol = IniInterpolBySP()
            If Not currErrCol Is Nothing Then
                purStartErrCol.Add(currErrCol)
                If currErrCol.ErrCode = -1 Then GoTo FehlerExit
            End If
        End If

        'SW - Streifen der Neupunkte bestimmen und anpassen
        mLNP.Streifenanpassen(1, mLSP.MaxStreifen)


        'nur für Anzeige (8-Stellen) 
        If mArtInterpol <> 3 Then
            ' The gravity status for new points is taken from the support point at index 1. An
            ' easting above 30000000 switches the table headers from Rechts/Hoch to East/North.
            pds = mLSP.GetByIndex(1)
            mLNP.SystemSchwere = mLSP.SystemSchwere
            mLNP.SetSchwerestatus(pds.SStatus)
            If pds.YM > 30000000 Then
                bSWDeltaLand = True
            End If
        End If

        Dim purProtKopf As clsErrCol
        purProtKopf = MakeProtKopf()
        purProtErrCol.AddCol(purProtKopf)

        purProtErrCol.AddErrString("")
        purProtErrCol.AddErrString("Verfahren: " & mPrjName)
        purProtErrCol.AddErrString("")
        purProtErrCol.AddErrString("Verfahrensdatei: " & Path.GetFileName(mFileProjekt))
        purProtErrCol.AddErrString("Protokolldatei: " & Path.GetFileName(mFileProtokoll))
        purProtErrCol.AddErrString("Eingabepunktdatei: " & Path.GetFileName(mFileIn))
        purProtErrCol.AddErrString("Schwereneupunktdatei: " & Path.GetFileName(mFileOut))

        ' Workmodus bit 1 adds the continuation file name and bit 2 the LINIV file name to the
        ' protocol head.
        If (mWorkmodus And 1) <> 0 Then purProtErrCol.AddErrString("Datei zur Fortführung des Schwerenachweises: " & Path.GetFileName(mFileAFIS))
        If (mWorkmodus And 2) <> 0 Then purProtErrCol.AddErrString("LINIV-Punktdatei: " & Path.GetFileName(mFileLINIV))

        purNPStatusErrCol.AddErrString("")
        purNPStatusErrCol.AddErrString("")

        If mArtInterpol = MODELL_S Then
            purNPStatusErrCol.AddErrString("Interpolationsmodus:            multiquadratisch")
        ElseIf mArtInterpol = 3 Then
            purNPStatusErrCol.AddErrString("Interpolationsmodus:            multiquadratisch auf Basis von Koeffizienten")
            purNPStatusErrCol.AddErrString("Koeffizientendatei:             " & gOptPrg.FileSP)
        Else
            purNPStatusErrCol.AddErrString("Interpolationsmodus:            Natural Neighbour")
        End If


        If (mWorkmodus And 1) <> 0 Then
            purNPStatusErrCol.AddErrString("Übernahmedatei erzeugen:        JA")
        Else
            purNPStatusErrCol.AddErrString("Übernahmedatei erzeugen:        NEIN")
        End If
        If (mWorkmodus And 2) <> 0 Then
            purNPStatusErrCol.AddErrString("LINIV-Punktdatei aktualisieren: JA")
        Else
            purNPStatusErrCol.AddErrString("LINIV-Punktdatei aktualisieren: NEIN")
        End If
        purNPStatusErrCol.AddErrString("")
        purNPStatusErrCol.AddErrString("Anzahl der")
        sInfo = "      - Stützpunkte               " & Format2(mLSP.Count, "###0")
        If mArtInterpol = 3 Then
            sInfo = sInfo & " (aus Koeffizientendatei)"
        Else
            sInfo = sInfo & " (aus Eingabepunktdatei)"

        End If
        purNPStatusErrCol.AddErrString(sInfo)
        sInfo = "      - Neupunkte                 " & Format2(mLNP.Count, "###0") & " (aus Eingabepunktdatei)"
        purNPStatusErrCol.AddErrString(sInfo)


        purNPStatusErrCol.AddErrString("")
        ' Counts input points that were not used. For example, 120 input points with 80 new points
        ' gives 40, because in mode 3 the support points come from the coefficient file instead.
        If mArtInterpol = 3 Then
            iz = mLPunkte.Count - mLNP.Count
            If iz > 0 Then
                purNPStatusErrCol.AddErrString(iz & " Stützpunkte aus Eingabepunktdatei wurden nicht berücksichtigt")
                purNPStatusErrCol.AddErrString("")
            End If
        End If

        currErrCol = Nothing
        ' Points outside the boundary are only listed as a warning block; they are still
        ' interpolated.
        currErrCol = CheckNPInPolygon()
        If Not currErrCol Is Nothing Then
            purNPStatusErrCol.AddErrString("!!Achtung. Ein oder mehrere zu interpolierende Punkte liegen ausserhalb des Stützpunktfeldes!!")
            purNPStatusErrCol.AddErrString("!!Dies kann zu unerwarteten Ergebnissen bei diesen Punkten führen!!")
            purNPStatusErrCol.AddErrString("")
            purNPStatusErrCol.AddCol(currErrCol)
            purNPStatusErrCol.AddErrString("")
            currErrCol = Nothing
        End If

        currErrCol = InterpolationNP()


        If Not currErrCol Is Nothing Then
            purStartErrCol.Add(currErrCol)
            If currErrCol.ErrCode = -1 Then GoTo FehlerExit
        End If

        purNPStatusErrCol.AddErrString("")
        purNPStatusErrCol.AddErrString("Die Schwereneupunktdatei wurde erzeugt")


        mInterpol.InfoStand = "Protokollierung"

        ' Modes 1 and 2 print the support-point table first and then the new-point table. Mode 3
        ' prints only the new-point table, and any other mode uses mProtNP_Distanz.
        If mArtInterpol = MODELL_S Or mArtInterpol = 3 Or mArtInterpol = 2 Then
            If mArtInterpol = MODELL_S Or mArtInterpol = 2 Then
                purProtokollErrCol.AddCol(MakeProtKopfMultiSP(False, bSWDeltaLand, mArtInterpol))
                ' Paging: the counter runs 13 to 65, so each page holds 53 rows. At 66 a
                ' continuation header is inserted and the count restarts at 13.
                lPunkt = 13

                For iz = 0 To mLSP.Count - 1
                    pds = mLSP.GetByIndex(iz)
                    If lPunkt > PROT_ZL - 15 Then
                        purProtokollErrCol.AddErrString("")
                        purProtokollErrCol.AddErrString("Fortsetzung nächste Seite")

                        purProtokollErrCol.AddCol(MakeProtKopfMultiSP(True, bSWDeltaLand, mArtInterpol))
                        lPunkt = 13

                    End If
                    ' Each row starts as 80 blanks and is filled at columns 1, 14, 23, 32, 41, 53
                    ' and 63. The Mid statement never lengthens the string, so text that runs past
                    ' column 80 is cut off.
                    sInfo = New String(" "c, PROT_ZL)
                    Mid(sInfo, 1) = pds.PKZ
                    Mid(sInfo, FF_LAENGE_BEM) = Format2(pds.HM, "##0.000")
                    Mid(sInfo, 23) = Format2(pds.YM, "#######0")
                    Mid(sInfo, FF_POS_DATUMBER) = Format2(pds.XM, "######0")
                    Mid(sInfo, FF_POS_SST) = Format2(pds.SchwereMilliGal, STRFORMAT_SCHWERE_SP)
                    Mid(sInfo, 53) = Format2(pds.NormalSchwere, STRFORMAT_NORMALSCHWERE)
                    Mid(sInfo, 63) = Format2(pds.Ano, STRFORMAT_SCHWEREANOMALIE)
                    purProtokollErrCol.AddErrString(sInfo)
                    lPunkt = lPunkt + 1
                Next

            End If
            purProtokollErrCol.AddCol(MakeProtKopfMultiNP(False, bSWDeltaLand, mArtInterpol))
            lPunkt = 13

            For iz = 0 To mLNP.Count - 1
                pds = mLNP.GetByIndex(iz)
                If lPunkt > PROT_ZL - 15 Then
                    purProtokollErrCol.AddErrString("")
                    purProtokollErrCol.AddErrString("Fortsetzung nächste Seite")

                    purProtokollErrCol.AddCol(MakeProtKopfMultiNP(True, bSWDeltaLand, mArtInterpol))
                    lPunkt = 13

                End If
                sInfo = New String(" "c, PROT_ZL)
                Mid(sInfo, 1) = pds.PKZ
                Mid(sInfo, FF_LAENGE_BEM) = Format2(pds.HM, "##0.000")
                Mid(sInfo, 23) = Format2(pds.YM, "#######0")
                Mid(sInfo, FF_POS_DATUMBER) = Format2(pds.XM, "######0")
                Mid(sInfo, FF_POS_SST) = Format2(pds.SchwereNPMGal, mStrFormatNPMGal)
                Mid(sInfo, 53) = Format2(pds.NormalSchwere, STRFORMAT_NORMALSCHWERE)
                ' In the new-point table the anomaly starts at column 65, not 63, to sit under the
                ' wider header used for new points.
                Mid(sInfo, 65) = Format2(pds.Ano, STRFORMAT_SCHWEREANOMALIE)
                purProtokollErrCol.AddErrString(sInfo)
                lPunkt = lPunkt + 1
            Next
        Else
            purProtokollErrCol.AddCol(mProtNP_Distanz)
        End If

        purProtokollErrCol.AddErrString("")
        purProtokollErrCol.AddErrString("")
        purProtokollErrCol.AddErrString("Ende der Ausgabe")


        'Iste Schwerewerte entfernen
        For iz = mLNP.Count - 1 To 0 Step -1
            ' Walking down from the last index keeps RemoveAt from shifting entries not yet
            ' visited. Because this happens after the tables are built, NonAkt points appear in
            ' the protocol but not in the result file.
            pds = mLNP.GetByIndex(iz)
            If pds.NonAkt Then
                mLNP.RemoveAt(iz)
            End If
        Next
        mInterpol.InfoStand = "Ergebnisse speichern"
        ' A failed save is recorded, but mbOK is still set to True below.
        currErrCol = mLNP.SaveFileAs(mFileOut)
        If Not currErrCol Is Nothing Then
            purStartErrCol.Add(currErrCol)
        End If
        mbOK = True

        '********** Fortführungsdatei ist angefordert **********
        If (mWorkmodus And 1) <> 0 Then
            ' Any returned collection stops the run here, including notes about points left out
            ' because of their status. The LINIV update is then skipped, even though the
            ' continuation file has already been written.
            currErrCol = MakeFortfuehrung(mFileAFIS)
            If Not currErrCol Is Nothing Then
                purStartErrCol.Add(currErrCol)
                'Ist Fatal !!
                GoTo FehlerExit
            End If
        End If

        '********** LINIV-Punktdatei - Aktualisierung ist angefordert **********
        If (mWorkmodus And 2) <> 0 Then
            currErrCol = AktLINIVPktDatei(mFileLINIV)
            If Not currErrCol Is Nothing Then
                purStartErrCol.Add(currErrCol)
            End If
        End If



' The normal path also arrives here. Any entry in purStartErrCol, warnings included, prints
' "Berechnung abgebrochen" and leaves the point tables out of the protocol.
FehlerExit:
        purNPStatusErrCol.AddErrString("")
        If purStartErrCol.Count > 0 Then
            purNPStatusErrCol.AddErrString("Berechnung abgebrochen")
        Else
            purNPStatusErrCol.AddErrString("Berechnung erfolgreich beendet")
        End If

        purGesamtErrCol.AddCol(purProtErrCol)
        purGesamtErrCol.AddCol(purNPStatusErrCol)

        If purStartErrCol.Count = 0 Then

            purGesamtErrCol.AddCol(purProtokollErrCol)
        End If


        ' The protocol is written on every path, so even an early stop leaves at least the header
        ' and status lines in the file.
        currErrCol = WriteProtokoll(purGesamtErrCol, mFileProtokoll)
        If Not currErrCol Is Nothing Then
            purStartErrCol.Add(currErrCol)
        End If


        If Not proterrcolKopf Is Nothing Then
            purStartErrCol.Add(proterrcolKopf)

        End If
        If purStartErrCol.Count = 0 Then
            purStartErrCol = Nothing
        ElseIf purStartErrCol.ErrCode = 0 Then
            purStartErrCol.Name = "Warnung bei Interpolation"
        Else
            purStartErrCol.Name = "Fehler bei Interpolation"
        End If
        ' mInterpol can still be Nothing when the run stopped before IniInterpolBySP.
        If Not mInterpol Is Nothing Then
            mInterpol.InfoStand = "Auswertung beendet"
        End If
        StartBerechnung = purStartErrCol
    End Function

    ''' <summary>
    ''' Prepares the loaded points for interpolation. It removes duplicate support positions in
    ''' modes 1 and 2, then checks the point count and that support and new points use the same
    ''' reference systems. Finally it moves both lists to the most frequent meridian strip.
    ''' </summary>
    Public Function DoForInterpolAfterReadPunkte() As clsErrCol
        '**********************************************************
        'nach Einlesen der Punkte aus Eingabe- bzw. Stützpunktdatei
        'Aufbereiten der Punkte
        Dim purErrCol As New clsErrCol(0)
        Dim IdentStuetzErrCol As clsErrCol = Nothing

        If mArtInterpol = MODELL_S Or mArtInterpol = MODELL_SHOCH2 Then
            'identische Punkte entfernen, (nur bei multiquadratischer Interpolation erforderlich)
            IdentStuetzErrCol = mLSP.RemoveIdentPunkte()
            If Not IdentStuetzErrCol Is Nothing Then
                IdentStuetzErrCol.Name = "Achtung: Für MQ- bzw. NaturalNeigbour- Interpolation wurden " & IdentStuetzErrCol.Count & " Stützpunkte aus Liste entfernt"
            End If
        End If


        ' At least three support points are needed. With 0 or 1 or 2 only a message is added, and
        ' the system and strip steps are skipped.
        If mLSP.Count <= 2 Then
            If mLSP.Count = 0 Then
                purErrCol.AddString("Keine Stützpunkte vorhanden")
            Else
                purErrCol.AddString("Interpolation nur bei mehr als 2 Stützpunkten möglich")
            End If
        Else
            If mLSP.SystemLage <> mLNP.SystemLage Then
                purErrCol.AddString("Lagesystem bei Stützpunkten (" & mLSP.SystemLage & ") und Neupunkten (" & mLNP.SystemLage & ") nicht identisch")
            End If
            If mLSP.SystemHoehe <> mLNP.SystemHoehe Then
                purErrCol.AddString("Höhensystem bei Stützpunkten (" & mLSP.SystemHoehe & ") und Neupunkten (" & mLNP.SystemHoehe & ") nicht identisch")
            End If
            If mLSP.SystemSchwere <> mLNP.SystemSchwere Then
                purErrCol.AddString("Schweresystem bei Stützpunkten (" & mLSP.SystemSchwere & ") und Neupunkten (" & mLNP.SystemSchwere & ") nicht identisch")
            End If

            ' Strip adjustment runs only when the systems match. A negative GetMaxStreifen marks
            ' failure. Both lists are moved to the same strip, so their coordinates can be
            ' compared.
            If purErrCol.Count <= 0 Then
                'den meist vorkommenden Meridianstreifen bestimmen
                Dim iMaxStreifen As Integer = mLSP.GetMaxStreifen
                If iMaxStreifen < 0 Then
                    purErrCol.AddString("allgemeiner Fehler bei Ermittlung des meist vorkommenden Meridianstreifens")

                Else
                    mLSP.Streifenanpassen(1, iMaxStreifen)
                    mLNP.Streifenanpassen(1, iMaxStreifen)
                End If
            End If
        End If
        ' When no other problem was found, ErrCode is set to 0 so the whole result reads as a
        ' warning about the removed points. The duplicates report goes after any other messages.
        If Not IdentStuetzErrCol Is Nothing Then
            If purErrCol.Count = 0 Then purErrCol.ErrCode = 0
            purErrCol.Add(IdentStuetzErrCol)
        End If

        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        End If
        DoForInterpolAfterReadPunkte = purErrCol
    End Function
    ''' <summary>
    ''' Builds a fresh interpolator in two phases. IniInterFirst sizes it for the mode and point
    ''' count, AddSP feeds each support point, and IniInterSec completes the setup. In mode 1, the
    ''' computed coefficients are then copied back onto the support points.
    ''' </summary>
    Public Function IniInterpolBySP() As clsErrCol
        Dim purErrCol As New clsErrCol(0)
        Dim currErrCol As clsErrCol
        Dim pds As ClsELNOLIOPunkt
        mInterpol = New clsInterpol
        mInterpol.InfoStand = "Auswertestart"


        currErrCol = mInterpol.IniInterFirst(mArtInterpol, mLSP.Count)
        If Not currErrCol Is Nothing Then
            purErrCol.Add(currErrCol)
        Else
            Dim i As Integer
            For i = 0 To mLSP.Count - 1
                pds = mLSP.GetByIndex(i)
                ' The value interpolated is the gravity anomaly, so InterpolationNP must add
                ' normal gravity back to get gravity.
                currErrCol = mInterpol.AddSP(pds.YM, pds.XM, pds.Ano, pds.Koeff)
                If Not currErrCol Is Nothing Then
                    currErrCol.Name = "Fehler beim Hinzufügen des Punktes " & pds.PKZ & " zum Interpolationsobjekt"
                    purErrCol.Add(currErrCol)
                End If
            Next
            ' Every support point is tried before giving up, so all failing points are listed
            ' together.
            If purErrCol.Count > 0 Then
                GoTo ExitFun
            End If
            If mArtInterpol = 3 Then
                mInterpol.SetKoeff(mLSP.Koeff1, mLSP.Koeff2, mLSP.Koeff3)
            End If
            currErrCol = mInterpol.IniInterSec()
            If Not currErrCol Is Nothing Then
                purErrCol.Add(currErrCol)
            Else
                mInterpol.InfoStand = "Initialisierung beendet"
                ' The coefficients go back onto each point and onto the list only when the
                ' interpolator reports mode 1, and WithKoeff marks the list as carrying them.
                If mInterpol.ArtInt = MODELL_S Then
                    For i = 0 To mLSP.Count - 1
                        pds = mLSP.GetByIndex(i)
                        pds.Koeff = mInterpol.GetKoeffByIndex(i)
                    Next
                    mLSP.Koeff1 = mInterpol.Koeff1
                    mLSP.Koeff2 = mInterpol.Koeff2
                    mLSP.Koeff3 = mInterpol.Koeff3
                    mLSP.WithKoeff = True
                End If
                mInterpol.InfoStand = "Berechnung der Neupunkte"
            End If

        End If
ExitFun:
        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        End If
        IniInterpolBySP = purErrCol
    End Function

    ''' <summary>
    ''' Prints each entry's Name as one line. Output mode replaces an existing protocol file. An
    ''' open failure reports both the path and the exception text.
    ''' </summary>
    Private Function WriteProtokoll(ByVal rProt As clsErrCol, ByVal FileProt As String) As clsErrCol
        Dim iDatei As Integer
        Dim l As Long
        Dim purErrCol As New clsErrCol
        Dim purcolz As clsErrCol

        iDatei = FreeFile()
        Try
            FileOpen(iDatei, FileProt, OpenMode.Output, OpenAccess.Write)
        Catch ex As Exception
            purErrCol.AddString("Datei " & FileProt & " konnte nicht geöffnet werden")
            purErrCol.AddString(ex.Message)
            GoTo ExitSub
        End Try
        For l = 0 To rProt.Count - 1
            purcolz = rProt(l)
            PrintLine(iDatei, purcolz.Name)
        Next l

        FileClose(iDatei)

ExitSub:
        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        Else
            purErrCol.Name = "Fehler beim Schreiben des Protokolls"
        End If
        WriteProtokoll = purErrCol
    End Function

    ''' <summary>
    ''' Interpolates each new point in turn. AnzNP and iSP tell the interpolator the total and the
    ''' current index. A warning or error for one point is collected and the loop goes on, so every
    ''' point receives a value.
    ''' </summary>
    Private Function InterpolationNP() As clsErrCol

        '**********************************************************
        ' Interpoliert alle Neupunkte
        ' gibt eine Fehler- bzw Warnmeldung wenn der Punkt nicht interpoliert werden kann
        ' (Punkt außerhalb des Polygons z.B.)
        Dim NPIdx As Integer
        Dim pds As ClsELNOLIOPunkt
        Dim currErrCol As clsErrCol
        Dim retErrCol As New clsErrCol(0)
        Dim Schwere As Double = 0

        mInterpol.AnzNP = mLNP.Count
        For NPIdx = 0 To mLNP.Count - 1
            pds = mLNP.GetByIndex(NPIdx)
            mInterpol.iSP = NPIdx
            currErrCol = mInterpol.Konvert(pds.YM, pds.XM, Schwere)

            If Not currErrCol Is Nothing Then
                Dim sErrOrWarn As String
                If currErrCol.ErrCode = 0 Then
                    sErrOrWarn = "Warnung "
                Else
                    sErrOrWarn = "Fehler "
                End If
                currErrCol.Name = sErrOrWarn & " bei der Konvertierung des Punktes " & pds.PKZ
                retErrCol.Add(currErrCol)
            End If
            pds.Ano = Schwere
            ' Gravity is anomaly plus normal gravity. For example, an anomaly of 12.3 with normal
            ' gravity of 981000.0 gives 981012.3 mgal, formatted with mStrFormatNPMGal.
            pds.SetNPMGal(pds.Ano + pds.NormalSchwere, mStrFormatNPMGal)
        Next NPIdx

        ' The list is flagged as having gravity even when some points reported errors.
        mLNP.IsSchwere = True
        If retErrCol.Count = 0 Then
            retErrCol = Nothing
        ElseIf retErrCol.ErrCode = 0 Then
            retErrCol.Name = "Warnung bei Interpolation der Neupunkte"
        Else
            retErrCol.Name = "Fehler bei Interpolation der Neupunkte"
        End If
        Return retErrCol

    End Function

    ''' <summary>
    ''' Defaults for a new project: name "unbenannt", Ordnung 7, Schwerestatus 130 and Genau "8".
    ''' The grid spacing is 1000 and the iso interval 1. The mode is 2, labelled Natural Neighbour
    ''' in the protocol.
    ''' </summary>
    Public Sub New()
        mPrjName = "unbenannt"
        mChanged = False
        mOrdnung = 7
        mSchwerestatus = 130
        mGenau = "8"
        mArchivJahr = ""
        mArchivAktNr = ""
        mFileIn = mPrjName & ".psi"
        mFileKoeff = mPrjName & ".koeff"
        mFileOut = mPrjName & ".npsi"
        mFileProtokoll = mPrjName & ".spr"
        mFileAFIS = mPrjName & ".sbr"
        mFileLINIV = ""

        mFileProjekt = mPrjName & ".ini"
        mDIsoHoeli = 1.0
        mDIsoGili = 1000.0
        mIsoSchwellwert = 0
        mArtInterpol = MODELL_SHOCH2
        mModell = 0
        mIso = Nothing
    End Sub
    ''' <summary>
    ''' Builds the three-line page header. The project name is centred in a 30-column slot from
    ''' column 33. For example, "unbenannt" (9 characters) gives CInt(33 + 10.5), which is 44.
    ''' </summary>
    Private Function MakeProtKopf() As clsErrCol
        Dim purProtErr As New clsErrCol
        Dim sKopfZeile As String
        Dim sDatum As String
        Dim iMP, MPLen As Integer

        purProtErr.AddString((New String("-", PROT_ZL)))
        'Zeile 1
        sKopfZeile = New String(" ", PROT_ZL)
        Mid(sKopfZeile, 1) = "Schwereinterpolation (ELNOLIO) "
        MPLen = Len(mPrjName)
        iMP = 33
        If MPLen < FF_POS_ORDNUNG Then iMP = CInt(iMP + (FF_POS_ORDNUNG - MPLen) / 2)
        Mid(sKopfZeile, iMP, FF_POS_ORDNUNG) = mPrjName
        ' The date is converted to text implicitly with the current culture and placed at column
        ' 65. Mid replacement keeps the line at 80 characters, so only 16 characters of it fit.
        sDatum = mDatumBer
        Mid(sKopfZeile, 65) = sDatum

        purProtErr.AddString((sKopfZeile))
        purProtErr.AddString((New String("-", PROT_ZL)))

        MakeProtKopf = purProtErr
    End Function

    ''' <summary>
    ''' Status chooses the continuation title, and bShowEastNorth chooses the coordinate labels.
    ''' Outside mode 3 the title carries "2. ", because the support-point table comes first as part
    ''' 1.
    ''' </summary>
    Private Function MakeProtKopfMultiNP(ByVal Status As Boolean, ByVal bShowEastNorth As Boolean, ByVal Modus As Integer) As clsErrCol
        Dim purErrCol As New clsErrCol
        Dim purProtAllgKopf As clsErrCol
        Dim StpTitle As String = "nicht unterstützt"
        Dim nrStg As String = ""

        ' This entry carries a trailing carriage return in addition to the line ending
        ' WriteProtokoll adds.
        purErrCol.AddString("" & vbCr)
        purProtAllgKopf = MakeProtKopf()
        purErrCol.AddCol((purProtAllgKopf))
        purErrCol.AddString("")
        Select Case Modus
            Case 1
                StpTitle = "Multiquadratisch"
            Case 3
                StpTitle = "Multiquadratisch mit Koeffizienten"
            Case 2
                StpTitle = "Natural Neighbour"
        End Select
        purErrCol.AddString(("Interpolation: " & StpTitle))
        purErrCol.AddString("")
        If Modus <> 3 Then nrStg = "2. "
        If Not Status Then
            purErrCol.AddString(nrStg & "Auflistung der Punkte mit neu ermittelten Schwerewerten")
        Else
            purErrCol.AddString(nrStg & "Auflistung der Punkte mit neu ermittelten Schwerewerten  (Fortsezung)")
        End If

        purErrCol.AddString("-------------------------------------------------------------------------------")
        If bShowEastNorth Then
            purErrCol.AddString(("Punktkenn-   Höhe     East     North    ermittelter  Schwere-      Anomalie    "))
        Else
            purErrCol.AddString(("Punktkenn-   Höhe     Rechts   Hoch     ermittelter  Schwere-      Anomalie    "))
        End If
        purErrCol.AddString(("zeichen                                 Schwerewert  modell-   multiquadratisch"))
        purErrCol.AddString(("                                                     wert        interpoliert  "))
        purErrCol.AddString(("               m        m       m         mgal         mgal          mgal      "))
        purErrCol.AddString("-------------------------------------------------------------------------------")

        Return purErrCol
    End Function

    ''' <summary>
    ''' Header for the support-point table, which is always numbered "1.". It shows measured
    ''' gravity, model value and their difference.
    ''' </summary>
    Private Function MakeProtKopfMultiSP(ByVal Status As Boolean, ByVal bShowEastNorth As Boolean, ByVal Modus As Integer) As clsErrCol
        Dim purErrCol As New clsErrCol
        Dim purProtAllgKopf As clsErrCol
        purErrCol.AddString("" & vbCr)
        purProtAllgKopf = MakeProtKopf()
        purErrCol.AddCol((purProtAllgKopf))
        purErrCol.AddString("")
        If Modus = MODELL_S Then
            purErrCol.AddString("Interpolation: multiquadratisch")
        ElseIf Modus = 2 Then
            purErrCol.AddString("Interpolation: Natural Neighbour")
        ElseIf Modus = 3 Then
            purErrCol.AddString("Interpolation: multiquadratisch auf Basis von Koeffizienten")
        Else
            purErrCol.AddString("Interpolation: nicht unterstützt")
        End If
        purErrCol.AddString("")
        If Not Status Then
            purErrCol.AddString("1. Auflistung aller Stützpunkte")
        Else
            purErrCol.AddString("1. Auflistung aller Stützpunkte  (Fortsetzung)")
        End If
        purErrCol.AddString("------------------------------------------------------------------------")
        If bShowEastNorth Then
            purErrCol.AddString(("Punktkenn-   Höhe     East     North    Schwere     Modell-     Anomalie"))
        Else
            purErrCol.AddString(("Punktkenn-   Höhe     Rechts   Hoch     Schwere     Modell-     Anomalie"))

        End If
        purErrCol.AddString(("zeichen                                   (g)        wert        (g-y)  "))
        purErrCol.AddString(("                                                     (y)                "))
        purErrCol.AddString(("               m        m       m         mgal       mgal         mgal "))
        purErrCol.AddString("------------------------------------------------------------------------")
        Return purErrCol
    End Function

    ''' <summary>
    ''' Compares with late-bound &lt;&gt;, so the two values may be of any type the runtime can
    ''' compare.
    ''' </summary>
    Private Sub SetChanged(ByVal obj1 As Object, ByVal obj2 As Object)
        If obj1 <> obj2 Then mChanged = True
    End Sub

    ''' <summary>
    ''' Writes the new gravity values back into a LINIV file. It runs only straight after a
    ''' successful run, and only when the file's reference systems match those of the new points.
    ''' Any message at all is titled as an error for that file.
    ''' </summary>
    Public Function AktLINIVPktDatei(ByVal FileLINIV As String) As clsErrCol
        Dim LINIVPktDaten As New clsLINIVPunktdaten
        Dim purErrCol As clsErrCol
        Dim currErrCol As clsErrCol
        Dim retErrCol As New clsErrCol

        ' Runtime errors jump to fehler, which adds "Allgemeiner Fehler" and then falls through
        ' into the normal exit.
        On Error GoTo fehler
        If Not mbOK Then
            retErrCol.AddString("Keine Interpolationsergebnisse vorhanden")
            retErrCol.AddString("Aktualisierung einer LINIV-Datei nur unmittelbar nach der Interpolation möglich")
            GoTo FehlerExit
        End If


        If FileLINIV = "" Then
            retErrCol.AddString("LINIV-Dateiname fehlt")
            GoTo FehlerExit
        End If

        LINIVPktDaten.ReadBlock = True ' Einlesen nur bis "#00"
        currErrCol = LINIVPktDaten.ReadFromFile(FileLINIV)
        If Not currErrCol Is Nothing Then
            currErrCol.Name = "Datei konnte nicht geladen werden"
            retErrCol.Add(currErrCol)
            GoTo FehlerExit
        End If

        ' All three system mismatches are collected before the method gives up, so the user sees
        ' every difference at once.
        If LINIVPktDaten.SystemLage <> mLNP.SystemLage Then
            retErrCol.AddString("Lagesystem bei Neupunkten (" & mLNP.SystemLage & ") und LINIV-Datei (" & LINIVPktDaten.SystemLage & ") nicht identisch")
        End If
        If LINIVPktDaten.SystemHoehe <> mLNP.SystemHoehe Then
            retErrCol.AddString("Höhensystem bei Neupunkten (" & mLNP.SystemHoehe & ") und LINIV-Datei (" & LINIVPktDaten.SystemHoehe & ") nicht identisch")
        End If
        If LINIVPktDaten.SystemSchwere <> mLNP.SystemSchwere Then
            retErrCol.AddString("Schweresystem bei Neupunkten (" & mLNP.SystemSchwere & ") und LINIV-Datei (" & LINIVPktDaten.SystemSchwere & ") nicht identisch")
        End If
        If retErrCol.Count > 0 Then 'Bestimmung schon fehlerhaft
            GoTo FehlerExit

        End If


        If LINIVPktDaten.AktDaten(mLNP) < 0 Then
            retErrCol.AddString("Fehler beim Aktualisieren der Daten")
            GoTo FehlerExit
        End If

        purErrCol = LINIVPktDaten.SaveBlockFile()
        If Not purErrCol Is Nothing Then
            retErrCol.Add(purErrCol)
            GoTo FehlerExit
        End If

        ' The success path jumps over the handler label, so "Allgemeiner Fehler" is added only
        ' after a runtime error.
        GoTo FehlerExit
fehler:
        retErrCol.AddString("Allgemeiner Fehler")
FehlerExit:
        If retErrCol.Count = 0 Then
            retErrCol = Nothing
        Else
            retErrCol.Name = "Fehler bei der Aktualisierung der LINIV-Datei " & FileLINIV
        End If
        Return retErrCol
    End Function

    ''' <summary>
    ''' Writes the continuation file: a four-line header and then one fixed 80-character record per
    ''' qualifying new point. The run must have succeeded, there must be new points, and both
    ''' archive parts and a file name must be present.
    ''' </summary>
    Public Function MakeFortfuehrung(ByVal FileFF As String) As clsErrCol
        Dim iCount1 As Long
        Dim iDatei As Integer, j As Long
        Dim Str1 As String
        Dim pds As ClsELNOLIOPunkt
        Dim purErrCol As New clsErrCol


        If Not mbOK Then
            purErrCol.AddString("Keine Interpolationsergebnisse vorhanden")
            purErrCol.AddString("Erstellung einer Fortführungsdatei nur unmittelbar nach der Interpolation möglich")
            GoTo fehler
        End If

        If mLNP.Count = 0 Then
            purErrCol.AddString("Keine zu interpolierenden Punkte vorhanden")
            GoTo fehler
        End If


        ' Both the year and the file number must be filled in, because MakeFFString writes them
        ' into the archive field.
        If mArchivJahr = "" Or mArchivAktNr = "" Then
            purErrCol.AddString("Keine oder unvollständige Archiv-Nr")
            GoTo fehler
        End If

        If FileFF = "" Then
            purErrCol.AddString("Name der Fortführungsdatei fehlt")
            GoTo fehler
        End If


        Try
            iDatei = FreeFile()
            FileOpen(iDatei, FileFF, OpenMode.Output, OpenAccess.Write)
        Catch
            purErrCol.AddString("Fehler beim Öffnen der Fortführungsdatei " & FileFF)
            GoTo fehler
        End Try

        PrintLine(iDatei, "************* DATEI ZUR FORTF. D. Schwere - NACHWEISES  *****")
        ' The header combines the archive number, the work name and the calculation time,
        ' formatted with the current culture's short date and time.
        Str1 = "*" & mArchivJahr & "/" & mArchivAktNr & " " & mArbeitsname & " Schwere-Interpolation vom " & mDatumBer.ToShortDateString & " um " & mDatumBer.ToShortTimeString & " Uhr"
        PrintLine(iDatei, Str1)
        PrintLine(iDatei, "* PKZ      Schwere Archiv-Nr O BerDatum SST SGA BEMERKUNG")
        PrintLine(iDatei, "*-------------------------------------------------------------------------------")

        For iCount1 = 0 To mLNP.Count - 1
            pds = mLNP.GetByIndex(iCount1)
            ' Only point status 0, 1, 2, 6, 7 and 8 is written. Every other point adds a message,
            ' so the method returns non-Nothing even though the file is complete.
            If pds.PST = "0" Or pds.PST = "1" Or pds.PST = "2" Or
            pds.PST = "6" Or pds.PST = "7" Or pds.PST = "8" Then
                Str1 = MakeFFString(pds)
                PrintLine(iDatei, (Str1))
                j = j + 1
            Else
                purErrCol.AddString("Punkt " & pds.PKZ & " nicht für Übernahme geeignet, da Punktstatus ungleich 0,1,2,6,7,8")

            End If
        Next iCount1

        FileClose(iDatei)
fehler:
        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        End If
        MakeFortfuehrung = purErrCol
    End Function

    ''' <summary>
    ''' Builds the fixed record. PKZ is at 1–10, gravity at 12–20 as a whole number, archive at
    ''' 22–28, Ordnung at 30, date at 32–39 as yyyymmdd, status at 41–43, SGA at 45 and the remark
    ''' at 47–60. Mid with a length cuts off longer values, and shorter ones leave blanks.
    ''' </summary>
    Private Function MakeFFString(ByVal pds As ClsELNOLIOPunkt) As String

        On Error GoTo fehler
        MakeFFString = New String(" ", FFSATZLAENGE)
        Mid(MakeFFString, FF_POS_PKZ, FF_LAENGE_PKZ) = pds.PKZ 'PKZ
        Mid(MakeFFString, FF_POS_SCHWERE, FF_LAENGE_SCHWERE) = Format2(pds.SchwereMilliGal, "#####0")
        Dim purArchivStr As String
        purArchivStr = New String(" ", FF_LAENGE_ARCHIVNR)

        ' The archive field holds four characters of the year, a slash, then two characters of the
        ' file number. A one-character file number leaves column 7 blank.
        Mid(purArchivStr, 1, 4) = mArchivJahr
        Mid(purArchivStr, 5, 1) = "/"
        Mid(purArchivStr, 6, 2) = mArchivAktNr

        Mid(MakeFFString, FF_POS_ARCHIVNR, FF_LAENGE_ARCHIVNR) = purArchivStr
        Mid(MakeFFString, FF_POS_ORDNUNG, FF_LAENGE_ORDNUNG) = CStr(mOrdnung)
        Mid(MakeFFString, FF_POS_DATUMBER, FF_LAENGE_DATUMBER) = _
        Format2(mDatumBer.Year, "0000") & Format2(mDatumBer.Month, "00") & Format2(mDatumBer.Day, "00")
        Mid(MakeFFString, FF_POS_SST, FF_LAENGE_SST) = CStr(mSchwerestatus)
        Mid(MakeFFString, FF_POS_SGA, FF_LAENGE_SGA) = mGenau
        Mid(MakeFFString, FF_POS_BEM, FF_LAENGE_BEM) = "INTERPOL.WERT"

        Exit Function
' On any runtime error the result is "", and the caller writes that as an empty line.
fehler:
        MakeFFString = ""
    End Function

    ''' <summary>
    ''' Lists every new point that the boundary polygon rejects, using code 0 so that callers see
    ''' warnings only. Reading UmringGrenze builds the polygon from the support points the first
    ''' time, when none has been set.
    ''' </summary>
    Private Function CheckNPInPolygon() As clsErrCol
        Dim nPunkt As NivDatenLib.clsLINIVPunkt
        Dim X, Y As Double
        Dim ExSP As String
        Dim purErrCol As New clsErrCol

        'alle zu interpolierenden Punkte testen
        Dim i As Integer
        For i = 0 To mLNP.Count - 1
            nPunkt = mLNP.GetByIndex(i)
            Y = nPunkt.YM
            X = nPunkt.XM
            'Test auf Existens des Neupunktes im Polygon gescheitert
            ExSP = UmringGrenze.IsExSP(Y, X)
            If ExSP <> "" Then
                purErrCol.AddString(("Punkt " & nPunkt.PKZ & ExSP), 0)
            End If
        Next
        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        End If
        CheckNPInPolygon = purErrCol
    End Function

    ''' <summary>
    ''' Returns the sum of the change flags. Without a separate support file, only the input file is
    ''' checked, giving 4. With one, the support file gives 1 and the input file gives 2, so both
    ''' together give 3. A missing input file adds no flag.
    ''' </summary>
    Public Function IsFilesChanged() As Integer
        IsFilesChanged = 0
        If mFileSP = "" Then
            If mFileIn <> "" Then
                If File.Exists(mFileIn) Then
                    If File.GetLastWriteTime(mFileIn) <> mLastWriteNP Then
                        IsFilesChanged = IsFilesChanged + FILECHG_SPNP
                    End If
                End If
            End If

        Else
            ' The support file's time is read without an existence check.
            If File.GetLastWriteTime(mFileSP) <> mLastWriteSP Then
                IsFilesChanged = IsFilesChanged + FILECHG_SP
            End If
            If mFileIn <> "" Then
                If File.Exists(FileIn) Then
                    If File.GetLastWriteTime(mFileIn) <> mLastWriteNP Then
                        IsFilesChanged = IsFilesChanged + FILECHG_NP
                    End If
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Builds a terrain grid from all input points, using a separate interpolator in mode 2 so
    ''' mInterpol is untouched. The points' heights are interpolated onto an iso grid with DIsoGili
    ''' spacing, and rGelaende is filled from that grid.
    ''' </summary>
    Public Function MakeGelaendemodell(ByVal rGelaende As clsGelaendepunkte) As clsErrCol
        Dim pInterpol As New clsInterpol
        Dim currErrCol As clsErrCol
        Dim purRetErrCol As New clsErrCol

        currErrCol = pInterpol.IniInterFirst(MODELL_SHOCH2, mLPunkte.Count)
        If Not currErrCol Is Nothing Then
            purRetErrCol.Add(currErrCol)
            GoTo ExitFun
        End If
        Dim i As Integer
        Dim pds As ClsELNOLIOPunkt
        For i = 0 To mLPunkte.Count - 1
            pds = mLPunkte.GetByIndex(i)
            ' Height HM is the interpolated value here, not the gravity anomaly.
            currErrCol = pInterpol.AddSP(pds.YM, pds.XM, pds.HM, pds.Koeff)
            If Not currErrCol Is Nothing Then
                currErrCol.Name = "Fehler beim Hinzufügen des Punktes " & pds.PKZ & " zum Interpolationsobjekt"
                purRetErrCol.Add(currErrCol)
            End If
        Next
        ' Setup is completed even after AddSP failures; those failures stay in the result and name
        ' it an error.
        currErrCol = pInterpol.IniInterSec()
        If Not currErrCol Is Nothing Then
            purRetErrCol.Add(currErrCol)
            GoTo ExitFun
        End If

        Dim pIso As New clsIso3
        pIso.Interpol = pInterpol
        ' DIsoGili returns the loaded iso object's spacing when there is one, otherwise the
        ' project value.
        currErrCol = pIso.IniGitter(DIsoGili)
        If Not currErrCol Is Nothing Then
            purRetErrCol.Add(currErrCol)
            GoTo ExitFun
        End If
        rGelaende.IniFromIsoGitter(pIso.Gitter)
ExitFun:
        If purRetErrCol.Count = 0 Then
            purRetErrCol = Nothing
        Else
            purRetErrCol.Name = "Fehler bei der Erstellung des Geländemodells"
        End If
        MakeGelaendemodell = purRetErrCol
    End Function

    ''' <summary>
    ''' Same as MakeGelaendemodell for the given list; every item must be a ClsELNOLIOPunkt.
    ''' </summary>
    Public Function MakeGelaendemodellByArrayList(ByVal rGelaende As clsGelaendepunkte, ByVal rPunkte As ArrayList) As clsErrCol
        Dim pInterpol As New clsInterpol
        Dim currErrCol As clsErrCol
        Dim purRetErrCol As New clsErrCol

        currErrCol = pInterpol.IniInterFirst(MODELL_SHOCH2, rPunkte.Count)
        If Not currErrCol Is Nothing Then
            purRetErrCol.Add(currErrCol)
            GoTo ExitFun
        End If
        Dim i As Integer
        Dim pds As ClsELNOLIOPunkt
        For i = 0 To rPunkte.Count - 1
            pds = rPunkte.Item(i)
            ' As in MakeGelaendemodell, heights are interpolated, so every item needs usable YM,
            ' XM and HM values.
            currErrCol = pInterpol.AddSP(pds.YM, pds.XM, pds.HM, pds.Koeff)
            If Not currErrCol Is Nothing Then
                currErrCol.Name = "Fehler beim Hinzufügen des Punktes " & pds.PKZ & " zum Interpolationsobjekt"
                purRetErrCol.Add(currErrCol)
            End If
        Next
        currErrCol = pInterpol.IniInterSec()
        If Not currErrCol Is Nothing Then
            purRetErrCol.Add(currErrCol)
            GoTo ExitFun
        End If

        Dim pIso As New clsIso3
        pIso.Interpol = pInterpol
        currErrCol = pIso.IniGitter(DIsoGili)
        If Not currErrCol Is Nothing Then
            purRetErrCol.Add(currErrCol)
            GoTo ExitFun
        End If
        rGelaende.IniFromIsoGitter(pIso.Gitter)
ExitFun:
        If purRetErrCol.Count = 0 Then
            purRetErrCol = Nothing
        Else
            purRetErrCol.Name = "Fehler bei der Erstellung des Geländemodells"
        End If
        MakeGelaendemodellByArrayList = purRetErrCol
    End Function

    ''' <summary>
    ''' Widens the caller's extent to cover both lists. When there are no support points, the values
    ''' passed in act as the starting extent for the new-point comparison.
    ''' </summary>
    Public Sub GetMinMaxYX(ByRef minY As Double, ByRef minX As Double, ByRef maxY As Double, ByRef maxX As Double)
        If mLSP.Count > 0 Then
            'LINIV-Punktliste - mDoc.Punkte ist nicht sortiert
            mLSP.GetMinMaxYX(minY, minX, maxY, maxX)
        End If
        Dim minYNP As Double
        Dim minXNP As Double
        Dim maxYNP As Double
        Dim maxXNP As Double
        If mLNP.Count > 0 Then
            'LINIV-Punktliste - mDoc.Punkte ist nicht sortiert
            mLNP.GetMinMaxYX(minYNP, minXNP, maxYNP, maxXNP)
            If minYNP < minY Then minY = minYNP
            If minXNP < minX Then minX = minXNP
            If maxYNP > maxY Then maxY = maxYNP
            If maxXNP > maxX Then maxX = maxXNP
        End If
    End Sub

    ''' <summary>
    ''' Checks the interpolation mode. Mode 0 is switched to 1 with a warning. Any other value
    ''' outside 1, 2 and 3 adds a message with no explicit code and is left as it is.
    ''' </summary>
    Public Function CheckData() As clsErrCol
        Dim purErrCol As New clsErrCol
        If mArtInterpol <> MODELL_S And mArtInterpol <> 3 And mArtInterpol <> 2 Then
            If mArtInterpol = 0 Then
                purErrCol.AddString("Distanzabhängige Interpolation wird nicht mehr unterstützt. Es wird die multiquadratische Interpolation verwendet", 0)
                mArtInterpol = MODELL_S

            Else
                purErrCol.AddString("Kennung für Art der Interpolation unbekannt: " & mArtInterpol)
            End If
        End If

        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        End If
        CheckData = purErrCol
    End Function

    ''' <summary>
    ''' Loads the files for this instance itself.
    ''' </summary>
    Public Function OpenFiles() As clsErrCol
        Return OpenFiles(Me)
    End Function

    ''' <summary>
    ''' Loads and prepares everything the run needs for rPrj. It reads the points, swaps in
    ''' coefficient-file support points in mode 3, validates the lists, optionally loads the iso
    ''' file and then fixes the boundary polygon. Only errors with ErrCode -1 from reading, and
    ''' explicit jumps, stop the sequence early.
    ''' </summary>
    Public Function OpenFiles(ByVal rPrj As ClsELNOLIODoc) As clsErrCol
        Dim MinY As Double
        Dim MinX As Double
        Dim MaxY As Double
        Dim MaxX As Double
        Dim purErrCol, currErrCol As clsErrCol
        purErrCol = New clsErrCol(0)
        ' With no input file name, reading is skipped and the existing lists are kept.
        If rPrj.FileIn <> "" Then
            currErrCol = rPrj.LiesPunkte()
            If Not currErrCol Is Nothing Then
                purErrCol.Add(currErrCol)
                If purErrCol.ErrCode = -1 Then GoTo Fehler
            End If
        End If

        ' In mode 3 the support points come from the coefficient file named in the global options
        ' and replace whatever LiesPunkte placed in SPunkte.
        If rPrj.ArtInt = 3 Then
            Dim icount As Integer
            If rPrj.SPunkte.Count > 0 Then
                icount = rPrj.SPunkte.Count
            End If
            rPrj.SPunkte.Clear()
            Dim oSpunkte As New clsELNOLIOPunkte
            oSpunkte.IsSP = True

            oSpunkte.IsSchwere = False
            ' The imported list gets fixed reference systems. New points from the input file must
            ' use the same ones, or DoForInterpolAfterReadPunkte reports a mismatch.
            oSpunkte.SystemLage = "ETRS89"
            oSpunkte.SystemHoehe = "DHHN92"
            oSpunkte.SystemSchwere = "DHSN96"
            currErrCol = oSpunkte.ImportKoeffFile(gOptPrg.FileSP)
            If Not currErrCol Is Nothing Then
                purErrCol.Add(currErrCol)
                GoTo Fehler
            End If
            rPrj.SPunkte = oSpunkte

        End If


        currErrCol = rPrj.DoForInterpolAfterReadPunkte()
        If Not currErrCol Is Nothing Then
            purErrCol.AddCol(currErrCol)
            GoTo Fehler
        End If
        ' An iso file that is named but missing stops loading. When it exists, the interpolator is
        ' built here, and StartBerechnung later reuses it.
        If rPrj.FileIso <> "" Then
            If Not File.Exists(rPrj.FileIso) Then
                purErrCol.AddString("Isoliniendatei " & rPrj.FileIso & " nicht gefunden")
                GoTo Fehler
            End If
            currErrCol = rPrj.IniInterpolBySP()
            If Not currErrCol Is Nothing Then
                purErrCol.Add(currErrCol)
                GoTo Fehler
            End If
            Dim pIso As New clsIso3
            ' The iso object is given the interpolator's extent as its expected size before it
            ' reads the file.
            rPrj.Interpol.GetMinMax(MinY, MinX, MaxY, MaxX)
            pIso.Interpol = rPrj.Interpol

            pIso.SetAusmasseSoll(MinY, MinX, MaxY, MaxX)
            currErrCol = pIso.ReadFromFile(rPrj.FileIso)
            If Not currErrCol Is Nothing Then
                ' A read failure is downgraded to a warning, and the iso data is dropped instead
                ' of stopping the load.
                currErrCol.ErrCode = 0
                purErrCol.Add(currErrCol)
                pIso = Nothing
            End If
            If Not pIso Is Nothing Then

                Dim myFileinfo As Date
                Dim sFileIt As String = rPrj.FileIn
                ' The date is taken from this instance's mode: the coefficient file in mode 3, the
                ' input file otherwise.
                If mArtInterpol = 3 Then sFileIt = gOptPrg.FileSP
                myFileinfo = File.GetLastWriteTime(sFileIt)

                ' Only the calendar date is compared. An iso file whose reference date differs
                ' from the support data's last-write date is rejected as an error.
                If myFileinfo.Date <> pIso.DatumBezug Then
                    purErrCol.AddString("Bezugsdatum " & pIso.DatumBezug.ToShortDateString & " der Iso-Datei stimmt nicht mit dem Änderungsdatum " & myFileinfo.ToShortDateString & " der Stützpunktdatei überein", -1)
                    GoTo Fehler
                Else
                    rPrj.Iso = pIso
                End If
            End If

        End If


        ' A boundary from file is requested but has no name: the flag is turned off with a
        ' warning, and the support-point hull is used below.
        If rPrj.IsUmringGrenze Then
            If rPrj.FileGrenze = "" Then
                rPrj.IsUmringGrenze = False
                purErrCol.AddString("Dateiname für Umring nicht angegeben, es wird die Arbeitsgebietsgrenze als Umring verwendet", 0)
            Else
                Dim oYXKgz As New clsYXKoordinaten
                currErrCol = oYXKgz.ReadFromFileOri(rPrj.FileGrenze)
                If Not currErrCol Is Nothing Then
                    purErrCol.Add(currErrCol)
                    GoTo Fehler
                End If
                Dim oUmring As New clsUmring()
                oUmring.IniByUmringPunkte(oYXKgz)

                rPrj.UmringGrenze = oUmring
            End If
        End If
        ' The hull is computed from the support points using the minimum angle from the global
        ' options. It replaces the boundary polygon only when no boundary file is in use.
        currErrCol = rPrj.SPunkte.MakeUmring(True, gOptPrg.MinAuWi)
        If Not currErrCol Is Nothing Then
            currErrCol.Name = "Fehler bei Ermittlung der Umringpunkte"

            purErrCol.Add(currErrCol)
        Else
            If Not rPrj.IsUmringGrenze Then
                rPrj.UmringGrenze.IniByUmringPunkte(rPrj.SPunkte.Umring)
            End If
        End If

' Nothing means a clean load. ErrCode 0 is titled as a warning, anything else as an error.
Fehler:
        If purErrCol.Count = 0 Then
            purErrCol = Nothing
        ElseIf purErrCol.ErrCode = 0 Then
            purErrCol.Name = "Warnung beim Lesen der Dateien"
        Else
            purErrCol.Name = "Fehler beim Lesen der Dateien"
        End If
        OpenFiles = purErrCol
    End Function

End Class
