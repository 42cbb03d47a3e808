<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewKnotenpunkt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents viewAbschnitte As System.Windows.Forms.ListView
    Friend WithEvents txtAnzahl As System.Windows.Forms.TextBox
    Friend WithEvents txtPKZ As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewKnotenpunkt))
        Me.viewAbschnitte = New System.Windows.Forms.ListView
        Me.txtAnzahl = New System.Windows.Forms.TextBox
        Me.txtPKZ = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'viewAbschnitte
        '
        Me.viewAbschnitte.Location = New System.Drawing.Point(8, 88)
        Me.viewAbschnitte.Name = "viewAbschnitte"
        Me.viewAbschnitte.Size = New System.Drawing.Size(224, 208)
        Me.viewAbschnitte.TabIndex = 33
        Me.viewAbschnitte.UseCompatibleStateImageBehavior = False
        '
        'txtAnzahl
        '
        Me.txtAnzahl.Location = New System.Drawing.Point(254, 88)
        Me.txtAnzahl.Name = "txtAnzahl"
        Me.txtAnzahl.Size = New System.Drawing.Size(88, 20)
        Me.txtAnzahl.TabIndex = 34
        '
        'txtPKZ
        '
        Me.txtPKZ.Location = New System.Drawing.Point(8, 32)
        Me.txtPKZ.Name = "txtPKZ"
        Me.txtPKZ.Size = New System.Drawing.Size(128, 20)
        Me.txtPKZ.TabIndex = 35
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Standort"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "Ziele"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(254, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 16)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Anzahl"
        '
        'frmViewKnotenpunkt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(373, 319)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPKZ)
        Me.Controls.Add(Me.txtAnzahl)
        Me.Controls.Add(Me.viewAbschnitte)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewKnotenpunkt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Knotenpunktverbindungen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
