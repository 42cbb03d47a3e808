<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmViewVermGrafik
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmViewVermGrafik))
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument()
        Me.PrintPrevDia = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDia = New System.Windows.Forms.PrintDialog()
        Me.statBar = New System.Windows.Forms.StatusStrip()
        Me.statStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statYPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statXPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statMassKarte = New System.Windows.Forms.ToolStripStatusLabel()
        Me.panTools = New System.Windows.Forms.Panel()
        Me.panColors = New System.Windows.Forms.Panel()
        Me.PicColors = New System.Windows.Forms.PictureBox()
        Me.PicMass = New System.Windows.Forms.PictureBox()
        Me.grpKarte = New System.Windows.Forms.GroupBox()
        Me.lblMass = New System.Windows.Forms.Label()
        Me.txtKarte = New System.Windows.Forms.TextBox()
        Me.trackDimm = New System.Windows.Forms.TrackBar()
        Me.lblDimmwert = New System.Windows.Forms.Label()
        Me.lblMassKarte = New System.Windows.Forms.Label()
        Me.cbMasskarte = New System.Windows.Forms.ComboBox()
        Me.ConMen1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menAktGrafik = New System.Windows.Forms.ToolStripMenuItem()
        Me.menAktGrafikBase = New System.Windows.Forms.ToolStripMenuItem()
        Me.menAktKarte = New System.Windows.Forms.ToolStripMenuItem()
        Me.menDeleteMarker = New System.Windows.Forms.ToolStripMenuItem()
        Me.menZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.menEinpassen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.menZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.menZoomAusschnitt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menDruck = New System.Windows.Forms.ToolStripMenuItem()
        Me.menPrintPrev = New System.Windows.Forms.ToolStripMenuItem()
        Me.menPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.menEditDruckOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViews = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewPunkte = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewPKZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewPKZohneTK = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewTK25Blattschnitte = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewGitterkreuze = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewKarte = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewLegende = New System.Windows.Forms.ToolStripMenuItem()
        Me.menInfos = New System.Windows.Forms.ToolStripMenuItem()
        Me.menViewPunktinfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menCopyGrafik = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSaveGrafik = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menSearchPunkt = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.Pic = New System.Windows.Forms.PictureBox()
        Me.statBar.SuspendLayout()
        Me.panTools.SuspendLayout()
        Me.panColors.SuspendLayout()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpKarte.SuspendLayout()
        CType(Me.trackDimm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConMen1.SuspendLayout()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintPrevDia
        '
        Me.PrintPrevDia.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPrevDia.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPrevDia.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPrevDia.Enabled = True
        Me.PrintPrevDia.Icon = CType(resources.GetObject("PrintPrevDia.Icon"), System.Drawing.Icon)
        Me.PrintPrevDia.Name = "PrintPrevDia"
        Me.PrintPrevDia.Visible = False
        '
        'PrintDia
        '
        Me.PrintDia.UseEXDialog = True
        '
        'statBar
        '
        Me.statBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statStatus, Me.statYPos, Me.statXPos, Me.statMassKarte})
        Me.statBar.Location = New System.Drawing.Point(0, 610)
        Me.statBar.Name = "statBar"
        Me.statBar.Size = New System.Drawing.Size(670, 22)
        Me.statBar.TabIndex = 2
        Me.statBar.Text = "StatusStrip1"
        '
        'statStatus
        '
        Me.statStatus.BackColor = System.Drawing.Color.GreenYellow
        Me.statStatus.Name = "statStatus"
        Me.statStatus.Size = New System.Drawing.Size(19, 17)
        Me.statStatus.Text = "    "
        Me.statStatus.ToolTipText = "Änderungsstatus: grün=unverändert, rot=verändert"
        '
        'statYPos
        '
        Me.statYPos.Name = "statYPos"
        Me.statYPos.Size = New System.Drawing.Size(65, 17)
        Me.statYPos.Text = "Rechtswert"
        Me.statYPos.ToolTipText = "Rechtswert"
        '
        'statXPos
        '
        Me.statXPos.Name = "statXPos"
        Me.statXPos.Size = New System.Drawing.Size(59, 17)
        Me.statXPos.Text = "Hochwert"
        Me.statXPos.ToolTipText = "Hochwert"
        '
        'statMassKarte
        '
        Me.statMassKarte.Name = "statMassKarte"
        Me.statMassKarte.Size = New System.Drawing.Size(87, 17)
        Me.statMassKarte.Text = "Kartenmaßstab"
        Me.statMassKarte.ToolTipText = "Kartenmaßstab"
        '
        'panTools
        '
        Me.panTools.Controls.Add(Me.panColors)
        Me.panTools.Controls.Add(Me.PicMass)
        Me.panTools.Controls.Add(Me.grpKarte)
        Me.panTools.Dock = System.Windows.Forms.DockStyle.Left
        Me.panTools.Location = New System.Drawing.Point(0, 0)
        Me.panTools.Name = "panTools"
        Me.panTools.Size = New System.Drawing.Size(116, 610)
        Me.panTools.TabIndex = 3
        Me.panTools.Visible = False
        '
        'panColors
        '
        Me.panColors.AutoScroll = True
        Me.panColors.Controls.Add(Me.PicColors)
        Me.panColors.Location = New System.Drawing.Point(4, 4)
        Me.panColors.Name = "panColors"
        Me.panColors.Size = New System.Drawing.Size(104, 282)
        Me.panColors.TabIndex = 75
        '
        'PicColors
        '
        Me.PicColors.Location = New System.Drawing.Point(3, 3)
        Me.PicColors.Name = "PicColors"
        Me.PicColors.Size = New System.Drawing.Size(98, 269)
        Me.PicColors.TabIndex = 2
        Me.PicColors.TabStop = False
        '
        'PicMass
        '
        Me.PicMass.Location = New System.Drawing.Point(4, 462)
        Me.PicMass.Name = "PicMass"
        Me.PicMass.Size = New System.Drawing.Size(104, 120)
        Me.PicMass.TabIndex = 74
        Me.PicMass.TabStop = False
        '
        'grpKarte
        '
        Me.grpKarte.Controls.Add(Me.lblMass)
        Me.grpKarte.Controls.Add(Me.txtKarte)
        Me.grpKarte.Controls.Add(Me.trackDimm)
        Me.grpKarte.Controls.Add(Me.lblDimmwert)
        Me.grpKarte.Controls.Add(Me.lblMassKarte)
        Me.grpKarte.Controls.Add(Me.cbMasskarte)
        Me.grpKarte.Location = New System.Drawing.Point(4, 292)
        Me.grpKarte.Name = "grpKarte"
        Me.grpKarte.Size = New System.Drawing.Size(104, 144)
        Me.grpKarte.TabIndex = 56
        Me.grpKarte.TabStop = False
        Me.grpKarte.Text = "Karte"
        '
        'lblMass
        '
        Me.lblMass.Location = New System.Drawing.Point(8, 103)
        Me.lblMass.Name = "lblMass"
        Me.lblMass.Size = New System.Drawing.Size(88, 16)
        Me.lblMass.TabIndex = 70
        Me.lblMass.Text = "Maßstab"
        '
        'txtKarte
        '
        Me.txtKarte.Enabled = False
        Me.txtKarte.Location = New System.Drawing.Point(8, 118)
        Me.txtKarte.Name = "txtKarte"
        Me.txtKarte.Size = New System.Drawing.Size(88, 20)
        Me.txtKarte.TabIndex = 69
        '
        'trackDimm
        '
        Me.trackDimm.AutoSize = False
        Me.trackDimm.LargeChange = 20
        Me.trackDimm.Location = New System.Drawing.Point(8, 80)
        Me.trackDimm.Maximum = 255
        Me.trackDimm.Minimum = 5
        Me.trackDimm.Name = "trackDimm"
        Me.trackDimm.Size = New System.Drawing.Size(80, 18)
        Me.trackDimm.SmallChange = 5
        Me.trackDimm.TabIndex = 34
        Me.trackDimm.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trackDimm.Value = 80
        '
        'lblDimmwert
        '
        Me.lblDimmwert.Location = New System.Drawing.Point(8, 64)
        Me.lblDimmwert.Name = "lblDimmwert"
        Me.lblDimmwert.Size = New System.Drawing.Size(88, 16)
        Me.lblDimmwert.TabIndex = 33
        Me.lblDimmwert.Text = "hell         dunkel"
        '
        'lblMassKarte
        '
        Me.lblMassKarte.Location = New System.Drawing.Point(8, 17)
        Me.lblMassKarte.Name = "lblMassKarte"
        Me.lblMassKarte.Size = New System.Drawing.Size(88, 16)
        Me.lblMassKarte.TabIndex = 22
        Me.lblMassKarte.Text = "Maßstabswahl"
        '
        'cbMasskarte
        '
        Me.cbMasskarte.Location = New System.Drawing.Point(8, 32)
        Me.cbMasskarte.Name = "cbMasskarte"
        Me.cbMasskarte.Size = New System.Drawing.Size(88, 21)
        Me.cbMasskarte.TabIndex = 21
        '
        'ConMen1
        '
        Me.ConMen1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menAktGrafik, Me.menZoom, Me.menDruck, Me.menViews, Me.menInfos, Me.ExportierenToolStripMenuItem, Me.ToolStripMenuItem1, Me.menSearchPunkt})
        Me.ConMen1.Name = "ConMen1"
        Me.ConMen1.Size = New System.Drawing.Size(151, 164)
        '
        'menAktGrafik
        '
        Me.menAktGrafik.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menAktGrafikBase, Me.menAktKarte, Me.menDeleteMarker})
        Me.menAktGrafik.Name = "menAktGrafik"
        Me.menAktGrafik.Size = New System.Drawing.Size(150, 22)
        Me.menAktGrafik.Text = "Aktualisieren"
        '
        'menAktGrafikBase
        '
        Me.menAktGrafikBase.Name = "menAktGrafikBase"
        Me.menAktGrafikBase.Size = New System.Drawing.Size(192, 22)
        Me.menAktGrafikBase.Text = "Grundzustand"
        '
        'menAktKarte
        '
        Me.menAktKarte.Name = "menAktKarte"
        Me.menAktKarte.Size = New System.Drawing.Size(192, 22)
        Me.menAktKarte.Text = "Karte"
        '
        'menDeleteMarker
        '
        Me.menDeleteMarker.Name = "menDeleteMarker"
        Me.menDeleteMarker.Size = New System.Drawing.Size(192, 22)
        Me.menDeleteMarker.Text = "Markierungen löschen"
        '
        'menZoom
        '
        Me.menZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menEinpassen, Me.menZoomIn, Me.menZoomOut, Me.menZoomAusschnitt})
        Me.menZoom.Name = "menZoom"
        Me.menZoom.Size = New System.Drawing.Size(150, 22)
        Me.menZoom.Text = "Zoomen"
        '
        'menEinpassen
        '
        Me.menEinpassen.Name = "menEinpassen"
        Me.menEinpassen.Size = New System.Drawing.Size(130, 22)
        Me.menEinpassen.Text = "Einpassen"
        '
        'menZoomIn
        '
        Me.menZoomIn.Name = "menZoomIn"
        Me.menZoomIn.Size = New System.Drawing.Size(130, 22)
        Me.menZoomIn.Text = "Zoom In"
        '
        'menZoomOut
        '
        Me.menZoomOut.Name = "menZoomOut"
        Me.menZoomOut.Size = New System.Drawing.Size(130, 22)
        Me.menZoomOut.Text = "Zoom Out"
        '
        'menZoomAusschnitt
        '
        Me.menZoomAusschnitt.Name = "menZoomAusschnitt"
        Me.menZoomAusschnitt.Size = New System.Drawing.Size(130, 22)
        Me.menZoomAusschnitt.Text = "Ausschnitt"
        '
        'menDruck
        '
        Me.menDruck.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menPrintPrev, Me.menPrint, Me.menEditDruckOptions})
        Me.menDruck.Name = "menDruck"
        Me.menDruck.Size = New System.Drawing.Size(150, 22)
        Me.menDruck.Text = "Druck"
        '
        'menPrintPrev
        '
        Me.menPrintPrev.Name = "menPrintPrev"
        Me.menPrintPrev.Size = New System.Drawing.Size(176, 22)
        Me.menPrintPrev.Text = "Druckvorschau"
        '
        'menPrint
        '
        Me.menPrint.Name = "menPrint"
        Me.menPrint.Size = New System.Drawing.Size(176, 22)
        Me.menPrint.Text = "Drucken"
        '
        'menEditDruckOptions
        '
        Me.menEditDruckOptions.Name = "menEditDruckOptions"
        Me.menEditDruckOptions.Size = New System.Drawing.Size(176, 22)
        Me.menEditDruckOptions.Text = "Druckeinstellungen"
        '
        'menViews
        '
        Me.menViews.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menViewPunkte, Me.menViewPKZ, Me.menViewPKZohneTK, Me.menViewTK25Blattschnitte, Me.menViewGitterkreuze, Me.menViewKarte, Me.menViewLegende})
        Me.menViews.Name = "menViews"
        Me.menViews.Size = New System.Drawing.Size(150, 22)
        Me.menViews.Text = "Ansichten"
        '
        'menViewPunkte
        '
        Me.menViewPunkte.Checked = True
        Me.menViewPunkte.CheckState = System.Windows.Forms.CheckState.Checked
        Me.menViewPunkte.Name = "menViewPunkte"
        Me.menViewPunkte.Size = New System.Drawing.Size(198, 22)
        Me.menViewPunkte.Text = "Punktsignatur anzeigen"
        '
        'menViewPKZ
        '
        Me.menViewPKZ.Name = "menViewPKZ"
        Me.menViewPKZ.Size = New System.Drawing.Size(198, 22)
        Me.menViewPKZ.Text = "PKZ mit TK"
        '
        'menViewPKZohneTK
        '
        Me.menViewPKZohneTK.Name = "menViewPKZohneTK"
        Me.menViewPKZohneTK.Size = New System.Drawing.Size(198, 22)
        Me.menViewPKZohneTK.Text = "PKZ ohne TK"
        '
        'menViewTK25Blattschnitte
        '
        Me.menViewTK25Blattschnitte.Name = "menViewTK25Blattschnitte"
        Me.menViewTK25Blattschnitte.Size = New System.Drawing.Size(198, 22)
        Me.menViewTK25Blattschnitte.Text = "TK25-Blattschnitte"
        '
        'menViewGitterkreuze
        '
        Me.menViewGitterkreuze.Name = "menViewGitterkreuze"
        Me.menViewGitterkreuze.Size = New System.Drawing.Size(198, 22)
        Me.menViewGitterkreuze.Text = "Gitterkreuze"
        '
        'menViewKarte
        '
        Me.menViewKarte.Name = "menViewKarte"
        Me.menViewKarte.Size = New System.Drawing.Size(198, 22)
        Me.menViewKarte.Text = "Karte hinterlegen"
        '
        'menViewLegende
        '
        Me.menViewLegende.Name = "menViewLegende"
        Me.menViewLegende.Size = New System.Drawing.Size(198, 22)
        Me.menViewLegende.Text = "Legende"
        '
        'menInfos
        '
        Me.menInfos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menViewPunktinfo})
        Me.menInfos.Name = "menInfos"
        Me.menInfos.Size = New System.Drawing.Size(150, 22)
        Me.menInfos.Text = "Informationen"
        '
        'menViewPunktinfo
        '
        Me.menViewPunktinfo.Name = "menViewPunktinfo"
        Me.menViewPunktinfo.Size = New System.Drawing.Size(168, 22)
        Me.menViewPunktinfo.Text = "Punktinformation"
        '
        'ExportierenToolStripMenuItem
        '
        Me.ExportierenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menCopyGrafik, Me.menSaveGrafik})
        Me.ExportierenToolStripMenuItem.Name = "ExportierenToolStripMenuItem"
        Me.ExportierenToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.ExportierenToolStripMenuItem.Text = "Exportieren"
        '
        'menCopyGrafik
        '
        Me.menCopyGrafik.Name = "menCopyGrafik"
        Me.menCopyGrafik.Size = New System.Drawing.Size(159, 22)
        Me.menCopyGrafik.Text = "Grafik kopieren"
        '
        'menSaveGrafik
        '
        Me.menSaveGrafik.Name = "menSaveGrafik"
        Me.menSaveGrafik.Size = New System.Drawing.Size(159, 22)
        Me.menSaveGrafik.Text = "Grafik speichern"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(147, 6)
        '
        'menSearchPunkt
        '
        Me.menSearchPunkt.Name = "menSearchPunkt"
        Me.menSearchPunkt.Size = New System.Drawing.Size(150, 22)
        Me.menSearchPunkt.Text = "Punkt suchen"
        '
        'Pic
        '
        Me.Pic.Location = New System.Drawing.Point(207, 112)
        Me.Pic.Name = "Pic"
        Me.Pic.Size = New System.Drawing.Size(366, 357)
        Me.Pic.TabIndex = 4
        Me.Pic.TabStop = False
        '
        'FrmViewVermGrafik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 632)
        Me.ContextMenuStrip = Me.ConMen1
        Me.Controls.Add(Me.Pic)
        Me.Controls.Add(Me.panTools)
        Me.Controls.Add(Me.statBar)
        Me.Name = "frmViewVermGrafik"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Grafik"
        Me.statBar.ResumeLayout(False)
        Me.statBar.PerformLayout()
        Me.panTools.ResumeLayout(False)
        Me.panColors.ResumeLayout(False)
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpKarte.ResumeLayout(False)
        Me.grpKarte.PerformLayout()
        CType(Me.trackDimm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConMen1.ResumeLayout(False)
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Public WithEvents PrintPrevDia As System.Windows.Forms.PrintPreviewDialog
    Public WithEvents PrintDia As System.Windows.Forms.PrintDialog
    Public WithEvents statBar As System.Windows.Forms.StatusStrip
    Friend WithEvents statYPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statXPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statMassKarte As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblMass As System.Windows.Forms.Label
    Friend WithEvents txtKarte As System.Windows.Forms.TextBox
    Friend WithEvents trackDimm As System.Windows.Forms.TrackBar
    Friend WithEvents lblDimmwert As System.Windows.Forms.Label
    Friend WithEvents lblMassKarte As System.Windows.Forms.Label
    Friend WithEvents cbMasskarte As System.Windows.Forms.ComboBox
    Friend WithEvents statStatus As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents grpKarte As System.Windows.Forms.GroupBox
    Public WithEvents panTools As System.Windows.Forms.Panel
    Public WithEvents PicMass As System.Windows.Forms.PictureBox
    Public WithEvents ConMen1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menEinpassen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menDruck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menPrintPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menEditDruckOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menAktGrafik As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menZoomAusschnitt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewPKZohneTK As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewTK25Blattschnitte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewKarte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewPunktinfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menViewGitterkreuze As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents PicColors As System.Windows.Forms.PictureBox
    Public WithEvents menInfos As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menSearchPunkt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menViewLegende As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menViews As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewPunkte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menAktGrafikBase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panColors As System.Windows.Forms.Panel
    Public WithEvents menAktKarte As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menViewPKZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menDeleteMarker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCopyGrafik As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menSaveGrafik As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
    Public WithEvents Pic As System.Windows.Forms.PictureBox
End Class
