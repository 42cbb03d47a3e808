<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewELNOLIOGrafik
    Inherits IsoLib.frmViewIsoGrafik

    'Für Windows Form Designer erforderlich.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.panTools.SuspendLayout()
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'frmViewELNOLIOGrafik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(670, 632)
        Me.Name = "frmViewELNOLIOGrafik"
        Me.Controls.SetChildIndex(Me.Pic, 0)
        Me.Controls.SetChildIndex(Me.panTools, 0)
        Me.panTools.ResumeLayout(False)
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
End Class
