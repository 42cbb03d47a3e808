<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewLINIVPunkt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewLINIVPunkt))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtVermarkung = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPStatus = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtAP = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtJahrBerechnung = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtArtHoehe = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtLStatus = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSStatus = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtHStatus = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSchwere = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtHoehe = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtHoch = New System.Windows.Forms.TextBox()
        Me.txtRechts = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPKZ = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.txtVermarkung)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.txtPStatus)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.txtAP)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.txtJahrBerechnung)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.txtArtHoehe)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.txtLStatus)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.txtSStatus)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.txtHStatus)
        Me.Panel1.Controls.Add(Me.txtName)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.txtSchwere)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.txtHoehe)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtHoch)
        Me.Panel1.Controls.Add(Me.txtRechts)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtPKZ)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(272, 361)
        Me.Panel1.TabIndex = 15
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(5, 319)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 16)
        Me.Label14.TabIndex = 45
        Me.Label14.Text = "Vermarkung"
        '
        'txtVermarkung
        '
        Me.txtVermarkung.Location = New System.Drawing.Point(5, 335)
        Me.txtVermarkung.Name = "txtVermarkung"
        Me.txtVermarkung.Size = New System.Drawing.Size(88, 20)
        Me.txtVermarkung.TabIndex = 44
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(194, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(75, 16)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "Punktstatus"
        '
        'txtPStatus
        '
        Me.txtPStatus.Location = New System.Drawing.Point(197, 24)
        Me.txtPStatus.Name = "txtPStatus"
        Me.txtPStatus.Size = New System.Drawing.Size(59, 20)
        Me.txtPStatus.TabIndex = 42
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(112, 270)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(91, 16)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "AP-Kennung"
        '
        'txtAP
        '
        Me.txtAP.Location = New System.Drawing.Point(112, 286)
        Me.txtAP.Name = "txtAP"
        Me.txtAP.Size = New System.Drawing.Size(75, 20)
        Me.txtAP.TabIndex = 40
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 270)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 16)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Berechnungsjahr"
        '
        'txtJahrBerechnung
        '
        Me.txtJahrBerechnung.Location = New System.Drawing.Point(8, 286)
        Me.txtJahrBerechnung.Name = "txtJahrBerechnung"
        Me.txtJahrBerechnung.Size = New System.Drawing.Size(88, 20)
        Me.txtJahrBerechnung.TabIndex = 38
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(144, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 16)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Art"
        '
        'txtArtHoehe
        '
        Me.txtArtHoehe.Location = New System.Drawing.Point(144, 124)
        Me.txtArtHoehe.Name = "txtArtHoehe"
        Me.txtArtHoehe.Size = New System.Drawing.Size(40, 20)
        Me.txtArtHoehe.TabIndex = 36
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(213, 212)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 16)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Status"
        '
        'txtLStatus
        '
        Me.txtLStatus.Location = New System.Drawing.Point(213, 228)
        Me.txtLStatus.Name = "txtLStatus"
        Me.txtLStatus.Size = New System.Drawing.Size(40, 20)
        Me.txtLStatus.TabIndex = 34
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(144, 164)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 16)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Status"
        '
        'txtSStatus
        '
        Me.txtSStatus.Location = New System.Drawing.Point(144, 180)
        Me.txtSStatus.Name = "txtSStatus"
        Me.txtSStatus.Size = New System.Drawing.Size(40, 20)
        Me.txtSStatus.TabIndex = 32
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(196, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 16)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Status"
        '
        'txtHStatus
        '
        Me.txtHStatus.Location = New System.Drawing.Point(199, 124)
        Me.txtHStatus.Name = "txtHStatus"
        Me.txtHStatus.Size = New System.Drawing.Size(40, 20)
        Me.txtHStatus.TabIndex = 30
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(8, 73)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(248, 20)
        Me.txtName.TabIndex = 29
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 16)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Name"
        '
        'txtSchwere
        '
        Me.txtSchwere.Location = New System.Drawing.Point(8, 180)
        Me.txtSchwere.Name = "txtSchwere"
        Me.txtSchwere.Size = New System.Drawing.Size(112, 20)
        Me.txtSchwere.TabIndex = 27
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 16)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Schwerewert"
        '
        'txtHoehe
        '
        Me.txtHoehe.Location = New System.Drawing.Point(8, 124)
        Me.txtHoehe.Name = "txtHoehe"
        Me.txtHoehe.Size = New System.Drawing.Size(112, 20)
        Me.txtHoehe.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 16)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Höhe"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(112, 212)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Hochwert"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 212)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Rechtswert"
        '
        'txtHoch
        '
        Me.txtHoch.Location = New System.Drawing.Point(112, 228)
        Me.txtHoch.Name = "txtHoch"
        Me.txtHoch.Size = New System.Drawing.Size(88, 20)
        Me.txtHoch.TabIndex = 17
        '
        'txtRechts
        '
        Me.txtRechts.Location = New System.Drawing.Point(8, 228)
        Me.txtRechts.Name = "txtRechts"
        Me.txtRechts.Size = New System.Drawing.Size(88, 20)
        Me.txtRechts.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Punktkennzeichen"
        '
        'txtPKZ
        '
        Me.txtPKZ.Location = New System.Drawing.Point(8, 24)
        Me.txtPKZ.Name = "txtPKZ"
        Me.txtPKZ.Size = New System.Drawing.Size(112, 20)
        Me.txtPKZ.TabIndex = 14
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(84, 390)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 32)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "OK"
        '
        'frmViewLINIVPunkt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 434)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewLINIVPunkt"
        Me.Text = "Punktinformation"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtLStatus As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtSStatus As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtHStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSchwere As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtHoehe As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtHoch As System.Windows.Forms.TextBox
    Friend WithEvents txtRechts As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPKZ As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtArtHoehe As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtJahrBerechnung As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtAP As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtPStatus As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtVermarkung As System.Windows.Forms.TextBox
End Class
