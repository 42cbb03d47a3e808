Partial Class frmErrColBox
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrColBox))
        Me.mTree = New System.Windows.Forms.TreeView()
        Me.cmdBreak = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'mTree
        '
        Me.mTree.Location = New System.Drawing.Point(8, 19)
        Me.mTree.Name = "mTree"
        Me.mTree.Size = New System.Drawing.Size(304, 317)
        Me.mTree.TabIndex = 2
        '
        'cmdBreak
        '
        Me.cmdBreak.DialogResult = System.Windows.Forms.DialogResult.No
        Me.cmdBreak.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBreak.Location = New System.Drawing.Point(184, 392)
        Me.cmdBreak.Name = "cmdBreak"
        Me.cmdBreak.Size = New System.Drawing.Size(72, 32)
        Me.cmdBreak.TabIndex = 7
        Me.cmdBreak.Text = "Nein"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(80, 392)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 32)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "Ja"
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(24, 360)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(280, 24)
        Me.lblResult.TabIndex = 8
        Me.lblResult.Text = "Bearbeitung fortsetzen?"
        Me.lblResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmErrColBox
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdBreak
        Me.ClientSize = New System.Drawing.Size(328, 438)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.cmdBreak)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.mTree)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmErrColBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmErrColBox"
        Me.ResumeLayout(False)

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents mTree As System.Windows.Forms.TreeView
    Friend WithEvents cmdBreak As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
#End Region
End Class
