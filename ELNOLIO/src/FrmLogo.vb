''' <summary>
''' Info: Name, Version und Copyright des Programms.
''' </summary>
Public Class FrmLogo
    Private Sub FrmLogo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblProgramm.Text = Application.ProductName
        lblVersion.Text = Versionen.Versionsinfo
        lblCopyright.Text = "© " & My.Application.Info.Copyright
    End Sub
End Class
