' Shows the fields of a ClsLINIVStrecke in text boxes and tells listeners through the ViewGrafik
' event when the form closes or moves. The caller must set Strecke before the form loads, because
' Load reads mStrecke directly and throws a NullReferenceException if it is Nothing. Closing and
' moving raise the same event and differ only in the WhatTodo value of Id.
Imports PelroRix.modFB712EngTools
''' <summary>
''' Anzeige der Streckeninformation (Stationierung aus dem LINIV-File)
''' </summary>
Public Class frmViewLINIVStrecke
    Private mStrecke As ClsLINIVStrecke
    ''' <summary>
    ''' Listeners tell close from move by the Id in clsViewGrafikEventArgs.
    ''' </summary>
    Public Event ViewGrafik As PelroRix.ViewGrafikEventHandler

    ''' <summary>
    ''' Streckeninformationen
    ''' </summary>
    Property Strecke() As ClsLINIVStrecke
        Set(ByVal Value As ClsLINIVStrecke)
            mStrecke = Value
        End Set
        Get
            Return mStrecke
        End Get
    End Property

    Private Sub frmViewLINIVStrecke_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim myargs As New PelroRix.clsViewGrafikEventArgs()
        myargs.Id = PelroRix.clsViewGrafikEventArgs.WhatTodo.ViewGrafikClose
        ' With no handler attached, RaiseEvent does nothing.
        RaiseEvent ViewGrafik(Me, myargs)
    End Sub

    Private Sub frmViewLINIVStrecke_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtVersion.Text = mStrecke.Version
        Me.txtSchleife.Text = mStrecke.Schleife
        Me.txtBezDienst.Text = mStrecke.BezID
        Me.txtAuftraggeber.Text = mStrecke.Auftraggeber
        Me.txtStelle.Text = mStrecke.Stelle
        Me.txtKeyBeobachter.Text = mStrecke.Beobachter
        Me.txtFehler.Text = mStrecke.Genau
        Me.txtAblFolge.Text = mStrecke.AblFolge
        Me.txtKeyTypInstr.Text = mStrecke.InstrTyp
        Me.txtKeyTypLatte.Text = mStrecke.LatteTyp
        Me.txtMessArt.Text = mStrecke.Messart
        Me.txtDatum.Text = mStrecke.Datum
        Me.txtPKZA.Text = mStrecke.AP
        Me.txtPKZE.Text = mStrecke.EP
        Me.txtKorrStand.Text = mStrecke.KorrStand
        Me.txtDH.Text = mStrecke.DH
        Me.txtWeg.Text = mStrecke.Weg
        Me.txtDiff.Text = mStrecke.Diff
        Me.txtHerkunft.Text = mStrecke.Herkunft
        Me.txtWeg.Text = mStrecke.Weg
        ' Only VerbNOK goes through Format2, with the pattern ##0.00000; the other fields are
        ' assigned as they stand.
        Me.txtNOK.Text = Format2(mStrecke.VerbNOK, "##0.00000")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Closing raises FormClosed, so the listener gets ViewGrafikClose.
        Me.Close()
    End Sub

    Private Sub frmViewLINIVStrecke_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Dim myargs As New PelroRix.clsViewGrafikEventArgs()
        myargs.Id = PelroRix.clsViewGrafikEventArgs.WhatTodo.ViewGrafikMove
        ' Move fires on every position change, so dragging sends many events.
        RaiseEvent ViewGrafik(Me, myargs)
    End Sub

End Class
