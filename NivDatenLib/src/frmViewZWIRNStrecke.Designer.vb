<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewZWIRNStrecke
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewZWIRNStrecke))
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtLaUnter = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtLatten = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtLaTeilung = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtInstr = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtLinieS = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtDatum = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtArbNr = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtAnzAufst = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtStrecke = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtZeitB = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLaStand = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtLuFeucht = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtWind = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtBedeck = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtArtMess = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtHRAbr = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtGenau = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtBeob = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtAblFolge = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtLuTemp = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtBoden = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtVerkehr = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.txtBesond = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.txtEP = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtAP = New System.Windows.Forms.TextBox
        Me.viewAufst = New System.Windows.Forms.ListView
        Me.cmdPunktA = New System.Windows.Forms.Button
        Me.cmdPunktE = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.Label27 = New System.Windows.Forms.Label
        Me.panMulti = New System.Windows.Forms.Panel
        Me.txtNrStrecke = New System.Windows.Forms.TextBox
        Me.txtAnzStrecken = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panMulti.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label17
        '
        Me.Label17.Enabled = False
        Me.Label17.Location = New System.Drawing.Point(240, 163)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(88, 16)
        Me.Label17.TabIndex = 77
        Me.Label17.Text = "Lattenuntersatz"
        '
        'txtLaUnter
        '
        Me.txtLaUnter.Enabled = False
        Me.txtLaUnter.Location = New System.Drawing.Point(240, 179)
        Me.txtLaUnter.Name = "txtLaUnter"
        Me.txtLaUnter.Size = New System.Drawing.Size(96, 20)
        Me.txtLaUnter.TabIndex = 76
        '
        'Label16
        '
        Me.Label16.Enabled = False
        Me.Label16.Location = New System.Drawing.Point(122, 163)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 16)
        Me.Label16.TabIndex = 75
        Me.Label16.Text = "Latten"
        '
        'txtLatten
        '
        Me.txtLatten.Enabled = False
        Me.txtLatten.Location = New System.Drawing.Point(122, 179)
        Me.txtLatten.Name = "txtLatten"
        Me.txtLatten.Size = New System.Drawing.Size(96, 20)
        Me.txtLatten.TabIndex = 74
        '
        'Label15
        '
        Me.Label15.Enabled = False
        Me.Label15.Location = New System.Drawing.Point(6, 163)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(99, 16)
        Me.Label15.TabIndex = 73
        Me.Label15.Text = "Lattenteilung"
        '
        'txtLaTeilung
        '
        Me.txtLaTeilung.Enabled = False
        Me.txtLaTeilung.Location = New System.Drawing.Point(6, 179)
        Me.txtLaTeilung.Name = "txtLaTeilung"
        Me.txtLaTeilung.Size = New System.Drawing.Size(96, 20)
        Me.txtLaTeilung.TabIndex = 72
        '
        'Label14
        '
        Me.Label14.Enabled = False
        Me.Label14.Location = New System.Drawing.Point(468, 113)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 16)
        Me.Label14.TabIndex = 71
        Me.Label14.Text = "Instr"
        '
        'txtInstr
        '
        Me.txtInstr.Enabled = False
        Me.txtInstr.Location = New System.Drawing.Point(468, 129)
        Me.txtInstr.Name = "txtInstr"
        Me.txtInstr.Size = New System.Drawing.Size(96, 20)
        Me.txtInstr.TabIndex = 70
        '
        'Label13
        '
        Me.Label13.Enabled = False
        Me.Label13.Location = New System.Drawing.Point(356, 113)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 69
        Me.Label13.Text = "Linie(S)"
        '
        'txtLinieS
        '
        Me.txtLinieS.Enabled = False
        Me.txtLinieS.Location = New System.Drawing.Point(356, 129)
        Me.txtLinieS.Name = "txtLinieS"
        Me.txtLinieS.Size = New System.Drawing.Size(96, 20)
        Me.txtLinieS.TabIndex = 68
        '
        'Label12
        '
        Me.Label12.Enabled = False
        Me.Label12.Location = New System.Drawing.Point(122, 113)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 67
        Me.Label12.Text = "Datum"
        '
        'txtDatum
        '
        Me.txtDatum.Enabled = False
        Me.txtDatum.Location = New System.Drawing.Point(122, 129)
        Me.txtDatum.Name = "txtDatum"
        Me.txtDatum.Size = New System.Drawing.Size(96, 20)
        Me.txtDatum.TabIndex = 66
        '
        'Label11
        '
        Me.Label11.Enabled = False
        Me.Label11.Location = New System.Drawing.Point(6, 113)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 65
        Me.Label11.Text = "ArbNr"
        '
        'txtArbNr
        '
        Me.txtArbNr.Enabled = False
        Me.txtArbNr.Location = New System.Drawing.Point(6, 129)
        Me.txtArbNr.Name = "txtArbNr"
        Me.txtArbNr.Size = New System.Drawing.Size(96, 20)
        Me.txtArbNr.TabIndex = 64
        '
        'Label10
        '
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(240, 67)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 16)
        Me.Label10.TabIndex = 63
        Me.Label10.Text = "Anzahl Aufstellungen"
        '
        'txtAnzAufst
        '
        Me.txtAnzAufst.Enabled = False
        Me.txtAnzAufst.Location = New System.Drawing.Point(240, 83)
        Me.txtAnzAufst.Name = "txtAnzAufst"
        Me.txtAnzAufst.Size = New System.Drawing.Size(96, 20)
        Me.txtAnzAufst.TabIndex = 62
        '
        'Label9
        '
        Me.Label9.Enabled = False
        Me.Label9.Location = New System.Drawing.Point(122, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "Strecke"
        '
        'txtStrecke
        '
        Me.txtStrecke.Enabled = False
        Me.txtStrecke.Location = New System.Drawing.Point(122, 83)
        Me.txtStrecke.Name = "txtStrecke"
        Me.txtStrecke.Size = New System.Drawing.Size(96, 20)
        Me.txtStrecke.TabIndex = 60
        '
        'Label6
        '
        Me.Label6.Enabled = False
        Me.Label6.Location = New System.Drawing.Point(6, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 55
        Me.Label6.Text = "Version"
        '
        'txtVersion
        '
        Me.txtVersion.Enabled = False
        Me.txtVersion.Location = New System.Drawing.Point(6, 83)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(96, 20)
        Me.txtVersion.TabIndex = 54
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(214, 529)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(104, 32)
        Me.cmdOK.TabIndex = 53
        Me.cmdOK.Text = "OK"
        '
        'Label4
        '
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(240, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Zeit(B)"
        '
        'txtZeitB
        '
        Me.txtZeitB.Enabled = False
        Me.txtZeitB.Location = New System.Drawing.Point(240, 129)
        Me.txtZeitB.Name = "txtZeitB"
        Me.txtZeitB.Size = New System.Drawing.Size(96, 20)
        Me.txtZeitB.TabIndex = 49
        '
        'Label1
        '
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(356, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Lattenstand"
        '
        'txtLaStand
        '
        Me.txtLaStand.Enabled = False
        Me.txtLaStand.Location = New System.Drawing.Point(356, 83)
        Me.txtLaStand.Name = "txtLaStand"
        Me.txtLaStand.Size = New System.Drawing.Size(96, 20)
        Me.txtLaStand.TabIndex = 43
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(356, 263)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = "Luftfeuchtigkeit"
        '
        'txtLuFeucht
        '
        Me.txtLuFeucht.Enabled = False
        Me.txtLuFeucht.Location = New System.Drawing.Point(356, 279)
        Me.txtLuFeucht.Name = "txtLuFeucht"
        Me.txtLuFeucht.Size = New System.Drawing.Size(96, 20)
        Me.txtLuFeucht.TabIndex = 94
        '
        'Label3
        '
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(468, 214)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 93
        Me.Label3.Text = "Wind"
        '
        'txtWind
        '
        Me.txtWind.Enabled = False
        Me.txtWind.Location = New System.Drawing.Point(468, 230)
        Me.txtWind.Name = "txtWind"
        Me.txtWind.Size = New System.Drawing.Size(96, 20)
        Me.txtWind.TabIndex = 92
        '
        'Label5
        '
        Me.Label5.Enabled = False
        Me.Label5.Location = New System.Drawing.Point(356, 214)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 16)
        Me.Label5.TabIndex = 91
        Me.Label5.Text = "Bedeckung"
        '
        'txtBedeck
        '
        Me.txtBedeck.Enabled = False
        Me.txtBedeck.Location = New System.Drawing.Point(356, 230)
        Me.txtBedeck.Name = "txtBedeck"
        Me.txtBedeck.Size = New System.Drawing.Size(96, 20)
        Me.txtBedeck.TabIndex = 90
        '
        'Label7
        '
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(122, 214)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 89
        Me.Label7.Text = "Art d. Messung"
        '
        'txtArtMess
        '
        Me.txtArtMess.Enabled = False
        Me.txtArtMess.Location = New System.Drawing.Point(122, 230)
        Me.txtArtMess.Name = "txtArtMess"
        Me.txtArtMess.Size = New System.Drawing.Size(96, 20)
        Me.txtArtMess.TabIndex = 88
        '
        'Label8
        '
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(6, 214)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 16)
        Me.Label8.TabIndex = 87
        Me.Label8.Text = "Hin/Rück/Abbruch"
        '
        'txtHRAbr
        '
        Me.txtHRAbr.Enabled = False
        Me.txtHRAbr.Location = New System.Drawing.Point(6, 230)
        Me.txtHRAbr.Name = "txtHRAbr"
        Me.txtHRAbr.Size = New System.Drawing.Size(96, 20)
        Me.txtHRAbr.TabIndex = 86
        '
        'Label18
        '
        Me.Label18.Enabled = False
        Me.Label18.Location = New System.Drawing.Point(468, 163)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(88, 16)
        Me.Label18.TabIndex = 85
        Me.Label18.Text = "Genauigkeit"
        '
        'txtGenau
        '
        Me.txtGenau.Enabled = False
        Me.txtGenau.Location = New System.Drawing.Point(468, 179)
        Me.txtGenau.Name = "txtGenau"
        Me.txtGenau.Size = New System.Drawing.Size(96, 20)
        Me.txtGenau.TabIndex = 84
        '
        'Label19
        '
        Me.Label19.Enabled = False
        Me.Label19.Location = New System.Drawing.Point(356, 163)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(88, 16)
        Me.Label19.TabIndex = 83
        Me.Label19.Text = "Beobachter"
        '
        'txtBeob
        '
        Me.txtBeob.Enabled = False
        Me.txtBeob.Location = New System.Drawing.Point(356, 179)
        Me.txtBeob.Name = "txtBeob"
        Me.txtBeob.Size = New System.Drawing.Size(96, 20)
        Me.txtBeob.TabIndex = 82
        '
        'Label20
        '
        Me.Label20.Enabled = False
        Me.Label20.Location = New System.Drawing.Point(468, 67)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 16)
        Me.Label20.TabIndex = 81
        Me.Label20.Text = "Ablesefolge"
        '
        'txtAblFolge
        '
        Me.txtAblFolge.Enabled = False
        Me.txtAblFolge.Location = New System.Drawing.Point(468, 83)
        Me.txtAblFolge.Name = "txtAblFolge"
        Me.txtAblFolge.Size = New System.Drawing.Size(96, 20)
        Me.txtAblFolge.TabIndex = 80
        '
        'Label21
        '
        Me.Label21.Enabled = False
        Me.Label21.Location = New System.Drawing.Point(240, 214)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 16)
        Me.Label21.TabIndex = 79
        Me.Label21.Text = "Lufttemperatur"
        '
        'txtLuTemp
        '
        Me.txtLuTemp.Enabled = False
        Me.txtLuTemp.Location = New System.Drawing.Point(240, 230)
        Me.txtLuTemp.Name = "txtLuTemp"
        Me.txtLuTemp.Size = New System.Drawing.Size(96, 20)
        Me.txtLuTemp.TabIndex = 78
        '
        'Label22
        '
        Me.Label22.Enabled = False
        Me.Label22.Location = New System.Drawing.Point(240, 263)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(88, 16)
        Me.Label22.TabIndex = 101
        Me.Label22.Text = "Boden"
        '
        'txtBoden
        '
        Me.txtBoden.Enabled = False
        Me.txtBoden.Location = New System.Drawing.Point(240, 279)
        Me.txtBoden.Name = "txtBoden"
        Me.txtBoden.Size = New System.Drawing.Size(96, 20)
        Me.txtBoden.TabIndex = 100
        '
        'Label23
        '
        Me.Label23.Enabled = False
        Me.Label23.Location = New System.Drawing.Point(122, 263)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(96, 16)
        Me.Label23.TabIndex = 99
        Me.Label23.Text = "Verkehr"
        '
        'txtVerkehr
        '
        Me.txtVerkehr.Enabled = False
        Me.txtVerkehr.Location = New System.Drawing.Point(122, 279)
        Me.txtVerkehr.Name = "txtVerkehr"
        Me.txtVerkehr.Size = New System.Drawing.Size(96, 20)
        Me.txtVerkehr.TabIndex = 98
        '
        'Label24
        '
        Me.Label24.Enabled = False
        Me.Label24.Location = New System.Drawing.Point(6, 263)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(99, 16)
        Me.Label24.TabIndex = 97
        Me.Label24.Text = "Besonderheit"
        '
        'txtBesond
        '
        Me.txtBesond.Enabled = False
        Me.txtBesond.Location = New System.Drawing.Point(6, 279)
        Me.txtBesond.Name = "txtBesond"
        Me.txtBesond.Size = New System.Drawing.Size(96, 20)
        Me.txtBesond.TabIndex = 96
        '
        'Label25
        '
        Me.Label25.Enabled = False
        Me.Label25.Location = New System.Drawing.Point(122, 9)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(119, 16)
        Me.Label25.TabIndex = 105
        Me.Label25.Text = "nach"
        '
        'txtEP
        '
        Me.txtEP.Enabled = False
        Me.txtEP.Location = New System.Drawing.Point(122, 25)
        Me.txtEP.Name = "txtEP"
        Me.txtEP.Size = New System.Drawing.Size(96, 20)
        Me.txtEP.TabIndex = 104
        '
        'Label26
        '
        Me.Label26.Enabled = False
        Me.Label26.Location = New System.Drawing.Point(9, 9)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(88, 16)
        Me.Label26.TabIndex = 103
        Me.Label26.Text = "von"
        '
        'txtAP
        '
        Me.txtAP.Enabled = False
        Me.txtAP.Location = New System.Drawing.Point(9, 25)
        Me.txtAP.Name = "txtAP"
        Me.txtAP.Size = New System.Drawing.Size(96, 20)
        Me.txtAP.TabIndex = 102
        '
        'viewAufst
        '
        Me.viewAufst.Location = New System.Drawing.Point(6, 332)
        Me.viewAufst.Name = "viewAufst"
        Me.viewAufst.Size = New System.Drawing.Size(556, 164)
        Me.viewAufst.TabIndex = 106
        Me.viewAufst.UseCompatibleStateImageBehavior = False
        '
        'cmdPunktA
        '
        Me.cmdPunktA.Location = New System.Drawing.Point(9, 45)
        Me.cmdPunktA.Name = "cmdPunktA"
        Me.cmdPunktA.Size = New System.Drawing.Size(96, 19)
        Me.cmdPunktA.TabIndex = 107
        Me.cmdPunktA.Text = "Punktinfo"
        Me.ToolTip1.SetToolTip(Me.cmdPunktA, "Punktinformationen abrufen")
        Me.cmdPunktA.UseVisualStyleBackColor = True
        Me.cmdPunktA.Visible = False
        '
        'cmdPunktE
        '
        Me.cmdPunktE.Location = New System.Drawing.Point(122, 45)
        Me.cmdPunktE.Name = "cmdPunktE"
        Me.cmdPunktE.Size = New System.Drawing.Size(96, 19)
        Me.cmdPunktE.TabIndex = 108
        Me.cmdPunktE.Text = "Punktinfo"
        Me.ToolTip1.SetToolTip(Me.cmdPunktE, "Punktinfomationen abrufen")
        Me.cmdPunktE.UseVisualStyleBackColor = True
        Me.cmdPunktE.Visible = False
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Window
        Me.cmdNext.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.Image = CType(resources.GetObject("cmdNext.Image"), System.Drawing.Image)
        Me.cmdNext.Location = New System.Drawing.Point(92, 8)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(20, 20)
        Me.cmdNext.TabIndex = 259
        Me.cmdNext.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdNext, "zur nächsten Strecke wechseln")
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'Label27
        '
        Me.Label27.Enabled = False
        Me.Label27.Location = New System.Drawing.Point(34, 10)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(27, 16)
        Me.Label27.TabIndex = 260
        Me.Label27.Text = "von"
        '
        'panMulti
        '
        Me.panMulti.Controls.Add(Me.txtNrStrecke)
        Me.panMulti.Controls.Add(Me.txtAnzStrecken)
        Me.panMulti.Controls.Add(Me.cmdNext)
        Me.panMulti.Controls.Add(Me.Label27)
        Me.panMulti.Location = New System.Drawing.Point(445, 13)
        Me.panMulti.Name = "panMulti"
        Me.panMulti.Size = New System.Drawing.Size(119, 32)
        Me.panMulti.TabIndex = 261
        Me.panMulti.Visible = False
        '
        'txtNrStrecke
        '
        Me.txtNrStrecke.Enabled = False
        Me.txtNrStrecke.Location = New System.Drawing.Point(3, 8)
        Me.txtNrStrecke.Name = "txtNrStrecke"
        Me.txtNrStrecke.ReadOnly = True
        Me.txtNrStrecke.Size = New System.Drawing.Size(28, 20)
        Me.txtNrStrecke.TabIndex = 262
        Me.txtNrStrecke.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAnzStrecken
        '
        Me.txtAnzStrecken.Enabled = False
        Me.txtAnzStrecken.Location = New System.Drawing.Point(57, 8)
        Me.txtAnzStrecken.Name = "txtAnzStrecken"
        Me.txtAnzStrecken.ReadOnly = True
        Me.txtAnzStrecken.Size = New System.Drawing.Size(28, 20)
        Me.txtAnzStrecken.TabIndex = 261
        Me.txtAnzStrecken.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmViewZWIRNStrecke
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 579)
        Me.Controls.Add(Me.panMulti)
        Me.Controls.Add(Me.cmdPunktE)
        Me.Controls.Add(Me.cmdPunktA)
        Me.Controls.Add(Me.viewAufst)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.txtEP)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.txtAP)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txtBoden)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.txtVerkehr)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.txtBesond)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLuFeucht)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtWind)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBedeck)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtArtMess)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtHRAbr)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtGenau)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtBeob)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtAblFolge)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtLuTemp)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtLaUnter)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtLatten)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtLaTeilung)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtInstr)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtLinieS)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtDatum)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtArbNr)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtAnzAufst)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtStrecke)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtZeitB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtLaStand)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewZWIRNStrecke"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Strecke"
        Me.panMulti.ResumeLayout(False)
        Me.panMulti.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtLaUnter As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtLatten As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtLaTeilung As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtInstr As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtLinieS As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDatum As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtArbNr As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtAnzAufst As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtStrecke As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtZeitB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLaStand As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLuFeucht As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtWind As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBedeck As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtArtMess As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtHRAbr As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtGenau As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtBeob As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtAblFolge As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtLuTemp As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtBoden As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtVerkehr As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtBesond As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtEP As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtAP As System.Windows.Forms.TextBox
    Friend WithEvents viewAufst As System.Windows.Forms.ListView
    Friend WithEvents cmdPunktA As System.Windows.Forms.Button
    Friend WithEvents cmdPunktE As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents panMulti As System.Windows.Forms.Panel
    Friend WithEvents txtNrStrecke As System.Windows.Forms.TextBox
    Friend WithEvents txtAnzStrecken As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
