Imports PelroRix

''' <summary>
''' Holds the program options and moves them between the properties and the INI file behind Ini:
''' LoadOptions fills the properties and SaveOptions writes part of them back.
''' </summary>
Public Class ClsOptPrg_neu
    'Optionen
    Public Property Versionsprüfung As Boolean = True
    Public Property ViewsGrafik As Int32
    Public Property ViewsIso As Int32
    Public Property DIsoGili As Double
    Public Property DIsoHoeli As Double
    Public Property DIsoFlaeche As String
    Public Property Schwellwert As Double
    Public Property StrFormatNPMGal As String
    Public Property IsUmringGrenze As Boolean = False
    Public Property FileEditor As String
    Public Property TransparenzIsoFlaeche As Int32
    Public Property IsoScala As clsScala
    Public Property ScalaGM As clsScala
    Public Property Colors As IsoLib.clsIsoColors
    Public Property ColorsGM As ArrayList
    Public Property MinAuWi As Double
    Public Property FileGrenze As String = ""
    Public Property DirDaten As String
    Public Property Workmodus As Int32
    Public Property Genauigkeitsart As Int32
    Public Property Ordnung As Int32
    Public Property Schwerestatus As Int32
    Public Property Hoehenstatus As Int32
    Public Property Interpolationsart As Int32
    Public Property SavePrjClosing As Boolean
    Public Property WMSLayers As SortedList
    Public Property RecentFiles As New ClsRecentFiles(9)
    Public Property SPFileWithKoeff As Boolean
    Public Property FileSP As String
    Public Property FileIso As String
    Private Property SuffixFileIN As String
    Private Property SuffixFileLINIV As String

    ''' <summary>
    ''' Reads every option from the section named after Application.ProductName, using the third
    ''' argument of Ini.Read as the fallback when a key is absent. Returns Nothing on success,
    ''' otherwise an error collection naming the INI path.
    ''' </summary>
    Public Function LoadOptions() As clsErrCol
        Dim buffer As String = ""
        Dim errcol As New clsErrCol
        Try
            Versionsprüfung = CBool(Ini.Read(Application.ProductName, "Versionsprüfung", CStr(True), ""))
            ' The fallback is the property's current value (0 on a fresh instance), so a missing
            ' key leaves Workmodus unchanged.
            Workmodus = CInt(Ini.Read(Application.ProductName, "Ablauf", CStr(Workmodus), ""))
            ' Enum defaults are stored and read as their integer values, which matches the Int32
            ' properties.
            Interpolationsart = CInt(Ini.Read(Application.ProductName, "Interpolationsart", CStr(enumInterpolationsArt.BIBERARIAN_1984), ""))
            Genauigkeitsart = CInt(Ini.Read(Application.ProductName, "Genauigkeitsart", CStr(enumGenauigkeitsArt.GM), ""))
            Ordnung = CInt(Ini.Read(Application.ProductName, "Ordnung", CStr(enumOrdnung.BF), ""))
            Schwerestatus = CInt(Ini.Read(Application.ProductName, "Status", CStr(enumHeightSystem.NORMALHOEHE), ""))
            Hoehenstatus = CInt(Ini.Read(Application.ProductName, "Hoehenstatus", CStr(enumNHN_Bezug.NN_1992), ""))
            TransparenzIsoFlaeche = CInt(Ini.Read(Application.ProductName, "TransparenzIsoFlaeche", CStr(255), ""))
            SPFileWithKoeff = CBool(Ini.Read(Application.ProductName, "Koeffizienten", CStr(False), ""))
            StrFormatNPMGal = Ini.Read(Application.ProductName, "FormatNP", STRFORMAT_SCHWERE_NP, "")
            DirDaten = Ini.Read(Application.ProductName, "DirDaten", "", "")
            FileSP = Ini.Read(Application.ProductName, "Name Koeff", "", "")
            FileIso = Ini.Read(Application.ProductName, "FileIso", "", "")
            FileGrenze = Ini.Read(Application.ProductName, "FileGrenze", "", "")
            IsUmringGrenze = CBool(Ini.Read(Application.ProductName, "QuelleUmring", CStr(False), ""))
            SuffixFileIN = Ini.Read(Application.ProductName, "SuffixFileIn", ".psi", "")
            SuffixFileLINIV = Ini.Read(Application.ProductName, "SuffixFileLINIV", ".p", "")
            ' The dot is replaced by a comma before CDbl, so "150.5" becomes "150,5"; this parses
            ' correctly only where the current culture uses the comma as its decimal separator.
            MinAuWi = CDbl(Ini.Read(Application.ProductName, "MinAuWi", CStr(150), "").Replace(".", ","))
            ' Accepts 100 to 200 inclusive; a value such as 90 marks the result critical, but
            ' loading carries on with the remaining keys.
            If MinAuWi < 100 Or MinAuWi > 200 Then
                errcol.ErrCode = enumERR.CRITICAL
                errcol.AddString("Ungültiger Aussenwinkel für Umringspolygone")
            End If
            FileEditor = Ini.Read(Application.ProductName, "Name Editor", "c:\windows\system\notepad.exe", "")
            DIsoGili = CDbl(Ini.Read(Application.ProductName, "AbstandGitterlinien", CStr(0), "").Replace(".", ","))
            DIsoHoeli = CDbl(Ini.Read(Application.ProductName, "AbstandIsolinien", CStr(0), "").Replace(".", ","))
            ' Unlike the other distances, this one stays a string and keeps the comma form.
            DIsoFlaeche = Ini.Read(Application.ProductName, "AbstufungIsoflaechen", CStr(3.0), "").Replace(".", ",")
            Schwellwert = CDbl(Ini.Read(Application.ProductName, "IsoSchwellwert", CStr(0), "").Replace(".", ","))
            ViewsGrafik = CInt(Ini.Read(Application.ProductName, "ViewsGrafik", CStr(1), ""))
            ViewsIso = CInt(Ini.Read(Application.ProductName, "ViewsIso", CStr(131072), ""))
            ' Keys "1", "2", … of the RecentFiles section are appended in order. The first empty
            ' value ends the loop, so entries after a gap are not loaded.
            For i = 1 To RecentFiles.MaxFiles - 1
                buffer = Ini.Read("RecentFiles", CStr(i), "", "")
                If buffer.Length = 0 Then Exit For
                RecentFiles.Files.Add(buffer)
            Next
        Catch ex As Exception
            errcol.ErrCode = enumERR.CRITICAL
            errcol.AddString("Allgemeiner Fehler: " & Err.Description)
        End Try
        ' Callers test for Nothing to know that loading succeeded.
        If errcol.Count = 0 Then errcol = Nothing Else errcol.Name = "Fehler beim Lesen der Initialisierungsdatei: " & Ini.Dateipfad
        Return errcol
    End Function

    ''' <summary>
    ''' Returns True when at least one write failed, the opposite sense of a success flag. Only a
    ''' subset of the options is written: for example, MinAuWi, the iso distances and the view
    ''' settings are read by LoadOptions but not saved here.
    ''' </summary>
    Public Function SaveOptions() As Boolean
        Dim error_ As Boolean = False
        If Not Ini.Write(Application.ProductName, "DirDaten", DirDaten, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Name Koeff", FileSP, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Ablauf", Workmodus.ToString, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Interpolationsart", Interpolationsart.ToString, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Ordnung", Ordnung.ToString, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Status", Schwerestatus.ToString, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Genauigkeitsart", Genauigkeitsart.ToString, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Name Editor", FileEditor, "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "FileGrenze", FileGrenze, "") Then error_ = True
        ' Written as "1"/"0", which CBool in LoadOptions converts back to True/False;
        ' Versionsprüfung is instead written as "True"/"False", which CBool also accepts.
        If Not Ini.Write(Application.ProductName, "QuelleUmring", If(IsUmringGrenze, "1", "0"), "") Then error_ = True
        If Not Ini.Write(Application.ProductName, "Versionsprüfung", Versionsprüfung.ToString, "") Then error_ = True
        ' Keys are numbered from 1, matching the numbering that the load loop reads.
        For i = 0 To RecentFiles.Count - 1
            If Not Ini.Write("RecentFiles", CStr(i + 1), RecentFiles.Files(i).ToString, "") Then error_ = True
        Next
        Return error_
    End Function
End Class
