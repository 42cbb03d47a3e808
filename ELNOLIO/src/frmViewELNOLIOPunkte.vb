' Displays the points of a ClsELNOLIODoc project in a details ListView and lets the user sort,
' inspect and select them. AktPrj and IsSP must be set before the form loads, because Load calls
' UpdateView. UpdateView picks SPunkte or NPunkte into mPunkte, and PunkteToView rebuilds the
' columns and rows from it. The columns shown depend on the IsSchwere and WithKoeff flags, and
' PunktToViewItem adds subitems in matching order. Header clicks display a sorted copy without
' altering mPunkte, and row clicks, double-clicks and the menu pass the chosen point on to the
' collection, a detail dialog or the ELNOLIO event.
Imports System.Windows.Forms
Imports PelroRix

Public Class frmViewELNOLIOPunkte
    ''' <summary>
    ''' These header texts also act as sort keys: viewPunkte_ColumnClick matches the clicked
    ''' header's text against these constants, so changing a text changes which sort runs.
    ''' </summary>
    Const SP_PKZ As String = "PKZ"
    Const SP_Y As String = "Rechtswert"
    Const SP_X As String = "Hochwert"
    Const SP_KEY As String = "Key"
    Const SP_HOEHE As String = "Höhe"
    Const SP_SCHWERE As String = "Schwere"
    Const SP_ANO As String = "Schwereanomalie"
    Const SP_NSCHWERE As String = "Normalschwere"
    Const SP_KOEFF As String = "Koeffizient"

    Public Event ELNOLIO As ELNOLIOEventHandler

    Private mAktPrj As ClsELNOLIODoc
    Private mIsSP As Boolean
    ''' <summary>
    ''' Holds the collection chosen by the last UpdateView; every sort reads from it, not from
    ''' whatever copy is currently displayed.
    ''' </summary>
    Private mPunkte As clsELNOLIOPunkte

    Public Property IsSP() As Boolean
        Get
            Return mIsSP
        End Get
        Set(ByVal Value As Boolean)
            mIsSP = Value
        End Set
    End Property
    Public Property AktPrj() As ClsELNOLIODoc
        Get
            Return mAktPrj
        End Get
        Set(ByVal Value As ClsELNOLIODoc)
            mAktPrj = Value
        End Set
    End Property

    Private Sub PunkteToView(ByVal rPunkte As clsELNOLIOPunkte)
        With rPunkte
            Dim mWidth As Integer
            ' The count matches the columns added below: no flags gives 5, IsSchwere only gives 7,
            ' WithKoeff only gives 5 (PKZ, Y, X, anomaly, Koeff), and both give 6.
            Dim anzSpalten As Integer = 5
            If .IsSchwere Or .WithKoeff Then anzSpalten = anzSpalten + 1
            If .IsSchwere Then anzSpalten = anzSpalten + 1
            If .WithKoeff Then anzSpalten = anzSpalten - 1

            Dim pi As ClsELNOLIOPunkt
            Dim i As Long
            Dim cnt As Integer
            Dim lvItem As ListViewItem
            ' Clear drops columns as well as items, so every call rebuilds the whole view.
            viewPunkte.Clear()
            viewPunkte.View = View.Details
            ' The division yields a Double, which is converted to Integer on assignment, e.g.
            ' width 700 over 7 columns gives 100 per column.
            mWidth = viewPunkte.Width / anzSpalten

            viewPunkte.GridLines = True
            viewPunkte.AllowColumnReorder = True
            viewPunkte.FullRowSelect = True
            viewPunkte.Columns.Add(SP_PKZ, mWidth, HorizontalAlignment.Left)
            viewPunkte.Columns.Add(SP_Y, mWidth, HorizontalAlignment.Left)
            viewPunkte.Columns.Add(SP_X, mWidth, HorizontalAlignment.Left)
            If Not .WithKoeff Then
                viewPunkte.Columns.Add(SP_HOEHE, mWidth, HorizontalAlignment.Left)
                viewPunkte.Columns.Add(SP_NSCHWERE, mWidth, HorizontalAlignment.Left)
            End If
            If .IsSchwere Then
                viewPunkte.Columns.Add(SP_SCHWERE, mWidth, HorizontalAlignment.Left)
            End If
            If .IsSchwere Or .WithKoeff Then
                viewPunkte.Columns.Add(SP_ANO, mWidth, HorizontalAlignment.Left)
            End If
            If .WithKoeff Then
                viewPunkte.Columns.Add(SP_KOEFF, mWidth, HorizontalAlignment.Left)
            End If

            If .Count > 0 Then
                For i = 0 To .Count - 1
                    pi = .GetByIndex(i)
                    ' Tag keeps the point object so the click handlers can recover it whatever the
                    ' row order after sorting.
                    lvItem = New ListViewItem(pi.PKZ)
                    lvItem.Tag = pi
                    PunktToViewItem(pi, lvItem, .IsSchwere, .WithKoeff)
                    viewPunkte.Items.Add(lvItem)
                    cnt = cnt + 1
                Next i
            End If

            ' cnt ends equal to .Count, or 0 when the collection is empty.
            txtAnzPunkte.Text = cnt.ToString
            ' The coefficient boxes are filled even when grpKoeff is hidden because WithKoeff is
            ' False.
            txtKoeff1.Text = .Koeff1
            txtKoeff2.Text = .Koeff2
            txtKoeff3.Text = .Koeff3
            grpKoeff.Visible = .WithKoeff
        End With
    End Sub
    ''' <summary>
    ''' Subitems must be added in exactly the column order PunkteToView builds, or values end up
    ''' under the wrong headers.
    ''' </summary>
    Private Sub PunktToViewItem(ByVal pi As ClsELNOLIOPunkt, ByVal Item As ListViewItem, ByVal IsSchwere As Boolean, ByVal IsWithKoeff As Boolean)
        Item.SubItems.Add(pi.YStr)
        Item.SubItems.Add(pi.XStr)
        If Not IsWithKoeff Then
            Item.SubItems.Add(pi.Hoehe)
            Item.SubItems.Add(Format2(pi.NormalSchwere, STRFORMAT_NORMALSCHWERE))
        End If
        If IsSchwere Then Item.SubItems.Add(pi.SchwereMilliGal)
        If IsSchwere Or IsWithKoeff Then Item.SubItems.Add(Format2(pi.Ano, STRFORMAT_SCHWEREANOMALIE))
        If IsWithKoeff Then Item.SubItems.Add(pi.Koeff)
    End Sub

    Private Sub frmViewELNOLIOPunkte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateView()
    End Sub
    Public Sub UpdateView()
        If mIsSP Then
            ' mAktPrj must already be assigned here, otherwise the property access throws.
            mPunkte = mAktPrj.SPunkte
        Else
            mPunkte = mAktPrj.NPunkte
        End If
        PunkteToView(mPunkte)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list fills the area left of panInfo at panInfo's height, then the columns are spread
    ''' evenly again.
    ''' </summary>
    Private Sub frmViewELNOLIOPunkte_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        viewPunkte.Left = 0
        viewPunkte.Top = 0
        viewPunkte.Height = panInfo.Height
        viewPunkte.Width = panInfo.Left
        ChangeWidthColumns()
    End Sub

    Private Sub ChangeWidthColumns()
        Dim cntColumns As Integer = viewPunkte.Columns.Count
        If cntColumns > 0 Then
            ' Any widths the user dragged are reset, e.g. 600 pixels over 6 columns gives 100
            ' each.
            Dim mWidth As Integer = viewPunkte.Width / cntColumns
            Dim i As Integer
            For i = 0 To cntColumns - 1
                viewPunkte.Columns(i).Width = mWidth
            Next i
        End If
    End Sub

    ''' <summary>
    ''' A sort fills aList from mPunkte, copies the flags and coefficients into a fresh collection
    ''' holding the sorted points, and displays that. mPunkte itself is never reordered, so every
    ''' sort starts from the original order.
    ''' </summary>
    Private Sub viewPunkte_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles viewPunkte.ColumnClick
        Dim aList As New ArrayList
        Dim mColName As String
        Dim refPunkte As clsELNOLIOPunkte = mPunkte
        Dim i As Integer
        Dim pi As ClsELNOLIOPunkt
        i = e.Column()
        mColName = viewPunkte.Columns(i).Text

        Select Case mColName
            ' PKZ leaves aList empty, so the original order of mPunkte is shown again.
            Case SP_PKZ

            Case SP_HOEHE
                Call SortHoehe(aList)
            Case SP_SCHWERE
                Call SortSchwere(aList)
            Case SP_NSCHWERE
                Call SortNSchwere(aList)
            Case SP_ANO
                Call SortAno(aList)
            Case SP_Y
                Call SortY(aList)
            Case SP_X
                Call SortX(aList)
            ' Koeff and any other header show a message and leave the view unchanged.
            Case Else
                MsgBox("Sortierung wird für diese Spalte nicht unterstützt")
                Exit Sub
        End Select

        ' With an empty list (PKZ, or no points) refPunkte still refers to mPunkte.
        If aList.Count > 0 Then
            refPunkte = New clsELNOLIOPunkte
            refPunkte.IsSchwere = mPunkte.IsSchwere
            refPunkte.WithKoeff = mPunkte.WithKoeff
            refPunkte.Koeff1 = mPunkte.Koeff1
            refPunkte.Koeff2 = mPunkte.Koeff2
            refPunkte.Koeff3 = mPunkte.Koeff3
            For i = 0 To aList.Count - 1
                pi = aList(i)
                ' The keys are the positions 0 to n-1, so the new collection's order follows the
                ' sorted list.
                refPunkte.Add(i, pi)
            Next i
        End If
        Call PunkteToView(refPunkte)
    End Sub
    ''' <summary>
    ''' Insertion sort, ascending by HM: each point goes before the first entry with a strictly
    ''' greater value, so equal values keep their source order. For values 5, 3, 5 the list grows
    ''' [5], then [3, 5], then [3, 5, 5]. Cost grows with the square of the point count.
    ''' </summary>
    Private Sub SortHoehe(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim k As Integer
        Dim sHoehe As Double
        Dim pi As ClsELNOLIOPunkt
        Dim mInsert As Boolean
        For i = 0 To mPunkte.Count - 1
            pi = mPunkte.GetByIndex(i)
            sHoehe = pi.HM
            mInsert = False
            For k = 0 To pListe.Count - 1
                If CType(pListe(k), ClsELNOLIOPunkt).HM > sHoehe Then
                    pListe.Insert(k, pi)
                    mInsert = True
                    Exit For
                End If
            Next k
            If Not mInsert Then
                pListe.Add(pi)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Same insertion sort as SortHoehe, keyed on YM.
    ''' </summary>
    Private Sub SortY(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim k As Integer
        Dim sY As Double
        Dim pi As ClsELNOLIOPunkt
        Dim mInsert As Boolean
        For i = 0 To mPunkte.Count - 1
            pi = mPunkte.GetByIndex(i)
            sY = pi.YM
            mInsert = False
            For k = 0 To pListe.Count - 1
                If CType(pListe(k), ClsELNOLIOPunkt).YM > sY Then
                    pListe.Insert(k, pi)
                    mInsert = True
                    Exit For
                End If
            Next k
            If Not mInsert Then
                pListe.Add(pi)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Same insertion sort as SortHoehe, keyed on XM.
    ''' </summary>
    Private Sub SortX(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim k As Integer
        Dim sX As Double
        Dim pi As ClsELNOLIOPunkt
        Dim mInsert As Boolean
        For i = 0 To mPunkte.Count - 1
            pi = mPunkte.GetByIndex(i)
            sX = pi.XM
            mInsert = False
            For k = 0 To pListe.Count - 1
                If CType(pListe(k), ClsELNOLIOPunkt).XM > sX Then
                    pListe.Insert(k, pi)
                    mInsert = True
                    Exit For
                End If
            Next k
            If Not mInsert Then
                pListe.Add(pi)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Same insertion sort, keyed on SchwereMilliGal, the value shown in the Schwere column.
    ''' </summary>
    Private Sub SortSchwere(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim k As Integer
        Dim sSchwere As Double
        Dim pi As ClsELNOLIOPunkt
        Dim mInsert As Boolean
        For i = 0 To mPunkte.Count - 1
            pi = mPunkte.GetByIndex(i)
            sSchwere = pi.SchwereMilliGal
            mInsert = False
            For k = 0 To pListe.Count - 1
                If CType(pListe(k), ClsELNOLIOPunkt).SchwereMilliGal > sSchwere Then
                    pListe.Insert(k, pi)
                    mInsert = True
                    Exit For
                End If
            Next k
            If Not mInsert Then
                pListe.Add(pi)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Same insertion sort, keyed on NormalSchwere.
    ''' </summary>
    Private Sub SortNSchwere(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim k As Integer
        Dim sSchwere As Double
        Dim pi As ClsELNOLIOPunkt
        Dim mInsert As Boolean
        For i = 0 To mPunkte.Count - 1
            pi = mPunkte.GetByIndex(i)
            sSchwere = pi.NormalSchwere
            mInsert = False
            For k = 0 To pListe.Count - 1
                If CType(pListe(k), ClsELNOLIOPunkt).NormalSchwere > sSchwere Then
                    pListe.Insert(k, pi)
                    mInsert = True
                    Exit For
                End If
            Next k
            If Not mInsert Then
                pListe.Add(pi)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Same insertion sort, keyed on Ano, the value shown in the anomaly column.
    ''' </summary>
    Private Sub SortAno(ByVal pListe As ArrayList)
        Dim i As Integer
        Dim k As Integer
        Dim sAno As Double
        Dim pi As ClsELNOLIOPunkt
        Dim mInsert As Boolean
        For i = 0 To mPunkte.Count - 1
            pi = mPunkte.GetByIndex(i)
            sAno = pi.Ano
            mInsert = False
            For k = 0 To pListe.Count - 1
                If CType(pListe(k), ClsELNOLIOPunkt).Ano > sAno Then
                    pListe.Insert(k, pi)
                    mInsert = True
                    Exit For
                End If
            Next k
            If Not mInsert Then
                pListe.Add(pi)
            End If
        Next i
    End Sub


    Private Sub viewPunkte_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles viewPunkte.MouseDoubleClick
        Dim pi As ClsELNOLIOPunkt

        ' Uses the first selected row; double-clicking selects the row under the cursor.
        Dim mIndex As Integer = viewPunkte.SelectedIndices(0)

        pi = viewPunkte.Items(mIndex).Tag

        ' The dialog is shown modally and then disposed explicitly, since a form closed after
        ' ShowDialog is not disposed automatically.
        Dim mfrm As New NivDatenLib.frmViewLINIVPunkt()
        mfrm.PunktInfo = pi
        mfrm.ShowDialog()
        mfrm.Dispose()

    End Sub


    Private Sub menShowPunktlage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowPunktlage.Click
        ' Sends id 3 when the form shows SPunkte and 4 when it shows NPunkte, so the handler can
        ' tell the two collections apart.
        If mIsSP Then
            Call TellToParent(3)
        Else
            Call TellToParent(4)
        End If
    End Sub

    Private Sub TellToParent(ByVal id As Long)
        ' ELNOLIOEvent is the event's backing delegate. The event is raised only when a handler
        ' is attached.
        If ELNOLIOEvent IsNot Nothing Then
            ' The arguments carry only the id; the sender passed is this form.
            Dim myArgs As New clsELNOLIOEventArgs()
            myArgs.Id = id
            RaiseEvent ELNOLIO(Me, myArgs)
        End If
    End Sub

    Private Sub viewPunkte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewPunkte.Click
        Dim LvItem As ListViewItem
        If viewPunkte.SelectedItems.Count = 0 Then Exit Sub
        LvItem = viewPunkte.SelectedItems(0)
        ' Tag holds the point object set in PunkteToView, so even after sorting the correct point
        ' becomes AktPunkt, and it is set on mPunkte rather than on the sorted copy.
        mPunkte.AktPunkt = LvItem.Tag
    End Sub
 End Class
