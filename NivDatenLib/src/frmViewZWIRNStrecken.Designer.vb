<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewZWIRNStrecken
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewZWIRNStrecken))
        Me.viewStrecken = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menShowStrecke = New System.Windows.Forms.ToolStripMenuItem()
        Me.menChooseStrecke = New System.Windows.Forms.ToolStripMenuItem()
        Me.menChooseAllStrecken = New System.Windows.Forms.ToolStripMenuItem()
        Me.menChooseNothing = New System.Windows.Forms.ToolStripMenuItem()
        Me.AuswahlSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menShowPunktlageA = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowPunktlageE = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowStreckenAP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowStreckenEP = New System.Windows.Forms.ToolStripMenuItem()
        Me.StreckeZuPunktSuchenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.statAnzStrecken = New System.Windows.Forms.ToolStripLabel()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'viewStrecken
        '
        Me.viewStrecken.ContextMenuStrip = Me.ContextMenuStrip1
        Me.viewStrecken.Dock = System.Windows.Forms.DockStyle.Top
        Me.viewStrecken.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.viewStrecken.Location = New System.Drawing.Point(0, 0)
        Me.viewStrecken.Name = "viewStrecken"
        Me.viewStrecken.Size = New System.Drawing.Size(444, 432)
        Me.viewStrecken.TabIndex = 33
        Me.viewStrecken.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menShowStrecke, Me.menChooseStrecke, Me.menChooseAllStrecken, Me.menChooseNothing, Me.AuswahlSpeichernToolStripMenuItem, Me.ToolStripMenuItem1, Me.menShowPunktlageA, Me.menShowPunktlageE, Me.ToolStripMenuItem2, Me.ShowStreckenAP, Me.ShowStreckenEP, Me.ToolStripMenuItem3, Me.StreckeZuPunktSuchenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(273, 264)
        '
        'menShowStrecke
        '
        Me.menShowStrecke.Name = "menShowStrecke"
        Me.menShowStrecke.Size = New System.Drawing.Size(272, 22)
        Me.menShowStrecke.Text = "Streckendaten anzeigen"
        '
        'menChooseStrecke
        '
        Me.menChooseStrecke.Name = "menChooseStrecke"
        Me.menChooseStrecke.Size = New System.Drawing.Size(272, 22)
        Me.menChooseStrecke.Text = "Streckenauswahl ändern"
        '
        'menChooseAllStrecken
        '
        Me.menChooseAllStrecken.Name = "menChooseAllStrecken"
        Me.menChooseAllStrecken.Size = New System.Drawing.Size(272, 22)
        Me.menChooseAllStrecken.Text = "alle Strecken auswählen"
        '
        'menChooseNothing
        '
        Me.menChooseNothing.Name = "menChooseNothing"
        Me.menChooseNothing.Size = New System.Drawing.Size(272, 22)
        Me.menChooseNothing.Text = "keine Strecke auswählen"
        '
        'AuswahlSpeichernToolStripMenuItem
        '
        Me.AuswahlSpeichernToolStripMenuItem.Name = "AuswahlSpeichernToolStripMenuItem"
        Me.AuswahlSpeichernToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.AuswahlSpeichernToolStripMenuItem.Text = "Auswahl exportieren"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(269, 6)
        '
        'menShowPunktlageA
        '
        Me.menShowPunktlageA.Name = "menShowPunktlageA"
        Me.menShowPunktlageA.Size = New System.Drawing.Size(272, 22)
        Me.menShowPunktlageA.Text = "Punktlage Anfangspunkt visualisieren"
        '
        'menShowPunktlageE
        '
        Me.menShowPunktlageE.Name = "menShowPunktlageE"
        Me.menShowPunktlageE.Size = New System.Drawing.Size(272, 22)
        Me.menShowPunktlageE.Text = "Punktlage Endpunkt visualisieren"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(269, 6)
        '
        'ShowStreckenAP
        '
        Me.ShowStreckenAP.Name = "ShowStreckenAP"
        Me.ShowStreckenAP.Size = New System.Drawing.Size(272, 22)
        Me.ShowStreckenAP.Text = "Strecken zum Anfangspunkt auflisten"
        '
        'ShowStreckenEP
        '
        Me.ShowStreckenEP.Name = "ShowStreckenEP"
        Me.ShowStreckenEP.Size = New System.Drawing.Size(272, 22)
        Me.ShowStreckenEP.Text = "Strecken zum Endpunkt auflisten"
        '
        'StreckeZuPunktSuchenToolStripMenuItem
        '
        Me.StreckeZuPunktSuchenToolStripMenuItem.Name = "StreckeZuPunktSuchenToolStripMenuItem"
        Me.StreckeZuPunktSuchenToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.StreckeZuPunktSuchenToolStripMenuItem.Text = "Strecke zu Punkt suchen"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statAnzStrecken})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 434)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(444, 25)
        Me.ToolStrip1.TabIndex = 36
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'statAnzStrecken
        '
        Me.statAnzStrecken.Name = "statAnzStrecken"
        Me.statAnzStrecken.Size = New System.Drawing.Size(89, 22)
        Me.statAnzStrecken.Text = "ToolStripLabel1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(269, 6)
        '
        'frmViewZWIRNStrecken
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 459)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.viewStrecken)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewZWIRNStrecken"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Strecken"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents viewStrecken As System.Windows.Forms.ListView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents statAnzStrecken As System.Windows.Forms.ToolStripLabel
    Friend WithEvents menChooseStrecke As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AuswahlSpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents menChooseAllStrecken As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menChooseNothing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowPunktlageA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menShowPunktlageE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowStrecke As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowStreckenAP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowStreckenEP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StreckeZuPunktSuchenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
End Class
