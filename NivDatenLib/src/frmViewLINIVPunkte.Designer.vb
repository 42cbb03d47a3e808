<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmViewLINIVPunkte
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewLINIVPunkte))
        Me.viewPunkte = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menShowPunktlage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.menSelectPunkte = New System.Windows.Forms.ToolStripMenuItem()
        Me.AuswahlUmkehrenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSetSymbolfarbe = New System.Windows.Forms.ToolStripMenuItem()
        Me.menChgSymbolSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.AuswahlAufhebenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menAuswahlListe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnsichtAktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menCheckDoppelt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menLoadInfos = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSaveInfos = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statAnzPunkte = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.FileDiaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ColorDia = New System.Windows.Forms.ColorDialog()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'viewPunkte
        '
        Me.viewPunkte.ContextMenuStrip = Me.ContextMenuStrip1
        Me.viewPunkte.Dock = System.Windows.Forms.DockStyle.Top
        Me.viewPunkte.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.viewPunkte.HideSelection = False
        Me.viewPunkte.Location = New System.Drawing.Point(0, 0)
        Me.viewPunkte.Name = "viewPunkte"
        Me.viewPunkte.Size = New System.Drawing.Size(635, 344)
        Me.viewPunkte.TabIndex = 40
        Me.viewPunkte.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.menShowPunktlage, Me.ToolStripMenuItem3, Me.menSelectPunkte, Me.AuswahlUmkehrenToolStripMenuItem, Me.AuswahlAufhebenToolStripMenuItem, Me.menAuswahlListe, Me.ToolStripSeparator1, Me.menSaveAs, Me.menSetSymbolfarbe, Me.menChgSymbolSize, Me.ToolStripMenuItem1, Me.AnsichtAktualisierenToolStripMenuItem, Me.menCheckDoppelt, Me.menLoadInfos, Me.menSaveInfos})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(313, 314)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(309, 6)
        '
        'menShowPunktlage
        '
        Me.menShowPunktlage.Name = "menShowPunktlage"
        Me.menShowPunktlage.Size = New System.Drawing.Size(312, 22)
        Me.menShowPunktlage.Text = "Punktlage anzeigen"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(309, 6)
        '
        'menSelectPunkte
        '
        Me.menSelectPunkte.Name = "menSelectPunkte"
        Me.menSelectPunkte.Size = New System.Drawing.Size(312, 22)
        Me.menSelectPunkte.Text = "Punkt(e) auswählen oder Auswahl aufheben"
        '
        'AuswahlUmkehrenToolStripMenuItem
        '
        Me.AuswahlUmkehrenToolStripMenuItem.Name = "AuswahlUmkehrenToolStripMenuItem"
        Me.AuswahlUmkehrenToolStripMenuItem.Size = New System.Drawing.Size(312, 22)
        Me.AuswahlUmkehrenToolStripMenuItem.Text = "Auswahl umkehren"
        '
        'menSaveAs
        '
        Me.menSaveAs.Name = "menSaveAs"
        Me.menSaveAs.Size = New System.Drawing.Size(312, 22)
        Me.menSaveAs.Text = "ausgewählte Punkte speichern unter"
        '
        'menSetSymbolfarbe
        '
        Me.menSetSymbolfarbe.Name = "menSetSymbolfarbe"
        Me.menSetSymbolfarbe.Size = New System.Drawing.Size(312, 22)
        Me.menSetSymbolfarbe.Text = "Symbolfarbe für ausgewählte Punkte setzen"
        Me.menSetSymbolfarbe.Visible = False
        '
        'menChgSymbolSize
        '
        Me.menChgSymbolSize.Name = "menChgSymbolSize"
        Me.menChgSymbolSize.Size = New System.Drawing.Size(312, 22)
        Me.menChgSymbolSize.Text = "Symbolgröße für ausgewählte Punkte ändern"
        Me.menChgSymbolSize.Visible = False
        '
        'AuswahlAufhebenToolStripMenuItem
        '
        Me.AuswahlAufhebenToolStripMenuItem.Name = "AuswahlAufhebenToolStripMenuItem"
        Me.AuswahlAufhebenToolStripMenuItem.Size = New System.Drawing.Size(312, 22)
        Me.AuswahlAufhebenToolStripMenuItem.Text = "Auswahl aller Punkte aufheben"
        '
        'menAuswahlListe
        '
        Me.menAuswahlListe.Name = "menAuswahlListe"
        Me.menAuswahlListe.Size = New System.Drawing.Size(312, 22)
        Me.menAuswahlListe.Text = "Auswahl anhand externer Punktliste"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(309, 6)
        '
        'AnsichtAktualisierenToolStripMenuItem
        '
        Me.AnsichtAktualisierenToolStripMenuItem.Name = "AnsichtAktualisierenToolStripMenuItem"
        Me.AnsichtAktualisierenToolStripMenuItem.Size = New System.Drawing.Size(312, 22)
        Me.AnsichtAktualisierenToolStripMenuItem.Text = "Ansicht aktualisieren"
        '
        'menCheckDoppelt
        '
        Me.menCheckDoppelt.Name = "menCheckDoppelt"
        Me.menCheckDoppelt.Size = New System.Drawing.Size(312, 22)
        Me.menCheckDoppelt.Text = "Lageidentitäten überprüfen"
        '
        'menLoadInfos
        '
        Me.menLoadInfos.Name = "menLoadInfos"
        Me.menLoadInfos.Size = New System.Drawing.Size(312, 22)
        Me.menLoadInfos.Text = "Zusatzinformationen laden"
        Me.menLoadInfos.Visible = False
        '
        'menSaveInfos
        '
        Me.menSaveInfos.Name = "menSaveInfos"
        Me.menSaveInfos.Size = New System.Drawing.Size(312, 22)
        Me.menSaveInfos.Text = "Zusatzinformationen speichern"
        Me.menSaveInfos.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statAnzPunkte})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 514)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(635, 22)
        Me.StatusStrip1.TabIndex = 41
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statAnzPunkte
        '
        Me.statAnzPunkte.Name = "statAnzPunkte"
        Me.statAnzPunkte.Size = New System.Drawing.Size(121, 17)
        Me.statAnzPunkte.Text = "ToolStripStatusLabel1"
        '
        'FileDiaOpen
        '
        Me.FileDiaOpen.FileName = "Datei auswählen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(309, 6)
        '
        'frmViewLINIVPunkte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 536)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.viewPunkte)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewLINIVPunkte"
        Me.Text = "LINIV-Punktdaten"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents viewPunkte As ListView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents statAnzPunkte As ToolStripStatusLabel
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents menShowPunktlage As ToolStripMenuItem
    Friend WithEvents menSaveAs As ToolStripMenuItem
    Friend WithEvents FileDiaSave As SaveFileDialog
    Friend WithEvents AuswahlUmkehrenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AuswahlAufhebenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents AnsichtAktualisierenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents menCheckDoppelt As ToolStripMenuItem
    Friend WithEvents menAuswahlListe As ToolStripMenuItem
    Friend WithEvents FileDiaOpen As OpenFileDialog
    Friend WithEvents menSelectPunkte As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents menSetSymbolfarbe As ToolStripMenuItem
    Friend WithEvents ColorDia As ColorDialog
    Friend WithEvents menChgSymbolSize As ToolStripMenuItem
    Friend WithEvents menSaveInfos As ToolStripMenuItem
    Friend WithEvents menLoadInfos As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
End Class
