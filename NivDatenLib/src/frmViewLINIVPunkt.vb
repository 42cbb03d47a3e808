''' <summary>
''' Shows the fields of the clsLINIVPunkt held in PunktInfo in the form's text boxes when the form
''' loads. It also tells an optional ViewGrafikEvent handler when the form moves (Id 2) or closes
''' (Id 3). PunktInfo must be set before the form is shown.
''' </summary>
Public Class frmViewLINIVPunkt
    ''' <summary>
    ''' Punkt
    '''</summary>
    Private mPi As clsLINIVPunkt
    ''' <summary>
    ''' Load reads this value, so setting it after the form is shown does not refresh the text
    ''' boxes.
    ''' </summary>
    Public Property PunktInfo() As clsLINIVPunkt
        Get
            Return mPi
        End Get
        Set(ByVal Value As clsLINIVPunkt)
            mPi = Value
        End Set
    End Property
    ''' <summary>
    ''' Eventhandler beim Schließen des Fensters
    '''</summary>
    Public ViewGrafikEvent As PelroRix.ViewGrafikEventHandler = Nothing
    Private Sub frmViewLINIVPunkt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' With no handler assigned, closing the form sends no notification.
        If Not ViewGrafikEvent Is Nothing Then
            Dim m As New PelroRix.clsViewGrafikEventArgs
            ' Id 3 marks the close notification, apart from the Id 2 that the move handler sends.
            m.Id = 3
            ViewGrafikEvent.Invoke(Me, m)
        End If
    End Sub
    Private Sub frmViewLINIVPunkt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Punktinformationen anzeigen
        ShowPunktInfo(mPi)

    End Sub
    ''' <summary>
    ''' Any access to pi's members fails if pi is Nothing, so PunktInfo must be set first.
    ''' </summary>
    Private Sub ShowPunktInfo(ByVal pi As clsLINIVPunkt)
        With Me
            .txtPKZ.Text = pi.PKZ
            ' The boxes cross over here: txtRechts gets YStr and txtHoch gets XStr.
            .txtRechts.Text = pi.YStr
            .txtHoch.Text = pi.XStr
            .txtHoehe.Text = pi.Hoehe
            .txtArtHoehe.Text = pi.ArtHoehe
            .txtSchwere.Text = pi.Schwere
            .txtName.Text = pi.Name
            .txtPStatus.Text = pi.PST
            .txtLStatus.Text = pi.LStatus
            .txtHStatus.Text = pi.HStatus
            .txtSStatus.Text = pi.SStatus
            .txtJahrBerechnung.Text = pi.Jahr
            .txtAP.Text = pi.AP
            .txtVermarkung.Text = pi.Vermarkung
        End With
    End Sub
    Private Sub frmViewLINIVPunkt_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Move fires on every change of position, so dragging the form can send many Id 2
        ' notifications.
        If Not ViewGrafikEvent Is Nothing Then
            Dim m As New PelroRix.clsViewGrafikEventArgs
            m.Id = 2
            ViewGrafikEvent.Invoke(Me, m)
        End If
    End Sub
End Class
