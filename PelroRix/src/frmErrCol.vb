''' <summary>
''' Shows a nested clsErrCol collection either as a tree or as plain text, and lets the user expand
''' or collapse tree levels, save the messages and load a new set from a file. The caller sets Err,
''' WithButton, InfoText and IsTreeView before the form is shown, because the Load handler applies
''' them once and then calls AktView. AktView rebuilds the visible view from mErr, and ShowTree
''' applies mAnzEbenenVisible through AktViewEbenen and ExpandTreeNode. The context menu handlers
''' act on mAktNode, the last selected node, or change mAnzEbenenVisible and re-expand the tree from
''' the root.
''' </summary>
Public Class frmErrCol
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"
    ' Öffentliche Eigenschaften 
    ' Speicher für Daten
    Private Const MAX_EBENEN As Integer = 10
    ''' <summary>
    ''' Source of everything shown; the Err setter never leaves it Nothing, so later code reads it
    ''' without a check.
    ''' </summary>
    Private mErr As clsErrCol
    Private mIsTreeView As Boolean = True
    Private mWithButton As Boolean = False
    Private mInfoText As String
    ''' <summary>
    ''' Number of tree levels, counted from the root, that are expanded after each rebuild; 0
    ''' collapses the root.
    ''' </summary>
    Private mAnzEbenenVisible As Integer = 0
    ''' <summary>
    ''' Last node selected in the tree and the target of the open/close menu entries; Nothing until
    ''' the first selection.
    ''' </summary>
    Private mAktNode As TreeNode
    ''' <summary>
    ''' Cached result of mErr.GetAnzahlEbenen; -1 means not yet computed, and LoadFromFile resets it
    ''' to -1.
    ''' </summary>
    Private mAnzEbenen As Integer = -1
    ''' <summary>
    ''' Holds the MAX_EBENEN level menu items in level order, so index i is the entry for level i.
    ''' </summary>
    Private mViewEbenen As New ArrayList
#End Region

#Region " Vom Windows Form-Designer generierter Code "
    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Dim mnu As ToolStripMenuItem
        ' Creates all ten level entries hidden with the shared click handler; AktViewSelectEbene
        ' later relabels and shows only as many as the data needs.
        For i As Integer = 0 To MAX_EBENEN - 1
            mnu = CType(menSetViewEbenen.DropDownItems.Add("Ebene" & i.ToString(), Nothing, AddressOf MenEbene_Click), ToolStripMenuItem)
            mnu.Visible = False
            mViewEbenen.Add(mnu)
        Next i
    End Sub

    Public Property AnzEbenenVisible() As Integer
        Get
            Return mAnzEbenenVisible
        End Get
        Set(ByVal Value As Integer)
            mAnzEbenenVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' Read by the Load handler for Panel1 visibility and by AdaptInhalt on every layout, so it
    ''' must be set before the form is shown.
    ''' </summary>
    Public Property WithButton() As Boolean
        Get
            Return mWithButton
        End Get
        Set(ByVal Value As Boolean)
            mWithButton = Value
        End Set
    End Property
    Public Property InfoText() As String
        Get
            Return mInfoText
        End Get
        Set(ByVal Value As String)
            mInfoText = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter applies the font to both the tree and the text box; no font is kept in the form.
    ''' </summary>
    Public Property Schrift() As Font
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Font)
            mTree.Font = Value
            txtData.Font = Value
        End Set
    End Property
    Public Property IsTreeView() As Boolean
        Get
            Return mIsTreeView
        End Get
        Set(ByVal Value As Boolean)
            mIsTreeView = Value
        End Set
    End Property

#End Region

    Public Property Err() As clsErrCol
        Get
            Return mErr
        End Get
        Set(ByVal Value As clsErrCol)
            ' A Nothing value is replaced by an empty collection whose name serves as the root
            ' text, so ShowTree still has a root node to show.
            If Not (Value Is Nothing) Then
                mErr = Value
            Else
                mErr = New clsErrCol("")
                mErr.Name = "Keine Informationen vorhanden"
            End If
        End Set
    End Property

#Region " Form - Events "
    Private Sub frmErrCol_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub frmErrCol_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        AdaptInhalt()
    End Sub
    ''' <summary>
    ''' Both views sit at the same origin and only one is visible at a time, chosen by AktView from
    ''' mIsTreeView.
    ''' </summary>
    Private Sub frmErrCol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mTree.Left = 0
        mTree.Top = 0
        txtData.Left = 0
        txtData.Top = 0
        menViewTree.Checked = mIsTreeView
        Panel1.Visible = mWithButton
        txtInfo.Text = mInfoText
        AdaptPanel()
        AktView()
    End Sub
#End Region

    ''' <summary>
    ''' Sizes both views to the client width plus one pixel; e.g. a client width of 400 gives 401.
    ''' With the button panel, the height ends at Panel1.Top instead of the client bottom.
    ''' </summary>
    Public Sub AdaptInhalt()
        mTree.Width = ClientSize.Width - mTree.Left * 2 + 1
        txtData.Width = ClientSize.Width - txtData.Left * 2 + 1
        If Not mWithButton Then 'Panel1 nicht sichtbar
            mTree.Height = ClientSize.Height - mTree.Top * 2
            txtData.Height = ClientSize.Height - txtData.Top * 2
        Else
            mTree.Height = Panel1.Top - mTree.Top * 2
            txtData.Height = Panel1.Top - txtData.Top * 2
        End If
    End Sub
    Public Sub UpdateView()
        AktView()
    End Sub
#Region " Daten anzeigen "
    ''' <summary>
    ''' Rebuilds the tree from scratch: the root carries mErr.Name, and the six nested loops add up
    ''' to six levels below it. Any runtime error jumps to L0 and ends the method.
    ''' </summary>
    Public Sub ShowTree()
        If Not (mErr Is Nothing) Then
            On Error GoTo L0
            Dim ErrCol, ErrColEbene2, ErrColEbene3, ErrColEbene4, ErrColEbene5, ErrColEbene6 As clsErrCol
            Dim i, j, k, l, m, n As Integer
            Dim tnode As TreeNode

            ' BeginUpdate suppresses repainting while nodes are added; EndUpdate shows the result
            ' at once.
            mTree.BeginUpdate()
            mTree.Nodes.Clear()
            mTree.Nodes.Add(mErr.Name)
            For i = 0 To mErr.Count - 1
                ErrCol = CType(mErr.Item(i), clsErrCol)
                mTree.Nodes(0).Nodes.Add(ErrCol.Name)
                tnode = mTree.Nodes(0).Nodes(i)

                For j = 0 To ErrCol.Count - 1
                    ErrColEbene2 = CType(ErrCol.Item(j), clsErrCol)
                    mTree.Nodes(0).Nodes(i).Nodes.Add(ErrColEbene2.Name)

                    For k = 0 To ErrColEbene2.Count - 1
                        ErrColEbene3 = CType(ErrColEbene2.Item(k), clsErrCol)
                        mTree.Nodes(0).Nodes(i).Nodes(j).Nodes.Add(ErrColEbene3.Name)

                        For l = 0 To ErrColEbene3.Count - 1
                            ErrColEbene4 = CType(ErrColEbene3.Item(l), clsErrCol)
                            mTree.Nodes(0).Nodes(i).Nodes(j).Nodes(k).Nodes.Add(ErrColEbene4.Name)

                            For m = 0 To ErrColEbene4.Count - 1
                                ErrColEbene5 = CType(ErrColEbene4.Item(m), clsErrCol)
                                mTree.Nodes(0).Nodes(i).Nodes(j).Nodes(k).Nodes(l).Nodes.Add(ErrColEbene5.Name)

                                For n = 0 To ErrColEbene5.Count - 1
                                    ErrColEbene6 = CType(ErrColEbene5.Item(n), clsErrCol)
                                    ' Only nodes at the deepest built level get their clsErrCol in
                                    ' Tag; the upper levels carry text only.
                                    tnode = New TreeNode
                                    tnode.Tag = ErrColEbene6
                                    tnode.Text = ErrColEbene6.Name
                                    mTree.Nodes(0).Nodes(i).Nodes(j).Nodes(k).Nodes(l).Nodes(m).Nodes.Add(tnode)
                                Next n
                            Next m
                        Next l
                    Next k
                Next j
            Next i
            mTree.EndUpdate()
            ' Expands to the stored depth without collapsing first, since the tree was just
            ' rebuilt.
            AktViewEbenen(mAnzEbenenVisible, False)
        End If
L0:
    End Sub
    ''' <summary>
    ''' Needs a built tree because it reads Nodes(0). With bCloseChild, Collapse(False) also
    ''' collapses every descendant, so only the requested levels remain open. Example: 2 calls
    ''' ExpandTreeNode(root, 1), which expands the root and each of its children. Zero or less
    ''' collapses the root.
    ''' </summary>
    Private Sub AktViewEbenen(ByVal anzEbenenToView As Integer, ByVal bCloseChild As Boolean)
        Dim rParent As TreeNode = mTree.Nodes(0)
        Dim NewEbene As Integer
        If bCloseChild Then
            rParent.Collapse(False)
        End If
        If anzEbenenToView > 0 Then
            NewEbene = anzEbenenToView
            NewEbene -= 1
            ExpandTreeNode(rParent, NewEbene)
        Else
            rParent.Collapse(True)
        End If
    End Sub
    ''' <summary>
    ''' Always expands ti, then recurses into each child with ToView lowered by one. ToView 0
    ''' expands ti alone; ToView 1 expands ti and its direct children.
    ''' </summary>
    Private Sub ExpandTreeNode(ByVal ti As TreeNode, ByVal ToView As Integer)
        '*** 1. Node ausklappen
        ti.Expand()
        If ToView > 0 Then
            ToView -= 1
            '*** Wenn es Unternodes gibt
            Dim child As TreeNode
            Dim NewView As Integer = ToView
            Dim NodeCount As Integer = ti.GetNodeCount(False)
            If NodeCount > 0 Then
                '*** Jeden Node aufrufen der Collection
                Dim j As Integer
                For j = 0 To NodeCount - 1
                    child = ti.Nodes(j)
                    ExpandTreeNode(child, NewView)
                Next
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The save format follows the current view mode through IsSaveWithTree.
    ''' </summary>
    Private Sub SaveErrors()
        FileDiaSave.FileName = ""
        FileDiaSave.Filter = "Textdateien (.TXT)|*.TXT|" & "Alle Dateien (*.*)|*.*"
        If FileDiaSave.ShowDialog = DialogResult.OK Then
            mErr.IsSaveWithTree = mIsTreeView
            mErr.SaveTo(FileDiaSave.FileName)
        End If
    End Sub

    Private Sub menSaveErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menSaveErr.Click
        SaveErrors()
    End Sub

    Private Sub menViewTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menViewTree.Click
        menViewTree.Checked = Not (menViewTree.Checked)
        mIsTreeView = menViewTree.Checked
        AktView()
    End Sub
    ''' <summary>
    ''' Shows one view and the tree-only menu entries for tree mode, and moves the context menu to
    ''' the visible control. Tree mode rebuilds the tree on each call; text mode refills the text
    ''' from GetStringAll4.
    ''' </summary>
    Private Sub AktView()
        mTree.Visible = mIsTreeView
        txtData.Visible = Not (mIsTreeView)

        menCloseParUnterebenen.Visible = mIsTreeView
        menOpenParUnterebenen.Visible = mIsTreeView
        menOpenUnterebenen.Visible = mIsTreeView
        menCloseUnterebenen.Visible = mIsTreeView

        menSetViewEbenen.Visible = mIsTreeView

        menSeparator1.Visible = mIsTreeView
        menSeparator2.Visible = mIsTreeView
        menSeparator3.Visible = mIsTreeView
        If mIsTreeView Then
            txtData.ContextMenuStrip = Nothing
            mTree.ContextMenuStrip = ContextMenuStrip1
            ShowTree()

        Else
            mTree.ContextMenuStrip = Nothing
            txtData.Clear()
            txtData.Text = mErr.GetStringAll4
            txtData.ContextMenuStrip = ContextMenuStrip1
        End If
    End Sub

    Private Sub Panel1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.SizeChanged
        AdaptPanel()
    End Sub
    Private Sub AdaptPanel()
        Dim dummy As Integer
        ' Span from the left edge of cmdOK to the right edge of cmdBreak, kept constant while the
        ' pair is centred. Example: OK at 10 and Break at 100 with width 75 give 165; in a
        ' 400-wide panel OK moves to CInt(117.5) = 118 and Break to 208.
        dummy = (cmdBreak.Left + cmdBreak.Width - cmdOK.Left)
        cmdOK.Left = CInt(Panel1.ClientSize.Width / 2 - dummy / 2)
        cmdBreak.Left = cmdOK.Left + dummy - cmdBreak.Width
        ' Insets the info box by two pixels on each side.
        txtInfo.Left = Panel1.Left + 2
        txtInfo.Width = Panel1.ClientSize.Width - 4
    End Sub

    Private Sub menCloseUnterebenen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menCloseUnterebenen.Click
        If Not (mAktNode Is Nothing) Then
            CloseUnterebenen(mAktNode)
        End If
    End Sub

    ''' <summary>
    ''' True as soon as one direct child is currently visible in the tree.
    ''' </summary>
    Private Function IsOpenUEbene(ByVal rParent As TreeNode) As Boolean
        Dim rNode As TreeNode
        For Each rNode In rParent.Nodes
            If rNode.IsVisible = True Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub mTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles mTree.AfterSelect
        Try
            mAktNode = e.Node
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Collapses each direct child of the node; the node itself stays expanded.
    ''' </summary>
    Private Sub CloseUnterebenen(ByVal rUNode As TreeNode)
        Dim NodeCount As Integer = rUNode.GetNodeCount(False)
        If NodeCount > 0 Then
            For j As Integer = 0 To NodeCount - 1
                rUNode.Nodes(j).Collapse()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Expands each direct child, so the grandchildren of the selected node become visible.
    ''' </summary>
    Private Sub OpenUnterebenen(ByVal rUNode As TreeNode)
        Dim NodeCount As Integer = rUNode.GetNodeCount(False)
        If NodeCount > 0 Then
            For j As Integer = 0 To NodeCount - 1
                rUNode.Nodes(j).Expand()
            Next
        End If
    End Sub
    Private Sub menOpenUnterebenen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpenUnterebenen.Click
        If Not (mAktNode Is Nothing) Then
            OpenUnterebenen(mAktNode)
        End If
    End Sub
    Private Sub menCloseParUnterebenen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menCloseParUnterebenen.Click
        CloseParUnterebenen(mAktNode, True)
    End Sub
    ''' <summary>
    ''' Adds one for the node and one for each ancestor, so the root gives 1 and a child of the root
    ''' gives 2.
    ''' </summary>
    Private Sub GetEbene(ByVal rNode As TreeNode, ByRef NrEbene As Integer)
        Dim rParent As TreeNode
        NrEbene += 1
        rParent = rNode.Parent
        If Not (rParent Is Nothing) Then
            GetEbene(rParent, NrEbene)
        End If
    End Sub
    ''' <summary>
    ''' Uses the node's depth as the new level count and rebuilds expansion from the root. Example:
    ''' a node at depth 2 expands the root and every node on the second level, not only this node.
    ''' </summary>
    Private Sub OpenParUnterebenen(ByVal rUNode As TreeNode)
        If Not rUNode Is Nothing Then
            Dim Ebene As Integer = 0
            GetEbene(rUNode, Ebene)
            mAnzEbenenVisible = Ebene
            AktViewEbenen(mAnzEbenenVisible, True)
        End If
    End Sub
    ''' <summary>
    ''' Shows levels only down to the node's parent level. Example: a node at depth 2 gives 1, so
    ''' only the root stays expanded.
    ''' </summary>
    Private Sub CloseParUnterebenen(ByVal rUNode As TreeNode, ByVal bIgnoreChild As Boolean)
        If Not rUNode Is Nothing Then
            Dim NrEbene As Integer = 0
            GetEbene(rUNode, NrEbene)
            If NrEbene > 0 Then
                mAnzEbenenVisible = NrEbene - 1
                AktViewEbenen(mAnzEbenenVisible, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides all level entries, then shows entries 0 through the data depth, capped at MAX_EBENEN -
    ''' 1. Example: depth 3 shows "keine", "Ebene 1", "bis Ebene 2" and "bis Ebene 3". The Object
    ''' variable relies on late binding for Visible, Text and Tag.
    ''' </summary>
    Private Sub AktViewSelectEbene()
        Dim mnu As Object
        Dim k, i As Integer
        Dim mStext As String
        '*** Alle unsichtbar 
        If mViewEbenen.Count > 0 Then
            k = 0
            Do
                mnu = mViewEbenen.Item(k)
                mnu.Visible = False
                k += 1
            Loop While k <= MAX_EBENEN - 1

        End If
        ' The depth is computed only once per loaded collection.
        If mAnzEbenen < 0 Then
            mAnzEbenen = mErr.GetAnzahlEbenen()
        End If
        If mAnzEbenen > 0 Then
            For i = 0 To Math.Min(mAnzEbenen, MAX_EBENEN - 1)
                If i = 0 Then
                    mStext = "keine"
                ElseIf i = 1 Then
                    mStext = "Ebene " & i.ToString
                Else
                    mStext = "bis Ebene " & i.ToString
                End If
                mnu = mViewEbenen.Item(i)
                mnu.Text = mStext
                ' Tag holds the level count that MenEbene_Click passes on to AktViewEbenen.
                mnu.Tag = i
                mnu.Visible = True
            Next i
        End If
    End Sub

    Private Sub MenEbene_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mnu As ToolStripMenuItem
        mnu = CType(sender, ToolStripMenuItem)
        Dim mStext As String = mnu.Text
        ' Collapses the tree, then expands it from the root to the chosen depth.
        mAnzEbenenVisible = CInt(mnu.Tag)
        AktViewEbenen(mAnzEbenenVisible, True)
    End Sub

    ''' <summary>
    ''' Rebuilt on hover so the entries match the current mErr.
    ''' </summary>
    Private Sub menSetViewEbenen_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menSetViewEbenen.MouseEnter
        AktViewSelectEbene()

    End Sub

    Private Sub menOpenParUnterebenen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpenParUnterebenen.Click
        OpenParUnterebenen(mAktNode)
    End Sub

    Private Sub menOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpen.Click
        LoadFromFile()
    End Sub

    ''' <summary>
    ''' Empties the current collection and resets the depth cache before loading the tab-indented
    ''' file. When LoadFromFileByEinzug returns Nothing, the filled newErr is used; otherwise the
    ''' returned collection is used. Either result goes to modFB712EngTools.ShowErrCol, and this
    ''' form's view is not rebuilt here.
    ''' </summary>
    Private Sub LoadFromFile()
        FileDiaOpen.FileName = ""
        FileDiaOpen.Filter = "Meldungen (*.*)|*.*"
        If FileDiaOpen.ShowDialog = DialogResult.OK AndAlso FileDiaOpen.FileName <> "" Then
            'Speicherfreigabe
            Me.mErr.Clear()
            mAnzEbenen = -1
            Dim newErr As clsErrCol = New clsErrCol
            Dim newErrCol As clsErrCol = newErr.LoadFromFileByEinzug(FileDiaOpen.FileName, ControlChars.Tab)
            If newErrCol Is Nothing Then 'Success
                Me.mErr = newErr
                'Ausgabe
                modFB712EngTools.ShowErrCol(Me.mErr)
            Else  'Error
                Me.mErr = newErrCol
                'Ausgabe
                modFB712EngTools.ShowErrCol(Me.mErr)
            End If
        End If
    End Sub

End Class
