<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTwoFileToFile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTwoFileToFile))
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblFileIn = New System.Windows.Forms.Label()
        Me.txtFileIn = New System.Windows.Forms.TextBox()
        Me.txtFileOut = New System.Windows.Forms.TextBox()
        Me.lblFileOut = New System.Windows.Forms.Label()
        Me.cmdFileIn = New System.Windows.Forms.Button()
        Me.cmdFileOut = New System.Windows.Forms.Button()
        Me.FileDiaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.FileDiaSave = New System.Windows.Forms.SaveFileDialog()
        Me.lblFileIn2 = New System.Windows.Forms.Label()
        Me.txtFileIn2 = New System.Windows.Forms.TextBox()
        Me.cmdFileIn2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBreak.Location = New System.Drawing.Point(173, 176)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(93, 32)
        Me.cmdBreak.TabIndex = 24
        Me.cmdBreak.Text = "Abbruch"
        Me.cmdBreak.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(46, 176)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(93, 32)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblFileIn
        '
        Me.lblFileIn.AutoSize = True
        Me.lblFileIn.Location = New System.Drawing.Point(12, 8)
        Me.lblFileIn.Name = "lblFileIn"
        Me.lblFileIn.Size = New System.Drawing.Size(78, 13)
        Me.lblFileIn.TabIndex = 19
        Me.lblFileIn.Text = "Eingabedatei 1"
        '
        'txtFileIn
        '
        Me.txtFileIn.Location = New System.Drawing.Point(15, 25)
        Me.txtFileIn.Name = "txtFileIn"
        Me.txtFileIn.Size = New System.Drawing.Size(259, 20)
        Me.txtFileIn.TabIndex = 17
        '
        'txtFileOut
        '
        Me.txtFileOut.Location = New System.Drawing.Point(15, 127)
        Me.txtFileOut.Name = "txtFileOut"
        Me.txtFileOut.Size = New System.Drawing.Size(259, 20)
        Me.txtFileOut.TabIndex = 18
        '
        'lblFileOut
        '
        Me.lblFileOut.AutoSize = True
        Me.lblFileOut.Location = New System.Drawing.Point(16, 110)
        Me.lblFileOut.Name = "lblFileOut"
        Me.lblFileOut.Size = New System.Drawing.Size(72, 13)
        Me.lblFileOut.TabIndex = 20
        Me.lblFileOut.Text = "Ausgabedatei"
        '
        'cmdFileIn
        '
        Me.cmdFileIn.Image = CType(resources.GetObject("cmdFileIn.Image"), System.Drawing.Image)
        Me.cmdFileIn.Location = New System.Drawing.Point(274, 25)
        Me.cmdFileIn.Name = "cmdFileIn"
        Me.cmdFileIn.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileIn.TabIndex = 21
        Me.cmdFileIn.UseCompatibleTextRendering = True
        Me.cmdFileIn.UseVisualStyleBackColor = True
        '
        'cmdFileOut
        '
        Me.cmdFileOut.Image = CType(resources.GetObject("cmdFileOut.Image"), System.Drawing.Image)
        Me.cmdFileOut.Location = New System.Drawing.Point(274, 126)
        Me.cmdFileOut.Name = "cmdFileOut"
        Me.cmdFileOut.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileOut.TabIndex = 22
        Me.cmdFileOut.UseCompatibleTextRendering = True
        Me.cmdFileOut.UseVisualStyleBackColor = True
        '
        'FileDiaOpen
        '
        Me.FileDiaOpen.FileName = "Datei auswählen"
        '
        'lblFileIn2
        '
        Me.lblFileIn2.AutoSize = True
        Me.lblFileIn2.Location = New System.Drawing.Point(12, 60)
        Me.lblFileIn2.Name = "lblFileIn2"
        Me.lblFileIn2.Size = New System.Drawing.Size(78, 13)
        Me.lblFileIn2.TabIndex = 26
        Me.lblFileIn2.Text = "Eingabedatei 2"
        '
        'txtFileIn2
        '
        Me.txtFileIn2.Location = New System.Drawing.Point(15, 77)
        Me.txtFileIn2.Name = "txtFileIn2"
        Me.txtFileIn2.Size = New System.Drawing.Size(259, 20)
        Me.txtFileIn2.TabIndex = 25
        '
        'cmdFileIn2
        '
        Me.cmdFileIn2.Image = CType(resources.GetObject("cmdFileIn2.Image"), System.Drawing.Image)
        Me.cmdFileIn2.Location = New System.Drawing.Point(274, 77)
        Me.cmdFileIn2.Name = "cmdFileIn2"
        Me.cmdFileIn2.Size = New System.Drawing.Size(25, 20)
        Me.cmdFileIn2.TabIndex = 27
        Me.cmdFileIn2.UseCompatibleTextRendering = True
        Me.cmdFileIn2.UseVisualStyleBackColor = True
        '
        'frmTwoFileToFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(313, 249)
        Me.Controls.Add(Me.lblFileIn2)
        Me.Controls.Add(Me.txtFileIn2)
        Me.Controls.Add(Me.cmdFileIn2)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblFileIn)
        Me.Controls.Add(Me.txtFileIn)
        Me.Controls.Add(Me.txtFileOut)
        Me.Controls.Add(Me.lblFileOut)
        Me.Controls.Add(Me.cmdFileIn)
        Me.Controls.Add(Me.cmdFileOut)
        Me.Name = "frmTwoFileToFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblFileIn As System.Windows.Forms.Label
    Friend WithEvents txtFileIn As System.Windows.Forms.TextBox
    Friend WithEvents txtFileOut As System.Windows.Forms.TextBox
    Friend WithEvents lblFileOut As System.Windows.Forms.Label
    Friend WithEvents cmdFileIn As System.Windows.Forms.Button
    Friend WithEvents cmdFileOut As System.Windows.Forms.Button
    Friend WithEvents FileDiaOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileDiaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblFileIn2 As System.Windows.Forms.Label
    Friend WithEvents txtFileIn2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdFileIn2 As System.Windows.Forms.Button
End Class
