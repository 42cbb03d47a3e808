<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPrj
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditPrj))
        Me.cmdFileIn = New System.Windows.Forms.Button()
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFileIn = New System.Windows.Forms.TextBox()
        Me.FileDiaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabDateien = New System.Windows.Forms.TabPage()
        Me.cmdFileIso = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtFileIso = New System.Windows.Forms.TextBox()
        Me.chkGrenze = New System.Windows.Forms.CheckBox()
        Me.cmdFileUmring = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtFileUmring = New System.Windows.Forms.TextBox()
        Me.txtFileLINIV = New System.Windows.Forms.TextBox()
        Me.cmdFileLINIV = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabAblauf = New System.Windows.Forms.TabPage()
        Me.TabVerwaltung = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtArchivAkteNr = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtArchivJahr = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtArbeitsname = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctrlAblauf = New CtrlAblaufsteuerung()
        Me.ctrlVerw = New ctrlVerwaltung()
        Me.TabControl1.SuspendLayout
        Me.TabDateien.SuspendLayout
        Me.TabAblauf.SuspendLayout
        Me.TabVerwaltung.SuspendLayout
        Me.SuspendLayout
        '
        'cmdFileIn
        '
        Me.cmdFileIn.Image = CType(resources.GetObject("cmdFileIn.Image"),System.Drawing.Image)
        Me.cmdFileIn.Location = New System.Drawing.Point(615, 54)
        Me.cmdFileIn.Name = "cmdFileIn"
        Me.cmdFileIn.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileIn.TabIndex = 12
        Me.cmdFileIn.UseCompatibleTextRendering = true
        Me.cmdFileIn.UseVisualStyleBackColor = true
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBreak.Location = New System.Drawing.Point(583, 304)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(93, 32)
        Me.cmdBreak.TabIndex = 11
        Me.cmdBreak.Text = "Schließen"
        Me.cmdBreak.UseVisualStyleBackColor = true
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(456, 304)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(93, 32)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "Speichern"
        Me.cmdOK.UseVisualStyleBackColor = true
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(22, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Punktdatei"
        '
        'txtFileIn
        '
        Me.txtFileIn.Location = New System.Drawing.Point(25, 54)
        Me.txtFileIn.Name = "txtFileIn"
        Me.txtFileIn.ReadOnly = true
        Me.txtFileIn.Size = New System.Drawing.Size(584, 20)
        Me.txtFileIn.TabIndex = 8
        '
        'FileDiaOpen
        '
        Me.FileDiaOpen.FileName = "Datei auswählen"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabDateien)
        Me.TabControl1.Controls.Add(Me.TabAblauf)
        Me.TabControl1.Controls.Add(Me.TabVerwaltung)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(668, 269)
        Me.TabControl1.TabIndex = 13
        '
        'TabDateien
        '
        Me.TabDateien.Controls.Add(Me.cmdFileIso)
        Me.TabDateien.Controls.Add(Me.Label9)
        Me.TabDateien.Controls.Add(Me.txtFileIso)
        Me.TabDateien.Controls.Add(Me.chkGrenze)
        Me.TabDateien.Controls.Add(Me.cmdFileUmring)
        Me.TabDateien.Controls.Add(Me.Label8)
        Me.TabDateien.Controls.Add(Me.txtFileUmring)
        Me.TabDateien.Controls.Add(Me.txtFileLINIV)
        Me.TabDateien.Controls.Add(Me.cmdFileLINIV)
        Me.TabDateien.Controls.Add(Me.Label7)
        Me.TabDateien.Controls.Add(Me.txtFileIn)
        Me.TabDateien.Controls.Add(Me.cmdFileIn)
        Me.TabDateien.Controls.Add(Me.Label1)
        Me.TabDateien.Location = New System.Drawing.Point(4, 22)
        Me.TabDateien.Name = "TabDateien"
        Me.TabDateien.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDateien.Size = New System.Drawing.Size(660, 243)
        Me.TabDateien.TabIndex = 0
        Me.TabDateien.Text = "Dateien"
        Me.TabDateien.UseVisualStyleBackColor = true
        '
        'cmdFileIso
        '
        Me.cmdFileIso.Image = CType(resources.GetObject("cmdFileIso.Image"),System.Drawing.Image)
        Me.cmdFileIso.Location = New System.Drawing.Point(615, 214)
        Me.cmdFileIso.Name = "cmdFileIso"
        Me.cmdFileIso.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileIso.TabIndex = 35
        Me.cmdFileIso.UseCompatibleTextRendering = true
        Me.cmdFileIso.UseVisualStyleBackColor = true
        '
        'Label9
        '
        Me.Label9.AutoSize = true
        Me.Label9.Location = New System.Drawing.Point(22, 197)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(162, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Isowertedatei (optional für Grafik)"
        '
        'txtFileIso
        '
        Me.txtFileIso.Location = New System.Drawing.Point(25, 214)
        Me.txtFileIso.Name = "txtFileIso"
        Me.txtFileIso.Size = New System.Drawing.Size(584, 20)
        Me.txtFileIso.TabIndex = 33
        '
        'chkGrenze
        '
        Me.chkGrenze.AutoSize = true
        Me.chkGrenze.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkGrenze.Location = New System.Drawing.Point(559, 139)
        Me.chkGrenze.Name = "chkGrenze"
        Me.chkGrenze.Size = New System.Drawing.Size(79, 17)
        Me.chkGrenze.TabIndex = 32
        Me.chkGrenze.Text = "verwenden"
        Me.chkGrenze.UseVisualStyleBackColor = true
        '
        'cmdFileUmring
        '
        Me.cmdFileUmring.Image = CType(resources.GetObject("cmdFileUmring.Image"),System.Drawing.Image)
        Me.cmdFileUmring.Location = New System.Drawing.Point(615, 160)
        Me.cmdFileUmring.Name = "cmdFileUmring"
        Me.cmdFileUmring.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileUmring.TabIndex = 31
        Me.cmdFileUmring.UseCompatibleTextRendering = true
        Me.cmdFileUmring.UseVisualStyleBackColor = true
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Location = New System.Drawing.Point(22, 143)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Umringdatei"
        '
        'txtFileUmring
        '
        Me.txtFileUmring.Location = New System.Drawing.Point(25, 160)
        Me.txtFileUmring.Name = "txtFileUmring"
        Me.txtFileUmring.ReadOnly = true
        Me.txtFileUmring.Size = New System.Drawing.Size(584, 20)
        Me.txtFileUmring.TabIndex = 29
        '
        'txtFileLINIV
        '
        Me.txtFileLINIV.Location = New System.Drawing.Point(25, 106)
        Me.txtFileLINIV.Name = "txtFileLINIV"
        Me.txtFileLINIV.ReadOnly = true
        Me.txtFileLINIV.Size = New System.Drawing.Size(584, 20)
        Me.txtFileLINIV.TabIndex = 13
        '
        'cmdFileLINIV
        '
        Me.cmdFileLINIV.Image = CType(resources.GetObject("cmdFileLINIV.Image"),System.Drawing.Image)
        Me.cmdFileLINIV.Location = New System.Drawing.Point(615, 106)
        Me.cmdFileLINIV.Name = "cmdFileLINIV"
        Me.cmdFileLINIV.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileLINIV.TabIndex = 15
        Me.cmdFileLINIV.UseCompatibleTextRendering = true
        Me.cmdFileLINIV.UseVisualStyleBackColor = true
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(22, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(176, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "zu aktualisierende LINIV-Punktdatei"
        '
        'TabAblauf
        '
        Me.TabAblauf.Controls.Add(Me.ctrlAblauf)
        Me.TabAblauf.Location = New System.Drawing.Point(4, 22)
        Me.TabAblauf.Name = "TabAblauf"
        Me.TabAblauf.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAblauf.Size = New System.Drawing.Size(341, 243)
        Me.TabAblauf.TabIndex = 1
        Me.TabAblauf.Text = "Ablaufsteuerung"
        Me.TabAblauf.UseVisualStyleBackColor = true
        '
        'TabVerwaltung
        '
        Me.TabVerwaltung.Controls.Add(Me.Label6)
        Me.TabVerwaltung.Controls.Add(Me.txtArchivAkteNr)
        Me.TabVerwaltung.Controls.Add(Me.Label5)
        Me.TabVerwaltung.Controls.Add(Me.Label4)
        Me.TabVerwaltung.Controls.Add(Me.txtArchivJahr)
        Me.TabVerwaltung.Controls.Add(Me.Label3)
        Me.TabVerwaltung.Controls.Add(Me.txtArbeitsname)
        Me.TabVerwaltung.Controls.Add(Me.Label2)
        Me.TabVerwaltung.Controls.Add(Me.ctrlVerw)
        Me.TabVerwaltung.Location = New System.Drawing.Point(4, 22)
        Me.TabVerwaltung.Name = "TabVerwaltung"
        Me.TabVerwaltung.Size = New System.Drawing.Size(341, 243)
        Me.TabVerwaltung.TabIndex = 2
        Me.TabVerwaltung.Text = "Verwaltungsdaten"
        Me.TabVerwaltung.UseVisualStyleBackColor = true
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(221, 173)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(12, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "/"
        '
        'txtArchivAkteNr
        '
        Me.txtArchivAkteNr.Location = New System.Drawing.Point(231, 190)
        Me.txtArchivAkteNr.Name = "txtArchivAkteNr"
        Me.txtArchivAkteNr.Size = New System.Drawing.Size(34, 20)
        Me.txtArchivAkteNr.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(232, 173)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Aktennr."
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(188, 173)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Jahr"
        '
        'txtArchivJahr
        '
        Me.txtArchivJahr.Location = New System.Drawing.Point(191, 190)
        Me.txtArchivJahr.Name = "txtArchivJahr"
        Me.txtArchivJahr.Size = New System.Drawing.Size(34, 20)
        Me.txtArchivJahr.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(62, 193)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Archivnummer"
        '
        'txtArbeitsname
        '
        Me.txtArbeitsname.Location = New System.Drawing.Point(191, 145)
        Me.txtArbeitsname.Name = "txtArbeitsname"
        Me.txtArbeitsname.Size = New System.Drawing.Size(61, 20)
        Me.txtArbeitsname.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(62, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Arbeitsname"
        '
        'ctrlAblauf
        '
        Me.ctrlAblauf.ArtInt = CType(1,Object)
        Me.ctrlAblauf.Location = New System.Drawing.Point(6, 26)
        Me.ctrlAblauf.Name = "ctrlAblauf"
        Me.ctrlAblauf.Size = New System.Drawing.Size(312, 179)
        Me.ctrlAblauf.TabIndex = 0
        Me.ctrlAblauf.Workmodus = CType(0,Object)
        '
        'ctrlVerw
        '
        Me.ctrlVerw.Location = New System.Drawing.Point(59, 24)
        Me.ctrlVerw.Name = "ctrlVerw"
        Me.ctrlVerw.Size = New System.Drawing.Size(197, 105)
        Me.ctrlVerw.TabIndex = 0
        '
        'frmEditPrj
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdBreak
        Me.ClientSize = New System.Drawing.Size(692, 357)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "frmEditPrj"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Verfahrenseinstellungen"
        Me.TabControl1.ResumeLayout(false)
        Me.TabDateien.ResumeLayout(false)
        Me.TabDateien.PerformLayout
        Me.TabAblauf.ResumeLayout(false)
        Me.TabVerwaltung.ResumeLayout(false)
        Me.TabVerwaltung.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents cmdFileIn As System.Windows.Forms.Button
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFileIn As System.Windows.Forms.TextBox
    Friend WithEvents FileDiaOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabDateien As System.Windows.Forms.TabPage
    Friend WithEvents TabAblauf As System.Windows.Forms.TabPage
    Friend WithEvents ctrlAblauf As CtrlAblaufsteuerung
    Friend WithEvents TabVerwaltung As System.Windows.Forms.TabPage
    Friend WithEvents ctrlVerw As ctrlVerwaltung
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtArchivAkteNr As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtArchivJahr As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtArbeitsname As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFileLINIV As System.Windows.Forms.TextBox
    Friend WithEvents cmdFileLINIV As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkGrenze As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFileUmring As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFileUmring As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdFileIso As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFileIso As System.Windows.Forms.TextBox
End Class
