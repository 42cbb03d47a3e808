' Shows one clsInterPunkt assigned through Punkt. Load puts its values into text boxes, formatted
' and trimmed, and each window move raises ViewGrafik with Id 2.
Imports PelroRix
Imports PelroRix.modFB712EngTools

Public Class frmViewInterPunkt

    Private mPunkt As clsInterPunkt
    Public Event ViewGrafik As ViewGrafikEventHandler

    Public Property Punkt As clsInterPunkt
        Get
            Return mPunkt
        End Get
        Set(value As clsInterPunkt)
            mPunkt = value
        End Set
    End Property

    Private Sub frmViewInterPunkt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Punkt must be set before the form is shown, because Load reads mPunkt with no Nothing
        ' check.
        txtPKZ.Text = mPunkt.PKZ
        txtY.Text = Trim(Format2(Punkt.Y, "######0"))
        txtX.Text = Trim(Format2(Punkt.X, "######0"))
        txtInterWert.Text = Trim(Format2(Punkt.InterWert, "###0.000"))
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmViewInterPunkt_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        Dim exx As New clsViewGrafikEventArgs
        exx.Id = 2
        ' ViewGrafikEvent stays Nothing until a handler is attached, so moves go unreported then.
        If ViewGrafikEvent IsNot Nothing Then
            ViewGrafikEvent.Invoke(Me, exx)
        End If

    End Sub
End Class
