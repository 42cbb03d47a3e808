' Shows a nested clsErrCol collection as a tree up to six levels deep, with optional text in
' lblResult above the buttons. The caller assigns Err, and optionally Fragetext, before the form
' loads. Load places the tree and calls ShowTree. UpdateView calls ShowTree again after the
' collection changes. Resize keeps the buttons and label at the bottom and gives the tree the
' remaining space.
Option Strict On
Option Explicit On
Option Compare Binary

''' <summary>
''' Anzeige Fehllerliste als Baum
''' </summary>

Public Class frmErrColBox

    ''' <summary>
    ''' Margin in pixels around the tree; Resize subtracts it twice from both tree width and height.
    ''' </summary>
    Const RAND = 7
    Private mErr As clsErrCol
    Private mFragetext As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fehlerliste
    ''' </summary>
    ''' <returns>Fehlerliste</returns>
    Public Property Err() As clsErrCol
        Get
            Err = mErr
        End Get
        Set(ByVal Value As clsErrCol)
            mErr = Value
        End Set
    End Property
    ''' <summary>
    ''' Fragetext, wird als oberstes Label angezeigt
    ''' </summary>
    ''' <returns>Fragetext</returns>
    Public Property Fragetext() As String
        Get
            Fragetext = mFragetext
        End Get
        Set(ByVal Value As String)
            mFragetext = Value
        End Set
    End Property

    Private Sub frmErrColBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mTree.Left = RAND
        mTree.Top = RAND
        If mFragetext <> "" Then
            lblResult.Text = mFragetext
        End If
        ShowTree()
    End Sub
    ''' <summary>
    ''' Löst Neuanzeige der Fehlerliste aus
    ''' </summary>
    Public Sub UpdateView()
        ShowTree()
    End Sub
    ''' <summary>
    ''' Anzeige der Fehlerliste im Baum
    ''' </summary>
    Public Sub ShowTree()
        ' A failure anywhere below, such as Err never assigned so mErr.Count throws, jumps to
        ' ErrorHandler, which keeps the nodes built so far.
        On Error GoTo ErrorHandler
        Dim inh1, inh2, inh3, inh4, inh5, inh6 As clsErrCol
        Dim i1, i2, i3, i4, i5, i6 As Integer
        Dim newNode As System.Windows.Forms.TreeNode

        mTree.BeginUpdate()
        mTree.Nodes.Clear()

        ' The indexed Nodes(...) lookups reach the node just added because Clear emptied the tree
        ' and each level is filled in order; entries nested deeper than six levels are not shown.
        For i1 = 0 To mErr.Count - 1
            inh1 = CType(mErr(i1), clsErrCol)
            mTree.Nodes.Add(inh1.Name)
            For i2 = 0 To inh1.Count - 1
                inh2 = CType(inh1(i2), clsErrCol)
                mTree.Nodes(i1).Nodes.Add(inh2.Name)
                For i3 = 0 To inh2.Count - 1
                    inh3 = CType(inh2(i3), clsErrCol)
                    mTree.Nodes(i1).Nodes(i2).Nodes.Add(inh3.Name)
                    For i4 = 0 To inh3.Count - 1
                        inh4 = CType(inh3(i4), clsErrCol)
                        mTree.Nodes(i1).Nodes(i2).Nodes(i3).Nodes.Add(inh4.Name)
                        For i5 = 0 To inh4.Count - 1
                            inh5 = CType(inh4(i5), clsErrCol)
                            mTree.Nodes(i1).Nodes(i2).Nodes(i3).Nodes(i4).Nodes.Add(inh5.Name)
                            For i6 = 0 To inh5.Count - 1
                                inh6 = CType(inh5(i6), clsErrCol)
                                ' Only sixth-level nodes carry their clsErrCol entry in Tag; upper
                                ' levels hold just the Name text.
                                newNode = New System.Windows.Forms.TreeNode
                                newNode.Tag = inh6
                                newNode.Text = inh6.Name
                                mTree.Nodes(i1).Nodes(i2).Nodes(i3).Nodes(i4).Nodes(i5).Nodes.Add(newNode)
                            Next i6
                        Next i5
                    Next i4
                Next i3
            Next i2
        Next i1

ErrorHandler:
        ' Reached after a normal run and after an error alike, so BeginUpdate is always matched.
        mTree.EndUpdate()

    End Sub


    Private Sub frmErrColBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim xm As Integer
        ' Example with a 400 x 300 client area and 75 x 23 buttons: xm = 200, cmdOK.Top =
        ' CInt(265.5) = 266, lblResult.Top = 243.
        xm = CType(Me.ClientSize.Width / 2, Integer)

        cmdOK.Top = CInt(Me.ClientSize.Height - (cmdOK.Height * 1.5))

        cmdBreak.Top = cmdOK.Top
        lblResult.Top = cmdOK.Top - cmdOK.Height

        lblResult.Left = CType(xm - (lblResult.Width / 2), Integer)
        ' cmdOK.Left = 106 and cmdBreak.Left = 219; both offsets use cmdOK's width, so the pair is
        ' centred only when the buttons are equally wide.
        cmdOK.Left = CType(xm - cmdOK.Width - (cmdOK.Width / 4), Integer)
        cmdBreak.Left = CType(xm + (cmdOK.Width / 4), Integer)

        mTree.Width = Me.ClientSize.Width - (2 * RAND)
        ' With the same numbers the tree is 386 x 217 and, starting at top 7, ends at 224, above
        ' the label.
        mTree.Height = Me.ClientSize.Height - (3 * cmdOK.Height) - (2 * RAND)

    End Sub
End Class
