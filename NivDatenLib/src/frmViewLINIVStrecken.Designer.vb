<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewLINIVStrecken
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewLINIVStrecken))
        Me.viewStrecken = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menShowStreckenlage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menSelectStrecken = New System.Windows.Forms.ToolStripMenuItem()
        Me.menInversAuswahl = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.menChangeColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.menDeleteAuswahl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menAktView = New System.Windows.Forms.ToolStripMenuItem()
        Me.menMittleStrecken = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statAnzPunkte = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.ColorDia = New System.Windows.Forms.ColorDialog()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'viewStrecken
        '
        Me.viewStrecken.ContextMenuStrip = Me.ContextMenuStrip1
        Me.viewStrecken.Dock = System.Windows.Forms.DockStyle.Top
        Me.viewStrecken.Location = New System.Drawing.Point(0, 0)
        Me.viewStrecken.Name = "viewStrecken"
        Me.viewStrecken.Size = New System.Drawing.Size(680, 344)
        Me.viewStrecken.TabIndex = 41
        Me.viewStrecken.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menShowStreckenlage, Me.ToolStripMenuItem2, Me.menSelectStrecken, Me.menInversAuswahl, Me.menSaveAs, Me.menChangeColor, Me.menDeleteAuswahl, Me.ToolStripMenuItem1, Me.menAktView, Me.menMittleStrecken})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(319, 214)
        '
        'menShowStreckenlage
        '
        Me.menShowStreckenlage.Name = "menShowStreckenlage"
        Me.menShowStreckenlage.Size = New System.Drawing.Size(318, 22)
        Me.menShowStreckenlage.Text = "Streckenlage anzeigen"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(315, 6)
        '
        'menSelectStrecken
        '
        Me.menSelectStrecken.Name = "menSelectStrecken"
        Me.menSelectStrecken.Size = New System.Drawing.Size(318, 22)
        Me.menSelectStrecken.Text = "Strecke(n) auswählen oder Auswahl aufheben"
        '
        'menInversAuswahl
        '
        Me.menInversAuswahl.Name = "menInversAuswahl"
        Me.menInversAuswahl.Size = New System.Drawing.Size(318, 22)
        Me.menInversAuswahl.Text = "Auswahl umkehren"
        '
        'menSaveAs
        '
        Me.menSaveAs.Name = "menSaveAs"
        Me.menSaveAs.Size = New System.Drawing.Size(318, 22)
        Me.menSaveAs.Text = "ausgewählte Strecken speichern unter"
        '
        'menChangeColor
        '
        Me.menChangeColor.Name = "menChangeColor"
        Me.menChangeColor.Size = New System.Drawing.Size(318, 22)
        Me.menChangeColor.Text = "Zeichenfarbe für ausgewählte Strecken ändern"
        '
        'menDeleteAuswahl
        '
        Me.menDeleteAuswahl.Name = "menDeleteAuswahl"
        Me.menDeleteAuswahl.Size = New System.Drawing.Size(318, 22)
        Me.menDeleteAuswahl.Text = "Auswahl aller Strecken aufheben"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(315, 6)
        '
        'menAktView
        '
        Me.menAktView.Name = "menAktView"
        Me.menAktView.Size = New System.Drawing.Size(318, 22)
        Me.menAktView.Text = "Ansicht aktualieren"
        '
        'menMittleStrecken
        '
        Me.menMittleStrecken.Name = "menMittleStrecken"
        Me.menMittleStrecken.Size = New System.Drawing.Size(318, 22)
        Me.menMittleStrecken.Text = "Strecken mitteln"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statAnzPunkte})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 573)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(680, 22)
        Me.StatusStrip1.TabIndex = 42
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statAnzPunkte
        '
        Me.statAnzPunkte.Name = "statAnzPunkte"
        Me.statAnzPunkte.Size = New System.Drawing.Size(121, 17)
        Me.statAnzPunkte.Text = "ToolStripStatusLabel1"
        '
        'frmViewLINIVStrecken
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 595)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.viewStrecken)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewLINIVStrecken"
        Me.Text = "LINIV-Streckendaten"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents viewStrecken As ListView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents statAnzPunkte As ToolStripStatusLabel
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents menSaveAs As ToolStripMenuItem
    Friend WithEvents FileDiaSave As SaveFileDialog
    Friend WithEvents menShowStreckenlage As ToolStripMenuItem
    Friend WithEvents menSelectStrecken As ToolStripMenuItem
    Friend WithEvents menInversAuswahl As ToolStripMenuItem
    Friend WithEvents menAktView As ToolStripMenuItem
    Friend WithEvents menDeleteAuswahl As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents menChangeColor As ToolStripMenuItem
    Friend WithEvents ColorDia As ColorDialog
    Friend WithEvents menMittleStrecken As ToolStripMenuItem
End Class
