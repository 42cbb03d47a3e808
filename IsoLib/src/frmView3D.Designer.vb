Imports PelroRix

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmView3D
    Inherits PelroRix.FrmViewVermGrafik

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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmView3D))
        Me.grp3D = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdRotation = New System.Windows.Forms.Button()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFaktorZ = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMS = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAugeLR = New System.Windows.Forms.TextBox()
        Me.cmdAugeRechts = New System.Windows.Forms.Button()
        Me.cmdAugeLinks = New System.Windows.Forms.Button()
        Me.txtAugeHR = New System.Windows.Forms.TextBox()
        Me.cmdAugeHoch = New System.Windows.Forms.Button()
        Me.cmdAugeRunter = New System.Windows.Forms.Button()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.panTools.SuspendLayout()
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp3D.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpKarte
        '
        Me.grpKarte.Location = New System.Drawing.Point(4, 556)
        Me.grpKarte.Size = New System.Drawing.Size(104, 23)
        Me.grpKarte.Visible = False
        '
        'panTools
        '
        Me.panTools.Controls.Add(Me.grp3D)
        Me.panTools.Controls.SetChildIndex(Me.grpKarte, 0)
        Me.panTools.Controls.SetChildIndex(Me.PicMass, 0)
        Me.panTools.Controls.SetChildIndex(Me.grp3D, 0)
        '
        'PicMass
        '
        Me.PicMass.Location = New System.Drawing.Point(4, 585)
        Me.PicMass.Size = New System.Drawing.Size(105, 17)
        Me.PicMass.Visible = False
        '
        'grp3D
        '
        Me.grp3D.Controls.Add(Me.Label5)
        Me.grp3D.Controls.Add(Me.cmdRotation)
        Me.grp3D.Controls.Add(Me.cmdReset)
        Me.grp3D.Controls.Add(Me.Label4)
        Me.grp3D.Controls.Add(Me.txtFaktorZ)
        Me.grp3D.Controls.Add(Me.Label1)
        Me.grp3D.Controls.Add(Me.txtMS)
        Me.grp3D.Controls.Add(Me.Label2)
        Me.grp3D.Controls.Add(Me.txtAugeLR)
        Me.grp3D.Controls.Add(Me.cmdAugeRechts)
        Me.grp3D.Controls.Add(Me.cmdAugeLinks)
        Me.grp3D.Controls.Add(Me.txtAugeHR)
        Me.grp3D.Controls.Add(Me.cmdAugeHoch)
        Me.grp3D.Controls.Add(Me.cmdAugeRunter)
        Me.grp3D.Controls.Add(Me.cmdUpdate)
        Me.grp3D.Location = New System.Drawing.Point(5, 292)
        Me.grp3D.Name = "grp3D"
        Me.grp3D.Size = New System.Drawing.Size(104, 247)
        Me.grp3D.TabIndex = 76
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(1, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 16)
        Me.Label5.TabIndex = 96
        Me.Label5.Text = "Vert. Blickwinkel"
        '
        'cmdRotation
        '
        Me.cmdRotation.Location = New System.Drawing.Point(9, 102)
        Me.cmdRotation.Name = "cmdRotation"
        Me.cmdRotation.Size = New System.Drawing.Size(80, 20)
        Me.cmdRotation.TabIndex = 95
        Me.cmdRotation.Text = "StartRotation"
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(9, 226)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(80, 16)
        Me.cmdReset.TabIndex = 94
        Me.cmdReset.Text = "Reset"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(1, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 93
        Me.Label4.Text = "Horiz. Blickwinkel"
        '
        'txtFaktorZ
        '
        Me.txtFaktorZ.Location = New System.Drawing.Point(25, 186)
        Me.txtFaktorZ.Name = "txtFaktorZ"
        Me.txtFaktorZ.Size = New System.Drawing.Size(48, 20)
        Me.txtFaktorZ.TabIndex = 90
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 170)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 91
        Me.Label1.Text = "Überhöhung Z"
        '
        'txtMS
        '
        Me.txtMS.Location = New System.Drawing.Point(25, 146)
        Me.txtMS.Name = "txtMS"
        Me.txtMS.Size = New System.Drawing.Size(48, 20)
        Me.txtMS.TabIndex = 88
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 16)
        Me.Label2.TabIndex = 89
        Me.Label2.Text = "Überhöhung YX"
        '
        'txtAugeLR
        '
        Me.txtAugeLR.Enabled = False
        Me.txtAugeLR.Location = New System.Drawing.Point(33, 82)
        Me.txtAugeLR.Name = "txtAugeLR"
        Me.txtAugeLR.Size = New System.Drawing.Size(32, 20)
        Me.txtAugeLR.TabIndex = 87
        '
        'cmdAugeRechts
        '
        Me.cmdAugeRechts.Location = New System.Drawing.Point(65, 82)
        Me.cmdAugeRechts.Name = "cmdAugeRechts"
        Me.cmdAugeRechts.Size = New System.Drawing.Size(24, 20)
        Me.cmdAugeRechts.TabIndex = 86
        Me.cmdAugeRechts.Text = ">"
        '
        'cmdAugeLinks
        '
        Me.cmdAugeLinks.Location = New System.Drawing.Point(9, 82)
        Me.cmdAugeLinks.Name = "cmdAugeLinks"
        Me.cmdAugeLinks.Size = New System.Drawing.Size(24, 20)
        Me.cmdAugeLinks.TabIndex = 85
        Me.cmdAugeLinks.Text = "<"
        '
        'txtAugeHR
        '
        Me.txtAugeHR.Enabled = False
        Me.txtAugeHR.Location = New System.Drawing.Point(33, 34)
        Me.txtAugeHR.Name = "txtAugeHR"
        Me.txtAugeHR.Size = New System.Drawing.Size(32, 20)
        Me.txtAugeHR.TabIndex = 84
        '
        'cmdAugeHoch
        '
        Me.cmdAugeHoch.Location = New System.Drawing.Point(9, 34)
        Me.cmdAugeHoch.Name = "cmdAugeHoch"
        Me.cmdAugeHoch.Size = New System.Drawing.Size(24, 20)
        Me.cmdAugeHoch.TabIndex = 83
        Me.cmdAugeHoch.Text = "^"
        '
        'cmdAugeRunter
        '
        Me.cmdAugeRunter.Location = New System.Drawing.Point(65, 34)
        Me.cmdAugeRunter.Name = "cmdAugeRunter"
        Me.cmdAugeRunter.Size = New System.Drawing.Size(24, 20)
        Me.cmdAugeRunter.TabIndex = 82
        Me.cmdAugeRunter.Text = "v"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(9, 210)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(80, 16)
        Me.cmdUpdate.TabIndex = 81
        Me.cmdUpdate.Text = "Update"
        '
        'Timer1
        '
        Me.Timer1.Interval = 30
        '
        'frmView3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(670, 632)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmView3D"
        Me.Controls.SetChildIndex(Me.Pic, 0)
        Me.Controls.SetChildIndex(Me.panTools, 0)
        Me.panTools.ResumeLayout(False)
        CType(Me.PicMass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicColors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp3D.ResumeLayout(False)
        Me.grp3D.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grp3D As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdRotation As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFaktorZ As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMS As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAugeLR As System.Windows.Forms.TextBox
    Friend WithEvents cmdAugeRechts As System.Windows.Forms.Button
    Friend WithEvents cmdAugeLinks As System.Windows.Forms.Button
    Friend WithEvents txtAugeHR As System.Windows.Forms.TextBox
    Friend WithEvents cmdAugeHoch As System.Windows.Forms.Button
    Friend WithEvents cmdAugeRunter As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
