<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowFile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Brows = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'Brows
        '
        Me.Brows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Brows.Location = New System.Drawing.Point(0, 0)
        Me.Brows.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Brows.Name = "Brows"
        Me.Brows.Size = New System.Drawing.Size(612, 618)
        Me.Brows.TabIndex = 0
        '
        'frmShowFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(612, 618)
        Me.Controls.Add(Me.Brows)
        Me.Name = "frmShowFile"
        Me.Text = "frmShowFile"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Brows As System.Windows.Forms.WebBrowser
End Class
