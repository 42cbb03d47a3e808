' Shows a point's PKZ, Y and X coordinates and height in text boxes, and closes when OK is
' clicked. Moving the form passes an event with Id 2 to the handler in ViewGrafikEvent.
Option Explicit On 
Option Strict On
Imports PelroRix
Public Class frmViewELNOLIOPunkt
    Private mPunkt As ClsELNOLIOPunkt
    Public Property Punkt() As ClsELNOLIOPunkt
        Get
            Punkt = mPunkt
        End Get
        Set(value As ClsELNOLIOPunkt)
            mPunkt = value
        End Set
    End Property
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Punkt must be assigned before the form loads, because this handler reads mPunkt directly.
    ''' </summary>
    Private Sub frmViewELNOLIOPunkt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtPKZ.Text = mPunkt.PKZ
        Me.txtY.Text = Trim(Format2(Me.Punkt.YM, "######0"))
        Me.txtX.Text = Trim(Format2(Me.Punkt.XM, "######0"))

        Me.txtHoehe.Text = Trim(Format2(Me.Punkt.HM, "###0.000"))
    End Sub

    ''' <summary>
    ''' Must be assigned before the form moves, because the Move handler invokes it without checking
    ''' for Nothing.
    ''' </summary>
    Public ViewGrafikEvent As PelroRix.ViewGrafikEventHandler

    Private Sub frmViewELNOLIOPunkt_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Dim args = New PelroRix.clsViewGrafikEventArgs()
        args.Id = 2

        ' raise event from this form
        ViewGrafikEvent.Invoke(Me, args)
    End Sub
End Class
