Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlVerwaltung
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtOrdnung = New System.Windows.Forms.TextBox()
        Me.txtSchwerestatus = New System.Windows.Forms.TextBox()
        Me.txtArtGenau = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ordnung"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Schwerestatus"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Genauigkeitsart"
        '
        'txtOrdnung
        '
        Me.txtOrdnung.Location = New System.Drawing.Point(132, 3)
        Me.txtOrdnung.Name = "txtOrdnung"
        Me.txtOrdnung.Size = New System.Drawing.Size(61, 20)
        Me.txtOrdnung.TabIndex = 3
        '
        'txtSchwerestatus
        '
        Me.txtSchwerestatus.Location = New System.Drawing.Point(132, 43)
        Me.txtSchwerestatus.Name = "txtSchwerestatus"
        Me.txtSchwerestatus.Size = New System.Drawing.Size(61, 20)
        Me.txtSchwerestatus.TabIndex = 4
        '
        'txtArtGenau
        '
        Me.txtArtGenau.Location = New System.Drawing.Point(132, 81)
        Me.txtArtGenau.Name = "txtArtGenau"
        Me.txtArtGenau.Size = New System.Drawing.Size(61, 20)
        Me.txtArtGenau.TabIndex = 5
        '
        'ctrlVerwaltung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtArtGenau)
        Me.Controls.Add(Me.txtSchwerestatus)
        Me.Controls.Add(Me.txtOrdnung)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctrlVerwaltung"
        Me.Size = New System.Drawing.Size(197, 105)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtOrdnung As TextBox
    Friend WithEvents txtSchwerestatus As TextBox
    Friend WithEvents txtArtGenau As TextBox
End Class
