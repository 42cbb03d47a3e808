''' <summary>
''' Plain record of a form's name, key, size, position and window state; the defaults are 100 by 100
''' at 0,0, Normal.
''' </summary>
Public Class clsInfoForm
    Public Name As String
    Public Key As Integer
    Public Width As Integer = 100
    Public Height As Integer = 100
    Public Top As Integer = 0
    Public Left As Integer = 0
    Public WindowState As System.Windows.Forms.FormWindowState = System.Windows.Forms.FormWindowState.Normal

End Class
