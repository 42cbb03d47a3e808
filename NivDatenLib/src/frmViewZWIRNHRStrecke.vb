' Shows one Hin/Rueck pair of legs in a dialog: Load copies values from the assigned Strecke into
' text boxes and turns buttons on or off by which sub-objects exist, the buttons open modal child
' dialogs, and ViewGrafik is raised with Id 2 on each move and Id 3 on close.
Imports PelroRix

Public Class frmViewZWIRNHRStrecke


    Public Event ViewGrafik As ViewGrafikEventHandler


    ''' <summary>
    ''' Must be set before the form is shown, since Load and the button handlers read it without a
    ''' null check.
    ''' </summary>
    Private mStrecke As clsZWIRNHRStrecke
    Public Property Strecke() As clsZWIRNHRStrecke
        Get
            Strecke = mStrecke
        End Get
        Set(value As clsZWIRNHRStrecke)
            mStrecke = value
        End Set
    End Property
    Private Sub frmViewZWIRNHRStrecke_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' ViewGrafikEvent is the hidden delegate field Visual Basic creates for the event, so when
        ' no handler is attached, no arguments are built.
        If Not ViewGrafikEvent Is Nothing Then
            Dim e1 As New clsViewGrafikEventArgs
            e1.Id = 3
            RaiseEvent ViewGrafik(Me, e1)
        End If
    End Sub

    Private Sub frmViewZWIRNHRStrecke_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load data
        Me.txtAP.Text = mStrecke.AP
        Me.txtEP.Text = mStrecke.EP
        Me.txtDh.Text = Format2(mStrecke.Dh, "####0.00000").Trim
        Me.txtWeg.Text = Format2(mStrecke.Weg, "####0").Trim

        ' Hin is used without a check and must not be Nothing; the PunktA button is hidden when
        ' its point is missing, while the other buttons are only disabled.
        If Not mStrecke.Hin.PunktA Is Nothing Then
            Me.cmdPunktA.Visible = True
        Else
            Me.cmdPunktA.Visible = False
        End If
        If Not mStrecke.Hin.PunktE Is Nothing Then
            Me.cmdPunktE.Enabled = True
        Else
            Me.cmdPunktE.Enabled = False
        End If
        If Not mStrecke.Rueck Is Nothing Then
            Me.cmdRueck.Enabled = True
        Else
            cmdRueck.Enabled = False
        End If
    End Sub

    Private Sub cmdPunktA_Click(sender As Object, e As EventArgs) Handles cmdPunktA.Click
        ' ShowDialog does not dispose the form when it closes, so each child dialog is disposed
        ' right after it returns.
        Dim frmViewLINIVPunkt As New frmViewLINIVPunkt
        frmViewLINIVPunkt.PunktInfo = mStrecke.Hin.PunktA
        frmViewLINIVPunkt.ShowDialog()
        frmViewLINIVPunkt.Dispose()
    End Sub

    Private Sub cmdPunktE_Click(sender As Object, e As EventArgs) Handles cmdPunktE.Click
        Dim frmViewLINIVPunkt As New frmViewLINIVPunkt
        frmViewLINIVPunkt.PunktInfo = mStrecke.Hin.PunktE
        frmViewLINIVPunkt.ShowDialog()
        frmViewLINIVPunkt.Dispose()
    End Sub

    Private Sub cmdHin_Click(sender As Object, e As EventArgs) Handles cmdHin.Click
        Dim frmViewZWIRNStrecke As New frmViewZWIRNStrecke
        frmViewZWIRNStrecke.Strecke = mStrecke.Hin
        frmViewZWIRNStrecke.ShowDialog()
        frmViewZWIRNStrecke.Dispose()
    End Sub

    Private Sub cmdRueck_Click(sender As Object, e As EventArgs) Handles cmdRueck.Click
        Dim frmViewZWIRNStrecke As New frmViewZWIRNStrecke
        frmViewZWIRNStrecke.Strecke = mStrecke.Rueck
        frmViewZWIRNStrecke.ShowDialog()
        frmViewZWIRNStrecke.Dispose()
    End Sub
    Private Sub frmViewZWIRNHRStrecke_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        If Not ViewGrafikEvent Is Nothing Then
            Dim e1 As New clsViewGrafikEventArgs
            e1.Id = 2
            RaiseEvent ViewGrafik(Me, e1)
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Closing raises FormClosed, which sends the Id 3 notification.
        Me.Close()
    End Sub

End Class
