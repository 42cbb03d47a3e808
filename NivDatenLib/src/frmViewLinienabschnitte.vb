' Shows the line sections of an assigned clsLinienabschnitte collection in a details ListView, one
' row per section with name, AP, EP, dh, distance and Verb. On load and on each column-header
' click, a SortBy routine refills the shared SortedList mSortAbschnitte with keys built for that
' column, and AbschnitteToView redraws the list in key order. Clicking a row stores its section in
' mAktAbschnitt. Double-clicking opens that section in an owned frmViewAbschnitt window, and the
' context menu passes it to the parent through NivDatenEvent. Abschnitte must be set before the
' form loads, because SortByLfdNr reads it.
Imports PelroRix

Public Class frmViewLinienabschnitte
    Const SP_NAME = "Name"
    Const SP_AP = "AP"
    Const SP_EP = "EP"
    ''' <summary>
    ''' The LfdNr column is added with width 0, so it stays hidden. Clicking its header falls into
    ''' the unsupported-sort message.
    ''' </summary>
    Const SP_KEY = "LfdNr"
    Const SP_DH = "dh[m]"
    Const SP_WEG = "Weg[km]"
    Const SP_VERB = "VerbKenn"

    ''' <summary>
    ''' Decides on load whether the context menu is enabled. TellToParent invokes it.
    ''' </summary>
    Public NivDatenEvent As NivDatenEventHandler = Nothing
    Private mAbschnitte As clsLinienabschnitte
    Private mAktAbschnitt As clsLinienabschnitt = Nothing
    ''' <summary>
    ''' Maps the sort key of the current order to each section. Every SortBy routine clears and
    ''' refills it, and AbschnitteToView reads it by position.
    ''' </summary>
    Private mSortAbschnitte As New SortedList
    Public Property Abschnitte() As clsLinienabschnitte
        Get
            Abschnitte = mAbschnitte
        End Get
        Set(ByVal rAbschnitte As clsLinienabschnitte)
            mAbschnitte = rAbschnitte
        End Set
    End Property

    Private Sub AbschnitteToView(ByVal rAbschnitte As SortedList)
        Dim pList As SortedList
        Dim i As Long
        Dim Cnts, w, j As Integer
        Dim pi As clsLinienabschnitt
        Dim Item As ListViewItem

        pList = rAbschnitte
        Cnts = 7 'Anzahl der Items
        ' Clear removes the columns as well as the items, so every redraw re-adds all columns.
        ' This also resets any user reordering or resizing.
        viewAbschnitte.Clear()
        viewAbschnitte.View = View.Details
        ' The width is split over the 6 visible columns only. For example, a view 600 wide gives
        ' each column 100.
        w = CInt(viewAbschnitte.Width / (Cnts - 1)) 'Breite der Spalten
        viewAbschnitte.GridLines = True
        viewAbschnitte.AllowColumnReorder = True
        viewAbschnitte.FullRowSelect = True
        viewAbschnitte.Columns.Add(SP_KEY, 0, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_NAME, w, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_AP, w, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_EP, w, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_DH, w, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_WEG, w, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_VERB, w, HorizontalAlignment.Left)
        If pList.Count > 0 Then
            For i = 0 To pList.Count - 1
                pi = pList.GetByIndex(i)
                ' The item text goes into the hidden key column and holds the row's position in
                ' the current sort order, not its original index.
                Item = New ListViewItem(CStr(i))
                Item.Tag = pi
                ' The sub-items must be added in the same order as the columns after the key
                ' column.
                Call AbschnittToViewItem(pi, Item)
                viewAbschnitte.Items.Add(Item)
                j = j + 1
            Next
        End If
        statAnzPunkte.Text = j.ToString & " Abschnitte"
    End Sub


    Private Sub AbschnittToViewItem(ByVal pi As clsLinienabschnitt, ByVal Item As ListViewItem)

        With Item.SubItems
            .Add(pi.Name)
            .Add(pi.AP)
            .Add(pi.EP)
            .Add(CStr(pi.GetDh()))
            .Add(CStr(pi.GetWegKm()))
            .Add(CStr(pi.Verb))
        End With
    End Sub

    Private Sub frmViewLinienabschnitte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not NivDatenEvent Is Nothing Then
            ContextMenuStrip1.Enabled = True
        Else
            ContextMenuStrip1.Enabled = False
        End If
        SortByLfdNr()
        AbschnitteToView(mSortAbschnitte)
    End Sub

    Private Sub frmViewLinienabschnitte_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Ends the list at the top of the status strip so the strip stays visible.
        viewAbschnitte.Height = StatusStrip1.Top
        ChangeWidthColumns()
    End Sub

    Private Sub ChangeWidthColumns()
        Dim i, w, j As Integer

        j = viewAbschnitte.Columns.Count
        If j > 0 Then
            ' Divides by all columns, including the hidden one, then subtracts 1. For example,
            ' width 700 with 7 columns gives 99. The loop starts at 1 so the key column keeps
            ' width 0.
            w = CInt(viewAbschnitte.Width / j - 1)
            For i = 1 To j - 1
                viewAbschnitte.Columns.Item(i).Width = w
            Next
        End If
    End Sub

    Private Sub viewAbschnitte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.Click
        Dim Item As ListViewItem

        ' A click with no selection keeps the previously chosen section.
        If viewAbschnitte.SelectedItems.Count = 0 Then Exit Sub
        Item = viewAbschnitte.SelectedItems(0)
        mAktAbschnitt = Item.Tag
    End Sub

    Private Sub viewAbschnitte_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles viewAbschnitte.ColumnClick
        Dim i As Integer
        Dim s As String

        i = e.Column
        s = viewAbschnitte.Columns(i).Text
        ' Matching on header text picks the right sort even after the user has reordered columns.
        Select Case s
            Case SP_AP
                Call SortByAPEP()
            Case SP_EP
                Call SortByEPAP()
            Case SP_DH
                Call SortByDH()
            Case SP_WEG
                Call SortByWeg()
            Case SP_VERB
                Call SortByVerb()
            Case Else
                MsgBox("Sortierung wird für diese Spalte nicht unterstützt")
                Exit Sub
        End Select
        Call AbschnitteToView(mSortAbschnitte)
    End Sub

    Private Sub viewAbschnitte_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.DoubleClick
        Call ShowAbschnitt()
    End Sub

    Private Sub ShowAbschnitt()

        If Not mAktAbschnitt Is Nothing Then
            With Me
                Dim pFrm As Form = Nothing
                ' The window title is the lookup key. Double-clicking a section whose window is
                ' already open brings that window to the front instead of opening a second one.
                pFrm = .FindMyFrm("Linienabschnitt " & mAktAbschnitt.Name)
                If pFrm Is Nothing Then
                    Dim ptfrmShow As New frmViewAbschnitt
                    ptfrmShow.Text = "Linienabschnitt " & mAktAbschnitt.Name
                    ptfrmShow.Abschnitt = mAktAbschnitt
                    ptfrmShow.Show()
                    ' Owning the window makes it visible to FindMyFrm through OwnedForms.
                    .AddOwnedForm(ptfrmShow)
                Else
                    pFrm.BringToFront()
                End If
            End With
        Else
            MsgBox("Erst Abschnitt auswählen")
        End If
    End Sub

    Private Sub SortByLfdNr()
        Dim i As Integer
        Dim pkt As clsLinienabschnitt

        mSortAbschnitte.Clear()
        For i = 0 To mAbschnitte.Count - 1
            pkt = mAbschnitte.Item(i)
            ' Integer keys restore the collection's original order.
            mSortAbschnitte.Add(i, pkt)
        Next i
    End Sub

    Private Sub SortByAPEP()
        Dim i As Integer
        Dim pkt As clsLinienabschnitt

        mSortAbschnitte.Clear()
        For i = 0 To mAbschnitte.Count - 1
            pkt = mAbschnitte.Item(i)
            ' Sorts by AP, then EP. Appending the index keeps keys distinct when the same AP/EP
            ' pair repeats, because SortedList.Add rejects duplicate keys.
            mSortAbschnitte.Add(pkt.AP & "_" & pkt.EP & "_" & _
                Format2(i, "0000"), pkt)
        Next i
    End Sub

    Private Sub SortByEPAP()
        Dim i As Integer
        Dim pkt As clsLinienabschnitt

        mSortAbschnitte.Clear()
        For i = 0 To mAbschnitte.Count - 1
            pkt = mAbschnitte.Item(i)
            mSortAbschnitte.Add(pkt.EP & "_" & pkt.AP & "_" & _
                Format2(i, "0000"), pkt)
        Next i
    End Sub

    Private Sub SortByWeg()
        Dim i As Integer
        Dim pkt As clsLinienabschnitt
        Dim pkey As String

        mSortAbschnitte.Clear()
        For i = 0 To mAbschnitte.Count - 1
            pkt = mAbschnitte.Item(i)
            ' The distance is converted to metres, so 1.234 km becomes 1234. The index suffix
            ' breaks ties and keeps keys unique.
            pkey = Format2(pkt.GetWegKm * 1000, "00000") & "_" & _
                Format2(i, "00000")
            mSortAbschnitte.Add(pkey, pkt)
        Next i
    End Sub

    Private Sub SortByVerb()
        Dim i As Integer
        Dim pkt As clsLinienabschnitt
        Dim pkey As String

        mSortAbschnitte.Clear()
        For i = 0 To mAbschnitte.Count - 1
            pkt = mAbschnitte.Item(i)
            pkey = Format2(pkt.Verb * 1000, "00000") & "_" & _
                Format2(i, "00000")
            mSortAbschnitte.Add(pkey, pkt)
        Next i
    End Sub

    Private Sub SortByDH()
        Dim i As Integer
        Dim pkt As clsLinienabschnitt
        Dim pkey As String

        mSortAbschnitte.Clear()
        For i = 0 To mAbschnitte.Count - 1
            pkt = mAbschnitte.Item(i)
            ' Abs sorts by size regardless of sign, so -0.5 m and 0.5 m both give 500 and are
            ' ordered by their index.
            pkey = Format2(Math.Abs(pkt.GetDh) * 1000, "00000000") & "_" & _
                Format2(i, "00000")
            mSortAbschnitte.Add(pkey, pkt)
        Next i
    End Sub

    Private Function FindMyFrm(ByVal titel As String) As Form
        Dim ptf As Form

        ' Returns the first owned form with a matching title, or Nothing if none matches.
        For Each ptf In OwnedForms
            If ptf.Text = titel Then
                FindMyFrm = ptf
                Exit Function
            End If
        Next
        FindMyFrm = Nothing
    End Function

    Private Sub TellToParent(ByVal id As Long)
        Dim pargs As New clsNivDatenEventArgs

        ' The id tells the parent which action was requested.
        pargs.Id = id
        NivDatenEvent.Invoke(Me, pargs)
    End Sub

    'Temporäre Zeichenelemente
    Private Sub menDrawAbschnitt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menDrawAbschnitt.Click
        ' Sets the chosen section on the collection before notifying the parent with id 2, so the
        ' handler can read it from there.
        mAbschnitte.AktAbschnitt = mAktAbschnitt
        Call TellToParent(2)
    End Sub

End Class
