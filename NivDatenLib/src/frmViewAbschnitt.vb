' Shows one line section in a dialog. On Load, AbschnittToView fills the list with the section's
' segments and the text boxes with start and end point, GetDh and GetWegKm. Clicking a row stores
' the segment held in that row's Tag, and double-clicking opens a modal detail window for the
' stored segment. Double-clicking the start or end box opens a point window for the first
' segment's PunktA or the last segment's PunktE. Abschnitt must be set before the form loads,
' because Load hands mAbschnitt straight to AbschnittToView.
Imports PelroRix.modFB712EngTools

Public Class frmViewAbschnitt
    ' CaptionsTexte für das Listview
    Const SP_KEY As String = "Key"
    Const SP_PKZ_AP As String = "AP"
    Const SP_PKZ_EP As String = "EP"

    Dim mAbschnitt As clsLinienabschnitt

    ''' <summary>
    ''' Assign before Show or ShowDialog; the Load handler and both text box handlers read the
    ''' stored section without a Nothing check.
    ''' </summary>
    Public Property Abschnitt() As clsLinienabschnitt
        Get
            Return mAbschnitt
        End Get
        Set(ByVal Value As clsLinienabschnitt)
            mAbschnitt = Value

        End Set
    End Property
    Private Sub frmViewAbschnitt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AbschnittToView(mAbschnitt)
    End Sub

    ' Füllt das Listfield "viewStrecken" mit den Strecken des Abschnitts
    Private Sub AbschnittToView(ByVal rAbschnitt As clsLinienabschnitt)
        ' lokale Variablen
        Dim LvwItem1 As System.Windows.Forms.ListViewItem   ' Variable für Listview-Eintrag
        Dim i As Long                                       ' Zählvariable
        Dim AnzahlStrecken As Integer                       ' Variable zum Zählen der Strecken
        ' abzubildende Spalten
        Const Columns As Integer = 3
        Dim ColWidth As Integer                             ' Variable für die Spaltenbreite
        Dim Strecke As ClsLINIVStrecke                      ' Verbindungsstrecke (Typ)

        ' Ergebnisfelder leeren
        viewStrecken.Clear()

        ' Anzeigeart (=detailiert) einstellen
        viewStrecken.View = System.Windows.Forms.View.Details

        ' Spaltenbreite berechnen und Spaltennamen vorgeben
        ColWidth = CType(viewStrecken.Width / (Columns - 1), Integer)
        viewStrecken.GridLines = True
        viewStrecken.AllowColumnReorder = True
        viewStrecken.FullRowSelect = True

        ' The key column gets width 0, so it stays hidden; the two point columns share the list
        ' width, e.g. a 400-pixel list gives 400 / (3 - 1) = 200 each.
        viewStrecken.Columns.Add(SP_KEY, 0, HorizontalAlignment.Left)
        viewStrecken.Columns.Add(SP_PKZ_AP, ColWidth, HorizontalAlignment.Left)
        viewStrecken.Columns.Add(SP_PKZ_EP, ColWidth, HorizontalAlignment.Left)

        ' Verbindungsstrecken eintragen
        If rAbschnitt.Strecken.Count > 0 Then
            For i = 0 To rAbschnitt.Strecken.Count - 1
                Strecke = CType(rAbschnitt.Strecken.Item(CInt(i)), ClsLINIVStrecke)
                ' The item text is the zero-based index, so the first segment shows as 0; the
                ' segment object goes into Tag so the click handler can get it back.
                LvwItem1 = New System.Windows.Forms.ListViewItem(i.ToString)
                LvwItem1.Tag = Strecke
                With Strecke
                    LvwItem1.SubItems.Add(.AP)
                    LvwItem1.SubItems.Add(.EP)
                End With

                viewStrecken.Items.Add(LvwItem1)
            Next
            ' Count is turned into a string and back into an Integer, so the result equals Count.
            AnzahlStrecken = CInt(rAbschnitt.Strecken.Count.ToString)
        Else
            AnzahlStrecken = 0
        End If
        ' The Integer is converted to text implicitly when assigned to Text.
        txtAnzStrecken.Text = AnzahlStrecken

        With rAbschnitt
            txtAP.Text = .AP
            txtEP.Text = .EP
            ' Format2 from modFB712EngTools shows the GetDh value with four decimals and the
            ' GetWegKm value with one.
            txtDH.Text = Format2(.GetDh, "##0.0000")
            txtWeg.Text = Format2(.GetWegKm, "###0.0")
        End With

    End Sub

    ''' <summary>
    ''' Set only by the click handler and stays Nothing until a row is clicked, which ShowStrecke
    ''' checks before opening anything.
    ''' </summary>
    Private mViewItem As ListViewItem ' das angeklickte Item im Listview
    Private mAktStrecke As ClsLINIVStrecke

    Private Sub viewStrecken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewStrecken.Click
        ' A click that leaves no selection keeps the previously stored segment.
        If viewStrecken.SelectedItems.Count = 0 Then Exit Sub
        mViewItem = CType(viewStrecken.SelectedItems.Item(0), System.Windows.Forms.ListViewItem)
        mAktStrecke = CType(mViewItem.Tag, ClsLINIVStrecke)
    End Sub

    Private Sub viewStrecken_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewStrecken.DoubleClick
        ShowStrecke()
    End Sub
    ' Öffnet ein Fenster mit Strecken-Details
    Private Sub ShowStrecke()

        Dim StreckeFrm As frmViewLINIVStrecke   ' Strecke-Fenster

        ' Prüfen, ob eine Strecke ausgewählt wurde
        If Not mAktStrecke Is Nothing Then
            StreckeFrm = New frmViewLINIVStrecke
            With StreckeFrm
                .Strecke = mAktStrecke
                ' Modal: execution waits here until the detail window closes, and only then is it
                ' disposed.
                .ShowDialog()
            End With
            StreckeFrm.Dispose()
        Else
            MsgBox("Erst Strecke auswählen")
        End If
    End Sub

    Private Sub txtAP_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAP.MouseDoubleClick
        ' Punktansicht aufrufen
        Dim frmPunkt As New frmViewLINIVPunkt
        Dim punktInfo As clsLINIVPunkt

        ' PunktObjekt finden 
        If mAbschnitt.Strecken.Count = 0 Then Exit Sub
        ' The section's start point is taken as PunktA of its first segment.
        punktInfo = CType(CType(mAbschnitt.Strecken(0), ClsLINIVStrecke).PunktA, clsLINIVPunkt)
        With frmPunkt
            .PunktInfo = punktInfo
            .ShowDialog()
        End With
        frmPunkt.Dispose()
    End Sub

    Private Sub txtEP_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtEP.MouseDoubleClick
        ' Punktansicht aufrufen
        Dim frmPunkt As New frmViewLINIVPunkt
        Dim punktInfo As clsLINIVPunkt

        ' PunktObjekt finden 
        If mAbschnitt.Strecken.Count = 0 Then Exit Sub
        ' The end point is PunktE of the last segment, index Count - 1; e.g. with 5 segments,
        ' index 4.
        punktInfo = CType(CType(mAbschnitt.Strecken(mAbschnitt.Strecken.Count - 1), ClsLINIVStrecke).PunktE, clsLINIVPunkt)
        With frmPunkt
            .PunktInfo = punktInfo
            .ShowDialog()
        End With
        frmPunkt.Dispose()
    End Sub

End Class
