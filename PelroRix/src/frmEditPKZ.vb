''' <summary>
''' A dialog that edits one text value. The caller sets PKZ before showing the dialog and the text
''' box is filled on load. PKZ takes the box text only when OK is clicked, so cancelling keeps the
''' value passed in.
''' </summary>
Public Class frmEditPKZ

    Private mPKZ As String

    Public Property PKZ() As String
        Get
            Return mPKZ
        End Get
        Set(ByVal Value As String)
            mPKZ = Value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        mPKZ = txtString.Text
        Me.Close()
    End Sub

    Private Sub cmdBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        Me.Close()
    End Sub

    Private Sub frmEditString_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtString.Text = mPKZ
    End Sub
End Class
