<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.menPrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.menPrjOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menPrjSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.menPrjClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menRecentFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.menEnde = New System.Windows.Forms.ToolStripMenuItem()
        Me.menWork = New System.Windows.Forms.ToolStripMenuItem()
        Me.menWorkPrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.menInterpolation = New System.Windows.Forms.ToolStripMenuItem()
        Me.menAktLINIVDatei = New System.Windows.Forms.ToolStripMenuItem()
        Me.menCreateAFISFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menExportGebiet = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSaveIso = New System.Windows.Forms.ToolStripMenuItem()
        Me.menPrjAkt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViews = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewSP = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewNP = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewGrafik = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.menShowFilePrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowFileIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowFileProtokoll = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowFileResult = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowFileAFIS = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowFileLINIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.menShowGelaendemodell = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menEditPrg = New System.Windows.Forms.ToolStripMenuItem()
        Me.menTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.menCreateKoeffFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeicherreservierungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menCreateFileAno = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteDigiAtlas = New System.Windows.Forms.ToolStripMenuItem()
        Me.menCreateLINIVFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.LetzteMeldungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenPrgInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenDoku = New System.Windows.Forms.ToolStripMenuItem()
        Me.ELNOLIOImWebToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AufNeueVersionPrüfenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileDiaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tbStart = New System.Windows.Forms.ToolStripButton()
        Me.tbDoku = New System.Windows.Forms.ToolStripButton()
        Me.tbExit = New System.Windows.Forms.ToolStripButton()
        Me.statBar = New System.Windows.Forms.StatusStrip()
        Me.statArtInt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.MainMenu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.statBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menPrj, Me.menWork, Me.menViews, Me.ExtrasToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(796, 24)
        Me.MainMenu.TabIndex = 4
        Me.MainMenu.Text = "MenuStrip1"
        '
        'menPrj
        '
        Me.menPrj.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menPrjOpen, Me.menPrjSave, Me.menPrjClose, Me.ToolStripMenuItem2, Me.menRecentFiles, Me.ToolStripMenuItem6, Me.menEnde})
        Me.menPrj.Name = "menPrj"
        Me.menPrj.Size = New System.Drawing.Size(70, 20)
        Me.menPrj.Text = "&Verfahren"
        '
        'menPrjOpen
        '
        Me.menPrjOpen.Name = "menPrjOpen"
        Me.menPrjOpen.Size = New System.Drawing.Size(180, 22)
        Me.menPrjOpen.Text = "&Öffnen"
        '
        'menPrjSave
        '
        Me.menPrjSave.Name = "menPrjSave"
        Me.menPrjSave.Size = New System.Drawing.Size(180, 22)
        Me.menPrjSave.Text = "S&peichern"
        '
        'menPrjClose
        '
        Me.menPrjClose.Name = "menPrjClose"
        Me.menPrjClose.Size = New System.Drawing.Size(180, 22)
        Me.menPrjClose.Text = "&Schließen"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        'menRecentFiles
        '
        Me.menRecentFiles.Enabled = False
        Me.menRecentFiles.Name = "menRecentFiles"
        Me.menRecentFiles.Size = New System.Drawing.Size(180, 22)
        Me.menRecentFiles.Text = "&Zuletzt verwendet"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(177, 6)
        '
        'menEnde
        '
        Me.menEnde.Name = "menEnde"
        Me.menEnde.Size = New System.Drawing.Size(180, 22)
        Me.menEnde.Text = "Programm be&enden"
        '
        'menWork
        '
        Me.menWork.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menWorkPrj, Me.menInterpolation, Me.menAktLINIVDatei, Me.menCreateAFISFile, Me.menExportGebiet, Me.menSaveIso, Me.menPrjAkt})
        Me.menWork.Name = "menWork"
        Me.menWork.Size = New System.Drawing.Size(75, 20)
        Me.menWork.Text = "&Bearbeiten"
        '
        'menWorkPrj
        '
        Me.menWorkPrj.Name = "menWorkPrj"
        Me.menWorkPrj.Size = New System.Drawing.Size(281, 22)
        Me.menWorkPrj.Text = "Verfahrens&einstellungen"
        '
        'menInterpolation
        '
        Me.menInterpolation.Name = "menInterpolation"
        Me.menInterpolation.Size = New System.Drawing.Size(281, 22)
        Me.menInterpolation.Text = "&Interpolation starten"
        '
        'menAktLINIVDatei
        '
        Me.menAktLINIVDatei.Name = "menAktLINIVDatei"
        Me.menAktLINIVDatei.Size = New System.Drawing.Size(281, 22)
        Me.menAktLINIVDatei.Text = "&LINIV-Datei aktualisieren"
        '
        'menCreateAFISFile
        '
        Me.menCreateAFISFile.Name = "menCreateAFISFile"
        Me.menCreateAFISFile.Size = New System.Drawing.Size(281, 22)
        Me.menCreateAFISFile.Text = "AFIS-&Übernahmedatei erzeugen"
        '
        'menExportGebiet
        '
        Me.menExportGebiet.Name = "menExportGebiet"
        Me.menExportGebiet.Size = New System.Drawing.Size(281, 22)
        Me.menExportGebiet.Text = "&Umring des Arbeitsgebietes exportieren"
        '
        'menSaveIso
        '
        Me.menSaveIso.Name = "menSaveIso"
        Me.menSaveIso.Size = New System.Drawing.Size(281, 22)
        Me.menSaveIso.Text = "Isowerte &speichern"
        '
        'menPrjAkt
        '
        Me.menPrjAkt.Name = "menPrjAkt"
        Me.menPrjAkt.Size = New System.Drawing.Size(281, 22)
        Me.menPrjAkt.Text = "&Aktualisieren"
        '
        'menViews
        '
        Me.menViews.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menViewSP, Me.menViewNP, Me.menViewGrafik, Me.ToolStripMenuItem3, Me.menShowFilePrj, Me.menShowFileIn, Me.menShowFileProtokoll, Me.menShowFileResult, Me.menShowFileAFIS, Me.menShowFileLINIV, Me.ToolStripMenuItem4, Me.menShowGelaendemodell})
        Me.menViews.Name = "menViews"
        Me.menViews.Size = New System.Drawing.Size(59, 20)
        Me.menViews.Text = "&Ansicht"
        '
        'menViewSP
        '
        Me.menViewSP.Name = "menViewSP"
        Me.menViewSP.Size = New System.Drawing.Size(231, 22)
        Me.menViewSP.Text = "&Stützpunkte"
        '
        'menViewNP
        '
        Me.menViewNP.Name = "menViewNP"
        Me.menViewNP.Size = New System.Drawing.Size(231, 22)
        Me.menViewNP.Text = "&Neupunkte"
        '
        'menViewGrafik
        '
        Me.menViewGrafik.Name = "menViewGrafik"
        Me.menViewGrafik.Size = New System.Drawing.Size(231, 22)
        Me.menViewGrafik.Text = "&Grafik"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(228, 6)
        '
        'menShowFilePrj
        '
        Me.menShowFilePrj.Name = "menShowFilePrj"
        Me.menShowFilePrj.Size = New System.Drawing.Size(231, 22)
        Me.menShowFilePrj.Text = "&Verfahrensdatei"
        '
        'menShowFileIn
        '
        Me.menShowFileIn.Name = "menShowFileIn"
        Me.menShowFileIn.Size = New System.Drawing.Size(231, 22)
        Me.menShowFileIn.Text = "&Eingabedatei"
        '
        'menShowFileProtokoll
        '
        Me.menShowFileProtokoll.Name = "menShowFileProtokoll"
        Me.menShowFileProtokoll.Size = New System.Drawing.Size(231, 22)
        Me.menShowFileProtokoll.Text = "&Protokolldatei"
        '
        'menShowFileResult
        '
        Me.menShowFileResult.Name = "menShowFileResult"
        Me.menShowFileResult.Size = New System.Drawing.Size(231, 22)
        Me.menShowFileResult.Text = "E&rgebnisdatei"
        '
        'menShowFileAFIS
        '
        Me.menShowFileAFIS.Name = "menShowFileAFIS"
        Me.menShowFileAFIS.Size = New System.Drawing.Size(231, 22)
        Me.menShowFileAFIS.Text = "AFIS-&Übernahmedatei"
        '
        'menShowFileLINIV
        '
        Me.menShowFileLINIV.Name = "menShowFileLINIV"
        Me.menShowFileLINIV.Size = New System.Drawing.Size(231, 22)
        Me.menShowFileLINIV.Text = "zu aktualisierende &LINIV-Datei"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(228, 6)
        '
        'menShowGelaendemodell
        '
        Me.menShowGelaendemodell.Name = "menShowGelaendemodell"
        Me.menShowGelaendemodell.Size = New System.Drawing.Size(231, 22)
        Me.menShowGelaendemodell.Text = "Gelände&modell"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menEditPrg, Me.menTest, Me.menCreateKoeffFile, Me.SpeicherreservierungToolStripMenuItem, Me.menCreateFileAno, Me.DeleteDigiAtlas, Me.menCreateLINIVFile, Me.LetzteMeldungenToolStripMenuItem})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.ExtrasToolStripMenuItem.Text = "E&xtras"
        '
        'menEditPrg
        '
        Me.menEditPrg.Image = CType(resources.GetObject("menEditPrg.Image"), System.Drawing.Image)
        Me.menEditPrg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.menEditPrg.Name = "menEditPrg"
        Me.menEditPrg.Size = New System.Drawing.Size(306, 22)
        Me.menEditPrg.Text = "Programm&einstellungen"
        '
        'menTest
        '
        Me.menTest.Name = "menTest"
        Me.menTest.Size = New System.Drawing.Size(306, 22)
        Me.menTest.Text = "Test"
        Me.menTest.Visible = False
        '
        'menCreateKoeffFile
        '
        Me.menCreateKoeffFile.Name = "menCreateKoeffFile"
        Me.menCreateKoeffFile.Size = New System.Drawing.Size(306, 22)
        Me.menCreateKoeffFile.Text = "&Koeffizientendatei erzeugen"
        '
        'SpeicherreservierungToolStripMenuItem
        '
        Me.SpeicherreservierungToolStripMenuItem.Name = "SpeicherreservierungToolStripMenuItem"
        Me.SpeicherreservierungToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.SpeicherreservierungToolStripMenuItem.Text = "Test: Speicherreservierung"
        Me.SpeicherreservierungToolStripMenuItem.Visible = False
        '
        'menCreateFileAno
        '
        Me.menCreateFileAno.Name = "menCreateFileAno"
        Me.menCreateFileAno.Size = New System.Drawing.Size(306, 22)
        Me.menCreateFileAno.Text = "&Punktdatei mit Schwereanomalien erzeugen"
        '
        'DeleteDigiAtlas
        '
        Me.DeleteDigiAtlas.Name = "DeleteDigiAtlas"
        Me.DeleteDigiAtlas.Size = New System.Drawing.Size(306, 22)
        Me.DeleteDigiAtlas.Text = "&Schwereanomalien in DigiAtlas löschen"
        Me.DeleteDigiAtlas.Visible = False
        '
        'menCreateLINIVFile
        '
        Me.menCreateLINIVFile.Name = "menCreateLINIVFile"
        Me.menCreateLINIVFile.Size = New System.Drawing.Size(306, 22)
        Me.menCreateLINIVFile.Text = "&LINIV-Punktdatei erzeugen"
        '
        'LetzteMeldungenToolStripMenuItem
        '
        Me.LetzteMeldungenToolStripMenuItem.Name = "LetzteMeldungenToolStripMenuItem"
        Me.LetzteMeldungenToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.LetzteMeldungenToolStripMenuItem.Text = "letzte &Meldungen"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenPrgInfo, Me.MenDoku, Me.ELNOLIOImWebToolStripMenuItem, Me.AufNeueVersionPrüfenToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem1.Text = "&?"
        '
        'MenPrgInfo
        '
        Me.MenPrgInfo.Name = "MenPrgInfo"
        Me.MenPrgInfo.Size = New System.Drawing.Size(213, 22)
        Me.MenPrgInfo.Text = "&Info"
        '
        'MenDoku
        '
        Me.MenDoku.Name = "MenDoku"
        Me.MenDoku.Size = New System.Drawing.Size(213, 22)
        Me.MenDoku.Text = "Programm&dokumentation"
        '
        'ELNOLIOImWebToolStripMenuItem
        '
        Me.ELNOLIOImWebToolStripMenuItem.Image = CType(resources.GetObject("ELNOLIOImWebToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ELNOLIOImWebToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ELNOLIOImWebToolStripMenuItem.Name = "ELNOLIOImWebToolStripMenuItem"
        Me.ELNOLIOImWebToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.ELNOLIOImWebToolStripMenuItem.Text = "ELNOLIO im Web"
        '
        'AufNeueVersionPrüfenToolStripMenuItem
        '
        Me.AufNeueVersionPrüfenToolStripMenuItem.Image = CType(resources.GetObject("AufNeueVersionPrüfenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AufNeueVersionPrüfenToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AufNeueVersionPrüfenToolStripMenuItem.Name = "AufNeueVersionPrüfenToolStripMenuItem"
        Me.AufNeueVersionPrüfenToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.AufNeueVersionPrüfenToolStripMenuItem.Text = "Auf neue Version prüfen"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbOpen, Me.tbStart, Me.tbDoku, Me.tbExit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(796, 39)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbOpen
        '
        Me.tbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbOpen.Image = CType(resources.GetObject("tbOpen.Image"), System.Drawing.Image)
        Me.tbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbOpen.Name = "tbOpen"
        Me.tbOpen.Size = New System.Drawing.Size(36, 36)
        Me.tbOpen.Text = "Verfahren öffnen"
        '
        'tbStart
        '
        Me.tbStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbStart.Image = CType(resources.GetObject("tbStart.Image"), System.Drawing.Image)
        Me.tbStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbStart.Name = "tbStart"
        Me.tbStart.Size = New System.Drawing.Size(36, 36)
        Me.tbStart.Text = "Interpolation starten"
        '
        'tbDoku
        '
        Me.tbDoku.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDoku.Image = CType(resources.GetObject("tbDoku.Image"), System.Drawing.Image)
        Me.tbDoku.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDoku.Name = "tbDoku"
        Me.tbDoku.Size = New System.Drawing.Size(36, 36)
        Me.tbDoku.Text = "Programmdokumentation"
        '
        'tbExit
        '
        Me.tbExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbExit.Image = CType(resources.GetObject("tbExit.Image"), System.Drawing.Image)
        Me.tbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbExit.Name = "tbExit"
        Me.tbExit.Size = New System.Drawing.Size(36, 36)
        Me.tbExit.Text = "Programm beenden"
        '
        'statBar
        '
        Me.statBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statArtInt})
        Me.statBar.Location = New System.Drawing.Point(0, 524)
        Me.statBar.Name = "statBar"
        Me.statBar.Size = New System.Drawing.Size(796, 22)
        Me.statBar.TabIndex = 7
        Me.statBar.Text = "StatusStrip1"
        '
        'statArtInt
        '
        Me.statArtInt.Name = "statArtInt"
        Me.statArtInt.Size = New System.Drawing.Size(94, 17)
        Me.statArtInt.Text = "Interpolationsart"
        Me.statArtInt.ToolTipText = "Interpolationsart"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 546)
        Me.Controls.Add(Me.statBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "FrmMain"
        Me.Text = "ELNOLIO"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.statBar.ResumeLayout(False)
        Me.statBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents menPrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menPrjOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menPrjClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menWork As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menInterpolation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menWorkPrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViews As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewSP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewNP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewGrafik As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenPrgInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenDoku As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDiaOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDoku As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents menEditPrg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menShowFileResult As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowFileProtokoll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowFilePrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowFileAFIS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowFileLINIV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowFileIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menAktLINIVDatei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCreateAFISFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents statBar As System.Windows.Forms.StatusStrip
    Public WithEvents statArtInt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents menCreateKoeffFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menPrjAkt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowGelaendemodell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpeicherreservierungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCreateFileAno As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteDigiAtlas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LetzteMeldungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCreateLINIVFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menExportGebiet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menRecentFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menEnde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menSaveIso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menPrjSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ELNOLIOImWebToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AufNeueVersionPrüfenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
