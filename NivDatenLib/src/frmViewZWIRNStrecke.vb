' Shows one levelling section in the ZWIRN format in read-only text boxes and lists its setups in
' a list view, with optional stepping through a whole collection of sections. Callers set Strecken
' (or Strecke) before the form loads, because Load hands the current section to ShowStrecke.
' ShowStrecke fills the fields and rebuilds the setup list through AufstellungenToView. cmdNext
' cycles through the collection, and the point buttons open a modal point view. Moving or closing
' the form raises ViewGrafik with a different Id when a handler is attached.
Imports PelroRix

''' <summary>
''' zeigt Daten einer Strecke im Format ZWIRN an
''' </summary>
Public Class frmViewZWIRNStrecke

    Private Const SP_KEY As String = "Key"
    Private Const SP_STPKT As String = "StPkt"
    Private Const SP_ZW As String = "Zielweite"
    Private Const SP_V1 As String = "V1"
    Private Const SP_R1 As String = "R1"
    Private Const SP_V2 As String = "V2"
    Private Const SP_R2 As String = "R2"

    Private mAktStrecke As clsZWIRNStrecke = Nothing
    Private mStrecken As clsZWIRNStrecken = Nothing
    ''' <summary>
    ''' Position of mAktStrecke within mStrecken; -1 means nothing selected yet. It is held as
    ''' Object, so the arithmetic on it is late-bound.
    ''' </summary>
    Private mIdxAktStrecke As Object = -1

    Public Event ViewGrafik As ViewGrafikEventHandler

    ''' <summary>
    ''' Setting only replaces the current section and leaves the index alone. If Strecken is
    ''' assigned afterwards with entries, it overwrites this value with the first entry.
    ''' </summary>
    Public Property Strecke() As clsZWIRNStrecke
        Get
            Strecke = mAktStrecke
        End Get
        Set(ByVal Value As clsZWIRNStrecke)
            mAktStrecke = Value
        End Set
    End Property

    Public Property Strecken() As clsZWIRNStrecken
        Get
            Strecken = mStrecken
        End Get
        Set(ByVal Value As clsZWIRNStrecken)

            mStrecken = Value
            ' Only a non-empty collection selects its first entry. An empty one keeps the previous
            ' section and index, so the counter later shows 0 of 0.
            If mStrecken.Count > 0 Then
                mIdxAktStrecke = 0
                mAktStrecke = CType(mStrecken(mIdxAktStrecke), clsZWIRNStrecke)
            End If
        End Set
    End Property


    Private Sub frmViewZWIRNStrecke_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' ViewGrafikEvent is the hidden delegate behind the event; the test skips building the
        ' args when nobody listens.
        If Not ViewGrafikEvent Is Nothing Then
            Dim oArgs As clsViewGrafikEventArgs = New clsViewGrafikEventArgs
            ' Closing reports the Strecke id, while moving reports Aufstellung.
            oArgs.Id = FelderView.Strecke
            RaiseEvent ViewGrafik(Me, oArgs)
        End If

    End Sub

    Private Sub frmViewZWIRNStrecke_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' The navigation panel is shown only when a collection with at least one entry was
        ' supplied.
        If Not mStrecken Is Nothing AndAlso mStrecken.Count > 0 Then
            panMulti.Visible = True
        End If

        ShowStrecke(mAktStrecke)
    End Sub


    Private Sub ShowStrecke(ByVal rStrecke As clsZWIRNStrecke)
        ' The guard tests the field while the body reads the parameter; every caller passes
        ' mAktStrecke, so both are the same object.
        If Not mAktStrecke Is Nothing Then

            txtVersion.Text = CStr(rStrecke.version)
            txtAP.Text = rStrecke.AP
            txtEP.Text = rStrecke.EP
            txtStrecke.Text = CStr(rStrecke.strecke)
            txtAnzAufst.Text = CStr(rStrecke.Anz_Aufst)
            txtArbNr.Text = CStr(rStrecke.Arb_Nr)
            txtDatum.Text = rStrecke.Datum
            txtZeitB.Text = rStrecke.ZeitB
            txtLinieS.Text = rStrecke.LinieS

            txtInstr.Text = CStr(rStrecke.Instr)
            txtLaStand.Text = CStr(rStrecke.La_Stand)
            txtLaTeilung.Text = CStr(rStrecke.La_Teil)
            txtLatten.Text = CStr(rStrecke.Latten)
            txtLaUnter.Text = CStr(rStrecke.La_Unter)
            txtBeob.Text = CStr(rStrecke.Beob)
            txtGenau.Text = CStr(rStrecke.Genau)
            txtAblFolge.Text = CStr(rStrecke.AblFolge)
            txtHRAbr.Text = CStr(rStrecke.HRAbbr)
            txtArtMess.Text = CStr(rStrecke.Art_Msg)
            txtLuTemp.Text = CStr(rStrecke.Lu_Temp)
            txtBedeck.Text = CStr(rStrecke.Bedeck)
            txtWind.Text = CStr(rStrecke.Wind)
            txtLuFeucht.Text = CStr(rStrecke.Lu_feucht)
            txtBesond.Text = CStr(rStrecke.Besond)
            txtVerkehr.Text = CStr(rStrecke.Verkehr)
            txtBoden.Text = CStr(rStrecke.Boden)

            ' The setup list is cleared and rebuilt for each shown section.
            AufstellungenToView(rStrecke.BeobAufSt)

            ' Each point button is visible only when its point exists, so the click handlers
            ' receive a point object.
            If Not rStrecke.PunktA Is Nothing Then
                cmdPunktA.Visible = True
            Else
                cmdPunktA.Visible = False
            End If

            If Not rStrecke.PunktE Is Nothing Then
                cmdPunktE.Visible = True
            Else
                cmdPunktE.Visible = False
            End If
        Else
            MessageBox.Show("Keine Strecke vorhanden")
        End If

        ' The counter is 1-based and is updated even when no section is shown. For example, index
        ' 2 in a collection of 5 gives "3" of "5".
        If Not mStrecken Is Nothing Then
            txtAnzStrecken.Text = CStr(mStrecken.Count)
            txtNrStrecke.Text = CStr(mIdxAktStrecke + 1)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub AufstellungenToView(ByVal pi As ArrayList)
        Dim iSpalten As Integer = 7
        Dim iBreite As Integer
        Me.viewAufst.Clear()

        Me.viewAufst.View = View.Details
        ' Six visible columns share the list width. For example, a width of 605 gives 605/6 =
        ' 100.83, which CInt rounds to 101 per column.
        iBreite = CInt(Me.viewAufst.Width / (iSpalten - 1))

        Me.viewAufst.GridLines = True
        Me.viewAufst.AllowColumnReorder = True
        Me.viewAufst.FullRowSelect = True

        ' The zero-width Key column holds the row number, which is set as the item text.
        Me.viewAufst.Columns.Add(SP_KEY, 0, HorizontalAlignment.Left)
        Me.viewAufst.Columns.Add(SP_STPKT, iBreite, HorizontalAlignment.Left)
        Me.viewAufst.Columns.Add(SP_ZW, iBreite, HorizontalAlignment.Left)
        Me.viewAufst.Columns.Add(SP_R1, iBreite, HorizontalAlignment.Left)
        Me.viewAufst.Columns.Add(SP_V1, iBreite, HorizontalAlignment.Left)
        Me.viewAufst.Columns.Add(SP_R2, iBreite, HorizontalAlignment.Left)
        Me.viewAufst.Columns.Add(SP_V2, iBreite, HorizontalAlignment.Left)

        ' An empty setup list leaves only the column headers.
        If pi.Count > 0 Then
            Dim oBSAufst As clsZWIRNAufSt
            Dim i As Long
            Dim oItm As ListViewItem
            For i = 0 To pi.Count - 1
                oBSAufst = CType(pi.Item(CInt(i)), clsZWIRNAufSt)
                oItm = New ListViewItem(i.ToString)
                oItm.SubItems.Add(oBSAufst.StPkt)
                oItm.SubItems.Add(oBSAufst.zw)
                oItm.SubItems.Add(oBSAufst.R1)
                oItm.SubItems.Add(oBSAufst.V1)
                oItm.SubItems.Add(oBSAufst.R2)
                oItm.SubItems.Add(oBSAufst.V2)
                ' Tag keeps the setup object, so a row can be mapped back to its data.
                oItm.Tag = oBSAufst
                Me.viewAufst.Items.Add(oItm)
            Next
        End If
    End Sub

    Private Sub cmdPunktA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPunktA.Click
        Dim oView As New frmViewLINIVPunkt
        oView.PunktInfo = mAktStrecke.PunktA
        ' The dialog is modal and is disposed explicitly after it closes.
        oView.ShowDialog()
        oView.Dispose()
    End Sub

    Private Sub cmdPunktE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPunktE.Click
        Dim oView As New frmViewLINIVPunkt
        oView.PunktInfo = mAktStrecke.PunktE
        oView.ShowDialog()
        oView.Dispose()
    End Sub

    Private Sub frmViewZWIRNStrecke_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        If Not ViewGrafikEvent Is Nothing Then
            Dim oArgs As clsViewGrafikEventArgs = New clsViewGrafikEventArgs
            oArgs.Id = FelderView.Aufstellung
            RaiseEvent ViewGrafik(Me, oArgs)
        End If
    End Sub

    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' Stepping wraps around after the last entry. With 3 sections the index goes 0→1→2→0.
        If mIdxAktStrecke < mStrecken.Count - 1 Then
            mIdxAktStrecke += 1
        Else
            mIdxAktStrecke = 0
        End If
        ' DirectCast requires every entry to actually be a clsZWIRNStrecke.
        mAktStrecke = DirectCast(mStrecken(mIdxAktStrecke), clsZWIRNStrecke)
        ShowStrecke(mAktStrecke)
    End Sub
End Class
