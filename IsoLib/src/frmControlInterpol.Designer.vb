<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControlInterpol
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControlInterpol))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStand = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtArtInt = New System.Windows.Forms.TextBox()
        Me.txtDetails = New System.Windows.Forms.TextBox()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(49, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 32)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Die Interpolation wird durchgeführt. Bitte warten"
        '
        'cmdBreak
        '
        Me.cmdBreak.Location = New System.Drawing.Point(146, 256)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(157, 40)
        Me.cmdBreak.TabIndex = 3
        Me.cmdBreak.Text = "Berechnung abbrechen"
        '
        'Timer1
        '
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(49, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Berechnungsstand"
        '
        'txtStand
        '
        Me.txtStand.Enabled = False
        Me.txtStand.Location = New System.Drawing.Point(52, 135)
        Me.txtStand.Name = "txtStand"
        Me.txtStand.Size = New System.Drawing.Size(360, 20)
        Me.txtStand.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(49, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Art der Interpolation:"
        '
        'txtArtInt
        '
        Me.txtArtInt.Enabled = False
        Me.txtArtInt.Location = New System.Drawing.Point(158, 72)
        Me.txtArtInt.Name = "txtArtInt"
        Me.txtArtInt.Size = New System.Drawing.Size(249, 20)
        Me.txtArtInt.TabIndex = 16
        '
        'txtDetails
        '
        Me.txtDetails.Enabled = False
        Me.txtDetails.Location = New System.Drawing.Point(52, 188)
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.Size = New System.Drawing.Size(360, 20)
        Me.txtDetails.TabIndex = 20
        '
        'lblDetails
        '
        Me.lblDetails.Location = New System.Drawing.Point(49, 169)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(128, 16)
        Me.lblDetails.TabIndex = 19
        Me.lblDetails.Text = "Details"
        '
        'frmControlInterpol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 317)
        Me.Controls.Add(Me.txtDetails)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.txtArtInt)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtStand)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmControlInterpol"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Interpolation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtStand As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtArtInt As System.Windows.Forms.TextBox
    Friend WithEvents txtDetails As System.Windows.Forms.TextBox
    Friend WithEvents lblDetails As System.Windows.Forms.Label
End Class
