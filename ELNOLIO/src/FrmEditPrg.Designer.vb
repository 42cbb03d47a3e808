<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditPrg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEditPrg))
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tabOptionen = New System.Windows.Forms.TabControl()
        Me.TabVerwaltung = New System.Windows.Forms.TabPage()
        Me.ctrlVerw = New ELNOLIO.ctrlVerwaltung()
        Me.TabAblauf = New System.Windows.Forms.TabPage()
        Me.CtrlAblauf = New ELNOLIO.CtrlAblaufsteuerung()
        Me.TabSonstiges = New System.Windows.Forms.TabPage()
        Me.chkGrenze = New System.Windows.Forms.CheckBox()
        Me.cmdFileUmring = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFileUmring = New System.Windows.Forms.TextBox()
        Me.cmdFileKoeff = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFileKoeff = New System.Windows.Forms.TextBox()
        Me.txtEditor = New System.Windows.Forms.TextBox()
        Me.cmdFileEditor = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tabUpdates = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpUpdateprüfung = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ChkUpdateprüfung = New System.Windows.Forms.CheckBox()
        Me.FileDiaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabOptionen.SuspendLayout()
        Me.TabVerwaltung.SuspendLayout()
        Me.TabAblauf.SuspendLayout()
        Me.TabSonstiges.SuspendLayout()
        Me.tabUpdates.SuspendLayout()
        Me.grpUpdateprüfung.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBreak.Location = New System.Drawing.Point(196, 263)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(93, 32)
        Me.cmdBreak.TabIndex = 16
        Me.cmdBreak.Text = "Abbruch"
        Me.cmdBreak.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(69, 263)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(93, 32)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'tabOptionen
        '
        Me.tabOptionen.Controls.Add(Me.TabVerwaltung)
        Me.tabOptionen.Controls.Add(Me.TabAblauf)
        Me.tabOptionen.Controls.Add(Me.TabSonstiges)
        Me.tabOptionen.Controls.Add(Me.tabUpdates)
        Me.tabOptionen.Location = New System.Drawing.Point(12, 22)
        Me.tabOptionen.Name = "tabOptionen"
        Me.tabOptionen.SelectedIndex = 0
        Me.tabOptionen.Size = New System.Drawing.Size(335, 219)
        Me.tabOptionen.TabIndex = 17
        '
        'TabVerwaltung
        '
        Me.TabVerwaltung.Controls.Add(Me.ctrlVerw)
        Me.TabVerwaltung.Location = New System.Drawing.Point(4, 22)
        Me.TabVerwaltung.Name = "TabVerwaltung"
        Me.TabVerwaltung.Padding = New System.Windows.Forms.Padding(3)
        Me.TabVerwaltung.Size = New System.Drawing.Size(327, 193)
        Me.TabVerwaltung.TabIndex = 0
        Me.TabVerwaltung.Text = "Verwaltungsdaten"
        Me.TabVerwaltung.UseVisualStyleBackColor = True
        '
        'ctrlVerw
        '
        Me.ctrlVerw.Location = New System.Drawing.Point(48, 47)
        Me.ctrlVerw.Name = "ctrlVerw"
        Me.ctrlVerw.Size = New System.Drawing.Size(220, 133)
        Me.ctrlVerw.TabIndex = 0
        '
        'TabAblauf
        '
        Me.TabAblauf.Controls.Add(Me.CtrlAblauf)
        Me.TabAblauf.Location = New System.Drawing.Point(4, 22)
        Me.TabAblauf.Name = "TabAblauf"
        Me.TabAblauf.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAblauf.Size = New System.Drawing.Size(327, 193)
        Me.TabAblauf.TabIndex = 1
        Me.TabAblauf.Text = "Ablaufsteuerung"
        Me.TabAblauf.UseVisualStyleBackColor = True
        '
        'CtrlAblauf
        '
        Me.CtrlAblauf.ArtInt = 1
        Me.CtrlAblauf.Location = New System.Drawing.Point(6, 25)
        Me.CtrlAblauf.Name = "CtrlAblauf"
        Me.CtrlAblauf.Size = New System.Drawing.Size(315, 139)
        Me.CtrlAblauf.TabIndex = 14
        Me.CtrlAblauf.Workmodus = 0
        '
        'TabSonstiges
        '
        Me.TabSonstiges.Controls.Add(Me.chkGrenze)
        Me.TabSonstiges.Controls.Add(Me.cmdFileUmring)
        Me.TabSonstiges.Controls.Add(Me.Label2)
        Me.TabSonstiges.Controls.Add(Me.txtFileUmring)
        Me.TabSonstiges.Controls.Add(Me.cmdFileKoeff)
        Me.TabSonstiges.Controls.Add(Me.Label1)
        Me.TabSonstiges.Controls.Add(Me.txtFileKoeff)
        Me.TabSonstiges.Controls.Add(Me.txtEditor)
        Me.TabSonstiges.Controls.Add(Me.cmdFileEditor)
        Me.TabSonstiges.Controls.Add(Me.Label4)
        Me.TabSonstiges.Location = New System.Drawing.Point(4, 22)
        Me.TabSonstiges.Name = "TabSonstiges"
        Me.TabSonstiges.Size = New System.Drawing.Size(327, 193)
        Me.TabSonstiges.TabIndex = 2
        Me.TabSonstiges.Text = "Sonstiges"
        Me.TabSonstiges.UseVisualStyleBackColor = True
        '
        'chkGrenze
        '
        Me.chkGrenze.AutoSize = True
        Me.chkGrenze.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkGrenze.Enabled = False
        Me.chkGrenze.Location = New System.Drawing.Point(227, 130)
        Me.chkGrenze.Name = "chkGrenze"
        Me.chkGrenze.Size = New System.Drawing.Size(79, 17)
        Me.chkGrenze.TabIndex = 28
        Me.chkGrenze.Text = "verwenden"
        Me.chkGrenze.UseVisualStyleBackColor = True
        '
        'cmdFileUmring
        '
        Me.cmdFileUmring.Image = CType(resources.GetObject("cmdFileUmring.Image"), System.Drawing.Image)
        Me.cmdFileUmring.Location = New System.Drawing.Point(283, 151)
        Me.cmdFileUmring.Name = "cmdFileUmring"
        Me.cmdFileUmring.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileUmring.TabIndex = 27
        Me.cmdFileUmring.UseCompatibleTextRendering = True
        Me.cmdFileUmring.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 134)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Umringdatei"
        '
        'txtFileUmring
        '
        Me.txtFileUmring.Location = New System.Drawing.Point(24, 151)
        Me.txtFileUmring.Name = "txtFileUmring"
        Me.txtFileUmring.ReadOnly = True
        Me.txtFileUmring.Size = New System.Drawing.Size(259, 20)
        Me.txtFileUmring.TabIndex = 25
        '
        'cmdFileKoeff
        '
        Me.cmdFileKoeff.Image = CType(resources.GetObject("cmdFileKoeff.Image"), System.Drawing.Image)
        Me.cmdFileKoeff.Location = New System.Drawing.Point(283, 98)
        Me.cmdFileKoeff.Name = "cmdFileKoeff"
        Me.cmdFileKoeff.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileKoeff.TabIndex = 24
        Me.cmdFileKoeff.UseCompatibleTextRendering = True
        Me.cmdFileKoeff.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Koeffizientendatei"
        '
        'txtFileKoeff
        '
        Me.txtFileKoeff.Location = New System.Drawing.Point(24, 98)
        Me.txtFileKoeff.Name = "txtFileKoeff"
        Me.txtFileKoeff.ReadOnly = True
        Me.txtFileKoeff.Size = New System.Drawing.Size(259, 20)
        Me.txtFileKoeff.TabIndex = 22
        '
        'txtEditor
        '
        Me.txtEditor.Location = New System.Drawing.Point(24, 46)
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.ReadOnly = True
        Me.txtEditor.Size = New System.Drawing.Size(259, 20)
        Me.txtEditor.TabIndex = 19
        '
        'cmdFileEditor
        '
        Me.cmdFileEditor.Image = CType(resources.GetObject("cmdFileEditor.Image"), System.Drawing.Image)
        Me.cmdFileEditor.Location = New System.Drawing.Point(283, 46)
        Me.cmdFileEditor.Name = "cmdFileEditor"
        Me.cmdFileEditor.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileEditor.TabIndex = 21
        Me.cmdFileEditor.UseCompatibleTextRendering = True
        Me.cmdFileEditor.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Texteditor"
        '
        'tabUpdates
        '
        Me.tabUpdates.Controls.Add(Me.Label3)
        Me.tabUpdates.Controls.Add(Me.grpUpdateprüfung)
        Me.tabUpdates.Location = New System.Drawing.Point(4, 22)
        Me.tabUpdates.Name = "tabUpdates"
        Me.tabUpdates.Padding = New System.Windows.Forms.Padding(3)
        Me.tabUpdates.Size = New System.Drawing.Size(327, 193)
        Me.tabUpdates.TabIndex = 3
        Me.tabUpdates.Text = "Updates"
        Me.tabUpdates.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 19
        '
        'grpUpdateprüfung
        '
        Me.grpUpdateprüfung.Controls.Add(Me.Label5)
        Me.grpUpdateprüfung.Controls.Add(Me.ChkUpdateprüfung)
        Me.grpUpdateprüfung.Location = New System.Drawing.Point(3, 24)
        Me.grpUpdateprüfung.Name = "grpUpdateprüfung"
        Me.grpUpdateprüfung.Padding = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.grpUpdateprüfung.Size = New System.Drawing.Size(318, 76)
        Me.grpUpdateprüfung.TabIndex = 18
        Me.grpUpdateprüfung.TabStop = False
        Me.grpUpdateprüfung.Text = "Updateprüfung"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(32, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(238, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "und ggf. Hinweis auf eine neue Version anzeigen"
        '
        'ChkUpdateprüfung
        '
        Me.ChkUpdateprüfung.AutoSize = True
        Me.ChkUpdateprüfung.Checked = True
        Me.ChkUpdateprüfung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkUpdateprüfung.Location = New System.Drawing.Point(15, 21)
        Me.ChkUpdateprüfung.Name = "ChkUpdateprüfung"
        Me.ChkUpdateprüfung.Size = New System.Drawing.Size(177, 17)
        Me.ChkUpdateprüfung.TabIndex = 1
        Me.ChkUpdateprüfung.Text = "bei jedem Programmstart prüfen "
        Me.ChkUpdateprüfung.UseVisualStyleBackColor = True
        '
        'FileDiaOpen
        '
        Me.FileDiaOpen.FileName = "Datei auswählen"
        '
        'FrmEditPrg
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdBreak
        Me.ClientSize = New System.Drawing.Size(361, 313)
        Me.Controls.Add(Me.tabOptionen)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmEditPrg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Programmeinstellungen"
        Me.tabOptionen.ResumeLayout(False)
        Me.TabVerwaltung.ResumeLayout(False)
        Me.TabAblauf.ResumeLayout(False)
        Me.TabSonstiges.ResumeLayout(False)
        Me.TabSonstiges.PerformLayout()
        Me.tabUpdates.ResumeLayout(False)
        Me.tabUpdates.PerformLayout()
        Me.grpUpdateprüfung.ResumeLayout(False)
        Me.grpUpdateprüfung.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabVerwaltung As TabPage
    Friend WithEvents TabAblauf As TabPage
    Friend WithEvents CtrlAblauf As CtrlAblaufsteuerung
    Friend WithEvents ctrlVerw As ctrlVerwaltung
    Friend WithEvents TabSonstiges As TabPage
    Friend WithEvents txtEditor As TextBox
    Friend WithEvents cmdFileEditor As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents FileDiaOpen As OpenFileDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents txtFileKoeff As TextBox
    Friend WithEvents cmdFileKoeff As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents cmdFileUmring As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtFileUmring As TextBox
    Friend WithEvents chkGrenze As CheckBox
    Friend WithEvents tabUpdates As TabPage
    Friend WithEvents tabOptionen As TabControl
    Friend WithEvents Label3 As Label
    Friend WithEvents grpUpdateprüfung As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents ChkUpdateprüfung As CheckBox
End Class
