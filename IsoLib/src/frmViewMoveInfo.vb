''' <summary>
''' Form that shows the text set through Info in txtInfo when it loads and closes when OK is
''' clicked. Each time the window moves, it raises ViewGrafik with Id 2 so a listener can tell which
''' window moved.
''' </summary>
Public Class frmViewMoveInfo
    Private mInfo As String

    Public Event ViewGrafik As PelroRix.ViewGrafikEventHandler

    ''' <summary>
    ''' Set this before the form loads, because Load copies it into txtInfo only once and later
    ''' changes are not shown.
    ''' </summary>
    Public Property Info() As String
        Get
            Return mInfo
        End Get
        Set(ByVal Value As String)
            mInfo = Value
        End Set
    End Property

    Private Sub frmViewMoveInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtInfo.Text = mInfo

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()

    End Sub

    Private Sub frmViewMoveInfo_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

        Dim viewEvent As New PelroRix.clsViewGrafikEventArgs
        viewEvent.Id = 2 'MoveInfo
        RaiseEvent ViewGrafik(Me, viewEvent)

    End Sub
End Class
