Partial Public Class frmViewKnotenpunkte
    Inherits System.Windows.Forms.Form

    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menDeleteKnoten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KnotenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menShowPunktlage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents viewAbschnitte As System.Windows.Forms.ListView

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents txtAnzahl As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewKnotenpunkte))
        Me.viewAbschnitte = New System.Windows.Forms.ListView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menDeleteKnoten = New System.Windows.Forms.ToolStripMenuItem
        Me.KnotenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.menShowPunktlage = New System.Windows.Forms.ToolStripMenuItem
        Me.txtAnzahl = New System.Windows.Forms.TextBox
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'viewAbschnitte
        '
        Me.viewAbschnitte.ContextMenuStrip = Me.ContextMenuStrip1
        Me.viewAbschnitte.Location = New System.Drawing.Point(0, 0)
        Me.viewAbschnitte.Name = "viewAbschnitte"
        Me.viewAbschnitte.Size = New System.Drawing.Size(331, 392)
        Me.viewAbschnitte.TabIndex = 32
        Me.viewAbschnitte.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menDeleteKnoten, Me.KnotenToolStripMenuItem, Me.menShowPunktlage})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(179, 92)
        '
        'menDeleteKnoten
        '
        Me.menDeleteKnoten.Name = "menDeleteKnoten"
        Me.menDeleteKnoten.Size = New System.Drawing.Size(178, 22)
        Me.menDeleteKnoten.Text = "Knoten aufheben"
        '
        'KnotenToolStripMenuItem
        '
        Me.KnotenToolStripMenuItem.Name = "KnotenToolStripMenuItem"
        Me.KnotenToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.KnotenToolStripMenuItem.Text = "Knoten "
        '
        'menShowPunktlage
        '
        Me.menShowPunktlage.Name = "menShowPunktlage"
        Me.menShowPunktlage.Size = New System.Drawing.Size(178, 22)
        Me.menShowPunktlage.Text = "Punktlage anzeigen"
        '
        'txtAnzahl
        '
        Me.txtAnzahl.Location = New System.Drawing.Point(345, 12)
        Me.txtAnzahl.Name = "txtAnzahl"
        Me.txtAnzahl.Size = New System.Drawing.Size(88, 20)
        Me.txtAnzahl.TabIndex = 33
        '
        'frmViewKnotenpunkte
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(445, 394)
        Me.Controls.Add(Me.viewAbschnitte)
        Me.Controls.Add(Me.txtAnzahl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewKnotenpunkte"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Knotenpunkte"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
