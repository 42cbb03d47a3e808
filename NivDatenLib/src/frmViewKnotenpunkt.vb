Public Class frmViewKnotenpunkt

    ' CaptionsTexte für das Listview
    Const SP_KEY As String = "Key"
    Const SP_KNE As String = "Ziel"
    Const SP_KNT As String = "t"
    Const SP_NAME As String = "Lfd.Nr."

    ''' <summary>
    ''' Must be set before the form is shown, because Load fills the list from it.
    ''' </summary>
    Dim mKnoten As clsNIVKnoten           ' angezeigter Knoten

    ' Property: Knoten
    Public Property Knoten() As clsNIVKnoten
        Get
            Return mKnoten
        End Get
        Set(ByVal Value As clsNIVKnoten)
            mKnoten = Value
        End Set
    End Property

    ' Füllt das Listfield "viewAbschnitte" mit den Abschnitten der Verbindungen
    Private Sub AbschnitteToView(ByVal rKn As clsNIVKnoten)
        ' lokale Variablen
        Dim LvwItem1 As System.Windows.Forms.ListViewItem ' Variable für Listview-Eintrag
        Dim ColWidth As Integer ' Variable für die Spaltenbreite
        Dim Strecke As clsNivKnVerb ' Verbindungsstrecke (Typ)
        Dim i, k As Integer ' Zählvariablen
        ' abzubildende Spalten
        Const Columns As Integer = 4

        ' Ergebnisfelder leeren
        viewAbschnitte.Clear()

        ' Anzeigeart (=detailiert) einstellen
        viewAbschnitte.View = System.Windows.Forms.View.Details

        ' Spaltenbreite berechnen und Spaltennamen vorgeben
        ColWidth = CInt(viewAbschnitte.Width / (Columns - 1))
        viewAbschnitte.GridLines = True
        viewAbschnitte.AllowColumnReorder = True
        viewAbschnitte.FullRowSelect = True

        ' Four columns share the width over three because the key column is hidden: 224 px gives
        ' 75 px each.
        viewAbschnitte.Columns.Add(SP_KEY, 0, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_KNE, ColWidth, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_KNT, ColWidth, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_NAME, ColWidth, HorizontalAlignment.Left)

        ' Verbindungsstrecken eintragen
        i = 0
        For k = 0 To rKn.Verb.Count - 1
            ' i runs one ahead of k, so the numbers shown start at 1. Each item's Tag carries its
            ' connection for the click handlers.
            i += 1
            Strecke = CType(rKn.Verb.Item(k), clsNivKnVerb)
            With Strecke
                LvwItem1 = New System.Windows.Forms.ListViewItem(i.ToString)
                LvwItem1.SubItems.Add(CType(.Zielknoten.pPunkt.PKZ, String))
                LvwItem1.SubItems.Add(CType(.RichtKnoten.ToString, String))
                LvwItem1.SubItems.Add(CType(.Name, String))

                ' Referenzobjekt anfügen
                LvwItem1.Tag = Strecke
                viewAbschnitte.Items.Add(LvwItem1)
            End With
        Next

        ' TextBoxen füllen
        txtPKZ.Text = rKn.PKZ
        txtAnzahl.Text = rKn.Verb.Count.ToString

    End Sub

    Private Sub frmViewKnotenpunkt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Listview füllen
        AbschnitteToView(mKnoten)
    End Sub

    Private mViewItem As ListViewItem ' das angeklickte Item im Listview
    Private mAktVerb As clsNivKnVerb        ' der angeklickte Abschnitt

    Private Sub viewAbschnitte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.Click
        ' aktuelles Listitem und -tag merken
        If viewAbschnitte.SelectedItems.Count = 0 Then Exit Sub
        mViewItem = CType(viewAbschnitte.SelectedItems.Item(0), ListViewItem)
        ' Remembers the last clicked connection until another row is clicked.
        mAktVerb = CType(mViewItem.Tag, clsNivKnVerb)
    End Sub

    Private Sub viewAbschnitte_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.DoubleClick

        ShowAbschnitt()
    End Sub

    ' Öffnet ein Fenster mit Abschnitt-Details
    Private Sub ShowAbschnitt()
        Dim myFrm As Form
        Dim AbschnittFrm As frmViewAbschnitt      ' Abschnitt-Fenster


        ' Prüfen, ob ein Abschnitt ausgewählt wurde
        If Not mAktVerb Is Nothing Then

            ' Prüfen, ob dieses Fenster noch geöffnet ist?
            myFrm = FindMyFrm("Linienabschnitt " & mAktVerb.Name)
            ' The title is the lookup key, so each connection name gets at most one section
            ' window. A repeated double-click brings the open window to the front.
            If myFrm Is Nothing Then
                ' neues Abschnitt-Fenster öffnen
                AbschnittFrm = New frmViewAbschnitt
                ' Shown modeless, so several section windows can stay open side by side.
                With AbschnittFrm
                    ' Titel und Nivellierabschnitt-Objekt zuweisen
                    .Text = "Linienabschnitt " & mAktVerb.Name
                    ' Assigned before Show, because the section window reads it in its Load
                    ' handler.
                    .Abschnitt = mAktVerb.Abschnitt
                    ' Formular anzeigen
                    .Show()
                End With
                ' Adding it to OwnedForms makes it visible to FindMyFrm. Owned windows also stay
                ' in front of this one and close with it.
                Me.AddOwnedForm(AbschnittFrm)
            Else
                ' Fenster nach vorne bringen
                myFrm.BringToFront()
            End If

        Else
            MsgBox("Erst Linienabschnitt auswählen")
        End If

    End Sub

    ' Such nach einem Formular
    Private Function FindMyFrm(ByVal titel As String) As Form
        Dim mForm As Form

        ' Returns the first owned window whose title equals titel, otherwise Nothing.
        For Each mForm In Me.OwnedForms
            If mForm.Text = titel Then
                Return mForm
            End If
        Next

        Return Nothing
    End Function

End Class
