' Shows a collection of sections (Strecken) as rows in a detail ListView and lets the user sort,
' mark, recolour, average and save the marked sections. The Strecken property supplies the shared
' collection in mStrecken. Each Sort method rebuilds mSortStr, whose keys decide the row order,
' and StreckenToView then redraws every row from mSortStr. Each row keeps its section object in
' Tag, so clicks and marker toggles change the shared objects directly. Strecken must be set
' before Load runs, since Load sorts straight from mStrecken, and requests for other windows go
' out through the NivDaten event.
Imports PelroRix
Imports PelroRix.modFB712EngTools

Public Class frmViewLINIVStrecken


    ''' <summary>
    ''' The setter calls MarkerStrecken(False) on the new collection, the same call the
    ''' delete-selection menu makes before refreshing.
    ''' </summary>
    Public Property Strecken As clsLINIVStrecken
        Get
            Return mStrecken
        End Get
        Set(value As clsLINIVStrecken)
            mStrecken = value
            mStrecken.MarkerStrecken(False)
        End Set
    End Property

    ''' <summary>
    ''' These are the column header texts, and ColumnClick picks the sort by comparing against them,
    ''' so a changed text also changes which sort runs.
    ''' </summary>
    Const SP_CHECKED As String = "Auswahl"
    Const SP_AP As String = "AP"
    Const SP_EP As String = "EP"
    Const SP_KEY As String = "Key"
    Const SP_DH As String = "dh"
    Const SP_WEG As String = "Weg"
    Const SP_NOK As String = "NOK"
    Public Event NivDaten As NivDatenEventHandler
    Private mStrecken As clsLINIVStrecken
    Private mAktStrecke As ClsLINIVStrecke = Nothing
    ''' <summary>
    ''' Holds sort key to section object and is cleared and refilled by each Sort method, so keys of
    ''' different types are never mixed.
    ''' </summary>
    Private mSortStr As New SortedList

    ''' <summary>
    ''' Clears the whole view, columns included, and rebuilds seven columns. The width is split over
    ''' six because the Key column is hidden; for example, a width of 600 gives 100 per visible
    ''' column.
    ''' </summary>
    Private Sub StreckenToView(ByVal rStrecken As SortedList)
        Dim AnzSpalten As Integer = 7
        Dim SpaltBreite As Integer
        Dim i As Long
        Dim Strecke As ClsLINIVStrecke
        Dim Item As ListViewItem
        Dim Anz As Integer


        With rStrecken
            ' Spaltenüberschriften einrichten:
            viewStrecken.Clear()
            viewStrecken.View = View.Details
            SpaltBreite = viewStrecken.Width / (AnzSpalten - 1)
            ' Alle Spalten gleich breit:
            viewStrecken.GridLines = True
            viewStrecken.AllowColumnReorder = True
            viewStrecken.FullRowSelect = True
            ' Zero width hides the key column, but it still holds the item text, which is
            ' Strecke.Key.
            viewStrecken.Columns.Add(SP_KEY, 0, HorizontalAlignment.Left)
            viewStrecken.Columns.Add(SP_CHECKED, SpaltBreite, HorizontalAlignment.Left)
            viewStrecken.Columns.Add(SP_AP, SpaltBreite, HorizontalAlignment.Left)
            viewStrecken.Columns.Add(SP_EP, SpaltBreite, HorizontalAlignment.Left)
            viewStrecken.Columns.Add(SP_DH, SpaltBreite, HorizontalAlignment.Left)
            viewStrecken.Columns.Add(SP_WEG, SpaltBreite, HorizontalAlignment.Left)
            viewStrecken.Columns.Add(SP_NOK, SpaltBreite, HorizontalAlignment.Left)
            If .Count > 0 Then
                ' Neu füllen:
                For i = 0 To .Count - 1
                    Strecke = .GetByIndex(i)
                    ' Tag keeps the section object, which the click and marker handlers read back.
                    Item = New ListViewItem(CStr(Strecke.Key))
                    Item.Tag = Strecke
                    StreckeToViewItem(Strecke, Item)
                    viewStrecken.Items.Add(Item)
                    Anz += 1
                Next
            End If
            ' Anz counts the rows added, so an empty list shows 0.
            statAnzPunkte.Text = Anz.ToString & " Strecken"
        End With
    End Sub

    ''' <summary>
    ''' Subitems must be added in the same order as the columns that follow the Key column.
    ''' </summary>
    Private Sub StreckeToViewItem(ByVal pi As ClsLINIVStrecke, ByVal Item As ListViewItem)

        Dim MarkerStr As String

        MarkerStr = ""
        If pi.Marker Then MarkerStr = "X"
        Item.SubItems.Add(MarkerStr)
        Item.SubItems.Add(pi.AP)
        Item.SubItems.Add(pi.EP)
        Item.SubItems.Add(pi.DH)
        Item.SubItems.Add(CStr(pi.WegKM))
        Item.SubItems.Add(Format2(pi.VerbNOK, "##0.00000"))

    End Sub

    Private Sub frmViewLINIVStrecken_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ChangeBySize()
        AktAllView()

    End Sub


    Private Sub AktAllView()

        SortByLfdNr()
        AktView()

    End Sub

    Private Sub AktView()
        StreckenToView(mSortStr)
    End Sub

    Private Sub ChangeBySize()

        ' Lets the list fill the area above the status strip.
        viewStrecken.Height = StatusStrip1.Top
        ChangeWidthColumns()

    End Sub

    ''' <summary>
    ''' Does the same layout work as ChangeBySize.
    ''' </summary>
    Private Sub frmViewLINIVStrecken_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        viewStrecken.Height = StatusStrip1.Top
        ChangeWidthColumns()

    End Sub

    Private Sub frmViewLINIVStrecken_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        viewStrecken.Height = StatusStrip1.Top
        ChangeWidthColumns()

    End Sub
    Private Sub ChangeWidthColumns()
        Dim AnzColumns As Integer = viewStrecken.Columns.Count
        Dim Weite As Integer
        Dim i As Integer

        If AnzColumns > 0 Then
            ' Division comes before the minus 1, so a width of 700 with 7 columns gives 99. The
            ' loop starts at 1, so the hidden key column keeps width 0.
            Weite = viewStrecken.Width / AnzColumns - 1
            For i = 1 To AnzColumns - 1
                viewStrecken.Columns(i).Width = Weite
            Next
        End If

    End Sub

    Private Sub viewStrecken_Click(sender As Object, e As EventArgs) Handles viewStrecken.Click
        Dim tItem As ListViewItem

        ' A click that selects nothing keeps the previous current section.
        If viewStrecken.SelectedItems.Count = 0 Then Exit Sub
        tItem = viewStrecken.SelectedItems(0)
        mAktStrecke = tItem.Tag
        ' The selection is kept locally for DoubleClick and is also passed to the collection.
        mStrecken.AktStrecke = mAktStrecke

    End Sub

    Private Sub viewStrecken_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles viewStrecken.ColumnClick
        Dim Spalte As Integer
        Dim ColName As String

        Spalte = e.Column
        ColName = viewStrecken.Columns(Spalte).Text
        ' The choice depends on header text, so clicking the Key column falls to Case Else and the
        ' view is not redrawn.
        Select Case ColName
            Case SP_AP : SortByAPEP()
            Case SP_EP : SortByEPAP()
            Case SP_DH : SortByDH()
            Case SP_WEG : SortByWeg()
            Case SP_NOK : SortByNOK()
            Case SP_CHECKED : SortByMarker()
            Case Else
                MsgBox("Sortierung wird für diese Spalte nicht unterstützt")
                Exit Sub
        End Select
        AktView()
    End Sub

    Private Sub viewStrecken_DoubleClick(sender As Object, e As EventArgs) Handles viewStrecken.DoubleClick
        Dim tfrm As frmViewLINIVStrecke

        ' Relies on mAktStrecke having been set by an earlier Click. The detail form opens modally
        ' and is disposed once it closes.
        If Not mAktStrecke Is Nothing Then
            tfrm = New frmViewLINIVStrecke()
            tfrm.Strecke = mAktStrecke
            tfrm.ShowDialog()
            tfrm.Dispose()
        Else
            MsgBox("Erst Strecke auswählen")
        End If
    End Sub

    Private Sub SortByLfdNr()
        Dim Obj As ClsLINIVStrecke
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            ' Integer index keys keep the collection's own order.
            mSortStr.Add(i, Obj)
        Next
    End Sub

    Private Sub SortByAPEP()
        Dim Obj As ClsLINIVStrecke
        Dim Key As String
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            ' The padded index at the end makes keys unique when AP/EP pairs repeat, and equal
            ' pairs stay in collection order. For example, AP "A1", EP "B2" at index 7 gives
            ' "A1_B2_00007".
            Key = Obj.AP & "_" & Obj.EP & "_" & Format2(i, "00000")
            mSortStr.Add(Key, Obj)
        Next
    End Sub

    Private Sub SortByEPAP()
        Dim Obj As ClsLINIVStrecke
        Dim Key As String
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            Key = Obj.EP & "_" & Obj.AP & "_" & Format2(i, "00000")
            mSortStr.Add(Key, Obj)
        Next
    End Sub

    Private Sub SortByWeg()
        Dim Obj As ClsLINIVStrecke
        Dim Key As String
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            ' WegKM times 1000 is padded so that text order follows numeric order; 1.234 becomes
            ' 1234, padded to five digits.
            Key = Format2(Obj.WegKM * 1000.0, "00000") & "_" & Format2(i, "00000")
            mSortStr.Add(Key, Obj)
        Next
    End Sub

    Private Sub SortByDH()
        Dim Obj As ClsLINIVStrecke
        Dim Key As String
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            ' Sorts by DHM rather than the DH text shown in the column. The absolute value ignores
            ' the sign, so -0.5 and 0.5 get the same leading part.
            Key = Format2(System.Math.Abs(Obj.DHM) * 1000.0, "00000000") & "_" & Format2(i, "00000")
            mSortStr.Add(Key, Obj)
        Next
    End Sub

    Private Sub SortByNOK()
        Dim Obj As ClsLINIVStrecke
        Dim Key As String
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            ' The factor 10000000 spreads small NOK values across the padded digits used for
            ' text ordering.
            Key = Format2(System.Math.Abs(Obj.VerbNOK) * 10000000.0, "00000000000000000000") & "_" & Format2(i, "00000")
            mSortStr.Add(Key, Obj)
        Next
    End Sub

    Private Sub SortByMarker()
        Dim Obj As ClsLINIVStrecke
        Dim Key As String
        Dim i As Integer

        mSortStr.Clear()
        For i = 0 To mStrecken.Count - 1
            Obj = mStrecken(i)
            ' "0" sorts before "1", so unmarked sections come first.
            If Obj.Marker Then
                Key = "1"
            Else
                Key = "0"
            End If
            Key = Key & "_" & Format2(i, "00000")
            mSortStr.Add(Key, Obj)
        Next
    End Sub


    Private Sub menSaveAs_Click(sender As Object, e As EventArgs) Handles menSaveAs.Click
        Dim err As clsErrCol
        Dim tStrecken As clsLINIVStrecken
        Dim tStrecke As ClsLINIVStrecke
        Dim i As Integer

        FileDiaSave.Filter = "Ausgabedateien (*.s)|*.s|Alle Dateien (*.*)|*.*"
        FileDiaSave.Title = "Ausgabedatei auswählen"
        If FileDiaSave.ShowDialog() <> DialogResult.OK Then Exit Sub
        If FileDiaSave.FileName = "" Then Exit Sub

        ' Only marked sections go into a new collection that gets the original's header, so the
        ' file holds just the selection.
        tStrecken = New clsLINIVStrecken
        mStrecken.CopyHeader(tStrecken)
        For i = 0 To mStrecken.Count - 1
            tStrecke = mStrecken(i)
            If tStrecke.Marker Then
                tStrecken.Add(tStrecke)
            End If
        Next
        ' When nothing is marked, no file is written and the user is told instead.
        If tStrecken.Count > 0 Then
            err = tStrecken.WriteSortedByOrdLiVerlaufToFile(FileDiaSave.FileName, "8", True)
            If Not err Is Nothing Then
                ShowErrCol(err)
            End If
        Else
            MessageBox.Show("Keine Strecken ausgewählt")
        End If
    End Sub

    ''' <summary>
    ''' Raises NivDaten with the given id and leaves it to the listener to act on it.
    ''' </summary>
    Private Sub TellToParent(ByVal id As Long)
        Dim RaiseEventArgs As New clsNivDatenEventArgs

        RaiseEventArgs.Id = id
        RaiseEvent NivDaten(Me, RaiseEventArgs)
    End Sub

    Private Sub menShowStreckenlage_Click(sender As Object, e As EventArgs) Handles menShowStreckenlage.Click
        ' Sends id 11 to the listener.
        TellToParent(11)
    End Sub

    Private Sub menSelectStrecken_Click(sender As Object, e As EventArgs) Handles menSelectStrecken.Click
        Dim tItem As ListViewItem
        Dim i As Integer
        Dim Strecke As ClsLINIVStrecke

        If viewStrecken.SelectedItems.Count <= 0 Then Exit Sub
        For i = 0 To viewStrecken.SelectedItems.Count - 1
            tItem = viewStrecken.SelectedItems(i)
            Strecke = tItem.Tag
            ' Flips each selected row's marker separately, so a mixed selection is inverted row by
            ' row.
            Strecke.Marker = Not Strecke.Marker
        Next
        ' Redraws in the current mSortStr order; a marker sort is not recomputed here.
        AktView()
    End Sub

    Private Sub menInversAuswahl_Click(sender As Object, e As EventArgs) Handles menInversAuswahl.Click
        mStrecken.InversMarker()
        AktView()
    End Sub

    Private Sub menAktView_Click(sender As Object, e As EventArgs) Handles menAktView.Click
        ' Resets to collection order before redrawing.
        AktAllView()
    End Sub

    Private Sub menDeleteAuswahl_Click(sender As Object, e As EventArgs) Handles menDeleteAuswahl.Click
        mStrecken.MarkerStrecken(False)
        AktView()
    End Sub

    Private Sub menChangeColor_Click(sender As Object, e As EventArgs) Handles menChangeColor.Click
        Dim Strecke As ClsLINIVStrecke
        Dim col As Color
        Dim i As Integer

        ' The dialog opens preset to red. Only marked sections get the chosen colour, and the list
        ' is not redrawn because colour is not shown in it.
        col = Color.Red
        ColorDia.Color = col
        If ColorDia.ShowDialog() <> DialogResult.OK Then Exit Sub
        col = ColorDia.Color
        For i = 0 To mStrecken.Count - 1
            Strecke = mStrecken(i)
            If Strecke.Marker Then
                Strecke.ColorDraw = col.ToArgb()
            End If
        Next
    End Sub

    Private Sub menMittleStrecken_Click(sender As Object, e As EventArgs) Handles menMittleStrecken.Click
        mStrecken.MittleStrecken
        ' Rebuilds the order from the collection instead of reusing mSortStr entries built before
        ' the averaging call.
        AktAllView()
    End Sub
End Class
