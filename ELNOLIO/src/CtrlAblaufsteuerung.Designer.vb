<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtrlAblaufsteuerung
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.grpArtInt = New System.Windows.Forms.GroupBox()
        Me.optArtIntNatural = New System.Windows.Forms.RadioButton()
        Me.optArtIntKoeff = New System.Windows.Forms.RadioButton()
        Me.optArtIntMulti = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkAktLINIV = New System.Windows.Forms.CheckBox()
        Me.chkUebernahme = New System.Windows.Forms.CheckBox()
        Me.grpArtInt.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpArtInt
        '
        Me.grpArtInt.Controls.Add(Me.optArtIntNatural)
        Me.grpArtInt.Controls.Add(Me.optArtIntKoeff)
        Me.grpArtInt.Controls.Add(Me.optArtIntMulti)
        Me.grpArtInt.Location = New System.Drawing.Point(3, 3)
        Me.grpArtInt.Name = "grpArtInt"
        Me.grpArtInt.Size = New System.Drawing.Size(159, 128)
        Me.grpArtInt.TabIndex = 0
        Me.grpArtInt.TabStop = False
        Me.grpArtInt.Text = "Art der Interpolation"
        '
        'optArtIntNatural
        '
        Me.optArtIntNatural.AutoSize = True
        Me.optArtIntNatural.Location = New System.Drawing.Point(15, 95)
        Me.optArtIntNatural.Name = "optArtIntNatural"
        Me.optArtIntNatural.Size = New System.Drawing.Size(111, 17)
        Me.optArtIntNatural.TabIndex = 3
        Me.optArtIntNatural.TabStop = True
        Me.optArtIntNatural.Text = "Natural Neighbour"
        Me.optArtIntNatural.UseVisualStyleBackColor = True
        '
        'optArtIntKoeff
        '
        Me.optArtIntKoeff.Location = New System.Drawing.Point(15, 57)
        Me.optArtIntKoeff.Name = "optArtIntKoeff"
        Me.optArtIntKoeff.Size = New System.Drawing.Size(138, 32)
        Me.optArtIntKoeff.TabIndex = 2
        Me.optArtIntKoeff.TabStop = True
        Me.optArtIntKoeff.Text = "multiquadratisch ( mit Koeffizienten)"
        Me.optArtIntKoeff.UseVisualStyleBackColor = True
        '
        'optArtIntMulti
        '
        Me.optArtIntMulti.Location = New System.Drawing.Point(15, 19)
        Me.optArtIntMulti.Name = "optArtIntMulti"
        Me.optArtIntMulti.Size = New System.Drawing.Size(138, 32)
        Me.optArtIntMulti.TabIndex = 1
        Me.optArtIntMulti.TabStop = True
        Me.optArtIntMulti.Text = "multiquadratisch"
        Me.optArtIntMulti.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkAktLINIV)
        Me.GroupBox2.Controls.Add(Me.chkUebernahme)
        Me.GroupBox2.Location = New System.Drawing.Point(166, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(141, 128)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Extras"
        '
        'chkAktLINIV
        '
        Me.chkAktLINIV.Location = New System.Drawing.Point(10, 69)
        Me.chkAktLINIV.Name = "chkAktLINIV"
        Me.chkAktLINIV.Size = New System.Drawing.Size(112, 31)
        Me.chkAktLINIV.TabIndex = 1
        Me.chkAktLINIV.Text = "LINIV-Datei aktualisieren"
        Me.chkAktLINIV.UseVisualStyleBackColor = True
        '
        'chkUebernahme
        '
        Me.chkUebernahme.Location = New System.Drawing.Point(9, 21)
        Me.chkUebernahme.Name = "chkUebernahme"
        Me.chkUebernahme.Size = New System.Drawing.Size(114, 30)
        Me.chkUebernahme.TabIndex = 0
        Me.chkUebernahme.Text = "Übernahmedatei erzeugen"
        Me.chkUebernahme.UseVisualStyleBackColor = True
        '
        'ctrlAblaufsteuerung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpArtInt)
        Me.Name = "ctrlAblaufsteuerung"
        Me.Size = New System.Drawing.Size(312, 137)
        Me.grpArtInt.ResumeLayout(False)
        Me.grpArtInt.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpArtInt As GroupBox
    Friend WithEvents optArtIntNatural As RadioButton
    Friend WithEvents optArtIntKoeff As RadioButton
    Friend WithEvents optArtIntMulti As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkAktLINIV As CheckBox
    Friend WithEvents chkUebernahme As CheckBox
End Class
