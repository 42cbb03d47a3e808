<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewZWIRNHRStrecke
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewZWIRNHRStrecke))
        Me.cmdPunktE = New System.Windows.Forms.Button()
        Me.cmdPunktA = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtEP = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtAP = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHin = New System.Windows.Forms.Button()
        Me.cmdRueck = New System.Windows.Forms.Button()
        Me.txtDh = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtWeg = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmdPunktE
        '
        Me.cmdPunktE.Location = New System.Drawing.Point(157, 62)
        Me.cmdPunktE.Name = "cmdPunktE"
        Me.cmdPunktE.Size = New System.Drawing.Size(106, 19)
        Me.cmdPunktE.TabIndex = 114
        Me.cmdPunktE.Text = "Punktinformation"
        Me.cmdPunktE.UseVisualStyleBackColor = True
        '
        'cmdPunktA
        '
        Me.cmdPunktA.Location = New System.Drawing.Point(30, 62)
        Me.cmdPunktA.Name = "cmdPunktA"
        Me.cmdPunktA.Size = New System.Drawing.Size(106, 19)
        Me.cmdPunktA.TabIndex = 113
        Me.cmdPunktA.Text = "Punktinformation"
        Me.cmdPunktA.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.Enabled = False
        Me.Label25.Location = New System.Drawing.Point(157, 26)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(119, 16)
        Me.Label25.TabIndex = 112
        Me.Label25.Text = "nach"
        '
        'txtEP
        '
        Me.txtEP.Enabled = False
        Me.txtEP.Location = New System.Drawing.Point(157, 42)
        Me.txtEP.Name = "txtEP"
        Me.txtEP.Size = New System.Drawing.Size(106, 20)
        Me.txtEP.TabIndex = 111
        '
        'Label26
        '
        Me.Label26.Enabled = False
        Me.Label26.Location = New System.Drawing.Point(30, 26)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(88, 16)
        Me.Label26.TabIndex = 110
        Me.Label26.Text = "von"
        '
        'txtAP
        '
        Me.txtAP.Enabled = False
        Me.txtAP.Location = New System.Drawing.Point(30, 42)
        Me.txtAP.Name = "txtAP"
        Me.txtAP.Size = New System.Drawing.Size(106, 20)
        Me.txtAP.TabIndex = 109
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(80, 236)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(104, 32)
        Me.cmdOK.TabIndex = 115
        Me.cmdOK.Text = "OK"
        '
        'cmdHin
        '
        Me.cmdHin.Location = New System.Drawing.Point(30, 167)
        Me.cmdHin.Name = "cmdHin"
        Me.cmdHin.Size = New System.Drawing.Size(106, 19)
        Me.cmdHin.TabIndex = 116
        Me.cmdHin.Text = "Hinmessung"
        Me.cmdHin.UseVisualStyleBackColor = True
        '
        'cmdRueck
        '
        Me.cmdRueck.Location = New System.Drawing.Point(157, 167)
        Me.cmdRueck.Name = "cmdRueck"
        Me.cmdRueck.Size = New System.Drawing.Size(106, 19)
        Me.cmdRueck.TabIndex = 117
        Me.cmdRueck.Text = "Rückmessung"
        Me.cmdRueck.UseVisualStyleBackColor = True
        '
        'txtDh
        '
        Me.txtDh.Enabled = False
        Me.txtDh.Location = New System.Drawing.Point(30, 124)
        Me.txtDh.Name = "txtDh"
        Me.txtDh.Size = New System.Drawing.Size(106, 20)
        Me.txtDh.TabIndex = 118
        '
        'Label1
        '
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(30, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 16)
        Me.Label1.TabIndex = 119
        Me.Label1.Text = "Höhenunterschied [m]"
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(157, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 16)
        Me.Label2.TabIndex = 121
        Me.Label2.Text = "Messweg [m]"
        '
        'txtWeg
        '
        Me.txtWeg.Enabled = False
        Me.txtWeg.Location = New System.Drawing.Point(157, 124)
        Me.txtWeg.Name = "txtWeg"
        Me.txtWeg.Size = New System.Drawing.Size(106, 20)
        Me.txtWeg.TabIndex = 120
        '
        'frmViewZWIRNHRStrecke
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(288, 317)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtWeg)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDh)
        Me.Controls.Add(Me.cmdRueck)
        Me.Controls.Add(Me.cmdHin)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdPunktE)
        Me.Controls.Add(Me.cmdPunktA)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.txtEP)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.txtAP)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewZWIRNHRStrecke"
        Me.Text = "Strecke (gemittelt)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdPunktE As System.Windows.Forms.Button
    Friend WithEvents cmdPunktA As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtEP As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtAP As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHin As System.Windows.Forms.Button
    Friend WithEvents cmdRueck As System.Windows.Forms.Button
    Friend WithEvents txtDh As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtWeg As System.Windows.Forms.TextBox
End Class
