<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewInterPunkt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewInterPunkt))
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.txtInterWert = New System.Windows.Forms.TextBox()
        Me.txtPKZ = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(129, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 51
        Me.Label7.Text = "X[m]"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(36, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Y[m]"
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(121, 87)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(70, 20)
        Me.txtX.TabIndex = 49
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(36, 87)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(70, 20)
        Me.txtY.TabIndex = 48
        '
        'txtInterWert
        '
        Me.txtInterWert.Location = New System.Drawing.Point(36, 135)
        Me.txtInterWert.Name = "txtInterWert"
        Me.txtInterWert.Size = New System.Drawing.Size(155, 20)
        Me.txtInterWert.TabIndex = 46
        '
        'txtPKZ
        '
        Me.txtPKZ.Location = New System.Drawing.Point(36, 39)
        Me.txtPKZ.Name = "txtPKZ"
        Me.txtPKZ.Size = New System.Drawing.Size(155, 20)
        Me.txtPKZ.TabIndex = 44
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(36, 119)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Interpolationswert [m]"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(36, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "PKZ"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(67, 177)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 32)
        Me.cmdOK.TabIndex = 52
        Me.cmdOK.Text = "OK"
        '
        'frmViewInterPunkt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(230, 236)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.txtInterWert)
        Me.Controls.Add(Me.txtPKZ)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewInterPunkt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Punktinformation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtInterWert As System.Windows.Forms.TextBox
    Friend WithEvents txtPKZ As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
