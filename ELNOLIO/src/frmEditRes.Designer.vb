<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditRes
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMB = New System.Windows.Forms.Label()
        Me.txtMB = New System.Windows.Forms.TextBox()
        Me.cmdReservieren = New System.Windows.Forms.Button()
        Me.lblErgebnis = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblMB
        '
        Me.lblMB.AutoSize = True
        Me.lblMB.Location = New System.Drawing.Point(12, 15)
        Me.lblMB.Name = "lblMB"
        Me.lblMB.Size = New System.Drawing.Size(100, 13)
        Me.lblMB.TabIndex = 0
        Me.lblMB.Text = "Speicher in MByte:"
        '
        'txtMB
        '
        Me.txtMB.Location = New System.Drawing.Point(130, 12)
        Me.txtMB.Name = "txtMB"
        Me.txtMB.Size = New System.Drawing.Size(80, 20)
        Me.txtMB.TabIndex = 1
        Me.txtMB.Text = "100"
        '
        'cmdReservieren
        '
        Me.cmdReservieren.Location = New System.Drawing.Point(220, 10)
        Me.cmdReservieren.Name = "cmdReservieren"
        Me.cmdReservieren.Size = New System.Drawing.Size(90, 23)
        Me.cmdReservieren.TabIndex = 2
        Me.cmdReservieren.Text = "Reservieren"
        '
        'lblErgebnis
        '
        Me.lblErgebnis.Location = New System.Drawing.Point(12, 45)
        Me.lblErgebnis.Name = "lblErgebnis"
        Me.lblErgebnis.Size = New System.Drawing.Size(298, 40)
        Me.lblErgebnis.TabIndex = 3
        '
        'frmEditRes
        '
        Me.AcceptButton = Me.cmdReservieren
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 94)
        Me.Controls.Add(Me.lblMB)
        Me.Controls.Add(Me.txtMB)
        Me.Controls.Add(Me.cmdReservieren)
        Me.Controls.Add(Me.lblErgebnis)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditRes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Test: Speicherreservierung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMB As System.Windows.Forms.Label
    Friend WithEvents txtMB As System.Windows.Forms.TextBox
    Friend WithEvents cmdReservieren As System.Windows.Forms.Button
    Friend WithEvents lblErgebnis As System.Windows.Forms.Label
End Class
