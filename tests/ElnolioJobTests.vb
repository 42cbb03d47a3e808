Imports System.IO
Imports System.Reflection
Imports ELNOLIO

''' <summary>
''' Die Verfahrensaufgaben des Programms auf dem kleinen Verfahren unter data/elnolio: fünf
''' Stützpunkte (Anomalien 5, -3, 12, 8 und 1,5 mGal) und drei Neupunkte, 4807000012 auf der Lage
''' und Höhe des Stützpunktes 4807000003. Jeder Test arbeitet in einer eigenen Kopie.
''' </summary>
Public Class ElnolioJobTests
    Implements IDisposable

    ''' <summary>
    ''' Keeps the program options file as raw bytes so that Dispose can restore it. Several tests
    ''' change program options through Ini.Write, for example "Name Koeff" or "Versionsabfrage".
    ''' </summary>
    Private ReadOnly Optionen() As Byte = File.ReadAllBytes(Ini.Dateipfad)
    ''' <summary>
    ''' xUnit creates a new class instance for each Fact. The GUID therefore gives every test its
    ''' own folder, and the tests never share or overwrite each other's data files.
    ''' </summary>
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "elnolio_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Ordner)
        ' Every file in data/elnolio is copied flat into the folder. The tests may then edit,
        ' delete or replace these copies freely without touching the originals.
        For Each Quelle As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "elnolio"))
            File.Copy(Quelle, Datei(Path.GetFileName(Quelle)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The options are restored before the folder is deleted. This still runs when the folder
        ' cannot be removed.
        File.WriteAllBytes(Ini.Dateipfad, Optionen)
        Directory.Delete(Ordner, True)
    End Sub

    Private Function Datei(ByVal Name As String) As String
        Return Path.Combine(Ordner, Name)
    End Function

    Private Shared Function Verfahren(ByVal Frm As FrmMain) As ClsELNOLIODoc
        ' Reads the form's private project field by reflection. It is Nothing while no project is
        ' loaded, which the tests use to check that a close or a rejected open really unloaded the
        ' project.
        Return CType(GetType(FrmMain).GetField("mAktPrj", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Frm), ClsELNOLIODoc)
    End Function

    ''' <summary>Hauptfenster ohne Verfahren, wie es die Testbefehlszeile startet.</summary>
    Private Shared Function Hauptfenster() As FrmMain
        ' A fresh main window must open without any dialog. Any dialog the start shows would fail
        ' the Assert.Empty.
        Dim Frm As New FrmMain
        Assert.Empty(MitDialogen(Sub() Frm.Show()))
        Return Frm
    End Function

    ''' <summary>Trägt im offenen Dateidialog (Mono) den Dateinamen ein und bestätigt ihn.</summary>
    Private Shared Sub Waehle(ByVal Dialog As FileDialog, ByVal Name As String)
        ' Reaches the private controls of the dialog by reflection. Filling the combo box and
        ' clicking the accept button stands in for typing a name and pressing Open or Save.
        Dim Feld As Func(Of String, Object) = Function(n) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog)
        CType(Feld("fileNameComboBox"), ComboBox).Text = Name
        CType(Feld("openSaveButton"), Button).PerformClick()
    End Sub

    ''' <summary>Meldungen des Infofensters, eine Zeile je Eintrag.</summary>
    Private Shared Function Infofenster(ByVal Frm As FrmMain) As String
        ' Single fails if there is not exactly one info window among the MDI children.
        Dim Info As PelroRix.frmErrCol = Frm.MdiChildren.OfType(Of PelroRix.frmErrCol)().Single()
        Return Info.Err.GetStringAll4()
    End Function

    Private Shared Function Einstellungen(ByVal Frm As FrmMain) As frmEditPrj
        ' Single: the project settings window is expected exactly once as an MDI child after a
        ' project is opened.
        Return Frm.MdiChildren.OfType(Of frmEditPrj)().Single()
    End Function

    ''' <summary>Schwerewert (Spalten 101-110) des Satzes einer LINIV-Punktdatei.</summary>
    Private Function Schwere(ByVal Name As String, ByVal PKZ As String) As String
        ' Substring(100, 10) is zero-based, so it takes columns 101 to 110. Trim removes the
        ' padding, so a field "981188    " compares as "981188". Single fails if no line, or more
        ' than one line, starts with the point key.
        Return File.ReadAllLines(Datei(Name)).Single(Function(z) z.StartsWith(PKZ)).Substring(100, 10).Trim()
    End Function

    ''' <summary>Zeile des Punktes in der Auflistung des Protokolls: ermittelte Schwere, Modellwert, Anomalie.</summary>
    Private Function Protokollzeile(ByVal PKZ As String) As Double()
        ' The protocol file test.spr130 has one listing line per point, found by its point key
        ' prefix.
        Dim Zeile As String = File.ReadAllLines(Datei("test.spr130")).Single(Function(z) z.StartsWith(PKZ))
        ' Everything after the first 40 characters is split on spaces and parsed with the
        ' invariant culture, so a decimal point is expected. Index 0 is the determined gravity, 1
        ' the model value and 2 the anomaly.
        Return Zeile.Substring(40).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(w) Double.Parse(w, Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

    ''' <summary>
    ''' Neue Schwere = Modellwert + interpolierte Anomalie, auf ganze mGal; ein Neupunkt auf einem
    ''' Stützpunkt bekommt dessen Schwere zurück.
    ''' </summary>
    Private Sub PruefeErgebnis()
        For Each PKZ As String In {"4807000010", "4807000011", "4807000012"}
            Dim Werte() As Double = Protokollzeile(PKZ)
            ' The determined gravity must equal model value plus anomaly, rounded to whole mGal
            ' with the default banker's rounding of Math.Round.
            Assert.Equal(Math.Round(Werte(1) + Werte(2)), Werte(0))
            ' The output point file must hold the same number as text. For a whole-number Double,
            ' ToString gives no decimals, for example "981184".
            Assert.Equal(Werte(0).ToString(), Schwere("test.npsi130", PKZ))
        Next
        ' Point 4807000012 lies on support point 4807000003. It therefore gets that point's
        ' gravity back, and its anomaly must be the support value of 12 mGal to three decimals.
        Assert.Equal("981184", Schwere("test.npsi130", "4807000012"))
        Assert.Equal(12.0, Protokollzeile("4807000012")(2), 3)
    End Sub

    <Fact>
    Public Sub VerfahrenOeffnenUeberMenueSymbolleisteZuletztGeoeffneteUndBefehlszeile()
        Using Frm As FrmMain = Hauptfenster()
            ' Menü: Verfahrensdatei
            Assert.Equal({"Open"}, MitDialogen(Sub() Frm.menPrjOpen.PerformClick(), Pruefe:=Sub(d) Waehle(Frm.FileDiaOpen, Datei("test.ini"))))
            ' The title has two spaces after the hyphen. A path chosen in the dialog comes back
            ' exactly as Datei built it.
            Assert.Equal("ELNOLIO -  " & Datei("test.ini"), Frm.Text)
            Assert.Equal(5, Verfahren(Frm).SPunkte.Count)
            Assert.Equal(3, Verfahren(Frm).NPunkte.Count)
            ' Paths the program derives itself are expected with a backslash separator, which can
            ' differ from what Path.Combine produces in Datei.
            Assert.Equal(Ordner & "\test.p170", Verfahren(Frm).FileLINIV)
            ' Symbolleiste: Punktdatei öffnet das gleichnamige Verfahren
            Assert.Equal({"Open"}, MitDialogen(Sub() Frm.tbOpen.PerformClick(), Pruefe:=Sub(d) Waehle(Frm.FileDiaOpen, Datei("test.psi170"))))
            ' Choosing the point file test.psi170 loads the project file with the same base name,
            ' test.ini, from the same folder.
            Assert.Equal("ELNOLIO -  " & Ordner & "\test.ini", Frm.Text)
            Assert.Equal(Ordner & "\test.psi170", Verfahren(Frm).FileIn)
            Assert.Equal(Ordner & "\test.npsi130", Verfahren(Frm).FileOut)
            ' zuletzt geöffnete Verfahren: der erste Eintrag ist die Punktdatei
            Frm.menPrjClose.PerformClick()
            ' Closing must unload the project, so the private field is Nothing again.
            Assert.Null(Verfahren(Frm))
            Dim Eintrag As ToolStripItem = Frm.menRecentFiles.DropDownItems(0)
            ' The newest recent entry is the last path that was opened, which is the point file,
            ' not test.ini.
            Assert.Equal(Datei("test.psi170"), Eintrag.Text)
            ' A recent entry opens directly, without a file dialog.
            Assert.Empty(MitDialogen(Sub() Eintrag.PerformClick()))
            Assert.Equal(Ordner & "\test.ini", Verfahren(Frm).FilePrj)
            ' Befehlszeile
            Frm.menPrjClose.PerformClick()
            ' PrjOpenNeu is the entry point that the command line uses. Here it is called
            ' directly, with no dialog expected.
            Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini"))))
            Assert.Equal(3, Verfahren(Frm).NPunkte.Count)
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PunktdateiMitFehlerhaftemSatzWirdAbgewiesen()
        File.WriteAllText(Datei("test.psi170"), File.ReadAllText(Datei("test.psi170")).Replace("981177.344", "971177.344"))
        Using Frm As FrmMain = Hauptfenster()
            Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini"))))
            Assert.Null(Verfahren(Frm))
            Assert.Equal("ELNOLIO - Kein Verfahren geladen", Frm.Text)
            Dim Meldung As String = Infofenster(Frm)
            ' The message consists of the line number, a line feed, 20 spaces of indentation and
            ' then the reason with the offending value.
            Assert.Contains("Zeile 7" & vbLf & Space(20) & " ungültiger Schwerewert, da kleiner 978000 Milligal: 971177.344", Meldung)
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub InterpolationMultiquadratischUeberMenue()
        Using Frm As FrmMain = Hauptfenster()
            ' The test project as copied uses Modus=1, the multiquadratic interpolation.
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            Assert.Equal({"Interpolation erfolgreich beendet"}, MitDialogen(Sub() Frm.menInterpolation.PerformClick()))
            PruefeErgebnis()
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub InterpolationNaturalNeighbourUeberSymbolleiste()
        ' Modus=2 in the project file selects natural neighbour. The rest of the test matches the
        ' multiquadratic test, so both methods must give the same whole-mGal results.
        File.WriteAllText(Datei("test.ini"), File.ReadAllText(Datei("test.ini")).Replace("Modus=1", "Modus=2"))
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            Assert.Equal({"Interpolation erfolgreich beendet"}, MitDialogen(Sub() Frm.tbStart.PerformClick()))
            PruefeErgebnis()
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VerfahrenseinstellungenAendernUndSpeichern()
        ' Gives the input file the modification time that the iso file named below expects as its
        ' reference date, so the iso file is accepted when the project opens.
        File.SetLastWriteTime(Datei("test.psi170"), New Date(2024, 12, 15, 10, 31, 0))
        ' Enters an iso file in the project file before it is opened.
        Ini.Write("ELNOLIO", "FileIso", "iso.txt", Datei("test.ini"))
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            Dim Fenster As frmEditPrj = Einstellungen(Frm)
            ' Opening a project also opens its settings window, filled from the project file.
            Assert.Equal("Musterdorf", Fenster.txtArbeitsname.Text)
            ' eine Genauigkeitsart, die keine Zahl ist, wird gemeldet, und das Verfahren bleibt, wie es war
            Fenster.txtArbeitsname.Text = "Neustadt"
            Fenster.ctrlVerw.txtArtGenau.Text = "x"
            ' A non-numeric accuracy type is reported when OK is pressed. The project keeps its
            ' old name, so nothing from the form was applied.
            Assert.Equal({"Ordnung, Schwerestatus oder Genauigkeitsart nicht numerisch"}, MitDialogen(Sub() Fenster.cmdOK.PerformClick()))
            Assert.Equal("Musterdorf", Verfahren(Frm).Arbeitsname)
            Fenster.txtArchivJahr.Text = "2025"
            Fenster.txtArchivAkteNr.Text = "11"
            Fenster.txtFileLINIV.Text = Datei("neu.p170")
            Fenster.ctrlVerw.txtArtGenau.Text = "5"
            ' ArtInt 2 differs from the loaded interpolation type. That is what causes the reload
            ' checked at the next assertion.
            Fenster.ctrlAblauf.ArtInt = 2
            Fenster.ctrlAblauf.Workmodus = 3
            Assert.Empty(MitDialogen(Sub() Fenster.cmdOK.PerformClick()))
            ' neue Interpolationsart: die Dateien sind neu geladen, das Fenster neu geöffnet
            Assert.NotSame(Fenster, Einstellungen(Frm))
            Assert.Equal(2, Verfahren(Frm).ArtInt)

            Dim Gelesen As New ClsELNOLIODoc
            ' A second document reads the saved project file independently. OpenProjekt returns
            ' Nothing when it succeeds.
            Assert.Null(Gelesen.OpenProjekt(Datei("test.ini")))
            ' Every changed field must have reached the file. FileIso comes back empty, although
            ' iso.txt was entered before the project was opened.
            Assert.Equal({"Neustadt", "2025", "11", "5", "2", "3", Ordner & "\neu.p170", ""},
                         {Gelesen.Arbeitsname, Gelesen.ArchivJahr, Gelesen.ArchivAktNr, CStr(Gelesen.Genau), CStr(Gelesen.ArtInt), CStr(Gelesen.Workmodus), Gelesen.FileLINIV, Gelesen.FileIso})

            ' die Verfahrensdatei lässt sich nicht mehr schreiben: das Speichern der Einstellungen und
            ' das beim Schließen melden es
            File.Delete(Datei("test.ini"))
            ' A directory with the project file's name makes every later write of that file fail.
            Directory.CreateDirectory(Datei("test.ini"))
            ' The settings window is fetched again because it was reopened. Its OK must end in
            ' exactly one error window.
            Assert.EndsWith(" - Fehlermeldungen", MitDialogen(Sub() Einstellungen(Frm).cmdOK.PerformClick()).Single())
            ' Changing the view counter marks the project as changed. Closing therefore asks
            ' whether to save, and Yes triggers the failing write.
            Verfahren(Frm).ViewsGrafik += 1
            Dim Meldung As String = ""
            Assert.EndsWith(" - Fehlermeldungen", MitDialogen(Sub() Frm.menPrjClose.PerformClick(), DialogResult.Yes,
                Sub(d) If TypeOf d Is PelroRix.frmErrCol Then Meldung = CType(d, PelroRix.frmErrCol).Err.Name).Last())
            Assert.Equal("Fehler beim Schreiben der Verfahrensdatei " & Datei("test.ini"), Meldung)
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub InterpolationMitUebernahmedateiUndAktualisierterLINIVDatei()
        ' Ablauf=3 makes the interpolation also write the AFIS transfer file and update the LINIV
        ' file. The assertions below show both.
        File.WriteAllText(Datei("test.ini"), File.ReadAllText(Datei("test.ini")).Replace("Ablauf=0", "Ablauf=3"))
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            Assert.Equal({"Interpolation erfolgreich beendet"}, MitDialogen(Sub() Frm.menInterpolation.PerformClick()))
            Frm.Close()
        End Using
        Dim AFIS() As String = File.ReadAllLines(Datei("test.sbr130"))
        Assert.StartsWith("*2024/07 Musterdorf Schwere-Interpolation vom ", AFIS(1))
        ' The header line reads "*2024/07 Musterdorf Schwere-Interpolation vom <date>". Splitting
        ' it on spaces puts the date at index 4, which is reformatted as yyyyMMdd to match the
        ' data lines.
        Dim Heute As String = Format(CDate(AFIS(1).Split(" "c)(4)), "yyyyMMdd")
        ' The data lines begin after four header lines and are compared with trailing blanks
        ' removed. Point 10 gets 981188 and points 11 and 12 get 981184.
        Assert.Equal({"4807000010 981188    2024/07 7 " & Heute & " 130 8 INTERPOL.WERT",
                      "4807000011 981184    2024/07 7 " & Heute & " 130 8 INTERPOL.WERT",
                      "4807000012 981184    2024/07 7 " & Heute & " 130 8 INTERPOL.WERT"}, AFIS.Skip(4).Select(Function(z) z.TrimEnd()))
        ' bekannter Punkt: neue Schwere und Status; neue Punkte vor -99, nur mit Schwere
        Assert.Equal({"4807000010;1;  ;1;150.000  ;170;2019;10;Neupunkt                      ;32514800.000;5714600.000;489;981188    ;130",
                      "4807000099;1;  ;1;99.000   ;170;2019;10;anderer Punkt                 ;32500000.000;5700000.000;489;          ;",
                      "4807000011;*;  ;*;*        ;*  ;*   ;* ;*                             ;*           ;*          ;*  ;981184    ;130",
                      "4807000012;*;  ;*;*        ;*  ;*   ;* ;*                             ;*           ;*          ;*  ;981184    ;130",
                      "       -99"}, File.ReadAllLines(Datei("test.p170")).Skip(4))
    End Sub

    ''' <summary>
    ''' The LINIV file keeps its known points in place and gives point 10 its new gravity with
    ''' status 130. Point 99 is left unchanged. The new points 11 and 12 are inserted before the -99
    ''' terminator, with "*" in every field except gravity and status.
    ''' </summary>
    <Fact>
    Public Sub LINIVDateiAktualisierenUndUebernahmedateiErzeugen()
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            ' erst nach einer Interpolation
            Assert.Empty(MitDialogen(Sub() Frm.menAktLINIVDatei.PerformClick()))
            Assert.Contains("Aktualisierung einer LINIV-Datei nur unmittelbar nach der Interpolation möglich", Infofenster(Frm))
            MitDialogen(Sub() Frm.menInterpolation.PerformClick())
            Assert.Equal({"LINIV-Datei wurde erzeugt"}, MitDialogen(Sub() Frm.menAktLINIVDatei.PerformClick()))
            Assert.Equal("981184", Schwere("test.p170", "4807000012"))
            Assert.Equal({"AFIS-Übernahmedatei wurde erzeugt"}, MitDialogen(Sub() Frm.menCreateAFISFile.PerformClick()))
            ' Four header lines plus one line for each of the three new points gives 7 lines.
            Assert.Equal(7, File.ReadAllLines(Datei("test.sbr130")).Length)
            ' ohne Aktennummer keine Übernahmedatei
            File.Delete(Datei("test.sbr130"))
            ' An empty file number must block the transfer file. The earlier file was deleted
            ' first, so File.Exists really proves that nothing new was written.
            Verfahren(Frm).ArchivAktNr = ""
            Assert.Empty(MitDialogen(Sub() Frm.menCreateAFISFile.PerformClick()))
            Assert.Contains("Keine oder unvollständige Archiv-Nr", Infofenster(Frm))
            Assert.False(File.Exists(Datei("test.sbr130")))
            Frm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Koeffizientendatei aus der Stützpunktdatei (Dateiauswahl im Dialog), dann Interpolation mit
    ''' diesen Koeffizienten (Modus 3, Programmoption "Name Koeff"): dasselbe Ergebnis wie multiquadratisch.
    ''' </summary>
    <Fact>
    Public Sub KoeffizientendateiErzeugenUndDamitInterpolieren()
        ' Modus=3 interpolates with stored coefficients. The file is named by the program option
        ' "Name Koeff", which is written to the options file (empty file argument) rather than the
        ' project.
        File.WriteAllText(Datei("test.ini"), File.ReadAllText(Datei("test.ini")).Replace("Modus=1", "Modus=3"))
        Ini.Write("ELNOLIO", "Name Koeff", Datei("stuetz.koeff"), "")
        Using Frm As FrmMain = Hauptfenster()
            ' The first dialog is the file-to-file window, and the check callback fills in its
            ' input field. The second is the success message.
            Assert.Equal({"", "Koeffizentendatei wurde erstellt"},
                         MitDialogen(Sub() Frm.menCreateKoeffFile.PerformClick(),
                                     Pruefe:=Sub(d) If TypeOf d Is PelroRix.frmFileToFile Then Feld(d, "txtFileIn").Text = Datei("stuetz.psi170")))
            Dim Koeff() As String = File.ReadAllLines(Datei("stuetz.koeff"))
            Assert.Equal({"Interpolation-Punktdateiformat 20151110", "LAGE ETRS89", "HÖHE DHHN92", "SCHWERE DHSN96"}, Koeff.Take(4))
            Assert.Equal(12, Koeff.Length)
            ' The record for support point 3 holds its position and its anomaly of 12 as the
            ' value.
            Assert.StartsWith("4807000003 32515000.000 5717500.000 12", Koeff(6))

            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            Assert.Equal({"Interpolation erfolgreich beendet"}, MitDialogen(Sub() Frm.menInterpolation.PerformClick()))
            PruefeErgebnis()
            ' With stored coefficients, point 10 must get the same interpolated anomaly, 6.516, as
            ' the multiquadratic test.
            Assert.Equal(6.516, Protokollzeile("4807000010")(2), 3)
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AnomaliedateiErzeugen()
        Using Frm As FrmMain = Hauptfenster()
            Assert.Equal({"", "Punktdatei mit Anomalien wurde erstellt"},
                         MitDialogen(Sub() Frm.menCreateFileAno.PerformClick(),
                                     Pruefe:=Sub(d) If TypeOf d Is PelroRix.frmFileToFile Then Feld(d, "txtFileIn").Text = Datei("stuetz.psi170")))
            Frm.Close()
        End Using
        ' PKZ Rechtswert Hochwert Anomalie
        Dim Zeilen()() As String = File.ReadAllLines(Datei("stuetz.ano")).Select(Function(z) z.Split(" "c)).ToArray()
        Assert.Equal({"4807000001", "4807000002", "4807000003", "4807000004", "4807000005"}, Zeilen.Select(Function(w) w(0)))
        Dim Soll() As Double = {5, -3, 12, 8, 1.5}
        For i As Integer = 0 To 4
            Assert.Equal(4, Zeilen(i).Length)
            Assert.Equal(Soll(i), Double.Parse(Zeilen(i)(3), Globalization.CultureInfo.InvariantCulture), 3)
        Next
    End Sub

    <Fact>
    Public Sub LINIVPunktdateiAusELNOLIODatei()
        Using Frm As FrmMain = Hauptfenster()
            Assert.Equal({"", "LINIV-Punktdatei wurde erstellt"},
                         MitDialogen(Sub() Frm.menCreateLINIVFile.PerformClick(),
                                     Pruefe:=Sub(d) If TypeOf d Is PelroRix.frmFileToFile Then Feld(d, "txtFileIn").Text = Datei("test.swe")))
            Frm.Close()
        End Using
        ' The LINIV file built from test.swe has a four-line header, one record for each point and
        ' the -99 terminator. Point 10 has no gravity, so its gravity field is blank.
        Assert.Equal({"LINIV-Punktdateiformat 20080901", "LAGE ETRS89", "HÖHE DHHN92", "SCHWERE DHSN96",
                      "4807000001; ;  ; ;123.456  ;160;    ;  ;                              ;32512345.678;5712345.678;100;981189.702;130",
                      "4807000002; ;  ; ;140.120  ;160;    ;  ;                              ;32518000.000;5711000.000;100;981177.344;130",
                      "4807000010; ;  ; ;150.000  ;160;    ;  ;                              ;32514800.000;5714600.000;100;          ;130",
                      "       -99"}, File.ReadAllLines(Datei("test.p170")))
    End Sub

    <Fact>
    Public Sub UmringDesArbeitsgebietesExportieren()
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            ' Only the Save As dialog is expected. Its file name is entered by the check callback.
            Assert.Equal({"Save As"}, MitDialogen(Sub() Frm.menExportGebiet.PerformClick(), Pruefe:=Sub(d) Waehle(Frm.FileDiaSave, Datei("umring.txt"))))
            Frm.Close()
        End Using
        ' alle fünf Stützpunkte liegen auf dem Umring
        Assert.Equal({" 32512345.678   5712345.678", " 32518000.000   5711000.000", " 32519500.000   5716800.000",
                      " 32515000.000   5717500.000", " 32510500.000   5718000.000"}, File.ReadAllLines(Datei("umring.txt")))
    End Sub

    ''' <summary>
    ''' Isowerte aus der Iso-Datei des Verfahrens (Bezugsdatum = Änderungsdatum der Eingabedatei)
    ''' unter neuem Namen speichern: Koeffizientendatei, Iso-Datei, Verfahrensdatei; das Verfahren
    ''' lädt die neue Iso-Datei wieder.
    ''' </summary>
    <Fact>
    Public Sub IsowerteSpeichern()
        File.SetLastWriteTime(Datei("test.psi170"), New Date(2024, 12, 15, 10, 31, 0))
        Ini.Write("ELNOLIO", "FileIso", "iso.txt", Datei("test.ini"))
        Using Frm As FrmMain = Hauptfenster()
            Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini"))))
            Assert.NotNull(Verfahren(Frm).Iso)
            ' in einen Ordner, in dem keine Datei angelegt werden kann: Fehlermeldung, das Verfahren bleibt bei seiner Iso-Datei
            Dim Texte As List(Of String) = MitDialogen(Sub() Frm.menSaveIso.PerformClick(), Pruefe:=Sub(d) If Not TypeOf d Is PelroRix.frmErrCol Then Waehle(Frm.FileDiaSave, "/proc/iso_neu.txt"))
            Assert.Equal("Save As", Texte(0))
            Assert.EndsWith(" - Fehlermeldungen", Texte(1))
            ' After the failed save, the project still names its old iso file.
            Assert.Equal(Ordner & "\iso.txt", Verfahren(Frm).FileIso)
            Assert.Equal({"Save As"}, MitDialogen(Sub() Frm.menSaveIso.PerformClick(), Pruefe:=Sub(d) Waehle(Frm.FileDiaSave, Datei("iso_neu.txt"))))
            ' The comparison ignores "*" comment lines and the BEZUGSDATEI line, because those
            ' lines may differ in the newly written file.
            Dim Daten As Func(Of String, IEnumerable(Of String)) = Function(n) File.ReadAllLines(Datei(n)).Where(Function(z) Not z.StartsWith("*") AndAlso Not z.StartsWith("BEZUGSDATEI"))
            ' The nine data lines of the old file must open the new file. Take(9) lets the new
            ' file hold more lines after them.
            Assert.Equal(Daten("iso.txt"), Daten("iso_neu.txt").Take(9))
            ' Saving the iso values also writes the project's coefficient file, test.koeff, with
            ' 12 lines.
            Assert.Equal(12, File.ReadAllLines(Datei("test.koeff")).Length)
            ' Reopening reads the project file written by the save, so the project must now name
            ' and load iso_neu.txt.
            Assert.Empty(MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini"))))
            Assert.Equal(Ordner & "\iso_neu.txt", Verfahren(Frm).FileIso)
            Assert.NotNull(Verfahren(Frm).Iso)
            Frm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Nach einer Änderung der Eingabedatei rechnet das Programm erst nach dem Neuladen, und dann
    ''' mit den neuen Stützpunkten.
    ''' </summary>
    <Fact>
    Public Sub DateienNeuLaden()
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.ini")))
            MitDialogen(Sub() Frm.menInterpolation.PerformClick())
            Assert.Equal("981184", Schwere("test.npsi130", "4807000012"))
            ' Raises one support gravity by exactly 10 mGal.
            File.WriteAllText(Datei("test.psi170"), File.ReadAllText(Datei("test.psi170")).Replace("981183.669", "981193.669"))
            ' Moves the modification time a minute ahead, so the program sees the input file as
            ' changed even when the edit falls within the same clock tick as the load.
            File.SetLastWriteTime(Datei("test.psi170"), Now.AddMinutes(1))
            ' A changed input file blocks the interpolation and only writes a note to the info
            ' window. The old result file stays as it was.
            MitDialogen(Sub() Frm.menInterpolation.PerformClick())
            Assert.Contains("Die Eingabepunktdatei wurde verändert.", Infofenster(Frm))
            Assert.Equal({"Dateien wurden neu geladen"}, MitDialogen(Sub() Frm.menPrjAkt.PerformClick()))
            Assert.Equal({"Interpolation erfolgreich beendet"}, MitDialogen(Sub() Frm.menInterpolation.PerformClick()))
            ' The result is expected to move by the same 10 mGal, from 981184 to 981194.
            Assert.Equal("981194", Schwere("test.npsi130", "4807000012"))
            Frm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Ein geändertes Verfahren (das Grafikfenster schreibt seine Ansicht zurück) fragt beim
    ''' Schließen und beim Beenden nach dem Speichern.
    ''' </summary>
    <Fact>
    Public Sub SchliessenUndBeendenFragenNachDemSpeichern()
        Dim Frage As String = "Verfahren " & Ordner & "\test.ini geändert, speichern?"
        Using Frm As FrmMain = Hauptfenster()
            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.psi170")))
            ' Any change to the view counter marks the project as changed, which makes closing ask
            ' the save question.
            Verfahren(Frm).ViewsGrafik = 3
            ' Yes saves before closing, so ViewsGrafik=3 reaches the project file.
            Assert.Equal({Frage}, MitDialogen(Sub() Frm.menPrjClose.PerformClick(), DialogResult.Yes))
            Assert.Null(Verfahren(Frm))
            Assert.Contains("ViewsGrafik=3", File.ReadAllText(Datei("test.ini")))

            MitDialogen(Sub() Frm.PrjOpenNeu(Datei("test.psi170")))
            Verfahren(Frm).ViewsGrafik = 5
            ' Cancel on the exit question keeps the program running with the project still loaded.
            Assert.Equal({Frage}, MitDialogen(Sub() Frm.menEnde.PerformClick(), DialogResult.Cancel))
            Assert.False(Frm.IsDisposed)
            ' No ends the program without saving. The file therefore still holds 3 rather than 5.
            Assert.Equal({Frage}, MitDialogen(Sub() Frm.tbExit.PerformClick(), DialogResult.No))
            Assert.True(Frm.IsDisposed)
            Assert.Contains("ViewsGrafik=3", File.ReadAllText(Datei("test.ini")))
        End Using
    End Sub
End Class
