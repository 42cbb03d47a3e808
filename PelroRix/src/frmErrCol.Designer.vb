Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrCol
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Kann mit dem Windows Form-Designer modifiziert werden.
    'Nicht mit dem Code-Editor bearbeiten.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrCol))
        Me.mTree = New System.Windows.Forms.TreeView()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.txtData = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menViewTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.menCloseUnterebenen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menOpenUnterebenen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menCloseParUnterebenen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menOpenParUnterebenen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menSetViewEbenen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.menSaveErr = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtInfo = New System.Windows.Forms.TextBox()
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.menOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileDiaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mTree
        '
        Me.mTree.Location = New System.Drawing.Point(0, 0)
        Me.mTree.Name = "mTree"
        Me.mTree.Size = New System.Drawing.Size(285, 136)
        Me.mTree.TabIndex = 1
        '
        'txtData
        '
        Me.txtData.BackColor = System.Drawing.SystemColors.Window
        Me.txtData.Location = New System.Drawing.Point(0, 201)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.ReadOnly = True
        Me.txtData.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtData.Size = New System.Drawing.Size(285, 137)
        Me.txtData.TabIndex = 2
        Me.txtData.WordWrap = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menViewTree, Me.ToolStripMenuItem3, Me.menCloseUnterebenen, Me.menOpenUnterebenen, Me.menSeparator1, Me.menCloseParUnterebenen, Me.menOpenParUnterebenen, Me.menSeparator2, Me.menSetViewEbenen, Me.menSeparator3, Me.menSaveErr, Me.menOpen})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(258, 204)
        '
        'menViewTree
        '
        Me.menViewTree.Name = "menViewTree"
        Me.menViewTree.Size = New System.Drawing.Size(257, 22)
        Me.menViewTree.Text = "Baumstruktur anzeigen"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(254, 6)
        '
        'menCloseUnterebenen
        '
        Me.menCloseUnterebenen.Name = "menCloseUnterebenen"
        Me.menCloseUnterebenen.Size = New System.Drawing.Size(257, 22)
        Me.menCloseUnterebenen.Text = "Unterebenen schließen"
        '
        'menOpenUnterebenen
        '
        Me.menOpenUnterebenen.Name = "menOpenUnterebenen"
        Me.menOpenUnterebenen.Size = New System.Drawing.Size(257, 22)
        Me.menOpenUnterebenen.Text = "Unterebenen öffnen"
        '
        'menSeparator1
        '
        Me.menSeparator1.Name = "menSeparator1"
        Me.menSeparator1.Size = New System.Drawing.Size(254, 6)
        '
        'menCloseParUnterebenen
        '
        Me.menCloseParUnterebenen.Name = "menCloseParUnterebenen"
        Me.menCloseParUnterebenen.Size = New System.Drawing.Size(257, 22)
        Me.menCloseParUnterebenen.Text = "Parallele Ebenen schließen"
        '
        'menOpenParUnterebenen
        '
        Me.menOpenParUnterebenen.Name = "menOpenParUnterebenen"
        Me.menOpenParUnterebenen.Size = New System.Drawing.Size(257, 22)
        Me.menOpenParUnterebenen.Text = "Parallele Ebenen öffnen"
        '
        'menSeparator2
        '
        Me.menSeparator2.Name = "menSeparator2"
        Me.menSeparator2.Size = New System.Drawing.Size(254, 6)
        '
        'menSetViewEbenen
        '
        Me.menSetViewEbenen.Name = "menSetViewEbenen"
        Me.menSetViewEbenen.Size = New System.Drawing.Size(257, 22)
        Me.menSetViewEbenen.Text = "Anzahl geöffnete Ebenen festlegen"
        '
        'menSeparator3
        '
        Me.menSeparator3.Name = "menSeparator3"
        Me.menSeparator3.Size = New System.Drawing.Size(254, 6)
        '
        'menSaveErr
        '
        Me.menSaveErr.Name = "menSaveErr"
        Me.menSaveErr.Size = New System.Drawing.Size(257, 22)
        Me.menSaveErr.Text = "Speichern"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtInfo)
        Me.Panel1.Controls.Add(Me.cmdBreak)
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 394)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(328, 100)
        Me.Panel1.TabIndex = 6
        Me.Panel1.Visible = False
        '
        'txtInfo
        '
        Me.txtInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInfo.Location = New System.Drawing.Point(48, 8)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInfo.Size = New System.Drawing.Size(227, 40)
        Me.txtInfo.TabIndex = 7
        Me.txtInfo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBreak.Location = New System.Drawing.Point(181, 61)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(73, 27)
        Me.cmdBreak.TabIndex = 6
        Me.cmdBreak.Text = "Nein"
        Me.cmdBreak.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(75, 61)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 27)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "Ja"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'menOpen
        '
        Me.menOpen.Name = "menOpen"
        Me.menOpen.Size = New System.Drawing.Size(257, 22)
        Me.menOpen.Text = "Öffnen"
        '
        'FileDiaOpen
        '
        '
        'frmErrCol
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdBreak
        Me.ClientSize = New System.Drawing.Size(328, 494)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.mTree)
        Me.Controls.Add(Me.txtData)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmErrCol"
        Me.Text = "frmErrCol"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents mTree As System.Windows.Forms.TreeView
    Friend WithEvents txtData As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menSaveErr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menViewTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents menCloseUnterebenen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menOpenUnterebenen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCloseParUnterebenen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menOpenParUnterebenen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menSetViewEbenen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDiaOpen As System.Windows.Forms.OpenFileDialog
End Class
