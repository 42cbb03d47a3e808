<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewAbschnitt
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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAP As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEP As System.Windows.Forms.TextBox
    Friend WithEvents viewStrecken As System.Windows.Forms.ListView
    Friend WithEvents txtAnzStrecken As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtWeg As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDH As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewAbschnitt))
        Me.Label4 = New System.Windows.Forms.Label
        Me.viewStrecken = New System.Windows.Forms.ListView
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAP = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtEP = New System.Windows.Forms.TextBox
        Me.txtAnzStrecken = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtWeg = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDH = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(120, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "Strecken"
        '
        'viewStrecken
        '
        Me.viewStrecken.Location = New System.Drawing.Point(120, 32)
        Me.viewStrecken.Name = "viewStrecken"
        Me.viewStrecken.Size = New System.Drawing.Size(224, 224)
        Me.viewStrecken.TabIndex = 41
        Me.viewStrecken.UseCompatibleStateImageBehavior = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 45
        Me.Label5.Text = "AP"
        '
        'txtAP
        '
        Me.txtAP.Location = New System.Drawing.Point(16, 32)
        Me.txtAP.Name = "txtAP"
        Me.txtAP.Size = New System.Drawing.Size(80, 20)
        Me.txtAP.TabIndex = 44
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 16)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "EP"
        '
        'txtEP
        '
        Me.txtEP.Location = New System.Drawing.Point(16, 80)
        Me.txtEP.Name = "txtEP"
        Me.txtEP.Size = New System.Drawing.Size(80, 20)
        Me.txtEP.TabIndex = 46
        '
        'txtAnzStrecken
        '
        Me.txtAnzStrecken.Location = New System.Drawing.Point(16, 128)
        Me.txtAnzStrecken.Name = "txtAnzStrecken"
        Me.txtAnzStrecken.Size = New System.Drawing.Size(80, 20)
        Me.txtAnzStrecken.TabIndex = 48
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "Anzahl Strecken"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "Weg [km]"
        '
        'txtWeg
        '
        Me.txtWeg.Location = New System.Drawing.Point(16, 232)
        Me.txtWeg.Name = "txtWeg"
        Me.txtWeg.Size = New System.Drawing.Size(80, 20)
        Me.txtWeg.TabIndex = 50
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "dH [m]"
        '
        'txtDH
        '
        Me.txtDH.Location = New System.Drawing.Point(16, 176)
        Me.txtDH.Name = "txtDH"
        Me.txtDH.Size = New System.Drawing.Size(80, 20)
        Me.txtDH.TabIndex = 52
        '
        'frmViewAbschnitt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(360, 278)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDH)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtWeg)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtAnzStrecken)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtAP)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.viewStrecken)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewAbschnitt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Linienabschnitt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
