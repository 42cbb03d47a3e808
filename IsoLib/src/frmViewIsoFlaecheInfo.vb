''' <summary>
''' Shows the values of one clsIso2Flaeche, which must be assigned through Flaeche before the form
''' loads. Load copies its mean, centre coordinates, marker, group key and scale index into text
''' boxes with no Nothing check. Each window move raises IsoLib with Id 1 only when a handler is
''' attached, and OK closes the form.
''' </summary>
Public Class frmViewIsoFlaecheInfo

    Private mFlaeche As clsIso2Flaeche

    Public Property Flaeche As clsIso2Flaeche
        Get
            Return mFlaeche
        End Get
        Set(value As clsIso2Flaeche)
            mFlaeche = value
        End Set
    End Property

    Private Sub frmViewIsoFlaecheInfo_Move(sender As Object, e As EventArgs) Handles Me.Move
        If IsoLibEvent IsNot Nothing Then
            Dim exx As New clsIsoLibEventArgs
            exx.Id = 1
            IsoLibEvent.Invoke(Me, exx)
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmViewIsoFlaecheInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtMittelwert.Text = mFlaeche.Mittelwert
        txtY.Text = mFlaeche.yMittel
        txtX.Text = mFlaeche.xMittel
        txtMarker.Text = mFlaeche.Marker
        txtIdxGruppe.Text = mFlaeche.KeyGruppe
        txtIdxScala.Text = mFlaeche.IdxItemScala

    End Sub

    Public Event IsoLib As IsoLibEventHandler
End Class
