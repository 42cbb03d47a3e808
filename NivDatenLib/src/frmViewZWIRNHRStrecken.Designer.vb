<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewZWIRNHRStrecken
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewZWIRNHRStrecken))
        Me.viewStrecken = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menShowInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowStrecke = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowPunktlageA = New System.Windows.Forms.ToolStripMenuItem()
        Me.menShowPunktlageE = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.statAnzStrecken = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menSearchStreckeByPunkt = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.viewStrecken.MultiSelect = False
        Me.viewStrecken.Name = "viewStrecken"
        Me.viewStrecken.Size = New System.Drawing.Size(385, 451)
        Me.viewStrecken.TabIndex = 34
        Me.viewStrecken.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menShowInfo, Me.menShowStrecke, Me.menShowPunktlageA, Me.menShowPunktlageE, Me.ToolStripMenuItem1, Me.menSearchStreckeByPunkt})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(273, 142)
        '
        'menShowInfo
        '
        Me.menShowInfo.Name = "menShowInfo"
        Me.menShowInfo.Size = New System.Drawing.Size(272, 22)
        Me.menShowInfo.Text = "Streckendaten anzeigen"
        '
        'menShowStrecke
        '
        Me.menShowStrecke.Name = "menShowStrecke"
        Me.menShowStrecke.Size = New System.Drawing.Size(272, 22)
        Me.menShowStrecke.Text = "Strecke visualisieren"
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
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statAnzStrecken})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 653)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(385, 25)
        Me.ToolStrip1.TabIndex = 35
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'statAnzStrecken
        '
        Me.statAnzStrecken.Name = "statAnzStrecken"
        Me.statAnzStrecken.Size = New System.Drawing.Size(89, 22)
        Me.statAnzStrecken.Text = "ToolStripLabel1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(269, 6)
        '
        'menSearchStreckeByPunkt
        '
        Me.menSearchStreckeByPunkt.Name = "menSearchStreckeByPunkt"
        Me.menSearchStreckeByPunkt.Size = New System.Drawing.Size(272, 22)
        Me.menSearchStreckeByPunkt.Text = "Strecke zu Punkt suchen"
        '
        'frmViewZWIRNHRStrecken
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(385, 678)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.viewStrecken)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewZWIRNHRStrecken"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Strecken (gemittelt)"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents viewStrecken As System.Windows.Forms.ListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents statAnzStrecken As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menShowPunktlageA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowPunktlageE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowStrecke As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menSearchStreckeByPunkt As System.Windows.Forms.ToolStripMenuItem
End Class
