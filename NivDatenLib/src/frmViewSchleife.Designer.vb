Partial Class frmViewSchleife
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewSchleife))
        Me.viewAbschnitte = New System.Windows.Forms.ListView()
        Me.txtNr = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSchluss = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAnzAbschnitte = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtStartPKZ = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtUmfang = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSchlussZul = New System.Windows.Forms.TextBox()
        Me.viewPunkte = New System.Windows.Forms.ListView()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'viewAbschnitte
        '
        Me.viewAbschnitte.Location = New System.Drawing.Point(115, 44)
        Me.viewAbschnitte.Name = "viewAbschnitte"
        Me.viewAbschnitte.Size = New System.Drawing.Size(224, 264)
        Me.viewAbschnitte.TabIndex = 33
        Me.viewAbschnitte.UseCompatibleStateImageBehavior = False
        '
        'txtNr
        '
        Me.txtNr.Location = New System.Drawing.Point(8, 40)
        Me.txtNr.Name = "txtNr"
        Me.txtNr.Size = New System.Drawing.Size(80, 20)
        Me.txtNr.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Nummer"
        '
        'txtSchluss
        '
        Me.txtSchluss.Location = New System.Drawing.Point(8, 184)
        Me.txtSchluss.Name = "txtSchluss"
        Me.txtSchluss.Size = New System.Drawing.Size(80, 20)
        Me.txtSchluss.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "Schleifenschluß [m]"
        '
        'txtAnzAbschnitte
        '
        Me.txtAnzAbschnitte.Location = New System.Drawing.Point(8, 136)
        Me.txtAnzAbschnitte.Name = "txtAnzAbschnitte"
        Me.txtAnzAbschnitte.Size = New System.Drawing.Size(80, 20)
        Me.txtAnzAbschnitte.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Anzahl Abschnitte"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(112, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Abschnitte"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Start PKZ"
        '
        'txtStartPKZ
        '
        Me.txtStartPKZ.Location = New System.Drawing.Point(8, 88)
        Me.txtStartPKZ.Name = "txtStartPKZ"
        Me.txtStartPKZ.Size = New System.Drawing.Size(80, 20)
        Me.txtStartPKZ.TabIndex = 41
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 272)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "Umfang [km]"
        '
        'txtUmfang
        '
        Me.txtUmfang.Location = New System.Drawing.Point(8, 288)
        Me.txtUmfang.Name = "txtUmfang"
        Me.txtUmfang.Size = New System.Drawing.Size(80, 20)
        Me.txtUmfang.TabIndex = 43
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 216)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 16)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "zugelassen [mm]"
        '
        'txtSchlussZul
        '
        Me.txtSchlussZul.Location = New System.Drawing.Point(8, 232)
        Me.txtSchlussZul.Name = "txtSchlussZul"
        Me.txtSchlussZul.Size = New System.Drawing.Size(80, 20)
        Me.txtSchlussZul.TabIndex = 45
        '
        'viewPunkte
        '
        Me.viewPunkte.Location = New System.Drawing.Point(365, 44)
        Me.viewPunkte.Name = "viewPunkte"
        Me.viewPunkte.Size = New System.Drawing.Size(224, 264)
        Me.viewPunkte.TabIndex = 47
        Me.viewPunkte.UseCompatibleStateImageBehavior = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(362, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 16)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "Punkte"
        '
        'frmViewSchleife
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 338)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.viewPunkte)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtSchlussZul)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtUmfang)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtStartPKZ)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtAnzAbschnitte)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSchluss)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNr)
        Me.Controls.Add(Me.viewAbschnitte)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewSchleife"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schleife"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents viewAbschnitte As System.Windows.Forms.ListView
    Friend WithEvents txtNr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSchluss As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtStartPKZ As System.Windows.Forms.TextBox
    Friend WithEvents txtAnzAbschnitte As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtUmfang As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents viewPunkte As System.Windows.Forms.ListView
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSchlussZul As System.Windows.Forms.TextBox
End Class
