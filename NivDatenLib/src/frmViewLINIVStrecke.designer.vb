<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewLINIVStrecke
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPKZE As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPKZA As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKeyBeobachter As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtKeyTypInstr As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtKeyTypLatte As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSchleife As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtAuftraggeber As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtStelle As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtFehler As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtAblFolge As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtMessArt As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtDatum As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtKorrStand As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtDH As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtWeg As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtDiff As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtHerkunft As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtNOK As System.Windows.Forms.TextBox
    Friend WithEvents txtBezDienst As System.Windows.Forms.TextBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewLINIVStrecke))
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPKZE = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPKZA = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtKeyBeobachter = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtKeyTypInstr = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtKeyTypLatte = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSchleife = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtBezDienst = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtAuftraggeber = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtStelle = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtFehler = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtAblFolge = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtMessArt = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtDatum = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtKorrStand = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtDH = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtWeg = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtDiff = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtHerkunft = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtNOK = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(352, 208)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Endpunkt"
        '
        'txtPKZE
        '
        Me.txtPKZE.Enabled = False
        Me.txtPKZE.Location = New System.Drawing.Point(352, 224)
        Me.txtPKZE.Name = "txtPKZE"
        Me.txtPKZE.Size = New System.Drawing.Size(96, 20)
        Me.txtPKZE.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(240, 208)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Anfangspunkt"
        '
        'txtPKZA
        '
        Me.txtPKZA.Enabled = False
        Me.txtPKZA.Location = New System.Drawing.Point(240, 224)
        Me.txtPKZA.Name = "txtPKZA"
        Me.txtPKZA.Size = New System.Drawing.Size(96, 20)
        Me.txtPKZA.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(240, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Beobachter"
        '
        'txtKeyBeobachter
        '
        Me.txtKeyBeobachter.Enabled = False
        Me.txtKeyBeobachter.Location = New System.Drawing.Point(240, 128)
        Me.txtKeyBeobachter.Name = "txtKeyBeobachter"
        Me.txtKeyBeobachter.Size = New System.Drawing.Size(96, 20)
        Me.txtKeyBeobachter.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(240, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Intrumententyp"
        '
        'txtKeyTypInstr
        '
        Me.txtKeyTypInstr.Enabled = False
        Me.txtKeyTypInstr.Location = New System.Drawing.Point(240, 176)
        Me.txtKeyTypInstr.Name = "txtKeyTypInstr"
        Me.txtKeyTypInstr.Size = New System.Drawing.Size(96, 20)
        Me.txtKeyTypInstr.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Enabled = False
        Me.Label5.Location = New System.Drawing.Point(352, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Lattentyp"
        '
        'txtKeyTypLatte
        '
        Me.txtKeyTypLatte.Enabled = False
        Me.txtKeyTypLatte.Location = New System.Drawing.Point(352, 176)
        Me.txtKeyTypLatte.Name = "txtKeyTypLatte"
        Me.txtKeyTypLatte.Size = New System.Drawing.Size(96, 20)
        Me.txtKeyTypLatte.TabIndex = 12
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(173, 367)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(92, 28)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        '
        'Label6
        '
        Me.Label6.Enabled = False
        Me.Label6.Location = New System.Drawing.Point(16, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "LINIV-Format"
        '
        'txtVersion
        '
        Me.txtVersion.Enabled = False
        Me.txtVersion.Location = New System.Drawing.Point(16, 32)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(96, 20)
        Me.txtVersion.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(16, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Schleife"
        '
        'txtSchleife
        '
        Me.txtSchleife.Enabled = False
        Me.txtSchleife.Location = New System.Drawing.Point(16, 80)
        Me.txtSchleife.Name = "txtSchleife"
        Me.txtSchleife.Size = New System.Drawing.Size(96, 20)
        Me.txtSchleife.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(128, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Bez.i.i.Dienst"
        '
        'txtBezDienst
        '
        Me.txtBezDienst.Enabled = False
        Me.txtBezDienst.Location = New System.Drawing.Point(128, 80)
        Me.txtBezDienst.Name = "txtBezDienst"
        Me.txtBezDienst.Size = New System.Drawing.Size(96, 20)
        Me.txtBezDienst.TabIndex = 19
        '
        'Label9
        '
        Me.Label9.Enabled = False
        Me.Label9.Location = New System.Drawing.Point(16, 112)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Auftraggeber"
        '
        'txtAuftraggeber
        '
        Me.txtAuftraggeber.Enabled = False
        Me.txtAuftraggeber.Location = New System.Drawing.Point(16, 128)
        Me.txtAuftraggeber.Name = "txtAuftraggeber"
        Me.txtAuftraggeber.Size = New System.Drawing.Size(96, 20)
        Me.txtAuftraggeber.TabIndex = 21
        '
        'Label10
        '
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(128, 112)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Vermessungsstelle"
        '
        'txtStelle
        '
        Me.txtStelle.Enabled = False
        Me.txtStelle.Location = New System.Drawing.Point(128, 128)
        Me.txtStelle.Name = "txtStelle"
        Me.txtStelle.Size = New System.Drawing.Size(96, 20)
        Me.txtStelle.TabIndex = 23
        '
        'Label11
        '
        Me.Label11.Enabled = False
        Me.Label11.Location = New System.Drawing.Point(16, 160)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "Fehlergrenze"
        '
        'txtFehler
        '
        Me.txtFehler.Enabled = False
        Me.txtFehler.Location = New System.Drawing.Point(16, 176)
        Me.txtFehler.Name = "txtFehler"
        Me.txtFehler.Size = New System.Drawing.Size(96, 20)
        Me.txtFehler.TabIndex = 25
        '
        'Label12
        '
        Me.Label12.Enabled = False
        Me.Label12.Location = New System.Drawing.Point(128, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Ablesefolge"
        '
        'txtAblFolge
        '
        Me.txtAblFolge.Enabled = False
        Me.txtAblFolge.Location = New System.Drawing.Point(128, 176)
        Me.txtAblFolge.Name = "txtAblFolge"
        Me.txtAblFolge.Size = New System.Drawing.Size(96, 20)
        Me.txtAblFolge.TabIndex = 27
        '
        'Label13
        '
        Me.Label13.Enabled = False
        Me.Label13.Location = New System.Drawing.Point(16, 208)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Messungsart"
        '
        'txtMessArt
        '
        Me.txtMessArt.Enabled = False
        Me.txtMessArt.Location = New System.Drawing.Point(16, 224)
        Me.txtMessArt.Name = "txtMessArt"
        Me.txtMessArt.Size = New System.Drawing.Size(96, 20)
        Me.txtMessArt.TabIndex = 29
        '
        'Label14
        '
        Me.Label14.Enabled = False
        Me.Label14.Location = New System.Drawing.Point(128, 208)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 16)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "Messungsdatum"
        '
        'txtDatum
        '
        Me.txtDatum.Enabled = False
        Me.txtDatum.Location = New System.Drawing.Point(128, 224)
        Me.txtDatum.Name = "txtDatum"
        Me.txtDatum.Size = New System.Drawing.Size(96, 20)
        Me.txtDatum.TabIndex = 31
        '
        'Label15
        '
        Me.Label15.Enabled = False
        Me.Label15.Location = New System.Drawing.Point(16, 256)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(104, 16)
        Me.Label15.TabIndex = 34
        Me.Label15.Text = "Korrektionszustand"
        '
        'txtKorrStand
        '
        Me.txtKorrStand.Enabled = False
        Me.txtKorrStand.Location = New System.Drawing.Point(16, 272)
        Me.txtKorrStand.Name = "txtKorrStand"
        Me.txtKorrStand.Size = New System.Drawing.Size(96, 20)
        Me.txtKorrStand.TabIndex = 33
        '
        'Label16
        '
        Me.Label16.Enabled = False
        Me.Label16.Location = New System.Drawing.Point(128, 256)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 16)
        Me.Label16.TabIndex = 36
        Me.Label16.Text = "Höhenunterschied"
        '
        'txtDH
        '
        Me.txtDH.Enabled = False
        Me.txtDH.Location = New System.Drawing.Point(128, 272)
        Me.txtDH.Name = "txtDH"
        Me.txtDH.Size = New System.Drawing.Size(96, 20)
        Me.txtDH.TabIndex = 35
        '
        'Label17
        '
        Me.Label17.Enabled = False
        Me.Label17.Location = New System.Drawing.Point(240, 256)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(88, 16)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Meßweg"
        '
        'txtWeg
        '
        Me.txtWeg.Enabled = False
        Me.txtWeg.Location = New System.Drawing.Point(240, 272)
        Me.txtWeg.Name = "txtWeg"
        Me.txtWeg.Size = New System.Drawing.Size(96, 20)
        Me.txtWeg.TabIndex = 37
        '
        'Label18
        '
        Me.Label18.Enabled = False
        Me.Label18.Location = New System.Drawing.Point(352, 256)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(104, 16)
        Me.Label18.TabIndex = 40
        Me.Label18.Text = "Differenz Hin/Rück"
        '
        'txtDiff
        '
        Me.txtDiff.Enabled = False
        Me.txtDiff.Location = New System.Drawing.Point(352, 272)
        Me.txtDiff.Name = "txtDiff"
        Me.txtDiff.Size = New System.Drawing.Size(96, 20)
        Me.txtDiff.TabIndex = 39
        '
        'Label19
        '
        Me.Label19.Enabled = False
        Me.Label19.Location = New System.Drawing.Point(16, 304)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(88, 16)
        Me.Label19.TabIndex = 42
        Me.Label19.Text = "Herkunft"
        '
        'txtHerkunft
        '
        Me.txtHerkunft.Enabled = False
        Me.txtHerkunft.Location = New System.Drawing.Point(16, 320)
        Me.txtHerkunft.Name = "txtHerkunft"
        Me.txtHerkunft.Size = New System.Drawing.Size(96, 20)
        Me.txtHerkunft.TabIndex = 41
        '
        'Label20
        '
        Me.Label20.Enabled = False
        Me.Label20.Location = New System.Drawing.Point(352, 304)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(96, 16)
        Me.Label20.TabIndex = 44
        Me.Label20.Text = "NOK"
        '
        'txtNOK
        '
        Me.txtNOK.Enabled = False
        Me.txtNOK.Location = New System.Drawing.Point(352, 320)
        Me.txtNOK.Name = "txtNOK"
        Me.txtNOK.Size = New System.Drawing.Size(96, 20)
        Me.txtNOK.TabIndex = 43
        '
        'frmViewLINIVStrecke
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 417)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtNOK)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtHerkunft)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtDiff)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtWeg)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtDH)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtKorrStand)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtDatum)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtMessArt)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtAblFolge)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtFehler)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtStelle)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtAuftraggeber)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtBezDienst)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtSchleife)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtKeyTypLatte)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtKeyTypInstr)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtKeyBeobachter)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPKZE)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPKZA)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewLINIVStrecke"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Streckeninformation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
