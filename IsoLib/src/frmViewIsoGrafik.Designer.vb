<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewIsoGrafik
    Inherits PelroRix.FrmViewVermGrafik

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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewIsoGrafik))
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panTools.SuspendLayout()
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.TestToolStripMenuItem.Text = "Test"
        '
        'frmViewIsoGrafik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(670, 632)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewIsoGrafik"
        Me.Controls.SetChildIndex(Me.Pic, 0)
        Me.Controls.SetChildIndex(Me.panTools, 0)
        Me.panTools.ResumeLayout(False)
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
