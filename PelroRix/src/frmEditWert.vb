''' <summary>
''' Edits one string: the caller sets Wert before showing the form, loading copies it into
''' txtString, and OK copies the edited text back.
''' </summary>
Public Class frmEditWert
    Private mWert As String

    Private Sub frmEditWert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtString.Text = mWert
    End Sub

    Public Property Wert As String
        Get
            Return mWert
        End Get
        Set(ByVal value As String)
            mWert = value
        End Set
    End Property

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Only this handler stores the edit, so closing the form any other way leaves Wert
        ' unchanged.
        mWert = txtString.Text
    End Sub
End Class
