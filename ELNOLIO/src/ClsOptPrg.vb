' Holds the program's settings in memory, reads them from the INI file at Ini.Dateipfad and writes
' part of them back, tracking whether anything changed in between. LoadOptions fills the private
' fields key by key, using each field's current value as the fallback. It then builds the two
' value scales, their colour lists and the WMS layer list, and returns Nothing on success or an
' error collection. Property setters compare old and new values through SetChanged and raise the
' shared mChanged flag. PChanged exposes that flag, and LoadOptions and SaveOptions reset it.
Option Strict Off
Option Explicit On

Imports PelroRix
Imports IsoLib
Public Class ClsOptPrg
    Public ReadOnly Property ViewsGrafik() As Long
        Get
            ViewsGrafik = mViewsGrafik
        End Get
    End Property
    Public ReadOnly Property ViewsIso() As Integer
        Get
            ViewsIso = mViewsIso
        End Get
    End Property
    ''' <summary>
    ''' Like the other read/write settings, the setter calls SetChanged with the old value before
    ''' storing the new one, so mChanged is raised only when the value differs; it stays -1 until
    ''' the INI supplies AbstandGitterlinien.
    ''' </summary>
    Property DIsoGili() As Double
        Get
            DIsoGili = mDIsoGili
        End Get
        Set(value As Double)
            SetChanged(mDIsoGili, value)
            mDIsoGili = value
        End Set
    End Property
    Property DIsoHoeli() As Double
        Get
            DIsoHoeli = mDIsoHoeli
        End Get
        Set(value As Double)
            SetChanged(mDIsoHoeli, value)
            mDIsoHoeli = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as text, not a number; LoadOptions replaces it only when the INI value for
    ''' AbstufungIsoflaechen passes IsNumeric, otherwise the previous text (initially 3 formatted by
    ''' the current culture) stays.
    ''' </summary>
    ReadOnly Property DIsoFlaeche() As String
        Get
            Return mDIsoFlaeche
        End Get
    End Property
    ReadOnly Property Schwellwert() As Double
        Get
            Schwellwert = mSchwellwert
        End Get
    End Property
    ''' <summary>
    ''' Keyed by each layer's MassZahl, so enumeration runs in ascending MassZahl order.
    ''' </summary>
    ReadOnly Property WMSLayers() As SortedList
        Get
            Return mWMSLayers
        End Get
    End Property
    ReadOnly Property StrFormatNPMGal() As String
        Get
            StrFormatNPMGal = mStrFormatNPMGal
        End Get
    End Property
    ''' <summary>
    ''' Persisted under the key QuelleUmring as "1" or "0"; on load only the exact text "1" turns it
    ''' on.
    ''' </summary>
    Property IsUmringGrenze() As Boolean
        Get
            Return mIsUmringGrenze
        End Get
        Set(Value As Boolean)
            SetChanged(mIsUmringGrenze, Value)
            mIsUmringGrenze = Value
        End Set
    End Property
    Property FileEditor() As String
        Get
            FileEditor = mFileEditor
        End Get
        Set(Value As String)
            SetChanged(mFileEditor, Value)
            mFileEditor = Value
        End Set
    End Property
    ReadOnly Property TransparenzIsoFlaeche() As Integer
        Get
            TransparenzIsoFlaeche = mTransparenzIsoFlaeche
        End Get
    End Property
    Property IsoScala() As PelroRix.clsScala
        Get
            IsoScala = mIsoScala
        End Get
        Set(Value As PelroRix.clsScala)
            ' Scales are compared by reference, so assigning a different instance with identical
            ' ranges still marks the options changed, while editing the current instance in place
            ' does not.
            If Value IsNot mIsoScala Then mChanged = True
            mIsoScala = Value
        End Set
    End Property
    Property ScalaGM() As PelroRix.clsScala
        Get
            Return mScalaGM
        End Get
        Set(value As PelroRix.clsScala)
            If value IsNot mScalaGM Then mChanged = True
            mScalaGM = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing unless an IsoScala was loaded and at least one FarbScala entry followed it.
    ''' </summary>
    ReadOnly Property Colors() As clsIsoColors
        Get
            Colors = mColors
        End Get
    End Property
    ''' <summary>
    ''' Nothing unless a ScalaGM object was created and at least one FarbScalaGM entry was read.
    ''' </summary>
    ReadOnly Property ColorsGM() As ArrayList
        Get
            Return mColorsGM
        End Get
    End Property
    Property MinAuWi() As Double
        Get
            MinAuWi = mMinAuWi
        End Get
        Set(Value As Double)
            SetChanged(mMinAuWi, Value)
            mMinAuWi = Value
        End Set
    End Property
    Property FileGrenze() As String
        Get

            Return mFileGrenze

        End Get
        Set(Value As String)
            SetChanged(mFileGrenze, Value)
            mFileGrenze = Value
        End Set
    End Property
    Property DirDaten() As String
        Get
            Return mDirDaten
        End Get
        Set(value As String)
            SetChanged(mDirDaten, value)
            mDirDaten = value
        End Set
    End Property
    Property Workmodus() As Integer
        Get
            Return mWorkmodus
        End Get
        Set(value As Integer)
            SetChanged(mWorkmodus, value)
            mWorkmodus = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a String field; with Option Strict Off the value is converted to and from text on
    ''' each get and set, and SetChanged compares the stored text against the new Integer.
    ''' </summary>
    Property Genauigkeitsart() As Integer
        Get
            Return mGenauigkeitsart
        End Get
        Set(value As Integer)
            SetChanged(mGenauigkeitsart, value)
            mGenauigkeitsart = value
        End Set
    End Property
    Property Ordnung() As Integer
        Get
            Return mOrdnung
        End Get
        Set(value As Integer)
            SetChanged(mOrdnung, value)
            mOrdnung = value
        End Set
    End Property
    Property Schwerestatus() As Integer
        Get
            Return mSchwerestatus
        End Get
        Set(value As Integer)
            SetChanged(mSchwerestatus, value)
            mSchwerestatus = value
        End Set
    End Property
    Property Hoehenstatus() As Integer
        Get
            Return mHoehenstatus
        End Get
        Set(value As Integer)
            SetChanged(mHoehenstatus, value)
            mHoehenstatus = value
        End Set
    End Property
    Property Interpolationsart() As Integer
        Get
            Return mInterpolationsart
        End Get
        Set(value As Integer)
            SetChanged(mInterpolationsart, value)
            mInterpolationsart = value
        End Set
    End Property

    Property SavePrjClosing() As Boolean
        Get
            Return mSavePrjClosing
        End Get
        Set(value As Boolean)
            SetChanged(mSavePrjClosing, value)
            mSavePrjClosing = value
        End Set
    End Property
    Private mFileSP As String
    Private mFileIso As String
    Private mFileGrenze As String = ""
    Private mFileEditor As String = "notepad.exe"
    Private mDirDaten As String
    ''' <summary>
    ''' LoadOptions fills this from keys 1 to 4 of section RecentFiles, and SaveOptions writes it
    ''' back under the same numbering starting at 1.
    ''' </summary>
    Private mRecentFiles As New PelroRix.ClsRecentFiles(4)
    ''' <summary>
    ''' Raised only by SetChanged and the two scale setters; cleared at the end of LoadOptions'
    ''' normal path and by SaveOptions.
    ''' </summary>
    Private mChanged As Boolean
    ''' <summary>
    ''' Has no setter; only LoadOptions changes it, from the Koeffizienten key, and SaveOptions
    ''' never writes it.
    ''' </summary>
    Private mSPFileWithKoeff As Boolean
    Private mWMSLayers As SortedList = New SortedList
    ''' <summary>
    ''' Default lies inside the 100 to 200 range LoadOptions accepts without complaint.
    ''' </summary>
    Private mMinAuWi As Double = 150.0#
    Private mIsoScala As PelroRix.clsScala = Nothing
    Private mColors As clsIsoColors = Nothing
    Private mScalaGM As PelroRix.clsScala = Nothing
    Private mColorsGM As ArrayList = Nothing
    Private mTransparenzIsoFlaeche As Integer = 255
    Private mStrFormatNPMGal As String = modELNOLIO.STRFORMAT_SCHWERE_NP
    Private mIsUmringGrenze As Boolean = False
    Private mDIsoHoeli As Double = -1.0#
    Private mDIsoGili As Double = -1.0#
    Private mDIsoFlaeche As String = 3.0#.ToString
    Private mSchwellwert As Double = 0.0#
    Private mSuffixFileIN As String = ".psi"
    Private mSuffixFileLINIV As String = ".p"
    Private mViewsGrafik As Long = 1
    Private mViewsIso As Integer = 131072
    Public Property Versionsprüfung As Boolean = True
    Dim mSavePrjClosing As Boolean
    Dim mInterpolationsart As Integer
    Dim mOrdnung As Integer
    Dim mSchwerestatus As Integer
    ''' <summary>
    ''' Declared as String although Genauigkeitsart exposes an Integer; values pass through implicit
    ''' conversion in both directions.
    ''' </summary>
    Dim mGenauigkeitsart As String
    Dim mWorkmodus As Integer
    Dim mHoehenstatus As Integer
    ''' <summary>
    ''' Returns Nothing when every key was read without complaint; otherwise a clsErrCol with
    ''' ErrCode 2 for a missing file (all defaults kept) or -1 for an out-of-range angle or any
    ''' exception. An exception stops reading at that key, so fields read before it hold their new
    ''' values and later ones keep their previous values.
    ''' </summary>
    Public Shadows Function LoadOptions() As clsErrCol
        Dim S As String, sdummy As String
        Dim s1, s2 As String
        Dim size As Long
        Dim Errcol As New clsErrCol
        Dim i As Integer
        Dim P As Double
        Dim tmpItem As PelroRix.ClsScalaItem
        Dim WMSLayer As clsWMSLayer
        Dim arr1 As ArrayList
        Dim arFarbe As ArrayList
        Dim clr As Color

        Try
            ' Builds a buffer of 260 null characters (one plus 259 appended), matching the size
            ' 260 passed to every read; the same buffer is reused and only its first size
            ' characters are taken each time.
            sdummy = vbNullChar
            For i = 1 To 259
                sdummy = String.Concat(sdummy, vbNullChar)
            Next

            ' Without the file nothing is read; the jump to the label returns the two messages
            ' with ErrCode 2 and leaves mChanged untouched.
            If Not System.IO.File.Exists(Ini.Dateipfad) Then
                Errcol.AddString("Initialisierungsdatei " & Ini.Dateipfad & " nicht gefunden")
                Errcol.AddString("Es werden die Grundeinstellungen von SolteRex.NRW verwendet")
                Errcol.ErrCode = 2
                GoTo LoadOptions
            End If

            s1 = Application.ProductName

            ' This one key goes through Ini.Read instead of GetPrivateProfileString, with the text
            ' of True as fallback, and CBool turns the stored text into the flag.
            Versionsprüfung = CBool(Ini.Read(Application.ProductName, "Versionsprüfung", CStr(True), ""))
            s2 = CStr(mWorkmodus)
            ' Each scalar read passes the field's current value as default, so an absent key
            ' yields the same text and the field keeps its value; size is the count of characters
            ' placed in sdummy. A key present but empty gives size 0, and CInt of an empty string
            ' throws into the Catch below.
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Ablauf", s2, sdummy, 260, Ini.Dateipfad)

            mWorkmodus = CInt(Left(sdummy, size))

            s2 = CStr(mInterpolationsart)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Modus", s2, sdummy, 260, Ini.Dateipfad)

            mInterpolationsart = CInt(Left(sdummy, size))

            s2 = CStr(mOrdnung)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Ordnung", s2, sdummy, 260, Ini.Dateipfad)

            mOrdnung = CInt(Left(sdummy, size))

            s2 = CStr(mSchwerestatus)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Status", s2, sdummy, 260, Ini.Dateipfad)

            mSchwerestatus = CInt(Left(sdummy, size))
            s2 = CStr(mHoehenstatus)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Hoehenstatus", s2, sdummy, 260, Ini.Dateipfad)

            mHoehenstatus = CInt(Left(sdummy, size))


            s2 = CStr(mGenauigkeitsart)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Genau", s2, sdummy, 260, Ini.Dateipfad)

            mGenauigkeitsart = CInt(Left(sdummy, size))
            s2 = CStr(mTransparenzIsoFlaeche)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "TransparenzIsoFlaeche", s2, sdummy, 260, Ini.Dateipfad)

            mTransparenzIsoFlaeche = CInt(Left(sdummy, size))

            ' Any stored text other than exactly "0" turns coefficients on, whereas QuelleUmring
            ' further down is on only for exactly "1"; for example the text "yes" enables
            ' Koeffizienten but disables QuelleUmring.
            If mSPFileWithKoeff Then s2 = "1" Else s2 = "0"

            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Koeffizienten", s2, sdummy, 260, Ini.Dateipfad)

            s2 = Left(sdummy, size)
            If s2 = "0" Then mSPFileWithKoeff = False Else mSPFileWithKoeff = True

            s2 = CStr(mStrFormatNPMGal)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "FormatNP", s2, sdummy, 260, Ini.Dateipfad)

            mStrFormatNPMGal = Left(sdummy, size)


            s2 = CStr(mDirDaten)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "DirDaten", s2, sdummy, 260, Ini.Dateipfad)

            mDirDaten = Left(sdummy, size)
            s2 = CStr(mFileSP)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Name Koeff", s2, sdummy, 260, Ini.Dateipfad)

            mFileSP = Left(sdummy, size)
            s2 = CStr(Me.mFileIso)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "FileIso", s2, sdummy, 260, Ini.Dateipfad)

            mFileIso = Left(sdummy, size)
            s2 = CStr(mFileGrenze)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "FileGrenze", s2, sdummy, 260, Ini.Dateipfad)
            mFileGrenze = Left(sdummy, size)

            If mIsUmringGrenze Then s2 = "1" Else s2 = "0"
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "QuelleUmring", s2, sdummy, 260, Ini.Dateipfad)
            s2 = Left(sdummy, size)
            If s2 = "1" Then mIsUmringGrenze = True Else mIsUmringGrenze = False


            s2 = CStr(mSuffixFileIN)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "SuffixFileIn", s2, sdummy, 260, Ini.Dateipfad)

            mSuffixFileIN = Left(sdummy, size)
            s2 = CStr(mSuffixFileLINIV)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "SuffixFileLINIV", s2, sdummy, 260, Ini.Dateipfad)

            mSuffixFileLINIV = Left(sdummy, size)
            s2 = mMinAuWi.ToString
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "MinAuWi", s2, sdummy, 260, Ini.Dateipfad)

            s2 = Left(sdummy, size)
            ' Unlike the integer keys, decimal keys pass through ChangePunktToKomma before CDbl
            ' converts them.
            s2 = PelroRix.modFB712EngTools.ChangePunktToKomma(s2)

            mMinAuWi = CDbl(s2)
            ' An angle outside 100 to 200 is reported but still kept in mMinAuWi and reading
            ' continues; for example 250 is stored and the call returns ErrCode -1.
            If mMinAuWi < 100 Or mMinAuWi > 200 Then
                Errcol.ErrCode = -1
                Errcol.AddString("Ungültiger Aussenwinkel für Umringspolygone")
            End If
            S = mFileEditor
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "Name Editor", S, sdummy, 260, Ini.Dateipfad)
            mFileEditor = Left(sdummy, size)


            s2 = CStr(mDIsoGili)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "AbstandGitterlinien", s2, sdummy, 260, Ini.Dateipfad)
            s2 = Left(sdummy, size)
            s2 = PelroRix.modFB712EngTools.ChangePunktToKomma(s2)
            mDIsoGili = CDbl(s2)

            s2 = CStr(mDIsoHoeli)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "AbstandIsolinien", s2, sdummy, 260, Ini.Dateipfad)
            s2 = Left(sdummy, size)
            s2 = PelroRix.modFB712EngTools.ChangePunktToKomma(s2)
            mDIsoHoeli = CDbl(s2)

            s2 = CStr(mDIsoFlaeche)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "AbstufungIsoflaechen", s2, sdummy, 260, Ini.Dateipfad)
            s2 = Left(sdummy, size)
            s2 = PelroRix.modFB712EngTools.ChangePunktToKomma(s2)
            ' A non-numeric value adds a message without setting ErrCode, so the caller gets a
            ' non-Nothing collection while mDIsoFlaeche keeps its previous text.
            If (IsNumeric(s2)) Then
                mDIsoFlaeche = s2
            Else
                Errcol.AddString("Isoflächenabstufung nicht numerisch")
            End If

            s2 = CStr(mSchwellwert)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "IsoSchwellwert", s2, sdummy, 260, Ini.Dateipfad)
            s2 = Left(sdummy, size)
            s2 = PelroRix.modFB712EngTools.ChangePunktToKomma(s2)
            mSchwellwert = CDbl(s2)


            s2 = CStr(mViewsGrafik)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "ViewsGrafik", s2, sdummy, 260, Ini.Dateipfad)
            mViewsGrafik = CLng(Left(sdummy, size))

            s2 = CStr(mViewsIso)
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, "ViewsIso", s2, sdummy, 260, Ini.Dateipfad)
            mViewsIso = CInt(Left(sdummy, size))

            s1 = "RecentFiles"
            ' Stops at the first absent or empty key, so with keys 1, 3 and 4 only entry 1 is
            ' loaded; entries are added to whatever the Files list already holds.
            For i = 1 To 4
                S = i.ToString
                s2 = ""
                size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
                If size <= 0 Then Exit For
                mRecentFiles.Files.Add(Left(sdummy, CInt(size)))
            Next i
            'IsoScala
            s1 = "IsoScala"
            ' Key 1 gives only the lower bound of the first range; each later key closes the
            ' current range and opens the next. "@" marks an open end, -1E18 at key 1 and +1E18
            ' afterwards. For example 1=@, 2=10, 3=20, 4=@ yields three items: -1E18 to 10, 10 to
            ' 20 and 20 to 1E18.
            i = 1
            S = i.ToString
            s2 = ""
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
            If size > 0 Then
                mIsoScala = New PelroRix.clsScala()
                s2 = Left(sdummy, CInt(size))
                If s2 = "@" Then
                    P = -1.0E+18
                Else
                    P = CDbl(s2)
                End If
                Do
                    i = i + 1
                    S = i.ToString
                    s2 = ""
                    size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
                    If size <= 0 Then Exit Do
                    tmpItem = New PelroRix.ClsScalaItem

                    tmpItem.Startwert = P
                    s2 = Left(sdummy, CInt(size))
                    If s2 = "@" Then
                        P = 1.0E+18
                    Else
                        P = CDbl(s2)
                    End If
                    tmpItem.Endwert = P
                    Me.mIsoScala.Add(tmpItem)
                Loop
                ' BerechneDMittel runs once all items exist; a scale with only key 1 has no items
                ' and is dropped to Nothing, which also skips the colour list below.
                mIsoScala.BerechneDMittel()
                If mIsoScala.Count = 0 Then
                    mIsoScala = Nothing
                End If
            End If
            ' Colours are read only when a scale exists; each FarbScala entry is an "r,g,b" triple
            ' for Color.FromArgb, which then uses full opacity. A component outside 0 to 255 makes
            ' FromArgb throw into the Catch, and the number of colours is not matched against the
            ' number of ranges.
            If Not mIsoScala Is Nothing Then
                mColors = New clsIsoColors()
                s1 = "FarbScala"
                i = 0
                Do
                    i = i + 1
                    S = i.ToString
                    s2 = ""
                    size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
                    If size <= 0 Then Exit Do
                    s2 = Left(sdummy, CInt(size))
                    arr1 = PelroRix.modFB712EngTools.TokensToArrayList2(s2, ",")
                    clr = Color.FromArgb(arr1.Item(0), arr1.Item(1), arr1.Item(2))
                    mColors.Add(clr)
                Loop
                If mColors.Count = 0 Then mColors = Nothing
            End If

            ' Parsed like IsoScala but without BerechneDMittel and without discarding an empty
            ' scale, so a lone key 1 leaves an empty clsScala and FarbScalaGM is still read.
            s1 = "ScalaGM"
            i = 1
            S = i.ToString
            s2 = ""
            size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
            If size > 0 Then
                mScalaGM = New PelroRix.clsScala()
                s2 = Left(sdummy, CInt(size))
                If s2 = "@" Then
                    P = -1.0E+18
                Else
                    P = CDbl(s2)
                End If
                Do
                    i = i + 1
                    S = i.ToString
                    s2 = ""
                    size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
                    If size <= 0 Then Exit Do
                    tmpItem = New PelroRix.ClsScalaItem

                    tmpItem.Startwert = P
                    s2 = Left(sdummy, CInt(size))
                    If s2 = "@" Then
                        P = 1.0E+18
                    Else
                        P = CDbl(s2)
                    End If
                    tmpItem.Endwert = P
                    Me.mScalaGM.Add(tmpItem)
                Loop
            End If

            If Not mScalaGM Is Nothing Then
                mColorsGM = New ArrayList()
                s1 = "FarbScalaGM"
                i = 0
                Do
                    i = i + 1
                    S = i.ToString
                    s2 = ""
                    size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
                    If size <= 0 Then Exit Do
                    s2 = Left(sdummy, CInt(size))
                    arFarbe = PelroRix.modFB712EngTools.TokensToArrayList2(s2, ",")
                    clr = Color.FromArgb(arFarbe.Item(0), arFarbe.Item(1), arFarbe.Item(2))
                    mColorsGM.Add(clr)
                Loop
                If mColorsGM.Count = 0 Then mColorsGM = Nothing
            End If

            ' Each entry reads "MassZahl;MinScaleHint;MaxScaleHint;BasisUrl", both scale hints
            ' passing through ChangePunktToKomma. A repeated MassZahl makes SortedList.Add throw
            ' an ArgumentException, which ends in the Catch with ErrCode -1.
            s1 = "WMSLayer"
            i = 0
            Do
                i = i + 1
                S = i.ToString
                s2 = ""
                size = PelroRix.modFB712EngTools.GetPrivateProfileString(s1, S, s2, sdummy, 260, Ini.Dateipfad)
                If size <= 0 Then Exit Do
                ' The existing list is cleared only once a first entry is found, so an INI without
                ' WMSLayer keys keeps the current layers.
                If i = 1 Then mWMSLayers.Clear()
                arr1 = PelroRix.modFB712EngTools.TokensToArrayList2(Left(sdummy, CInt(size)), ";")
                WMSLayer = New clsWMSLayer
                WMSLayer.MassZahl = CInt(arr1.Item(0))
                WMSLayer.MinScaleHint = CDbl(PelroRix.modFB712EngTools.ChangePunktToKomma(CStr(arr1.Item(1))))
                WMSLayer.MaxScaleHint = CDbl(PelroRix.modFB712EngTools.ChangePunktToKomma(CStr(arr1.Item(2))))
                WMSLayer.BasisUrl = CStr(arr1.Item(3))
                mWMSLayers.Add(WMSLayer.MassZahl, WMSLayer)
            Loop
            ' Reached after all keys, including when the angle was out of range; an exception or a
            ' missing file skips it and leaves mChanged as it was.
            mChanged = False
        Catch ex As Exception
            Errcol.ErrCode = -1
            Errcol.AddString("Allgemeiner Fehler: " & Err.Description)
        End Try

LoadOptions:
        ' An empty collection becomes Nothing, so callers test the result for Nothing rather than
        ' for a zero count.
        If Errcol.Count = 0 Then
            Errcol = Nothing
        Else
            Errcol.Name = "Fehler beim Lesen der Initialisierungsdatei: " & Ini.Dateipfad
        End If
        LoadOptions = Errcol
    End Function
    ReadOnly Property RecentFiles() As PelroRix.ClsRecentFiles
        Get
            RecentFiles = mRecentFiles
        End Get
    End Property

    ReadOnly Property SPFileWithKoeff() As Boolean
        Get
            Return mSPFileWithKoeff
        End Get
    End Property
    Property FileSP() As String
        Get
            FileSP = mFileSP
        End Get
        Set(Value As String)
            SetChanged(mFileSP, Value)
            mFileSP = Value
        End Set
    End Property
    Property FileIso() As String
        Get
            FileIso = mFileIso
        End Get
        Set(Value As String)
            SetChanged(mFileIso, Value)
            mFileIso = Value
        End Set
    End Property
    ''' <summary>
    ''' True after any setter changed a value since the last LoadOptions or SaveOptions; LoadOptions
    ''' itself does not raise it.
    ''' </summary>
    ReadOnly Property PChanged() As Boolean
        Get
            Return mChanged
        End Get
    End Property

    ''' <summary>
    ''' Writes DirDaten, Name Koeff, Ablauf, Modus, Ordnung, Status, Genau, Name Editor, FileGrenze
    ''' and QuelleUmring to the program section, then rewrites RecentFiles; other keys that
    ''' LoadOptions reads, such as MinAuWi, Hoehenstatus, FileIso, the scales and WMSLayer, are left
    ''' in the file as they are.
    ''' </summary>
    Public Shadows Function SaveOptions() As Long
        On Error GoTo SaveOptionsFehler
        Dim s1, s2 As String
        Dim i As Integer
        Dim Lerror As Long
        s1 = Application.ProductName
        '************************Initialisierung****************************
        Ini.Write(Application.ProductName, "Versionsprüfung", Versionsprüfung.ToString, "")
        '**********Pfade/Files********
        s2 = "DirDaten"

        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, mDirDaten, Ini.Dateipfad)
        s2 = "Name Koeff"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, mFileSP, Ini.Dateipfad)
        'Letzte Einstellungen

        s2 = "Ablauf"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, CStr(mWorkmodus), Ini.Dateipfad)
        s2 = "Modus"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, CStr(mInterpolationsart), Ini.Dateipfad)
        s2 = "Ordnung"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, CStr(mOrdnung), Ini.Dateipfad)
        s2 = "Status"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, CStr(mSchwerestatus), Ini.Dateipfad)
        s2 = "Genau"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, CStr(mGenauigkeitsart), Ini.Dateipfad)
        s2 = "Name Editor"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, mFileEditor, Ini.Dateipfad)
        s2 = "FileGrenze"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, mFileGrenze, Ini.Dateipfad)
        If mIsUmringGrenze Then s2 = "1" Else s2 = "0"
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, "QuelleUmring", s2, Ini.Dateipfad)
        '*********RecentFiles**********

        s1 = "RecentFiles"
        ' Key and value are both Nothing; with the Win32 function of this name that removes the
        ' whole section, so entries beyond the current count from an earlier save do not remain
        ' once keys 1 to Count are written again.
        Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, Nothing, Nothing, Ini.Dateipfad)
        If mRecentFiles.Count > 0 Then
            For i = 0 To mRecentFiles.Count - 1
                s2 = CStr(i + 1)
                ' Numbering starts at 1, the same keys LoadOptions reads, so list index 0 is
                ' stored under key "1".
                Lerror = PelroRix.modFB712EngTools.WritePrivateProfileString(s1, s2, mRecentFiles.Files.Item(i), Ini.Dateipfad)
            Next
        End If

        mChanged = False
        ' Lerror is overwritten by every write, so the caller sees only the result of the last
        ' one; any raised error jumps to -1 instead and leaves mChanged set.
        SaveOptions = Lerror
        Exit Function
SaveOptionsFehler:
        SaveOptions = -1
        Exit Function

    End Function
    ''' <summary>
    ''' Both arguments are boxed as Object and, with Option Strict Off, the &lt;&gt; is a late-bound
    ''' value comparison, so storing 150 over 150 leaves the flag alone. It only ever sets the flag;
    ''' clearing it is left to LoadOptions and SaveOptions.
    ''' </summary>
    Private Sub SetChanged(ByVal obj1 As Object, ByVal obj2 As Object)
        If obj1 <> obj2 Then
            mChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Sets the starting values that LoadOptions later passes as fallbacks for absent keys;
    ''' Genauigkeitsart is kept as the text "8" because its field is a String.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mMinAuWi = 150
        mSchwerestatus = 130
        mHoehenstatus = 170
        mGenauigkeitsart = CStr(8)
        mOrdnung = 7
        mInterpolationsart = 1
    End Sub
End Class
