' Shows a set of line segments ("Strecken") in a report-style list, lets the user sort it by
' column, toggle and save a selection, search by point code and open detail or neighbour views.
' Whenever the list is rebuilt, one of the SortBy routines first refills mSortStr from mStrecken,
' then StreckenToView draws the rows in that key order. Each row's Tag holds its segment object,
' which the click, menu and search handlers read back. The current segment is kept in mAktStrecke
' and mirrored into the collection's AktStrecke. The Strecken property has to be set before the
' form loads.
Option Explicit On
Option Strict On

Imports PelroRix

Public Class frmViewZWIRNStrecken
    Private Const SP_ANZSPALTEN As Integer = 7
    Private Const SP_KEY As String = "Key"
    Private Const SP_LFDNR As String = "Lfd.Nr."
    Private Const SP_SEL As String = "Auswahl"
    Private Const SP_AP As String = "von"
    Private Const SP_EP As String = "nach"
    Private Const SP_HRABBR As String = "H/R/Abbr"
    Private Const SP_ARTMSG As String = "ArtMsg"

    Private Const IDXSP_SEL As Integer = 2

    Private Const SPW_KEY As Integer = 0
    Private Const SPW_LFDNR As Integer = 70
    Private Const SPW_SEL As Integer = 70
    Private Const SPW_AP As Integer = 100
    Private Const SPW_EP As Integer = 100
    Private Const SPW_HRABBR As Integer = 70
    Private Const SPW_ARTMSG As Integer = 70
    Private Const SP_MINWIDTH As Integer = SPW_LFDNR + SPW_SEL + SPW_AP + SPW_EP + SPW_HRABBR + SPW_ARTMSG

    Private Const SP_ANZREST As Integer = 0

    Public Event ZWIRN As ZWIRNEventHandler
    Private mStrecken As clsZWIRNStrecken
    Private mAktStrecke As clsZWIRNStrecke = Nothing
    Private mViewItem As ListViewItem
    ''' <summary>
    ''' Holds the segments of the most recent sort and is the source of the displayed rows. It is
    ''' cleared before every refill, so keys of different types (integers from SortByLfdNr, strings
    ''' elsewhere) never meet in one list.
    ''' </summary>
    Private mSelStr As New SortedList
    Private mSortStr As New SortedList 'temporärer Aufnehmer für sortierte Strecken
    ''' <summary>
    ''' The last search code entered, offered again as the dialog's default on the next search.
    ''' </summary>
    Private mAktPKZ As String = ""

    ''' <summary>
    ''' die anzuzeigenden Strecken
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Strecken() As clsZWIRNStrecken
        Get
            Strecken = mStrecken
        End Get
        Set(ByVal Value As clsZWIRNStrecken)
            mStrecken = Value
        End Set
    End Property

    ''' <summary>
    ''' The initial order is the collection's own order; mStrecken must already be set here,
    ''' otherwise Count fails.
    ''' </summary>
    Private Sub frmViewZWIRNStrecken_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SortByLfdNr()
        StreckenToView(mSortStr)
    End Sub

    ''' <summary>
    ''' überträgt die anzuzeigenden Strecken ins anzuzeigende ListView
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StreckenToView(ByVal pi As SortedList)
        ' Clear removes the columns as well as the rows, so all seven columns are added again on
        ' every rebuild.
        Dim aktStrecke As clsZWIRNStrecke
        Dim l As Long
        Dim i As Integer
        Dim viewItem As ListViewItem
        Dim pktNr As String
        Dim pktArt As String
        Dim max As Long

        viewStrecken.Clear()

        viewStrecken.View = View.Details   '  Set View to report (really!)
        viewStrecken.GridLines = True      'show grid lines
        viewStrecken.AllowColumnReorder = True 'allow column reodering
        viewStrecken.FullRowSelect = True  'allow selection of entire list and not just state

        ' The hidden Key column has width 0 and holds the row's position in the sorted list;
        ' Lfd.Nr. shows that position plus one, so its numbers follow the current sort, not the
        ' segment's position in mStrecken.
        viewStrecken.Columns.Add(SP_KEY, SP_KEY, SPW_KEY, HorizontalAlignment.Left, -1)
        viewStrecken.Columns.Add(SP_LFDNR, SP_LFDNR, SPW_LFDNR, HorizontalAlignment.Right, -1)
        viewStrecken.Columns.Add(SP_SEL, SP_SEL, SPW_SEL, HorizontalAlignment.Center, -1)
        viewStrecken.Columns.Add(SP_AP, SP_AP, SPW_AP, HorizontalAlignment.Left, -1)
        viewStrecken.Columns.Add(SP_EP, SP_EP, SPW_EP, HorizontalAlignment.Left, -1)
        viewStrecken.Columns.Add(SP_HRABBR, SP_HRABBR, SPW_HRABBR, HorizontalAlignment.Left, -1)
        viewStrecken.Columns.Add(SP_ARTMSG, SP_ARTMSG, SPW_ARTMSG, HorizontalAlignment.Left, -1)
        If pi.Count > 0 Then
            max = pi.Count - 1
            For l = 0 To max
                aktStrecke = CType(pi.GetByIndex(CInt(l)), clsZWIRNStrecke)
                viewItem = New ListViewItem(l.ToString)
                viewItem.SubItems.Add(Format2(l + 1, "#####0"))
                If aktStrecke.Selected Then
                    viewItem.SubItems.Add("X")
                Else
                    viewItem.SubItems.Add("")
                End If
                ' AP and EP must be at least 11 characters long: the first ten are shown as the
                ' number and the eleventh as the type after a slash.
                pktNr = aktStrecke.AP.Substring(0, 10)
                pktArt = aktStrecke.AP.Substring(10, 1)
                viewItem.SubItems.Add(pktNr & "/" & pktArt)
                pktNr = aktStrecke.EP.Substring(0, 10)
                pktArt = aktStrecke.EP.Substring(10, 1)
                viewItem.SubItems.Add(pktNr & "/" & pktArt)
                viewItem.SubItems.Add(CStr(aktStrecke.HRAbbr))
                viewItem.SubItems.Add(aktStrecke.Hd.Art_Msg.ToString)
                ' The segment object travels with the row, so handlers take it back from Tag
                ' instead of searching mStrecken.
                viewItem.Tag = aktStrecke
                viewStrecken.Items.Add(viewItem)
            Next
        End If
        statAnzStrecken.Text = pi.Count.ToString & " Strecken"

        ' After a re-sort the current segment is matched by object identity and selected and
        ' scrolled into view again, if it is still in the shown set.
        If Not mAktStrecke Is Nothing Then
            'ermitteln, ob mAktStrecke in den Strecken enthalten ist
            'wenn ja, dann Selekt und Visibly setzen
            max = viewStrecken.Items.Count - 1
            For i = 0 To CInt(max)
                viewItem = viewStrecken.Items.Item(i)
                aktStrecke = CType(viewItem.Tag, clsZWIRNStrecke)
                If aktStrecke Is mAktStrecke Then
                    viewItem.Selected = True
                    viewItem.EnsureVisible()
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub SortByLfdNr()
        Dim i As Integer
        Dim akt As clsZWIRNStrecke

        mSortStr.Clear()
        ' The integer position is the key, so the rows come out in the collection's stored order.
        For i = 0 To mStrecken.Count - 1
            akt = CType(mStrecken(i), clsZWIRNStrecke)
            mSortStr.Add(i, akt)
        Next
    End Sub

    Private Sub SortBySel()
        Dim i As Integer
        Dim akt As clsZWIRNStrecke
        Dim s As String

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            akt = CType(mStrecken(i), clsZWIRNStrecke)
            If akt.Selected Then
                s = "0"
            Else
                s = "1"
            End If
            ' "0" for selected and "1" for unselected puts selected segments first, then orders by
            ' AP and EP. The position formatted with "00000" at the end makes keys unique even for
            ' equal AP/EP pairs, which SortedList.Add requires, and breaks ties by original order.
            mSortStr.Add(s & akt.AP & "_" & akt.EP & "_" & Format2(i, "00000"), akt)
        Next
    End Sub

    Private Sub SortByAPEP()
        Dim i As Integer
        Dim akt As clsZWIRNStrecke

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            akt = CType(mStrecken(i), clsZWIRNStrecke)
            mSortStr.Add(akt.AP & "_" & akt.EP & "_" & Format2(i, "00000"), akt)
        Next
    End Sub

    Private Sub SortByEPAP()
        Dim i As Integer
        Dim akt As clsZWIRNStrecke

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            akt = CType(mStrecken(i), clsZWIRNStrecke)
            ' Same scheme as SortByAPEP with end point and start point swapped, so the rows group
            ' by end point.
            mSortStr.Add(akt.EP & "_" & akt.AP & "_" & Format2(i, "00000"), akt)
        Next
    End Sub

    Private Sub SortByHRAbbr()
        Dim i As Integer
        Dim akt As clsZWIRNStrecke

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            akt = CType(mStrecken(i), clsZWIRNStrecke)
            ' The numeric HRAbbr and Art_Msg values become strings here, so in the two sorts below
            ' they are compared as text, not by numeric value.
            mSortStr.Add(CStr(akt.HRAbbr) & "_" & akt.AP & "_" & akt.EP & "_" & Format2(i, "00000"), akt)
        Next
    End Sub

    Private Sub SortByArtMsg()
        Dim i As Integer
        Dim akt As clsZWIRNStrecke

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            akt = CType(mStrecken(i), clsZWIRNStrecke)
            mSortStr.Add(CStr(akt.Art_Msg) & "_" & akt.AP & "_" & akt.EP & "_" & Format2(i, "00000"), akt)
        Next
    End Sub

    ''' <summary>
    ''' The detail form is shown modally and disposed in both branches, also when no segment has
    ''' been chosen and it was never shown.
    ''' </summary>
    Private Sub ShowStrecke()
        Dim aktView As New frmViewZWIRNStrecke

        If Not mAktStrecke Is Nothing Then
            aktView.Strecke = mAktStrecke
            aktView.ShowDialog()
        Else
            MsgBox("Erst Strecke auswählen")
        End If
        aktView.Dispose()
    End Sub

    Private Sub viewStrecken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewStrecken.Click
        If viewStrecken.SelectedItems.Count = 0 Then Exit Sub
        mViewItem = viewStrecken.SelectedItems(0)
        ' The first selected row becomes the current segment, both here and in the shared
        ' collection, which other views can read.
        mAktStrecke = CType(mViewItem.Tag, clsZWIRNStrecke)
        mStrecken.AktStrecke = mAktStrecke
    End Sub

    Private Sub viewStrecken_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles viewStrecken.ColumnClick
        'Sortierung nach der angeklickten Spalte
        Dim aktSpalte As Integer

        aktSpalte = e.Column
        ' The handler picks the sort by the header text of the clicked column. Key and Lfd.Nr.
        ' fall into Case Else, so the Lfd.Nr. order is only reached when the form loads. Exit Sub
        ' leaves the list as it is.
        Select Case viewStrecken.Columns(aktSpalte).Text
            Case SP_AP
                SortByAPEP()
            Case SP_EP
                SortByEPAP()
            Case SP_HRABBR
                SortByHRAbbr()
            Case SP_SEL
                SortBySel()
            Case SP_ARTMSG
                SortByArtMsg()
            Case Else
                MsgBox("Sortierung wird für diese Spalte nicht unterstützt")
                Exit Sub
        End Select
        StreckenToView(mSortStr)
    End Sub

    Private Sub viewStrecken_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewStrecken.DoubleClick
        ShowStrecke()
    End Sub

    Private Sub frmViewZWIRNStrecken_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' The list's height follows the toolbar's top position, so the list does not reach under
        ' the toolbar when the form is resized.
        viewStrecken.Height = ToolStrip1.Top
        ChangeWidthColumns()
    End Sub

    Private Sub ChangeWidthColumns()
        Dim anz As Integer

        anz = viewStrecken.Columns.Count
    End Sub

    Private Sub menChooseStrecke_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menChooseStrecke.Click
        Dim aktView As ListViewItem
        Dim aktStrecke As clsZWIRNStrecke
        Dim i As Integer

        If viewStrecken.SelectedItems.Count > 0 Then
            mViewItem = viewStrecken.SelectedItems(0)
        End If
        ' Each selected row has its Selected flag flipped. SubItems(2) is the Auswahl column
        ' because SubItem 0 is the hidden key. The rows are not re-sorted, so an order sorted by
        ' selection stays as it was until the next sort.
        For i = 0 To viewStrecken.SelectedItems.Count - 1
            aktView = viewStrecken.SelectedItems(i)
            aktStrecke = CType(aktView.Tag, clsZWIRNStrecke)
            aktStrecke.Selected = Not (aktStrecke.Selected)
            If aktStrecke.Selected Then
                aktView.SubItems(2).Text = "X"
            Else
                aktView.SubItems(2).Text = ""
            End If
        Next
        viewStrecken.Update()
    End Sub

    Private Sub AuswahlSpeichernToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuswahlSpeichernToolStripMenuItem.Click
        FileDiaSave.FileName = ""
        FileDiaSave.Filter = "ZWIRN-Dateien (*.dat)|*.dat*|Alle Dateien (*.*)|*.*"
        If FileDiaSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then
                ' Writing is handed to the collection; the True argument is passed on to
                ' SaveFileAs unchanged.
                mStrecken.SaveFileAs(FileDiaSave.FileName, True)
            End If
        End If
    End Sub

    Private Sub menChooseAllStrecken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menChooseAllStrecken.Click
        ' After selecting or clearing all segments, the list is re-sorted by selection, whatever
        ' order was shown before.
        mStrecken.SelectAllStrecken(True)
        SortBySel()
        StreckenToView(mSortStr)
    End Sub

    Private Sub menChooseNothing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menChooseNothing.Click
        mStrecken.SelectAllStrecken(False)
        SortBySel()
        StreckenToView(mSortStr)
    End Sub

    Private Sub TellToParent(ByVal id As Long)
        Dim e As New clsZWIRNEventArgs

        ' The Id tells the subscriber which menu command was chosen: 2 comes from the start-point
        ' item and 3 from the end-point item.
        e.Id = CInt(id)
        RaiseEvent ZWIRN(Me, e)
    End Sub

    Private Sub menShowPunktlageA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menShowPunktlageA.Click
        TellToParent(2)
    End Sub

    Private Sub menShowPunktlageE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menShowPunktlageE.Click
        TellToParent(3)
    End Sub

    Private Sub menShowStrecke_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menShowStrecke.Click
        ShowStrecke()
    End Sub

    Private Sub ShowPunktverbindungen(ByVal IsAP As Boolean)
        Dim aktView As frmViewZWIRNStrecken
        Dim aktSechaStrecken As clsZWIRNStrecken = Nothing
        Dim aktCaption As String

        If Not mAktStrecke Is Nothing Then
            aktCaption = "Strecken zum Punkt "
            If IsAP Then
                ' The whole AP or EP string, including the type character, is the lookup key for
                ' the segments that meet at that point.
                aktSechaStrecken = mStrecken.GetStreckenByPunktNr(mAktStrecke.AP)
                aktCaption &= mAktStrecke.AP
            Else
                aktSechaStrecken = mStrecken.GetStreckenByPunktNr(mAktStrecke.EP)
                aktCaption &= mAktStrecke.EP
            End If
            If Not aktSechaStrecken Is Nothing Then
                ' A new instance of this form is opened as an MDI sibling for the subset. Its own
                ' Load sorts and shows it. If the lookup returns Nothing, no window opens and no
                ' message is shown.
                aktView = New frmViewZWIRNStrecken
                aktView.Text = aktCaption              'Form-Caption
                aktView.Strecken = aktSechaStrecken    'Strecken
                aktView.MdiParent = Me.MdiParent
                aktView.Show()
                aktView.BringToFront()
            End If
        Else
            MessageBox.Show("Keine Strecke ausgewählt")
        End If
    End Sub

    Private Sub ShowStreckenAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowStreckenAP.Click
        ShowPunktverbindungen(True)
    End Sub
    Private Sub ShowStreckenEP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowStreckenEP.Click
        ShowPunktverbindungen(False)
    End Sub

    Private Sub StreckeZuPunktSuchenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StreckeZuPunktSuchenToolStripMenuItem.Click
        SelectByPKZ()
    End Sub

    Public Sub SelectByPKZ()
        Dim DiaPKZ As New PelroRix.frmEditPKZ
        Dim i As Integer
        Dim aktStrecke As clsZWIRNStrecke
        Dim selIdx As Integer = -1
        Dim ab As Integer = 0

        DiaPKZ.PKZ = mAktPKZ
        If DiaPKZ.ShowDialog() = DialogResult.OK Then
            mAktPKZ = DiaPKZ.PKZ.Trim()
            If mAktPKZ <> "" Then
                If viewStrecken.SelectedIndices.Count > 0 Then
                    ' With 5 rows and row 3 selected, ab is 4, so the indices checked are 4, 0, 1,
                    ' 2, 3. With no selection the search starts at row 0. An empty list skips the
                    ' loop, so the Mod by a zero count is never evaluated.
                    ab = viewStrecken.SelectedIndices.Item(0) + 1
                End If
                ' The rows follow mSortStr order, so a list index is also an mSortStr index. The
                ' search starts after the first selected row and goes on from the top at the end.
                For i = 0 To mSortStr.Count - 1
                    aktStrecke = CType(mSortStr.GetByIndex((ab + i) Mod mSortStr.Count), clsZWIRNStrecke)
                    ' Only an exact match of the trimmed code with the whole AP or EP string
                    ' counts, so a code written without the type character finds nothing.
                    If aktStrecke.AP = mAktPKZ Or aktStrecke.EP = mAktPKZ Then
                        selIdx = (ab + i) Mod mSortStr.Count
                        Exit For
                    End If
                Next
            End If
            ' An empty code, like a code with no match, leaves selIdx at -1 and shows the message.
            ' Cancelling the dialog changes nothing.
            If selIdx >= 0 Then
                viewStrecken.SelectedIndices.Clear()
                viewStrecken.SelectedIndices.Add(selIdx)
                ' The match becomes the only selected row, is scrolled to the top and is made the
                ' current segment, just as a click would do.
                viewStrecken.TopItem = viewStrecken.SelectedItems(0)
                mViewItem = viewStrecken.SelectedItems(0)
                mAktStrecke = CType(mViewItem.Tag, clsZWIRNStrecke)
                mStrecken.AktStrecke = mAktStrecke
            Else
                MessageBox.Show("Strecke zum PKZ nicht gefunden bzw. PKZ nicht angegeben")
            End If
        End If
        DiaPKZ.Dispose()
    End Sub
End Class
