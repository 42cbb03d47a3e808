' Shows the Strecken of a clsZWIRNHRStrecken collection in a details ListView and lets the user
' re-sort, select, inspect and search them. The collection must be assigned through HRStrecken
' before the form loads, because loading and each column-header click run a Sort routine that
' reads it. ViewListeSortedBySpalte keeps the sorted result in mSortStrecken, and HRStreckenToView
' rebuilds all columns and rows from it in that order. Each row's Tag holds its Strecke, so a
' click or a PKZ search sets mAktHRStrecke and the collection's AktStrecke, which ShowStrecke then
' uses. Menu actions reach the parent through the ZWIRNEvent delegate as numeric ids.
Imports System.Windows.Forms
Imports PelroRix

Public Class frmViewZWIRNHRStrecken
    Private Const SP_ANZAHL As Integer = 6
    'Spalten
    Private Const SP_KEY As String = "Key"
    Private Const SP_LFDNR As String = "Lfd.Nr."
    Private Const SP_AP As String = "von"
    Private Const SP_EP As String = "nach"
    Private Const SP_RUECK As String = "Rückmessung"
    Private Const SP_ARTMSG As String = "ArtMsg"

    'Spaltenbreiten
    Private Const SPW_KEY As Integer = 0
    Private Const SPW_LFDNR As Integer = 70
    Private Const SPW_AP As Integer = 100
    Private Const SPW_EP As Integer = 100
    Private Const SPW_ARTMSG As Integer = 70

    'minimale Breite der Tabelle
    Private Const SP_MINWIDTH As Integer = 340

    'durfen nicht angezeigt werden
    Private Const SP_ANZREST As Integer = 1


    Private mHRStrecken As clsZWIRNHRStrecken
    ''' <summary>
    ''' Holds the list in its current display order, so row indices in the view match indices in
    ''' this collection; SelectByPKZ relies on that.
    ''' </summary>
    Private mSortStrecken As clsZWIRNHRStrecken = Nothing
    Private mAktHRStrecke As clsZWIRNHRStrecke
    Private mViewItem As ListViewItem
    ''' <summary>
    ''' Last searched PKZ, used to prefill the search dialog next time.
    ''' </summary>
    Private mAktPKZ As String = ""

    ''' <summary>
    ''' Stays Nothing unless the parent assigns a handler; TellToParent checks for that before
    ''' raising.
    ''' </summary>
    Public ZWIRNEvent As ZWIRNEventHandler = Nothing

    Public Property HRStrecken() As clsZWIRNHRStrecken
        Get
            HRStrecken = mHRStrecken
        End Get
        Set(ByVal Value As clsZWIRNHRStrecken)
            mHRStrecken = Value
        End Set
    End Property

    Private Sub frmViewZWIRNHRStrecken_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'alle Strecken in die Tabelle uebertragen, sortiert nach Anfangspunktnummer
        ViewListeSortedBySpalte(SP_AP)
    End Sub

    Private Sub HRStreckenToView(ByVal pi As ArrayList)
        'alle Eintraege werden ueberschrieben!
        viewStrecken.Clear()

        'Ansicht setzen
        viewStrecken.View = View.Details
        ' Example: a client width of 600 gives (600-340)/1 = 260 pixels for Rückmessung.
        Dim vw As Integer = CInt((viewStrecken.ClientSize.Width - SP_MINWIDTH) / SP_ANZREST)
        viewStrecken.GridLines = True
        viewStrecken.AllowColumnReorder = True
        viewStrecken.FullRowSelect = True

        'die Spalten erzeugen
        viewStrecken.Columns.Add(SP_KEY, SP_KEY, SPW_KEY, HorizontalAlignment.Right, -1)
        viewStrecken.Columns.Add(SP_LFDNR, SP_LFDNR, SPW_LFDNR, HorizontalAlignment.Right, -1)
        viewStrecken.Columns.Add(SP_AP, SP_AP, SPW_AP, HorizontalAlignment.Right, -1)
        viewStrecken.Columns.Add(SP_EP, SP_EP, SPW_EP, HorizontalAlignment.Right, -1)
        viewStrecken.Columns.Add(SP_RUECK, SP_RUECK, vw, HorizontalAlignment.Left, -1)
        ' This column's header text is SP_ARTMSG, so a header click on it reaches the ArtMsg sort
        ' in ViewListeSortedBySpalte.
        viewStrecken.Columns.Add(SP_RUECK, SP_ARTMSG, SPW_ARTMSG, HorizontalAlignment.Left, -1)

        'die Eintraege erzeugen
        If pi.Count > 0 Then
            Dim ap As String
            Dim ep As String
            Dim i As Long
            Dim strecke As clsZWIRNHRStrecke
            Dim viewitem As ListViewItem
            Dim txt1 As String
            Dim txt2 As String
            For i = 0 To pi.Count - 1
                strecke = CType(pi.Item(CInt(i)), clsZWIRNHRStrecke)

                'Key ist lfd Nummer
                viewitem = New ListViewItem(i.ToString)

                'Lfd.Nr.
                viewitem.SubItems.Add(Format2(i + 1, "#####0"))

                'Anfangspunkt
                ap = strecke.AP
                ' AP and EP must be at least 11 characters long, otherwise Substring throws; the
                ' 11th character is shown after a slash.
                txt1 = ap.Substring(0, 10)
                txt2 = ap.Substring(10, 1)
                viewitem.SubItems.Add(txt1 & "/" & txt2)

                'Endpunkt
                ep = strecke.EP
                txt1 = ep.Substring(0, 10)
                txt2 = ep.Substring(10, 1)
                viewitem.SubItems.Add(txt1 & "/" & txt2)

                'Rueckmessung (Checkbox)
                'Formatierung als Chechbox geht (noch) nicht, deshalb j/n anzeigen
                If Not (strecke.Rueck Is Nothing) Then
                    viewitem.SubItems.Add("ja")
                Else
                    viewitem.SubItems.Add("nein")
                End If

                'ArtMsg
                viewitem.SubItems.Add(strecke.Hin.Hd.Art_Msg.ToString)

                'Rueckgabepointer
                viewitem.Tag = strecke
                viewStrecken.Items.Add(viewitem)
            Next
        End If

        'Anzahl anzeigen
        statAnzStrecken.Text = pi.Count.ToString & " Strecken"
    End Sub


    Private Sub viewStrecken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewStrecken.Click
        ' A click on empty space leaves the current Strecke unchanged.
        If viewStrecken.SelectedItems.Count = 0 Then Exit Sub
        mViewItem = viewStrecken.SelectedItems(0)
        mAktHRStrecke = CType(mViewItem.Tag, clsZWIRNHRStrecke)
        mHRStrecken.AktStrecke = mAktHRStrecke
    End Sub

    Private Sub viewStrecken_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles viewStrecken.ColumnClick
        Dim id As Integer = e.Column
        Dim header As ColumnHeader = viewStrecken.Columns.Item(id)
        ' Sorting is chosen by the header text, so Key and Lfd.Nr. fall into the unsupported case
        ' of the Select.
        ViewListeSortedBySpalte(header.Text)
    End Sub

    Private Sub ViewListeSortedBySpalte(ByVal txtSpalte As String)
        'alle Eintraege sortiert ausgeben
        'sind immer noch alle Strecken vorhanden, dann sortieren
        Dim Liste As New ArrayList
        Dim Strecken As clsZWIRNHRStrecken = mHRStrecken
        Dim h As clsZWIRNHRStrecke
        Select Case txtSpalte
            Case SP_AP
                SortAP(Liste)
            Case SP_EP
                SortEP(Liste)
            Case SP_RUECK
                SortRueck(Liste)
            Case SP_ARTMSG
                SortByArtMsg(Liste)
            Case Else
                MsgBox("Sortierung wird für diese Spalte nicht unterstützt")
                Exit Sub
        End Select
        ' With an empty collection, Strecken stays the original mHRStrecken, so mSortStrecken then
        ' refers to that same object.
        If Liste.Count > 0 Then
            Strecken = New clsZWIRNHRStrecken
            Dim i As Integer
            For i = 0 To Liste.Count - 1
                h = CType(Liste.Item(i), clsZWIRNHRStrecke)
                Strecken.Add(h)
            Next
        End If

        'sortierte Strecken speichern, um weitere Zugriffe per AP zu vermeiden
        mSortStrecken = Strecken

        'und die sortierten Einträge anzeigen
        HRStreckenToView(Strecken)
    End Sub


#Region "sortieren"

    ''' <summary>
    ''' Insertion sort over string AP values: each Strecke goes before the first entry with a
    ''' greater AP, so equal APs keep their original order. Example: APs B, A, B give A, first B,
    ''' second B.
    ''' </summary>
    Private Sub SortAP(ByVal pListe As ArrayList)
        Dim i, j As Integer
        Dim strecke As clsZWIRNHRStrecke
        Dim id As String
        Dim eingefuegt As Boolean

        With mHRStrecken
            For i = 0 To .Count - 1
                strecke = CType(.Item(i), clsZWIRNHRStrecke)
                id = strecke.AP
                eingefuegt = False
                For j = 0 To pListe.Count - 1
                    ' A strict greater-than is what makes equal APs land after earlier ones.
                    If CType(pListe.Item(j), clsZWIRNHRStrecke).AP > id Then
                        pListe.Insert(j, strecke)
                        eingefuegt = True
                        Exit For
                    End If
                Next
                'Eintrag muss hinzugefuegt werden
                If Not eingefuegt Then pListe.Add(strecke)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Same stable insertion sort as SortAP, keyed on EP.
    ''' </summary>
    Private Sub SortEP(ByVal pListe As ArrayList)
        Dim i, j As Integer
        Dim strecke As clsZWIRNHRStrecke
        Dim id As String
        Dim eingefuegt As Boolean

        With mHRStrecken
            For i = 0 To .Count - 1
                strecke = CType(.Item(i), clsZWIRNHRStrecke)
                id = strecke.EP
                eingefuegt = False
                For j = 0 To pListe.Count - 1
                    If CType(pListe.Item(j), clsZWIRNHRStrecke).EP > id Then
                        pListe.Insert(j, strecke)
                        eingefuegt = True
                        Exit For
                    End If
                Next
                'Eintrag muss hinzugefuegt werden
                If Not eingefuegt Then pListe.Add(strecke)
            Next
        End With
    End Sub

    Private Sub SortRueck(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim strecke As clsZWIRNHRStrecke
        Dim tempListe As ArrayList
        Dim tempListe1 As ArrayList

        tempListe = New ArrayList
        tempListe1 = New ArrayList

        ' AP order first, so within both groups below the Strecken stay sorted by AP.
        SortAP(tempListe)

        'die sortierte Liste nur nach Rueckmessung sortieren
        'alle Messungen mit RNHR= 2 (Rueckmessung) zuerst
        For i = 0 To tempListe.Count - 1
            strecke = CType(tempListe.Item(i), clsZWIRNHRStrecke)
            ' Strecken with hr = 2 are placed first, all others follow in a second pass.
            If strecke.hr = 2 Then
                pListe.Add(strecke)
            Else
                tempListe1.Add(strecke)
            End If
        Next
        If tempListe1.Count > 0 Then
            For i = 0 To tempListe1.Count - 1
                strecke = CType(tempListe1.Item(i), clsZWIRNHRStrecke)
                pListe.Add(strecke)
            Next
        End If
    End Sub

    Private Sub SortByArtMsg(ByVal pListe As ArrayList)
        'alle Komponenten werden nach der ArtMsg sortiert,  gleicher ID wird der AP zugefügt
        Dim i As Integer
        Dim strecke As clsZWIRNHRStrecke
        Dim tempListe As New SortedList

        With mHRStrecken
            For i = 0 To .Count - 1
                strecke = CType(.Item(i), clsZWIRNHRStrecke)
                ' The running index makes every key unique, so SortedList.Add never hits a
                ' duplicate; ties in ArtMsg, AP and EP keep their original order. Art_Msg is
                ' compared as text, so for example 10 sorts before 9.
                tempListe.Add(strecke.Hin.Hd.Art_Msg & "_" & strecke.AP & "_" & strecke.EP & "_" & Format2(i, "00000"), strecke)
            Next
        End With

        'neue Liste aufbauen
        For i = 0 To tempListe.Count - 1
            strecke = CType(tempListe.GetByIndex(i), clsZWIRNHRStrecke)
            pListe.Add(strecke)
        Next
    End Sub

#End Region

    Private Sub viewStrecken_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewStrecken.DoubleClick
        'Strecke visualisieren
        ShowStrecke()
    End Sub

    Private Sub frmViewZWIRNHRStrecken_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Lets the list end where the ToolStrip begins after every resize.
        viewStrecken.Height = ToolStrip1.Top
    End Sub

    Private Sub TellToParent(ByVal id As Long)
        'Event an die Mutterklasse melden

        'rausschicken falls ein Empfaenger x da ist
        If ZWIRNEvent IsNot Nothing Then
            'und das Event an die Mutterklasse funken
            Dim z As New clsZWIRNEventArgs
            z.Id = CInt(id)
            ZWIRNEvent.Invoke(Me, z)
        End If
    End Sub

    ''' <summary>
    ''' Id 4 is sent for the A point, 5 for the E point and 10 for the Strecke; the parent decides
    ''' what each id does.
    ''' </summary>
    Private Sub menShowPunktlageA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowPunktlageA.Click
        TellToParent(4)
    End Sub

    Private Sub menShowPunktlageE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowPunktlageE.Click
        TellToParent(5)
    End Sub

    Private Sub menShowStrecke_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowStrecke.Click
        TellToParent(10)
    End Sub


    Private Sub menShowInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowInfo.Click
        'Strecke zeigen
        ShowStrecke()
    End Sub

    ''' <summary>
    ''' Requires a prior selection by click or PKZ search; only mAktHRStrecke is read, not the
    ''' view's current selection.
    ''' </summary>
    Private Sub ShowStrecke()
        'Strecke zeigen
        If Not (mAktHRStrecke Is Nothing) Then
            Dim dlg As New frmViewZWIRNHRStrecke
            dlg.Strecke = mAktHRStrecke
            ' Modal, so the dialog is disposed only after the user closes it.
            dlg.ShowDialog()
            dlg.Dispose()
        Else
            MsgBox("Erst Strecke auswählen")
        End If
    End Sub

    ''' <summary>
    ''' Finds the next Strecke whose raw AP or EP equals the entered PKZ exactly, searching after
    ''' the selected row and wrapping around at the end.
    ''' </summary>
    Public Sub SelectByPKZ()
        Dim dlg2 As PelroRix.frmEditPKZ = New PelroRix.frmEditPKZ
        Dim Index As Integer = -1
        Dim i As Integer
        Dim startStrecke As Integer = 0
        Dim strecke As clsZWIRNHRStrecke
        dlg2.PKZ = mAktPKZ
        If dlg2.ShowDialog = DialogResult.OK Then
            ' The trimmed input is compared against the unformatted AP/EP, not the text with the
            ' slash shown in the list.
            mAktPKZ = dlg2.PKZ.Trim
            If Not (mAktPKZ = "") Then
                'Start
                If viewStrecken.SelectedIndices.Count > 0 Then
                    ' Start after the selected row so that repeating the search moves on to the
                    ' next match.
                    startStrecke = viewStrecken.SelectedIndices(0) + 1
                End If

                'nach markierter Strecke anfangen, am Ende von vorn weitersuchen
                For i = 0 To mSortStrecken.Count - 1
                    ' Example: 5 Strecken with row 3 selected: start is 4, then i = 0..4 visits
                    ' rows 4, 0, 1, 2, 3.
                    strecke = CType(mSortStrecken((startStrecke + i) Mod mSortStrecken.Count), clsZWIRNHRStrecke)
                    If (strecke.AP = mAktPKZ) Or (strecke.EP = mAktPKZ) Then
                        Index = (startStrecke + i) Mod mSortStrecken.Count
                        Exit For
                    End If
                Next
            End If

            If Index >= 0 Then
                'Index markieren und in den Focus rücken
                viewStrecken.SelectedIndices.Clear()
                viewStrecken.SelectedIndices.Add(Index)
                ' Scrolls the found row to the top of the list.
                viewStrecken.TopItem = viewStrecken.SelectedItems(0)
                mViewItem = viewStrecken.SelectedItems(0)
                mAktHRStrecke = CType(mViewItem.Tag, clsZWIRNHRStrecke)
                ' Same bookkeeping as a click, so ShowStrecke and the collection see the found
                ' Strecke.
                mHRStrecken.AktStrecke = mAktHRStrecke
            Else
                ' Shown both for an empty PKZ and for a PKZ with no match, since Index stays -1 in
                ' both cases.
                MessageBox.Show("Strecke zum PKZ nicht gefunden bzw. PKZ nicht angegeben")
            End If
        End If
        dlg2.Dispose()
    End Sub

    Private Sub menSearchStreckeByPunkt_Click(sender As Object, e As EventArgs) Handles menSearchStreckeByPunkt.Click
        SelectByPKZ()
    End Sub
End Class
