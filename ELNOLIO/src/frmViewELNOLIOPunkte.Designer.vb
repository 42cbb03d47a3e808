<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewELNOLIOPunkte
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewELNOLIOPunkte))
        Me.txtAnzPunkte = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.viewPunkte = New System.Windows.Forms.ListView()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.grpKoeff = New System.Windows.Forms.GroupBox()
        Me.txtKoeff3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtKoeff2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtKoeff1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.panInfo = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menShowPunktlage = New System.Windows.Forms.ToolStripMenuItem()
        Me.grpKoeff.SuspendLayout()
        Me.panInfo.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAnzPunkte
        '
        Me.txtAnzPunkte.Enabled = False
        Me.txtAnzPunkte.Location = New System.Drawing.Point(18, 28)
        Me.txtAnzPunkte.Name = "txtAnzPunkte"
        Me.txtAnzPunkte.Size = New System.Drawing.Size(72, 20)
        Me.txtAnzPunkte.TabIndex = 40
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(18, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Anzahl Punkte"
        '
        'viewPunkte
        '
        Me.viewPunkte.ContextMenuStrip = Me.ContextMenuStrip1
        Me.viewPunkte.Location = New System.Drawing.Point(0, 0)
        Me.viewPunkte.Name = "viewPunkte"
        Me.viewPunkte.Size = New System.Drawing.Size(400, 344)
        Me.viewPunkte.TabIndex = 39
        Me.viewPunkte.UseCompatibleStateImageBehavior = False
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(26, 324)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 32)
        Me.cmdOK.TabIndex = 42
        Me.cmdOK.Text = "OK"
        '
        'grpKoeff
        '
        Me.grpKoeff.Controls.Add(Me.txtKoeff3)
        Me.grpKoeff.Controls.Add(Me.Label4)
        Me.grpKoeff.Controls.Add(Me.txtKoeff2)
        Me.grpKoeff.Controls.Add(Me.Label3)
        Me.grpKoeff.Controls.Add(Me.txtKoeff1)
        Me.grpKoeff.Controls.Add(Me.Label2)
        Me.grpKoeff.Location = New System.Drawing.Point(13, 82)
        Me.grpKoeff.Name = "grpKoeff"
        Me.grpKoeff.Size = New System.Drawing.Size(104, 155)
        Me.grpKoeff.TabIndex = 49
        Me.grpKoeff.TabStop = False
        Me.grpKoeff.Text = "Lagerung"
        '
        'txtKoeff3
        '
        Me.txtKoeff3.Enabled = False
        Me.txtKoeff3.Location = New System.Drawing.Point(8, 124)
        Me.txtKoeff3.Name = "txtKoeff3"
        Me.txtKoeff3.Size = New System.Drawing.Size(72, 20)
        Me.txtKoeff3.TabIndex = 53
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "3. Koeffizient"
        '
        'txtKoeff2
        '
        Me.txtKoeff2.Enabled = False
        Me.txtKoeff2.Location = New System.Drawing.Point(8, 85)
        Me.txtKoeff2.Name = "txtKoeff2"
        Me.txtKoeff2.Size = New System.Drawing.Size(72, 20)
        Me.txtKoeff2.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "2. Koeffizient"
        '
        'txtKoeff1
        '
        Me.txtKoeff1.Enabled = False
        Me.txtKoeff1.Location = New System.Drawing.Point(8, 46)
        Me.txtKoeff1.Name = "txtKoeff1"
        Me.txtKoeff1.Size = New System.Drawing.Size(72, 20)
        Me.txtKoeff1.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "1. Koeffizient"
        '
        'panInfo
        '
        Me.panInfo.Controls.Add(Me.Label1)
        Me.panInfo.Controls.Add(Me.grpKoeff)
        Me.panInfo.Controls.Add(Me.txtAnzPunkte)
        Me.panInfo.Controls.Add(Me.cmdOK)
        Me.panInfo.Dock = System.Windows.Forms.DockStyle.Right
        Me.panInfo.Location = New System.Drawing.Point(448, 0)
        Me.panInfo.Name = "panInfo"
        Me.panInfo.Size = New System.Drawing.Size(130, 379)
        Me.panInfo.TabIndex = 50
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menShowPunktlage})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(178, 26)
        '
        'menShowPunktlage
        '
        Me.menShowPunktlage.Name = "menShowPunktlage"
        Me.menShowPunktlage.Size = New System.Drawing.Size(177, 22)
        Me.menShowPunktlage.Text = "Punktlage anzeigen"
        '
        'frmViewELNOLIOPunkte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 379)
        Me.Controls.Add(Me.panInfo)
        Me.Controls.Add(Me.viewPunkte)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewELNOLIOPunkte"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmViewELNOLIOPunkte"
        Me.grpKoeff.ResumeLayout(False)
        Me.grpKoeff.PerformLayout()
        Me.panInfo.ResumeLayout(False)
        Me.panInfo.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtAnzPunkte As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents viewPunkte As System.Windows.Forms.ListView
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpKoeff As System.Windows.Forms.GroupBox
    Friend WithEvents txtKoeff3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtKoeff2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKoeff1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents panInfo As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menShowPunktlage As System.Windows.Forms.ToolStripMenuItem
End Class
