Option Strict On
Option Explicit On
Public Class frmShowFile
    Private mFilename As String
    Private mInfo As String
    ''' <summary>
    ''' Setting the path only stores it; the view changes only when ShowFile or UpdateView is called
    ''' afterwards.
    ''' </summary>
    Public Property Filename() As String
        Get
            Return mFilename
        End Get
        Set(ByVal value As String)
            mFilename = value
        End Set
    End Property
    Private Sub frmShowFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Sub UpdateView()
        ShowFile()
    End Sub
    Public Sub ShowFile()
        ' Navigates Brows to the path Filename last stored, so Filename must be set before this is
        ' called.
        Brows.Navigate(mFilename)
    End Sub

    ''' <summary>
    ''' Keeps Brows the same size as the form's client area each time the form is resized.
    ''' </summary>
    Private Sub frmShowFile_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Brows.Width = Me.ClientSize.Width
        Brows.Height = Me.ClientSize.Height
    End Sub
End Class
