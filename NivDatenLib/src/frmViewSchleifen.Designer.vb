<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewSchleifen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents viewAbschnitte As System.Windows.Forms.ListView
    Friend WithEvents txtAnzahl As System.Windows.Forms.TextBox
    Friend WithEvents txtAnzNetze As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdKnoten As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewSchleifen))
        Me.viewAbschnitte = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menDrawSchleife = New System.Windows.Forms.ToolStripMenuItem()
        Me.menExportSchleifen = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtAnzahl = New System.Windows.Forms.TextBox()
        Me.txtAnzNetze = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdKnoten = New System.Windows.Forms.Button()
        Me.cmdAbschnitte = New System.Windows.Forms.Button()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.cmdPunkte = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'viewAbschnitte
        '
        Me.viewAbschnitte.ContextMenuStrip = Me.ContextMenuStrip1
        Me.viewAbschnitte.Location = New System.Drawing.Point(8, 8)
        Me.viewAbschnitte.Name = "viewAbschnitte"
        Me.viewAbschnitte.Size = New System.Drawing.Size(593, 432)
        Me.viewAbschnitte.TabIndex = 32
        Me.viewAbschnitte.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menDrawSchleife, Me.menExportSchleifen})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(188, 48)
        '
        'menDrawSchleife
        '
        Me.menDrawSchleife.Name = "menDrawSchleife"
        Me.menDrawSchleife.Size = New System.Drawing.Size(187, 22)
        Me.menDrawSchleife.Text = "Schleife zeichnen"
        '
        'menExportSchleifen
        '
        Me.menExportSchleifen.Name = "menExportSchleifen"
        Me.menExportSchleifen.Size = New System.Drawing.Size(187, 22)
        Me.menExportSchleifen.Text = "Schleifen exportieren"
        '
        'txtAnzahl
        '
        Me.txtAnzahl.Location = New System.Drawing.Point(618, 81)
        Me.txtAnzahl.Name = "txtAnzahl"
        Me.txtAnzahl.Size = New System.Drawing.Size(96, 20)
        Me.txtAnzahl.TabIndex = 33
        '
        'txtAnzNetze
        '
        Me.txtAnzNetze.Location = New System.Drawing.Point(618, 33)
        Me.txtAnzNetze.Name = "txtAnzNetze"
        Me.txtAnzNetze.Size = New System.Drawing.Size(96, 20)
        Me.txtAnzNetze.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(618, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 24)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Anzahl Netze"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(618, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Anzahl Schleifen"
        '
        'cmdKnoten
        '
        Me.cmdKnoten.Location = New System.Drawing.Point(618, 317)
        Me.cmdKnoten.Name = "cmdKnoten"
        Me.cmdKnoten.Size = New System.Drawing.Size(88, 32)
        Me.cmdKnoten.TabIndex = 37
        Me.cmdKnoten.Text = "Knoten"
        '
        'cmdAbschnitte
        '
        Me.cmdAbschnitte.Location = New System.Drawing.Point(618, 279)
        Me.cmdAbschnitte.Name = "cmdAbschnitte"
        Me.cmdAbschnitte.Size = New System.Drawing.Size(88, 32)
        Me.cmdAbschnitte.TabIndex = 38
        Me.cmdAbschnitte.Text = "Abschnitte"
        '
        'cmdPunkte
        '
        Me.cmdPunkte.Location = New System.Drawing.Point(618, 355)
        Me.cmdPunkte.Name = "cmdPunkte"
        Me.cmdPunkte.Size = New System.Drawing.Size(88, 32)
        Me.cmdPunkte.TabIndex = 39
        Me.cmdPunkte.Text = "Punktdaten"
        '
        'frmViewSchleifen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(739, 454)
        Me.Controls.Add(Me.cmdPunkte)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdAbschnitte)
        Me.Controls.Add(Me.cmdKnoten)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.viewAbschnitte)
        Me.Controls.Add(Me.txtAnzNetze)
        Me.Controls.Add(Me.txtAnzahl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewSchleifen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schleifen"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAbschnitte As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menDrawSchleife As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents menExportSchleifen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPunkte As System.Windows.Forms.Button
End Class
