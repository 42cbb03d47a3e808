<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPrntOptions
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

    Friend WithEvents txtRandLinks As System.Windows.Forms.TextBox
    Friend WithEvents txtRandOben As System.Windows.Forms.TextBox
    Friend WithEvents txtMass As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHoeheGesamt As System.Windows.Forms.TextBox
    Friend WithEvents txtBreiteGesamt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtRandRechts As System.Windows.Forms.TextBox
    Friend WithEvents txtRandUnten As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtMassH As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LblMassH As System.Windows.Forms.Label
    Friend WithEvents panMassH As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtRandLinks = New System.Windows.Forms.TextBox()
        Me.txtRandOben = New System.Windows.Forms.TextBox()
        Me.txtMass = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHoeheGesamt = New System.Windows.Forms.TextBox()
        Me.txtBreiteGesamt = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtRandRechts = New System.Windows.Forms.TextBox()
        Me.txtRandUnten = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.panMassH = New System.Windows.Forms.Panel()
        Me.txtMassH = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LblMassH = New System.Windows.Forms.Label()
        Me.panMassH.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtRandLinks
        '
        Me.txtRandLinks.Location = New System.Drawing.Point(8, 32)
        Me.txtRandLinks.Name = "txtRandLinks"
        Me.txtRandLinks.Size = New System.Drawing.Size(72, 20)
        Me.txtRandLinks.TabIndex = 30
        Me.txtRandLinks.Text = "10"
        '
        'txtRandOben
        '
        Me.txtRandOben.Location = New System.Drawing.Point(8, 104)
        Me.txtRandOben.Name = "txtRandOben"
        Me.txtRandOben.Size = New System.Drawing.Size(72, 20)
        Me.txtRandOben.TabIndex = 28
        Me.txtRandOben.Text = "10"
        '
        'txtMass
        '
        Me.txtMass.Location = New System.Drawing.Point(211, 32)
        Me.txtMass.Name = "txtMass"
        Me.txtMass.Size = New System.Drawing.Size(72, 20)
        Me.txtMass.TabIndex = 24
        Me.txtMass.Text = "100000"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(195, 36)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(16, 16)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "1:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Rand links [mm]"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Rand oben [mm]"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(211, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Maßstab Lage"
        '
        'txtHoeheGesamt
        '
        Me.txtHoeheGesamt.Location = New System.Drawing.Point(328, 104)
        Me.txtHoeheGesamt.Name = "txtHoeheGesamt"
        Me.txtHoeheGesamt.Size = New System.Drawing.Size(72, 20)
        Me.txtHoeheGesamt.TabIndex = 35
        Me.txtHoeheGesamt.Text = "100000"
        '
        'txtBreiteGesamt
        '
        Me.txtBreiteGesamt.Location = New System.Drawing.Point(328, 32)
        Me.txtBreiteGesamt.Name = "txtBreiteGesamt"
        Me.txtBreiteGesamt.Size = New System.Drawing.Size(72, 20)
        Me.txtBreiteGesamt.TabIndex = 33
        Me.txtBreiteGesamt.Text = "100000"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(328, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 16)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "Höhe insgesamt [cm]"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(328, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 16)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Breite insgesamt [cm]"
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBreak.Location = New System.Drawing.Point(232, 152)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(88, 32)
        Me.cmdBreak.TabIndex = 38
        Me.cmdBreak.Text = "Abbruch"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(120, 152)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 32)
        Me.cmdOK.TabIndex = 37
        Me.cmdOK.Text = "OK"
        '
        'txtRandRechts
        '
        Me.txtRandRechts.Location = New System.Drawing.Point(104, 32)
        Me.txtRandRechts.Name = "txtRandRechts"
        Me.txtRandRechts.Size = New System.Drawing.Size(72, 20)
        Me.txtRandRechts.TabIndex = 41
        Me.txtRandRechts.Text = "10"
        '
        'txtRandUnten
        '
        Me.txtRandUnten.Location = New System.Drawing.Point(104, 104)
        Me.txtRandUnten.Name = "txtRandUnten"
        Me.txtRandUnten.Size = New System.Drawing.Size(72, 20)
        Me.txtRandUnten.TabIndex = 39
        Me.txtRandUnten.Text = "10"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(104, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Rand rechts [mm]"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(104, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Rand unten [mm]"
        '
        'panMassH
        '
        Me.panMassH.Controls.Add(Me.txtMassH)
        Me.panMassH.Controls.Add(Me.Label6)
        Me.panMassH.Controls.Add(Me.LblMassH)
        Me.panMassH.Location = New System.Drawing.Point(195, 72)
        Me.panMassH.Name = "panMassH"
        Me.panMassH.Size = New System.Drawing.Size(127, 64)
        Me.panMassH.TabIndex = 46
        Me.panMassH.Visible = False
        '
        'txtMassH
        '
        Me.txtMassH.Location = New System.Drawing.Point(16, 30)
        Me.txtMassH.Name = "txtMassH"
        Me.txtMassH.Size = New System.Drawing.Size(72, 20)
        Me.txtMassH.TabIndex = 46
        Me.txtMassH.Text = "1"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(0, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 16)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "1:"
        '
        'LblMassH
        '
        Me.LblMassH.Location = New System.Drawing.Point(16, 14)
        Me.LblMassH.Name = "LblMassH"
        Me.LblMassH.Size = New System.Drawing.Size(110, 16)
        Me.LblMassH.TabIndex = 47
        Me.LblMassH.Text = "Maßstab Höhe"
        '
        'frmEditPrntOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdBreak
        Me.ClientSize = New System.Drawing.Size(456, 222)
        Me.Controls.Add(Me.panMassH)
        Me.Controls.Add(Me.txtRandRechts)
        Me.Controls.Add(Me.txtRandUnten)
        Me.Controls.Add(Me.txtHoeheGesamt)
        Me.Controls.Add(Me.txtBreiteGesamt)
        Me.Controls.Add(Me.txtRandLinks)
        Me.Controls.Add(Me.txtRandOben)
        Me.Controls.Add(Me.txtMass)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmEditPrntOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Druckereinstellungen"
        Me.panMassH.ResumeLayout(False)
        Me.panMassH.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
