' Shows the points of the assigned Punkte collection as a details list with one row per point, and
' lets the user sort, mark and edit them. On Load, AktAllView fills mSortPunkte in collection
' order and PunkteToView rebuilds columns and rows from it. A column click runs one SortBy
' routine, which refills mSortPunkte with composite keys, and then redraws. Menu actions change
' Marker, ColorDraw or SymbolSize on the shared point objects and then redraw. Punkte,
' ShowWithVerb and ShowWithSonstiges must be set before the form loads, because Load already reads
' all three.
Option Explicit On

Imports PelroRix.modFB712EngTools
Imports PelroRix

Public Class frmViewLINIVPunkte
#Region "Modul-Level-Fields"

    Const SP_ANZSPALTEN As Int32 = 13
    ''' <summary>
    ''' Header texts double as column keys and as the values matched in viewPunkte_ColumnClick, so
    ''' renaming a header also changes which sort routine a click on it reaches.
    ''' </summary>
    Const SP_KEY As String = "Key"
    Const SP_LFDNR As String = "Lfd.Nr."

    Const SP_CHECKED As String = "Auswahl"
    Const SP_PKZ As String = "PKZ"
    Const SP_Y As String = "Rechtswert"
    Const SP_X As String = "Hochwert"
    Const SP_HOEHE As String = "Höhe"
    Const SP_SCHWERE As String = "Schwere"


    Const SP_VERB As String = "Verb"
    Const SP_AP As String = "AP"
    Const SP_VIEWCOL As String = "Symbolfarbe"
    Const SP_VIEWKN As String = "Knotenpunkt"
    Const SP_VIEWSYMBOLGREAT As String = "Symbolgröße"

    ''' <summary>
    ''' Widths in pixels; the Key column gets width 0, so it stays hidden while still holding the
    ''' item text (the row index) ahead of all subitems.
    ''' </summary>
    Const SPW_KEY As Int32 = 0
    Const SPW_LFDNR As Int32 = 70

    Const SPW_CHECKED As Int32 = 65
    Const SPW_PKZ As Int32 = 90
    Const SPW_Y As Int32 = 100
    Const SPW_X As Int32 = 90
    Const SPW_HOEHE As Int32 = 70
    Const SPW_SCHWERE As Int32 = 90
    Const SPW_VERB As Int32 = 70
    Const SPW_AP As Int32 = 70
    Const SPW_VIEWCOL As Int32 = 70
    Const SPW_VIEWKN As Int32 = 70
    Const SPW_VIEWSYMBOLGREAT As Int32 = 70

    ''' <summary>
    ''' 715 is the sum of the widths from Key through AP with Verb included
    ''' (0+70+65+90+100+90+70+90+70+70); the remaining width is divided by 3, the same count as
    ''' SP_ANZREST and as the optional extra columns.
    ''' </summary>
    Const SP_MINWIDTH As Int32 = 715

    Const SP_ANZREST As Int32 = 3

    ''' <summary>
    ''' Raised only by TellToParent, carrying an Id in clsNivDatenEventArgs.
    ''' </summary>
    Public Event NivDaten As NivDatenEventHandler

    ''' <summary>
    ''' Source collection; it must be assigned through Punkte before Load, since SortByLfdNr reads
    ''' its Count and GetByIndex there.
    ''' </summary>
    Private mPunkte As clsLINIVPunktdaten
    ''' <summary>
    ''' Point of the last clicked row; it stays set when a later click selects nothing, and
    ''' DoubleClick opens it.
    ''' </summary>
    Private mAktPunkt As clsLINIVPunkt = Nothing
    ''' <summary>
    ''' Display order: every SortBy routine clears it before refilling; SortByLfdNr uses integer
    ''' keys and the others use string keys, and a SortedList cannot compare the two kinds, so
    ''' skipping Clear would throw.
    ''' </summary>
    Private mSortPunkte As New SortedList

    ''' <summary>
    ''' Both flags are read each time PunkteToView builds columns and rows; ShowWithSonstiges also
    ''' decides at Load which extra menu entries appear.
    ''' </summary>
    Private mShowWithVerb As Boolean = True
    Private mShowWithSonstiges As Boolean = False

#End Region '---------------------------------------------------------------------------------------

#Region "Eigenschaften"
    Public Property Punkte As clsLINIVPunktdaten
        Get
            Return mPunkte
        End Get
        Set(value As clsLINIVPunktdaten)
            mPunkte = value
        End Set
    End Property

    Property ShowWithVerb As Boolean
        Set(value As Boolean)
            mShowWithVerb = value
        End Set
        Get
            Return mShowWithVerb
        End Get
    End Property

    Property ShowWithSonstiges As Boolean
        Set(value As Boolean)
            mShowWithSonstiges = value
        End Set
        Get
            Return mShowWithSonstiges
        End Get
    End Property

#End Region '---------------------------------------------------------------------------------------

#Region "Punkte-View"

    ''' <summary>
    ''' Rebuilds the whole list in the order of rPunkte: columns first, depending on the two flags,
    ''' then one row per entry, and finally the row count in the status strip.
    ''' </summary>
    Private Sub PunkteToView(ByVal rPunkte As SortedList)
        Dim lPunkt As clsLINIVPunkt
        Dim i As Long
        Dim tItem As ListViewItem
        Dim anzPunkte As Integer

        With rPunkte
            ' The leftover width per part, e.g. a client width of 1000 gives (1000-715)/3 = 95.
            Dim rest As Int32 = CInt((viewPunkte.ClientSize.Width - SP_MINWIDTH) / 3)
            Dim tStr As String

            ' Clear also removes the columns, so they have to be added again on every call;
            ' without it each redraw would add a second set.
            viewPunkte.Clear()
            viewPunkte.View = View.Details
            viewPunkte.GridLines = True
            viewPunkte.AllowColumnReorder = False
            viewPunkte.FullRowSelect = True
            viewPunkte.Columns.Add(SP_KEY, SP_KEY, SPW_KEY, HorizontalAlignment.Left, -1)
            viewPunkte.Columns.Add(SP_LFDNR, SP_LFDNR, SPW_LFDNR, HorizontalAlignment.Right, -1)
            viewPunkte.Columns.Add(SP_CHECKED, SP_CHECKED, SPW_CHECKED, HorizontalAlignment.Center, -1)
            viewPunkte.Columns.Add(SP_PKZ, SP_PKZ, SPW_PKZ, HorizontalAlignment.Left, -1)
            viewPunkte.Columns.Add(SP_Y, SP_Y, SPW_Y, HorizontalAlignment.Left, -1)
            viewPunkte.Columns.Add(SP_X, SP_X, SPW_X, HorizontalAlignment.Left, -1)
            viewPunkte.Columns.Add(SP_HOEHE, SP_HOEHE, SPW_HOEHE, HorizontalAlignment.Left, -1)
            viewPunkte.Columns.Add(SP_SCHWERE, SP_SCHWERE, SPW_SCHWERE, HorizontalAlignment.Left, -1)
            If mShowWithVerb Then
                viewPunkte.Columns.Add(SP_VERB, SP_VERB, SPW_VERB, HorizontalAlignment.Left, -1)
            End If
            viewPunkte.Columns.Add(SP_AP, SP_AP, SPW_AP, HorizontalAlignment.Left, -1)

            If mShowWithSonstiges Then
                viewPunkte.Columns.Add(SP_VIEWCOL, SP_VIEWCOL, SPW_VIEWCOL, HorizontalAlignment.Left, -1)
                viewPunkte.Columns.Add(SP_VIEWKN, SP_VIEWKN, SPW_VIEWKN, HorizontalAlignment.Left, -1)
                viewPunkte.Columns.Add(SP_VIEWSYMBOLGREAT, SP_VIEWSYMBOLGREAT, SPW_VIEWSYMBOLGREAT, HorizontalAlignment.Left, -1)
            End If


            ' The item text is the hidden Key, the Lfd.Nr. is the position in the current order
            ' plus one, and the Auswahl cell shows "X" for marked points; PunktToViewItem then
            ' appends the remaining cells.
            If .Count > 0 Then
                For i = 0 To .Count - 1
                    lPunkt = .GetByIndex(i)

                    tItem = New ListViewItem(i.ToString)
                    ' Needed so that the back color set on the Symbolfarbe subitem in
                    ' PunktToViewItem is actually drawn instead of the row style.
                    tItem.UseItemStyleForSubItems = False
                    ' The Tag holds the point object itself; Click and menSelectPunkte read it
                    ' back, so changes made through a row affect the same object that mPunkte
                    ' holds.
                    tItem.Tag = lPunkt
                    tItem.SubItems.Add(Format2(i + 1, "#####0"))
                    If lPunkt.Marker Then tStr = "X" Else tStr = ""
                    tItem.SubItems.Add(tStr)
                    PunktToViewItem(lPunkt, tItem)
                    viewPunkte.Items.Add(tItem)
                    anzPunkte += 1
                Next
            End If
            statAnzPunkte.Text = anzPunkte.ToString & " Punkte"
        End With

    End Sub

    ''' <summary>
    ''' Appends cells in exactly the column order that PunkteToView creates after Auswahl; the Verb
    ''' and extra cells are added under the same flags as their columns, so changing one side
    ''' without the other shifts values under the wrong headers.
    ''' </summary>
    Private Sub PunktToViewItem(ByVal pi As clsLINIVPunkt, ByVal Item As ListViewItem)
        Dim tStr As String

        Item.SubItems.Add(pi.PKZ)
        Item.SubItems.Add(pi.YStr)
        Item.SubItems.Add(pi.XStr)

        tStr = ""
        ' An empty Hoehe leaves the cell blank, and any exception while reading Hoehe or HM is
        ' swallowed, so one bad point does not stop the whole list from being built.
        Try
            If pi.Hoehe <> "" Then
                tStr = pi.HM
            End If
        Catch

        End Try
        Item.SubItems.Add(tStr)

        tStr = ""
        ' Same handling as for the height: empty or failing Schwere gives a blank cell.
        Try
            If pi.Schwere <> "" Then
                tStr = pi.SchwereMilliGal
            End If
        Catch

        End Try
        Item.SubItems.Add(tStr)

        If mShowWithVerb Then Item.SubItems.Add(Format2(pi.VerbTemp, "##0.0000"))

        Item.SubItems.Add(pi.AP)

        If mShowWithSonstiges Then
            ' A cell of three spaces acts as a colour swatch; ColorDraw is read as an ARGB
            ' integer.
            Item.SubItems.Add("   ").BackColor = Color.FromArgb(CInt(pi.ColorDraw))

            ' Shown as "j" or "n" for IsAbschnittsende.
            If pi.IsAbschnittsende Then tStr = "j" Else tStr = "n"
            Item.SubItems.Add(tStr)
            Item.SubItems.Add(pi.SymbolSize.ToString)
        End If


    End Sub

#End Region '---------------------------------------------------------------------------------------

#Region "Forms-Events"

    ''' <summary>
    ''' The four extra menu entries are only switched on here and are never hidden by this form; the
    ''' first display uses the collection's own order.
    ''' </summary>
    Private Sub frmViewLINIVPunkte_Load(sender As Object, e As EventArgs) Handles Me.Load
        If mShowWithSonstiges Then
            menSetSymbolfarbe.Visible = True
            menChgSymbolSize.Visible = True
            menLoadInfos.Visible = True
            menSaveInfos.Visible = True
        End If

        AktAllView()
    End Sub

    ''' <summary>
    ''' Stretches the list down to the top of the status strip whenever the form is resized.
    ''' </summary>
    Private Sub frmViewLINIVPunkte_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        viewPunkte.Height = StatusStrip1.Top
        ChangeWidthColumns()
    End Sub

#End Region '---------------------------------------------------------------------------------------

#Region "View-Events"

    ''' <summary>
    ''' The first selected row becomes the current point, both here and in mPunkte.AktPunkt; with
    ''' nothing selected the previous current point stays.
    ''' </summary>
    Private Sub viewPunkte_Click(sender As Object, e As EventArgs) Handles viewPunkte.Click
        Dim tItem As ListViewItem
        If viewPunkte.SelectedItems.Count = 0 Then Exit Sub
        tItem = viewPunkte.SelectedItems(0)

        mAktPunkt = tItem.Tag
        mPunkte.AktPunkt = mAktPunkt
    End Sub

    ''' <summary>
    ''' Dispatches on header text rather than column index, because the positions of AP and the
    ''' extra columns shift when Verb or the extra columns are hidden; Key and Lfd.Nr. fall through
    ''' to the message and no redraw.
    ''' </summary>
    Private Sub viewPunkte_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles viewPunkte.ColumnClick
        Dim colNr As Int32
        Dim colText As String

        colNr = e.Column
        colText = viewPunkte.Columns.Item(colNr).Text
        Select Case colText
            Case SP_PKZ
                SortByPKZ()
            Case SP_Y
                SortByY()
            Case SP_X
                SortByX()
            Case SP_HOEHE
                SortByHoehe()
            Case SP_SCHWERE
                SortBySchwere()
            Case SP_VERB
                SortByVerb()
            Case SP_AP
                SortByAP()
            Case SP_CHECKED
                SortByMarker()
            Case SP_VIEWCOL
                SortByColor()
            Case SP_VIEWKN
                SortByAbschnittsende()
            Case SP_VIEWSYMBOLGREAT
                SortBySymbolSize()

            Case Else
                MsgBox("Sortierung wird für diese Spalte nicht unterstützt")
                Exit Sub
        End Select
        PunkteToView(mSortPunkte)
    End Sub

    ''' <summary>
    ''' Relies on mAktPunkt set by the preceding Click; the detail dialog is modal and is disposed
    ''' once it closes.
    ''' </summary>
    Private Sub viewPunkte_DoubleClick(sender As Object, e As EventArgs) Handles viewPunkte.DoubleClick
        If mAktPunkt IsNot Nothing Then
            Dim frm As New frmViewLINIVPunkt
            frm.PunktInfo = mAktPunkt
            frm.ShowDialog()
            frm.Dispose()
        Else
            MsgBox("Erst Punkt auswählen")
        End If
    End Sub


#End Region '---------------------------------------------------------------------------------------

#Region "Sortier-Routinen"

    ''' <summary>
    ''' Integer key i restores the collection's own order; this is the order AktAllView returns to.
    ''' </summary>
    Private Sub SortByLfdNr()
        Dim i As Int32
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                mSortPunkte.Add(i, tPoint)
            Next
        End With

    End Sub

    ''' <summary>
    ''' Key pattern shared by all string sorts: value, "_", then the five-digit collection index;
    ''' the suffix keeps keys unique for equal values, which SortedList.Add would otherwise reject,
    ''' and keeps collection order among equals.
    ''' </summary>
    Private Sub SortByColor()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = tPoint.ColorDraw & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With

    End Sub

    Private Sub SortByPKZ()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = tPoint.PKZ & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With

    End Sub
    ''' <summary>
    ''' The height in units of 1/1000 is zero-padded to 8 digits so that text order follows size,
    ''' e.g. HM 123.456 gives "00123456_00003" for index 3; points with no height get "0000000".
    ''' </summary>
    Private Sub SortByHoehe()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = "0000000"
                Try
                    If tPoint.Hoehe <> "" Then tKey = Format2(tPoint.HM * 1000, "00000000")
                Catch
                End Try
                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sorts by magnitude with the sign dropped, e.g. VerbTemp -0.0123 gives 123000 and the key
    ''' "0000123000_00002"; because the Add sits inside the Try, a point whose key fails is left out
    ''' of the list, and the shown count drops.
    ''' </summary>
    Private Sub SortByVerb()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                Try
                    tKey = Format2(Math.Abs(tPoint.VerbTemp) * 10000000, "0000000000")
                    tKey = tKey & "_" & Format2(i, "00000")
                    mSortPunkte.Add(tKey, tPoint)
                Catch

                End Try
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same scheme as the height with 11 digits, e.g. YM 3456789.123 gives "03456789123" before the
    ''' index suffix.
    ''' </summary>
    Private Sub SortByY()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = "0000000"
                Try
                    If tPoint.YStr <> "" Then tKey = Format2(tPoint.YM * 1000, "00000000000")
                Catch
                End Try
                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Like SortByY but padded to 10 digits.
    ''' </summary>
    Private Sub SortByX()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = "0000000"
                Try
                    If tPoint.XStr <> "" Then tKey = Format2(tPoint.XM * 1000, "0000000000")
                Catch
                End Try
                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Gravity in milligal times 1000, padded to 9 digits; points with an empty or unreadable
    ''' Schwere get "0000000".
    ''' </summary>
    Private Sub SortBySchwere()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = "0000000"
                Try
                    If tPoint.Schwere <> "" Then tKey = Format2(tPoint.SchwereMilliGal * 1000, "000000000")
                Catch
                End Try
                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub
    Private Sub SortByAP()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                tKey = tPoint.AP & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Marked points get the smaller prefix, so they come first in their original order.
    ''' </summary>
    Private Sub SortByMarker()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                If tPoint.Marker Then
                    tKey = "0"     '-- nur Präfix für Sortierung (1 vor 0) 
                Else
                    tKey = "1"     '-- nur Präfix für Sortierung (1 vor 0) 
                End If

                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Points with IsAbschnittsende set come first.
    ''' </summary>
    Private Sub SortByAbschnittsende()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                If tPoint.IsAbschnittsende Then
                    tKey = "0"     '-- nur Präfix für Sortierung (1 vor 0) 
                Else
                    tKey = "1"     '-- nur Präfix für Sortierung (1 vor 0) 
                End If

                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Every nonzero size gets the same prefix, so those points come first in collection order,
    ''' followed by all points of size 0.
    ''' </summary>
    Private Sub SortBySymbolSize()
        Dim i As Int32
        Dim tKey As String
        Dim tPoint As clsLINIVPunkt

        mSortPunkte.Clear()

        With mPunkte
            For i = 0 To .Count - 1
                tPoint = .GetByIndex(i)

                If tPoint.SymbolSize = 0 Then
                    tKey = "1"     '-- nur Präfix für Sortierung (1 vor 0) 
                Else
                    tKey = "0"     '-- nur Präfix für Sortierung (1 vor 0) 
                End If

                tKey = tKey & "_" & Format2(i, "00000")
                mSortPunkte.Add(tKey, tPoint)
            Next
        End With
    End Sub

    Private Sub ChangeWidthColumns()
        If viewPunkte.Columns.Count > 0 Then
            Dim rest As Int32 = CInt((viewPunkte.Width - SP_MINWIDTH) / 3)
        End If
    End Sub

#End Region '--------------------------------------------------------------------------------------------------------------

#Region "Kommunikation mit übergeordneter Ebene (MDI-Parent) als Aufrufer"

    Private Sub menShowPunktlage_Click(sender As Object, e As EventArgs) Handles menShowPunktlage.Click
        TellToParent(5)
    End Sub
    ''' <summary>
    ''' Sends the Id to whoever handles NivDaten; what an Id such as 5 from menShowPunktlage_Click
    ''' triggers is decided by that handler.
    ''' </summary>
    Private Sub TellToParent(ByVal id As Int64)
        Dim args As New clsNivDatenEventArgs

        args.Id = id
        RaiseEvent NivDaten(Me, args)
    End Sub

#End Region '--------------------------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Writes the collection through SaveFileAs; a returned error collection is shown, and Nothing
    ''' counts as success.
    ''' </summary>
    Private Sub menSaveAs_Click(sender As Object, e As EventArgs) Handles menSaveAs.Click
        Dim errCol As clsErrCol

        FileDiaSave.Filter = "Ausgabedateien (*.p)|*.p|Alle Dateien (*.*)|*.*"
        FileDiaSave.Title = "Ausgabedatei auswählen"

        If FileDiaSave.ShowDialog() = DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then
                errCol = mPunkte.SaveFileAs(FileDiaSave.FileName, True)

                If errCol IsNot Nothing Then ShowErrCol(errCol)
            End If
        End If

    End Sub

    ''' <summary>
    ''' mSortPunkte holds the same point objects, so AktView shows the flipped marks without sorting
    ''' again.
    ''' </summary>
    Private Sub AuswahlUmkehrenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AuswahlUmkehrenToolStripMenuItem.Click
        mPunkte.InversMarker()
        AktView()
    End Sub

    ''' <summary>
    ''' Returns to collection order and redraws; used at Load, on refresh and after colour, size or
    ''' info changes.
    ''' </summary>
    Private Sub AktAllView()
        SortByLfdNr()
        AktView()
    End Sub

    ''' <summary>
    ''' Keeps the current order; keys were built from the values at sort time, so after a change to
    ''' the sorted field the rows keep their old positions until the next sort.
    ''' </summary>
    Private Sub AktView()
        PunkteToView(mSortPunkte)
    End Sub


    Private Sub AnsichtAktualisierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnsichtAktualisierenToolStripMenuItem.Click
        AktAllView()
    End Sub

    Private Sub AuswahlAufhebenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AuswahlAufhebenToolStripMenuItem.Click
        mPunkte.MarkerPunkte(False)
        AktView()
    End Sub

    ''' <summary>
    ''' Points closer than 0.01 m count as identical in position; a Nothing result means none were
    ''' found.
    ''' </summary>
    Private Sub menCheckDoppelt_Click(sender As Object, e As EventArgs) Handles menCheckDoppelt.Click
        Dim errCol As clsErrCol
        Dim parAbs As Double = 0.01

        errCol = mPunkte.CheckLageDoppelt(parAbs)
        If errCol IsNot Nothing Then
            ShowErrCol(errCol)
        Else
            MsgBox("Keine Lageidentitäten (Punktabstand < " & parAbs & "m) festgestellt")
        End If
    End Sub

    Private Sub menAuswahlListe_Click(sender As Object, e As EventArgs) Handles menAuswahlListe.Click
        '---- Punktliste einlesen und Marker entspr. der internen Punktliste setzen ----------------------------------

        Dim punkteListe As clsPunktliste
        Dim errCol As clsErrCol = Nothing

        FileDiaOpen.Filter = "Punktlisten (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
        FileDiaOpen.Title = "Punktliste auswählen"

        If FileDiaOpen.ShowDialog() = DialogResult.OK Then
            If FileDiaOpen.FileName <> "" Then

                punkteListe = New clsPunktliste
                ' A negative result from ReadFromFile counts as a read failure; otherwise the
                ' markers are set from the list, and the view is redrawn unless the result carries
                ' ErrCode -1, while any returned errors are still shown at the end.
                If punkteListe.ReadFromFile(FileDiaOpen.FileName) < 0 Then
                    errCol = New clsErrCol("Fehler beim Lesen der Punktliste")
                Else
                    errCol = mPunkte.MarkerPunkteByListe(punkteListe, True)
                    If errCol Is Nothing OrElse errCol.ErrCode <> -1 Then AktView()
                End If
            End If
        End If

        If errCol IsNot Nothing Then ShowErrCol(errCol)
    End Sub


    ''' <summary>
    ''' Flips Marker on each selected row rather than setting it, so a mixed selection ends up mixed
    ''' the other way round.
    ''' </summary>
    Private Sub menSelectPunkte_Click(sender As Object, e As EventArgs) Handles menSelectPunkte.Click
        If viewPunkte.SelectedItems.Count > 0 Then
            Dim i As Int32
            Dim tItem As ListViewItem
            Dim lPunkt As clsLINIVPunkt

            For i = 0 To viewPunkte.SelectedItems.Count - 1
                tItem = viewPunkte.SelectedItems.Item(i)
                lPunkt = tItem.Tag
                lPunkt.Marker = Not lPunkt.Marker
            Next
            AktView()
        End If
    End Sub

    ''' <summary>
    ''' The dialog starts on black; the chosen ARGB value goes only to marked points, and the redraw
    ''' returns to collection order.
    ''' </summary>
    Private Sub menSetSymbolfarbe_Click(sender As Object, e As EventArgs) Handles menSetSymbolfarbe.Click
        ColorDia.Color = Color.Black
        If ColorDia.ShowDialog() = DialogResult.OK Then
            Dim i As Int32

            With mPunkte
                Dim lPunkt As clsLINIVPunkt

                For i = 0 To .Count - 1
                    lPunkt = .GetByIndex(i)
                    If lPunkt.Marker Then
                        lPunkt.ColorDraw = ColorDia.Color.ToArgb
                    End If
                Next
            End With
            AktAllView()
        End If
    End Sub

    ''' <summary>
    ''' Toggles marked points between size 0 and 1; any other nonzero size also becomes 0.
    ''' </summary>
    Private Sub menChgSymbolSize_Click(sender As Object, e As EventArgs) Handles menChgSymbolSize.Click
        Dim i As Int32
        With mPunkte
            Dim lPunkt As clsLINIVPunkt

            For i = 0 To .Count - 1
                lPunkt = .GetByIndex(i)
                If lPunkt.Marker Then
                    If lPunkt.SymbolSize = 0 Then
                        lPunkt.SymbolSize = 1
                    Else
                        lPunkt.SymbolSize = 0
                    End If
                End If
            Next
        End With
        AktAllView()
    End Sub

    ''' <summary>
    ''' Writes the extra point information through SaveInfosToFile; errors are shown, and Nothing
    ''' counts as success.
    ''' </summary>
    Private Sub menSaveInfos_Click(sender As Object, e As EventArgs) Handles menSaveInfos.Click
        Dim errCol As clsErrCol

        FileDiaSave.Filter = "Zusatzinformationen (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
        FileDiaSave.Title = "Ausgabedatei auswählen"

        If FileDiaSave.ShowDialog() = DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then

                errCol = mPunkte.SaveInfosToFile(FileDiaSave.FileName)

                If errCol IsNot Nothing Then ShowErrCol(errCol)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The view is redrawn in collection order even when ReadInfosFromFile reports errors.
    ''' </summary>
    Private Sub menLoadInfos_Click(sender As Object, e As EventArgs) Handles menLoadInfos.Click
        Dim errCol As clsErrCol

        FileDiaOpen.Filter = "Zusatzinformationen (*.txt)|*.txt*|Alle Dateien (*.*)|*.*"
        FileDiaOpen.FileName = "Zusatzinfos.txt"
        FileDiaOpen.Title = "Datei mit Zusatzinformationen  auswählen"

        If FileDiaOpen.ShowDialog() = DialogResult.OK Then
            If FileDiaOpen.FileName <> "" Then

                errCol = mPunkte.ReadInfosFromFile(FileDiaOpen.FileName)
                If errCol IsNot Nothing Then ShowErrCol(errCol)

                AktAllView()
            End If
        End If


    End Sub
End Class
