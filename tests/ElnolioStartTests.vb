Imports System.IO
Imports ELNOLIO

''' <summary>
''' Programmstart, Programmoptionen, Info, Speicherreservierung und Versionsprüfung.
''' </summary>
Public Class ElnolioStartTests

    <Fact>
    Public Sub HauptfensterStartetMitVersionUndInfo()
        Using Frm As New FrmMain
            Assert.Empty(MitDialogen(Sub() Frm.Show()))
            ' The title has two spaces between the "no project" text and the version information.
            Assert.Equal("ELNOLIO - Kein Verfahren geladen  " & Versionen.Versionsinfo, Frm.Text)

            Dim Info As String = ""
            Assert.Equal({"Info"}, MitDialogen(Sub() Frm.MenPrgInfo.PerformClick(),
                                               Pruefe:=Sub(d) Info = Feld(d, "lblProgramm").Text & "|" & Feld(d, "lblVersion").Text & "|" & Feld(d, "lblCopyright").Text))
            Assert.Equal("ELNOLIO|" & Versionen.Versionsinfo & "|© Landesamt Musterstadt, Abteilung 7", Info)

            Dim Ergebnis As String = ""
            ' The reservation is entered and run inside the dialog. The result label is read
            ' before the dialog closes.
            MitDialogen(Sub() Frm.SpeicherreservierungToolStripMenuItem.PerformClick(),
                        Pruefe:=Sub(d)
                                    Feld(d, "txtMB").Text = "2"
                                    CType(Feld(d, "cmdReservieren"), Button).PerformClick()
                                    Ergebnis = Feld(d, "lblErgebnis").Text
                                End Sub)
            Assert.Equal("2 MByte wurden reserviert", Ergebnis)
            Frm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Das Programm endet hier mit Application.Exit; damit das die übrigen Tests nicht trifft,
    ''' läuft es in einer eigenen AppDomain.
    ''' </summary>
    <Fact>
    Public Sub OhneOptionsdateiEndetDasProgrammMitMeldung()
        Dim Sicherung As String = Ini.Dateipfad & ".bak"
        ' Moving the options file away makes the program fail to find it at start. The file is
        ' moved back in Finally, after the other domain is unloaded.
        File.Move(Ini.Dateipfad, Sicherung)
        ' The new domain uses the current setup information, so it loads the same assemblies and
        ' base directory.
        Dim Domain As AppDomain = AppDomain.CreateDomain("Start", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' Startprobe is created in the other domain and used through a proxy. The
            ' Application.Exit triggered there stays inside that domain.
            Dim Probe As Startprobe = CType(Domain.CreateInstanceAndUnwrap(GetType(Startprobe).Assembly.FullName, GetType(Startprobe).FullName), Startprobe)
            Assert.Equal("Initialisierungsdatei " & Ini.Dateipfad & " nicht gefunden|beendet", Probe.StarteHauptfenster())
        Finally
            AppDomain.Unload(Domain)
            File.Move(Sicherung, Ini.Dateipfad)
        End Try
    End Sub

    ''' <summary>
    ''' MarshalByRefObject makes calls from the test domain run inside the domain that holds the
    ''' instance.
    ''' </summary>
    Public Class Startprobe
        Inherits MarshalByRefObject
        ''' <summary>Erste Meldung des Fensters, das beim Start erscheint, und ob das Programm danach endet.</summary>
        Public Function StarteHauptfenster() As String
            Dim Meldung As String = ""
            Dim Frm As New FrmMain
            ' The first message is the text of the first child of the first node in the tree of
            ' the window that appears at start.
            MitDialogen(Sub() Frm.Show(), Pruefe:=Sub(d) Meldung = CType(Feld(d, "mTree"), TreeView).Nodes(0).Nodes(0).Text)
            ' A disposed main window shows that the program ended after the message.
            Return Meldung & "|" & If(Frm.IsDisposed, "beendet", "läuft")
        End Function
    End Class

    <Fact>
    Public Sub GespeicherteOptionenWerdenWiederGelesen()
        Dim Inhalt() As Byte = File.ReadAllBytes(Ini.Dateipfad)
        Try
            Dim Opt As New ClsOptPrg
            ' LoadOptions returns Nothing when the options file was read without error.
            Assert.Null(Opt.LoadOptions())
            Opt.DirDaten = "/daten/schwere"
            Opt.Ordnung = 3
            Opt.Interpolationsart = 2
            Opt.FileEditor = "mousepad"
            Opt.IsUmringGrenze = True
            Opt.Versionsprüfung = False
            Opt.RecentFiles.AddFile("/daten/a.ini")
            Opt.RecentFiles.AddFile("/daten/b.ini")
            ' SaveOptions reports a failure as -1, so any other value means the options were
            ' written.
            Assert.NotEqual(-1L, Opt.SaveOptions())

            Dim Neu As New ClsOptPrg
            Assert.Null(Neu.LoadOptions())
            Assert.Equal("/daten/schwere", Neu.DirDaten)
            Assert.Equal(3, Neu.Ordnung)
            Assert.Equal(2, Neu.Interpolationsart)
            Assert.Equal("mousepad", Neu.FileEditor)
            Assert.True(Neu.IsUmringGrenze)
            Assert.False(Neu.Versionsprüfung)
            ' Recent files are listed newest first, so b.ini, added last, comes before a.ini.
            Assert.Equal({"/daten/b.ini", "/daten/a.ini"}, Neu.RecentFiles.Files.Cast(Of String)())
        Finally
            File.WriteAllBytes(Ini.Dateipfad, Inhalt)
        End Try
    End Sub

    <Fact>
    Public Sub VersionspruefungMeldetNeuereVersion()
        Dim Inhalt() As Byte = File.ReadAllBytes(Ini.Dateipfad)
        ' The local stub server answers every version query with 99.0.0.0.
        Dim Server As Net.HttpListener = StubServer.StubServer.Start("http://localhost:8791/", "99.0.0.0")
        Try
            ' An empty file argument writes the query address to the program options, pointing the
            ' check at the stub.
            Ini.Write("ELNOLIO", "Versionsabfrage", "http://localhost:8791/version", "")
            Dim Meldungen As List(Of String) = MitDialogen(Sub() Versionen.UpdateCheck(""))
            Assert.Single(Meldungen)
            Assert.Contains("Eine neue Version 99.0.0.0", Meldungen(0))
            ' die installierte Version: beim Start still, im Menü gemeldet
            Server.Close()
            Server = StubServer.StubServer.Start("http://localhost:8791/", Versionen.Version.ToString)
            ' Version 0 reports the installed version. The start check stays silent in that case,
            ' while the menu command reports it.
            Assert.Empty(MitDialogen(Sub() Versionen.UpdateCheck("")))
            Assert.Equal({"Sie verwenden die aktuelle Version " & Versionen.Version.ToString & "."}, MitDialogen(Sub() Versionen.AufNeueVersionPrüfenMenu()))
            ' Server nicht erreichbar: beim Start still, im Menü gemeldet
            Server.Close()
            ' With the server closed, the query cannot succeed. The start check again stays
            ' silent, and the menu command reports that no check was possible.
            Assert.Empty(MitDialogen(Sub() Versionen.UpdateCheck("")))
            Assert.StartsWith("Die Prüfung auf eine neue Version war nicht möglich", MitDialogen(Sub() Versionen.AufNeueVersionPrüfenMenu()).Single())
        Finally
            Server.Close()
            ' Restores the options, which removes the changed query address.
            File.WriteAllBytes(Ini.Dateipfad, Inhalt)
        End Try
    End Sub
End Class
