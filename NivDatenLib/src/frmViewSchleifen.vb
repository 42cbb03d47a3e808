' Lists every loop held by the clsNIVMultiSchleifen collection in one list view, one row per loop,
' and re-sorts the rows when a column header is clicked. ShowSorted picks a sort routine that
' flattens all loop groups into an ArrayList in the wanted order, and SchleifenToView2 rebuilds
' the columns and rows from that list, tagging each row with its loop object. Clicking a row
' records the current loop; a double click or the draw menu acts on it. The buttons open owned
' child windows for nodes, line sections and points, which FindMyFrm finds again by window title.
' Events from child windows come back through OnNivDatenEvent, which handles node deletion and
' creation itself and forwards everything else through NivDatenEvent, so Schleifen and
' NivDatenEvent must be set before the form loads.
Imports PelroRix
Imports NivDatenLib.clsNIVMultiSchleifen

Public Class frmViewSchleifen
    ''' <summary>
    ''' The header texts also act as sort selectors: ColumnClick passes the clicked header's text to
    ''' ShowSorted, which compares it against these same constants.
    ''' </summary>
    Private Const SP_KEY As String = "Key"
    Private Const SP_KNNR As String = "Nr"
    Private Const SP_STARTPKZ As String = "Start PKZ"
    Private Const SP_KNANZAHL As String = "Anzahl Abschnitte"
    Private Const SP_SCHLUSS As String = "Schleifenschluß [m]"
    Private Const SP_UMFANG As String = "Umfang [km]"
    ''' <summary>
    ''' Callback to the owning code; it is only checked at Load, so assigning it later leaves the
    ''' draw menu disabled.
    ''' </summary>
    Public NivDatenEvent As NivDatenEventHandler = Nothing
    Private mSchleifen As clsNIVMultiSchleifen

    ''' <summary>
    ''' Last row clicked in the list, set by viewAbschnitte_Click.
    ''' </summary>
    Private mViewItem As ListViewItem

    Public Property Schleifen() As clsNIVMultiSchleifen
        Get
            Return mSchleifen
        End Get
        Set(ByVal Value As clsNIVMultiSchleifen)
            mSchleifen = Value
        End Set
    End Property

    ''' <summary>
    ''' The draw menu can only work if a parent listens for TellToParent(1), so it is disabled when
    ''' no handler was set before loading.
    ''' </summary>
    Private Sub frmViewSchleifen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not NivDatenEvent Is Nothing Then
            menDrawSchleife.Enabled = True
        Else
            menDrawSchleife.Enabled = False
        End If
        UpdateView()
    End Sub

    ''' <summary>
    ''' Every rebuild goes back to sorting by loop number, so after a node change the user's chosen
    ''' column order is lost.
    ''' </summary>
    Private Sub UpdateView()
        ShowSorted(SP_KNNR)
    End Sub

    ''' <summary>
    ''' ListView.Clear drops the columns as well as the items, which is why the column headers are
    ''' added again on every rebuild.
    ''' </summary>
    Private Sub SchleifenToView2(ByVal pi As ArrayList)
        Dim COL_ANZ As Integer = 6
        Dim Schleife As clsNIVSchleife
        Dim i As Long
        Dim anz As Integer
        Dim ViewItem As ListViewItem
        Dim Breite As Integer

        'ListView füllen
        'zuerst alle Einträge löschen
        viewAbschnitte.Clear()

        'dann die Listview richtig formatieren
        viewAbschnitte.View = View.Details

        ' Five visible columns share the width; the Key column gets width 0. The Double result is
        ' rounded into the Integer, e.g. a width of 503 gives 100.6 and so 101.
        Breite = viewAbschnitte.Width / (COL_ANZ - 1)
        viewAbschnitte.GridLines = True
        viewAbschnitte.AllowColumnReorder = True
        viewAbschnitte.FullRowSelect = True

        ' This hidden first column holds the running row number, while the visible Nr column holds
        ' the loop key.
        viewAbschnitte.Columns.Add(SP_KEY, 0, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_KNNR, Breite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_STARTPKZ, Breite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_KNANZAHL, Breite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_SCHLUSS, Breite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_UMFANG, Breite, HorizontalAlignment.Left)

        'dann die eigentlichen Daten aufnehmen
        If pi.Count > 0 Then
            For i = 0 To pi.Count - 1
                Schleife = CType(pi(CInt(i)), clsNIVSchleife)

                ' anz counts rows in display order, so the hidden number reflects the current
                ' sort, not the loop key.
                anz += 1
                ViewItem = New ListViewItem(anz.ToString)
                If Schleife.IsUmringSchleife Then
                    ' Umring loops are marked by a trailing " U" after the key.
                    ViewItem.SubItems.Add(CStr(Schleife.Key) & " U")
                Else
                    ViewItem.SubItems.Add(CStr(Schleife.Key))
                End If
                ViewItem.SubItems.Add(Schleife.StartPKZ)
                ViewItem.SubItems.Add(CStr(Schleife.KnVerb.Count))
                ViewItem.SubItems.Add(PelroRix.Format2(Schleife.SchleifenschlussMess, "##0.0000"))
                ViewItem.SubItems.Add(PelroRix.Format2(Schleife.UmfangKM, "##0.0000"))

                ' The loop object rides on the row so click handlers can get it back without
                ' searching.
                ViewItem.Tag = Schleife
                viewAbschnitte.Items.Add(ViewItem)
            Next i
        End If

        ' txtAnzahl shows the number of loops, txtAnzNetze the number of loop groups in
        ' mSchleifen.
        txtAnzahl.Text = anz.ToString
        txtAnzNetze.Text = CStr(mSchleifen.Count)
    End Sub

    Private Sub viewAbschnitte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.Click
        'aktuelles Viewitem merken, um es später löschen zu können
        If viewAbschnitte.SelectedItems.Count = 0 Then Exit Sub
        mViewItem = viewAbschnitte.SelectedItems(0)

        'Objekt besorgen, dann wieder anzeigen
        mAktSchleife = CType(mViewItem.Tag, clsNIVSchleife)
    End Sub

    Private Sub ShowSchleife()
        If mAktSchleife Is Nothing Then
            MsgBox("Erst Schleife auswählen")
            Exit Sub
        End If
        'jetzt Schleifenform anzeigen
        Dim aktForm As Form
        ' The title is built the same way here and in the new window; if the two formats differ, a
        ' second window would open for the same loop.
        aktForm = FindMyFrm("Schleife " & CStr(mAktSchleife.Key))
        If aktForm Is Nothing Then
            Dim schleifenFrm As New frmViewSchleife
            schleifenFrm.Text = "Schleife " & CStr(mAktSchleife.Key)
            schleifenFrm.Schleife = mAktSchleife
            schleifenFrm.Show()
            ' Registering as owned form is what lets FindMyFrm find this window later.
            Me.AddOwnedForm(schleifenFrm)
        Else
            aktForm.BringToFront()
        End If

    End Sub

    Private Sub viewAbschnitte_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.DoubleClick
        ShowSchleife()
    End Sub
    Private Sub viewAbschnitte_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles viewAbschnitte.ColumnClick
        Dim idx As Integer
        Dim ColH As ColumnHeader
        idx = e.Column
        ColH = viewAbschnitte.Columns(idx)
        ' Only headers matching one of the five sort branches fill the list; the Key column header
        ' matches none, so clicking it rebuilds the view with headers and no rows.
        ShowSorted(ColH.Text)
    End Sub

    Private Sub ShowSorted(ByVal NameSP As String)
        Dim PListe As New ArrayList
        If NameSP = SP_KNNR Then
            SortKey(PListe)
        ElseIf NameSP = SP_SCHLUSS Then
            SortSchluss(PListe)
        ElseIf NameSP = SP_KNANZAHL Then
            SortAnzahl(PListe)
        ElseIf NameSP = SP_STARTPKZ Then
            SortStartPKZ(PListe)
        ElseIf NameSP = SP_UMFANG Then
            SortUmfang(PListe)
        End If

        SchleifenToView2(PListe)
    End Sub

    ''' <summary>
    ''' Insertion sort by absolute loop closure: each loop is inserted before the first entry with a
    ''' strictly larger value. With values 0.5, 2.0 already placed, 1.0 goes to index 1; a further
    ''' 2.0 goes after the existing 2.0, so equal values keep collection order. Each insert scans
    ''' the whole list, so cost grows with the square of the loop count.
    ''' </summary>
    Private Sub SortSchluss(ByVal pListe As ArrayList)
        Dim i, j, l As Integer
        Dim Amplitude As Double
        Dim Gefunden As Boolean
        Dim aktMultiSchleife As clsNIVSchleifen
        Dim aktSchleife As clsNIVSchleife

        For l = 0 To mSchleifen.Count - 1
            aktMultiSchleife = mSchleifen.Item(l)
            For i = 0 To aktMultiSchleife.Count - 1
                aktSchleife = aktMultiSchleife.Item(i)

                'Wert berechnen
                Amplitude = Math.Abs(aktSchleife.SchleifenschlussMess)

                'in Liste einfügen, so daß Sortierung erhalten bleibt
                Gefunden = False
                For j = 0 To pListe.Count - 1
                    If Math.Abs(DirectCast(pListe(j), clsNIVSchleife).SchleifenschlussMess) > Amplitude Then
                        pListe.Insert(j, aktSchleife)
                        Gefunden = True
                        Exit For
                    End If
                Next j
                If Gefunden = False Then pListe.Add(aktSchleife)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same insertion sort as SortSchluss, keyed on the absolute circumference in km.
    ''' </summary>
    Private Sub SortUmfang(ByVal pListe As ArrayList)
        Dim i, j, l As Integer
        Dim Amplitude As Double
        Dim Gefunden As Boolean
        Dim aktMultiSchleife As clsNIVSchleifen
        Dim aktSchleife As clsNIVSchleife

        For l = 0 To mSchleifen.Count - 1
            aktMultiSchleife = mSchleifen.Item(l)
            For i = 0 To aktMultiSchleife.Count - 1
                aktSchleife = aktMultiSchleife.Item(i)

                'Wert berechnen
                Amplitude = Math.Abs(aktSchleife.UmfangKM)

                'in Liste einfügen, so daß Sortierung erhalten bleibt
                Gefunden = False
                For j = 0 To pListe.Count - 1
                    If Math.Abs(DirectCast(pListe(j), clsNIVSchleife).UmfangKM) > Amplitude Then
                        pListe.Insert(j, aktSchleife)
                        Gefunden = True
                        Exit For
                    End If
                Next j
                If Gefunden = False Then pListe.Add(aktSchleife)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same insertion sort, keyed on the number of sections (KnVerb.Count); Integer counts compare
    ''' exactly.
    ''' </summary>
    Private Sub SortAnzahl(ByVal pListe As ArrayList)
        Dim i, j, l, Amplitude As Integer
        Dim Gefunden As Boolean
        Dim aktMultiSchleife As clsNIVSchleifen
        Dim aktSchleife As clsNIVSchleife

        For l = 0 To mSchleifen.Count - 1
            aktMultiSchleife = mSchleifen.Item(l)
            For i = 0 To aktMultiSchleife.Count - 1
                aktSchleife = aktMultiSchleife.Item(i)

                'Wert berechnen
                Amplitude = aktSchleife.KnVerb.Count

                'in Liste einfügen, so daß Sortierung erhalten bleibt
                Gefunden = False
                For j = 0 To pListe.Count - 1
                    If DirectCast(pListe(j), clsNIVSchleife).KnVerb.Count > Amplitude Then
                        pListe.Insert(j, aktSchleife)
                        Gefunden = True
                        Exit For
                    End If
                Next j
                If Gefunden = False Then pListe.Add(aktSchleife)
            Next
        Next
    End Sub

    ''' <summary>
    ''' SortedList orders by key and GetByIndex returns entries in that order. SortedList.Add throws
    ''' if two loops in any group share a key.
    ''' </summary>
    Private Sub SortKey(ByVal pListe As ArrayList)
        Dim aktMultiSchleife As clsNIVSchleifen
        Dim aktSchleife As clsNIVSchleife
        Dim l As Integer
        Dim SL As New SortedList
        For l = 0 To mSchleifen.Count - 1
            aktMultiSchleife = mSchleifen.Item(l)
            For i As Integer = 0 To aktMultiSchleife.Count - 1
                aktSchleife = aktMultiSchleife.Item(i)
                SL.Add(aktSchleife.Key, aktSchleife)
            Next
        Next


        For i As Integer = 0 To SL.Count - 1
            aktSchleife = CType(SL.GetByIndex(i), clsNIVSchleife)
            pListe.Add(aktSchleife)
        Next
    End Sub

    ''' <summary>
    ''' StartPKZ values compare as strings, so a start point "10" sorts before "9".
    ''' </summary>
    Private Sub SortStartPKZ(ByVal pListe As ArrayList)
        Dim i, j, l As Integer
        Dim heutigerStartPKZ As String
        Dim Gefunden As Boolean
        Dim aktMultiSchleife As clsNIVSchleifen
        Dim aktSchleife As clsNIVSchleife

        For l = 0 To mSchleifen.Count - 1
            aktMultiSchleife = mSchleifen.Item(l)
            For i = 0 To aktMultiSchleife.Count - 1
                aktSchleife = aktMultiSchleife.Item(i)

                'Wert berechnen
                heutigerStartPKZ = aktSchleife.StartPKZ

                'in Liste einfügen, so daß Sortierung erhalten bleibt
                Gefunden = False
                For j = 0 To pListe.Count - 1
                    If DirectCast(pListe(j), clsNIVSchleife).StartPKZ > heutigerStartPKZ Then
                        pListe.Insert(j, aktSchleife)
                        Gefunden = True
                        Exit For
                    End If
                Next j
                If Gefunden = False Then pListe.Add(aktSchleife)
            Next
        Next
    End Sub
    ''' <summary>
    ''' The knot window gets OnNivDatenEvent as its callback, so its delete and add requests (ids 8
    ''' and 10) are handled here before anything reaches the parent.
    ''' </summary>
    Private Sub cmdKnoten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKnoten.Click
        If mSchleifen Is Nothing Then Exit Sub
        If mSchleifen.Knoten Is Nothing Then Exit Sub
        Dim aktForm As Form
        aktForm = FindMyFrm("Nivellementknotenpunkte")
        If aktForm Is Nothing Then
            Dim knotenPunkteFrm As New frmViewKnotenpunkte
            knotenPunkteFrm.Text = "Nivellementknotenpunkte"
            knotenPunkteFrm.AllKnoten = mSchleifen.Knoten
            knotenPunkteFrm.NivDatenEvent = New NivDatenEventHandler(AddressOf OnNivDatenEvent)
            knotenPunkteFrm.Show()
            Me.AddOwnedForm(knotenPunkteFrm)
        Else
            aktForm.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Ids 8 and 10 change the node set here; on success the parent hears id 9 and the list is
    ''' rebuilt, on failure the errors are shown and nothing is forwarded. All other ids pass
    ''' straight through.
    ''' </summary>
    Public Sub OnNivDatenEvent(ByVal sender As Object, ByVal e As clsNivDatenEventArgs)
        Dim ErrCol As clsErrCol
        Select Case e.Id
            Case 8  'Knoten löschen
                ErrCol = DeleteAktKnoten()
                If Not ErrCol Is Nothing Then
                    ShowErrCol(ErrCol)
                Else
                    TellToParent(9)
                    UpdateView()
                End If
            Case 10    'Knoten hinzufügen
                ErrCol = AddKnoten()
                If Not ErrCol Is Nothing Then
                    ShowErrCol(ErrCol)
                Else
                    TellToParent(9)
                    UpdateView()
                End If
            Case Else
                TellToParent(e.Id)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes the node currently selected in the node list; any exception, including a missing
    ''' current node, becomes a clsErrCol holding its message, so the caller only checks for
    ''' Nothing.
    ''' </summary>
    Private Function DeleteAktKnoten() As clsErrCol
        Dim ErrCol As clsErrCol = Nothing
        Dim currPKZ As String
        Try
            currPKZ = mSchleifen.Knoten.AktKnoten.PKZ
            ErrCol = mSchleifen.DeleteKnotenByPKZ(currPKZ)
        Catch ex As Exception
            ErrCol = New clsErrCol(ex.Message)
        End Try

        Return ErrCol
    End Function

    ''' <summary>
    ''' Creates a node at the point currently selected in the point list, with exceptions turned
    ''' into a clsErrCol the same way as in DeleteAktKnoten.
    ''' </summary>
    Private Function AddKnoten() As clsErrCol
        Dim ErrCol As clsErrCol = Nothing
        Try
            ErrCol = mSchleifen.CreateKnotenByPKZ(mSchleifen.Punkte.AktPunkt.PKZ)
        Catch ex As Exception
            ErrCol = New clsErrCol(ex.Message)
        End Try

        Return ErrCol
    End Function
    Private Sub cmdAbschnitte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbschnitte.Click
        If mSchleifen Is Nothing Then Exit Sub
        If mSchleifen.Abschnitte Is Nothing Then Exit Sub
        Dim aktForm As Form
        aktForm = FindMyFrm("Nivellementlinienabschnitte")
        If aktForm Is Nothing Then
            Dim liniabschr As New frmViewLinienabschnitte
            liniabschr.Text = "Nivellementlinienabschnitte"
            ' Unlike the node window, the section window reports straight to this form's parent
            ' callback, bypassing OnNivDatenEvent.
            liniabschr.NivDatenEvent = NivDatenEvent
            liniabschr.Abschnitte = mSchleifen.Abschnitte
            liniabschr.Show()
            Me.AddOwnedForm(liniabschr)
        Else
            aktForm.BringToFront()
        End If

    End Sub
    ''' <summary>
    ''' Searches only windows owned by this form, matching by exact title; the first match wins, so
    ''' titles must stay unique among owned windows.
    ''' </summary>
    Private Function FindMyFrm(ByVal titel As String) As Form
        Dim frm As Form
        For Each frm In Me.OwnedForms
            If frm.Text = titel Then
                Return frm
            End If
        Next
        Return Nothing
    End Function

    Private mAktSchleife As clsNIVSchleife

    ''' <summary>
    ''' Publishes the selected loop as the collection's current loop, then asks the parent (id 1) to
    ''' draw it; with no row clicked yet, Nothing is published.
    ''' </summary>
    Private Sub menDrawSchleife_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menDrawSchleife.Click

        mSchleifen.AktSchleife = mAktSchleife
        TellToParent(1)
    End Sub
    ''' <summary>
    ''' Without a callback the event is dropped silently.
    ''' </summary>
    Private Sub TellToParent(ByVal id As Long)
        Dim e As New clsNivDatenEventArgs
        e.Id = id
        If Not NivDatenEvent Is Nothing Then
            NivDatenEvent.Invoke(Me, e)
        End If
    End Sub

    Private Sub menExportSchleifen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menExportSchleifen.Click
        ExportSchleifen()
    End Sub

    Private Sub ExportSchleifen()
        FileDiaSave.FileName = "Schleifentabelle.csv"
        FileDiaSave.Filter = "Textdateien-Dateien ( .csv )|*.csv|Alle Dateien (*.*)|*.*"
        ' Cancelling the dialog ends the export before anything is written; writing the file is
        ' left to ExportToFile.
        If Not (FileDiaSave.ShowDialog() = Windows.Forms.DialogResult.OK) Then Exit Sub
        If FileDiaSave.FileName <> "" Then
            Dim ErrCol As clsErrCol = mSchleifen.ExportToFile(FileDiaSave.FileName)
            If Not ErrCol Is Nothing Then
                ShowErrCol(ErrCol)
            End If
        End If
    End Sub

    Private Sub cmdPunkte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPunkte.Click
        If mSchleifen Is Nothing Then Exit Sub
        If mSchleifen.Punkte Is Nothing Then Exit Sub
        Dim aktForm As Form
        aktForm = FindMyFrm("LINIV-Punkte")
        If aktForm Is Nothing Then
            Dim liniPunkteFrm As New frmViewLINIVPunkte
            liniPunkteFrm.Text = "LINIV-Punkte"
            liniPunkteFrm.Punkte = mSchleifen.Punkte
            ' The point window signals through its NivDaten event, so a handler is attached here,
            ' routing its requests to OnNivDatenEvent like those of the node window.
            AddHandler liniPunkteFrm.NivDaten, AddressOf OnNivDatenEvent
            liniPunkteFrm.Show()
            Me.AddOwnedForm(liniPunkteFrm)
        Else
            aktForm.BringToFront()
        End If
    End Sub
End Class
