' Shows the Info text in a label kept centred in the form; both the label's and the form's layout
' events reposition it.
Option Strict On
Option Explicit On
Option Compare Binary

Public Class frmInfo

    Public Property Info() As String
        Get
            Info = lblInfo.Text
        End Get
        Set(ByVal Value As String)
            lblInfo.Text = Value
        End Set
    End Property
    Private Sub frmInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub lblInfo_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles lblInfo.Layout
        ChangePosLbl()
    End Sub
    Private Sub frmInfo_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ChangePosLbl()
    End Sub
    Private Sub ChangePosLbl()
        ' Example: a 300 x 100 client area and a 120 x 20 label give Left 90 and Top 40.
        lblInfo.Left = CInt((ClientSize.Width - lblInfo.Width) / 2)
        lblInfo.Top = CInt((ClientSize.Height - lblInfo.Height) / 2)
    End Sub
End Class
