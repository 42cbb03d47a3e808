''' <summary>
''' Knotenpunkte gefunden bei Erstellung neues OutputFiles
''' </summary>
Partial Public Class frmViewKnotenpunkte

    ''' <summary>
    ''' Column header captions; the Key column is added first with width 0, so it stays hidden while
    ''' Pkz, Anzahl Verb and Entstehung show.
    ''' </summary>
    Private Const SP_KEY As String = "Key"
    Private Const SP_PKZ As String = "Pkz"
    Private Const SP_ANZVERB As String = "Anzahl Verb"
    Private Const SP_SOURCE As String = "Entstehung"

    Private Const SPWIDTH_KEY As Integer = 0
    Private Const SPWIDTH_PKZ As Integer = 75
    Private Const SPWIDTH_ANZVERB As Integer = 75
    Private Const SPWIDTH_SOURCE As Integer = 160
    ''' <summary>
    ''' Node of the last clicked row; it stays Nothing until a row is clicked and is used by the
    ''' open, delete and show-position actions.
    ''' </summary>
    Private mAktKnoten As clsNIVKnoten
    Private mAllKnoten As clsNivKnotenliste
    Private mViewItem As ListViewItem
    ''' <summary>
    ''' Receiver for TellToParent notifications; while Nothing, these notifications are dropped
    ''' without any effect.
    ''' </summary>
    Public NivDatenEvent As NivDatenEventHandler = Nothing

    Public Property AllKnoten() As clsNivKnotenliste
        Get
            Return mAllKnoten
        End Get
        Set(ByVal Value As clsNivKnotenliste)
            mAllKnoten = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from scratch: Clear also removes the columns, so they are added
    ''' again on each call before one row per node is filled in list order.
    ''' </summary>
    Private Sub AllKnotenToView(ByVal pi As SortedList)
        Dim mItem As ListViewItem
        Dim mKnoten As clsNIVKnoten
        Dim i As Long
        Dim n As Integer
        Dim Ekey As String

        viewAbschnitte.Clear()
        viewAbschnitte.View = View.Details
        viewAbschnitte.GridLines = True 'Anzeigen einer Gittertextrennlinie zwischen Zeilen und Spalten
        viewAbschnitte.AllowColumnReorder = True
        viewAbschnitte.FullRowSelect = True 'Ganze Zeile selektieren

        'Add column header
        viewAbschnitte.Columns.Add(SP_KEY, SPWIDTH_KEY, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_PKZ, SPWIDTH_PKZ, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_ANZVERB, SPWIDTH_ANZVERB, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_SOURCE, SPWIDTH_SOURCE, HorizontalAlignment.Left)
        ' An empty list gives no rows, and the count box shows 0.
        If pi.Count > 0 Then
            For i = 0 To pi.Count - 1
                mKnoten = CType(pi.GetByIndex(CType(i, Integer)), clsNIVKnoten)
                mItem = New ListViewItem(n.ToString)
                mItem.SubItems.Add(mKnoten.PKZ)
                mItem.SubItems.Add(mKnoten.Verb.Count)
                ' Origin text: static section ends take precedence over temporary ones, and any
                ' other node is marked as found from observations.
                Ekey = "aus Beobachtungen"
                With mKnoten.PunktVerb
                    If .IsAbschnittendeStatic Then
                        Ekey = "festgelegt bei Punktdaten"
                    ElseIf .IsAbschnittendeTemp Then
                        Ekey = "temporär durch Anwender"
                    End If
                End With
                mItem.SubItems.Add(Ekey)
                ' The node rides in Tag, so a click on the row can get it back without a lookup.
                mItem.Tag = mKnoten
                viewAbschnitte.Items.Add(mItem)
            Next
        End If
        txtAnzahl.Text = pi.Count.ToString
    End Sub

    Private Sub frmViewKnotenpunkte_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' AllKnoten must be set before the form loads, because the list is read here through
        ' pi.Count.
        AktView()
    End Sub

    Private Sub viewAbschnitte_Click(sender As Object, e As EventArgs) Handles viewAbschnitte.Click
        ' A click outside any row leaves the previous selection in mAktKnoten unchanged.
        If viewAbschnitte.SelectedItems.Count = 0 Then Return
        mViewItem = viewAbschnitte.SelectedItems(0)
        mAktKnoten = CType(mViewItem.Tag, clsNIVKnoten)
    End Sub

    Private Sub AktView()
        AllKnotenToView(mAllKnoten)
    End Sub

    Private Sub ShowKnoten()
        Dim myDlg As Form
        If Not mAktKnoten Is Nothing Then
            myDlg = Nothing
            myDlg = FindMyFrm("Nivellementknotenpunkt " & mAktKnoten.PKZ)
            If myDlg Is Nothing Then
                Dim myNewDlg As New frmViewKnotenpunkt
                myNewDlg.Text = "Nivellementknotenpunkt " & mAktKnoten.PKZ
                myNewDlg.Knoten = mAktKnoten
                myNewDlg.Show()
                ' Making it an owned form puts it in OwnedForms, where FindMyFrm searches.
                Me.AddOwnedForm(myNewDlg)
            Else
                myDlg.BringToFront()
            End If
        Else
            MsgBox("Erst Knotenpunkt auswählen")
        End If
    End Sub

    ''' <summary>
    ''' Returns the first owned form whose title matches exactly, or Nothing if there is none.
    ''' </summary>
    Private Function FindMyFrm(ByVal titel As String) As Form
        Dim mF, mFound As Form
        For Each mF In OwnedForms
            If (mF.Text = titel) Then
                mFound = mF
                Exit For
            End If
        Next
        Return mFound
    End Function

    Private Sub viewAbschnitte_DoubleClick(sender As Object, e As EventArgs) Handles viewAbschnitte.DoubleClick
        ShowKnoten()
    End Sub

    Private Sub menDeleteKnoten_Click(sender As Object, e As EventArgs) Handles menDeleteKnoten.Click
        ' The chosen node (Nothing if no row was clicked) is put into the list's AktKnoten before
        ' event id 8; DoEvents runs pending messages before the list is rebuilt from mAllKnoten.
        mAllKnoten.AktKnoten = mAktKnoten
        TellToParent(8)
        Application.DoEvents()
        AktView()
    End Sub

    Private Sub TellToParent(ByVal id As Long)
        If Not NivDatenEvent Is Nothing Then
            Dim myArgs As New clsNivDatenEventArgs
            ' The Long id is narrowed to Integer for the event arguments.
            myArgs.Id = CType(id, Integer)
            NivDatenEvent(Me, myArgs)
        End If
    End Sub

    Private Sub menShowPunktlage_Click(sender As Object, e As EventArgs) Handles menShowPunktlage.Click
        ' Same handoff as deleting, but with event id 12 and no rebuild afterwards.
        mAllKnoten.AktKnoten = mAktKnoten
        TellToParent(12)
    End Sub
End Class
