<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditIsoOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditIsoOptions))
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtHoeli = New System.Windows.Forms.TextBox()
        Me.txtGili = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDFlaeche = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSchwellwert = New System.Windows.Forms.TextBox()
        Me.cmdResetDFlaeche = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBreak.Location = New System.Drawing.Point(119, 267)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(80, 24)
        Me.cmdBreak.TabIndex = 8
        Me.cmdBreak.Text = "Abbruch"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(23, 267)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 24)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        '
        'txtHoeli
        '
        Me.txtHoeli.Location = New System.Drawing.Point(23, 40)
        Me.txtHoeli.Name = "txtHoeli"
        Me.txtHoeli.Size = New System.Drawing.Size(176, 20)
        Me.txtHoeli.TabIndex = 6
        '
        'txtGili
        '
        Me.txtGili.Location = New System.Drawing.Point(23, 100)
        Me.txtGili.Name = "txtGili"
        Me.txtGili.Size = New System.Drawing.Size(176, 20)
        Me.txtGili.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Isolinienabstand"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Gitterlinienabstand [m]"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Abstufung Isoflächen"
        '
        'txtDFlaeche
        '
        Me.txtDFlaeche.Location = New System.Drawing.Point(23, 160)
        Me.txtDFlaeche.Name = "txtDFlaeche"
        Me.txtDFlaeche.Size = New System.Drawing.Size(107, 20)
        Me.txtDFlaeche.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Schwellwert"
        '
        'txtSchwellwert
        '
        Me.txtSchwellwert.Location = New System.Drawing.Point(20, 220)
        Me.txtSchwellwert.Name = "txtSchwellwert"
        Me.txtSchwellwert.Size = New System.Drawing.Size(176, 20)
        Me.txtSchwellwert.TabIndex = 14
        '
        'cmdResetDFlaeche
        '
        Me.cmdResetDFlaeche.Location = New System.Drawing.Point(136, 160)
        Me.cmdResetDFlaeche.Name = "cmdResetDFlaeche"
        Me.cmdResetDFlaeche.Size = New System.Drawing.Size(60, 20)
        Me.cmdResetDFlaeche.TabIndex = 16
        Me.cmdResetDFlaeche.Text = "Reset"
        '
        'frmEditIsoOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdBreak
        Me.ClientSize = New System.Drawing.Size(220, 340)
        Me.Controls.Add(Me.cmdResetDFlaeche)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSchwellwert)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDFlaeche)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtGili)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtHoeli)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditIsoOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Isoeinstellungen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtHoeli As System.Windows.Forms.TextBox
    Friend WithEvents txtGili As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDFlaeche As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSchwellwert As System.Windows.Forms.TextBox
    Friend WithEvents cmdResetDFlaeche As System.Windows.Forms.Button

End Class
