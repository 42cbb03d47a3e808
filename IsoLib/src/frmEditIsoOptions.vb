' Dialog for isoline spacing, grid line spacing, area graduation and threshold. Load copies the
' fields into text boxes. Closing checks that they are numeric and stores them after passing each
' through ChangePunktToKomma. A predefined graduation is shown read-only as "vordefiniert (...)".
' It becomes editable again through the reset button, or once the grid spacing is edited after the
' form is shown.
Imports PelroRix.modFB712EngTools

''' <summary>
''' The caller sets the properties before showing the dialog and reads them back afterwards; they
''' change only on OK with numeric entries.
''' </summary>
Public Class frmEditIsoOptions
    ' Schnittstelle zu Form frmEditIsOptions

    Private mDHoeli As Double
    Private mDGili As Double
    ''' <summary>
    ''' Kept as a String, unlike the other values.
    ''' </summary>
    Private mDFlaeche As String
    Private mSchwellwert As Double
    ''' <summary>
    ''' Decides whether the graduation box is validated and taken over when closing.
    ''' </summary>
    Private mEditDFlaeche As Boolean = True
    Private mOK As Boolean = False
    ''' <summary>
    ''' Stays True until Shown, so the TextChanged that Load raises by filling txtGili does not
    ''' reset the graduation.
    ''' </summary>
    Private mFirst As Boolean = True

    Public Property Schwellwert() As Double
        Get
            Return mSchwellwert
        End Get
        Set(ByVal myval As Double)
            mSchwellwert = myval
        End Set
    End Property

    Public Property DHoeli() As Double
        Get
            Return (mDHoeli)
        End Get
        Set(ByVal myVal As Double)
            mDHoeli = myVal
        End Set
    End Property

    Public Property DGili() As Double
        Get
            Return (mDGili)
        End Get
        Set(ByVal myVal As Double)
            mDGili = myVal
        End Set
    End Property

    Public Property DFlaeche() As String
        Get
            Return (mDFlaeche)
        End Get
        Set(ByVal myVal As String)
            mDFlaeche = myVal
        End Set
    End Property

    Public Property EditDFlaeche() As Boolean
        Get
            Return (mEditDFlaeche)
        End Get
        Set(ByVal myVal As Boolean)
            mEditDFlaeche = myVal
        End Set
    End Property

    ''' <summary>
    ''' Only sets the flag that Closing checks.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        mOK = True
    End Sub

    ''' <summary>
    ''' The Double fields are converted to text implicitly.
    ''' </summary>
    Private Sub frmEditIsoOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtHoeli.Text = mDHoeli
        txtGili.Text = mDGili

        If mEditDFlaeche = True Then
            txtDFlaeche.ReadOnly = False
            txtDFlaeche.Text = mDFlaeche
        Else
            txtDFlaeche.ReadOnly = True
            txtDFlaeche.Text = "vordefiniert (" & mDFlaeche & ")"
        End If

        txtSchwellwert.Text = mSchwellwert
    End Sub

    Private Sub cmdResetDFlaeche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetDFlaeche.Click
        ResetAbstufung()
    End Sub

    ''' <summary>
    ''' Puts the bare value back without the "vordefiniert" wrapper and makes it editable, so
    ''' Closing then validates and stores it.
    ''' </summary>
    Private Sub ResetAbstufung()
        txtDFlaeche.Text = mDFlaeche
        txtDFlaeche.ReadOnly = False
        mEditDFlaeche = True
    End Sub

    ''' <summary>
    ''' Runs on every close, but takes values over only after OK. A non-numeric entry cancels the
    ''' close and clears mOK, so the dialog stays open.
    ''' </summary>
    Private Sub frmEditIsoOptions_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' get new Values
        If mOK = True Or Me.DialogResult = DialogResult.OK Then ' Mono closes on the button's DialogResult before cmdOK_Click
            ' And evaluates all three checks; if any fails, none of the values is stored.
            If Not (IsNumeric(txtGili.Text) And IsNumeric(txtHoeli.Text) And IsNumeric(txtSchwellwert.Text)) Then
                MsgBox("Isolinienabstand, Gitterlinienabstand oder Schwellwert nicht numerisch")
                mOK = False
                e.Cancel = True
                Exit Sub
            End If
            If mEditDFlaeche = True Then
                If IsNumeric(txtDFlaeche.Text) = False Then
                    MsgBox("Abstufung Isoflächen nicht numerisch")
                    mOK = False
                    e.Cancel = True
                    Exit Sub
                End If

                ' The graduation is stored only while editable; a predefined one keeps its
                ' incoming value.
                mDFlaeche = (ChangePunktToKomma(txtDFlaeche.Text))
            End If

            ' The return of ChangePunktToKomma is converted implicitly to Double.
            mDGili = ChangePunktToKomma(txtGili.Text)
            mDHoeli = ChangePunktToKomma(txtHoeli.Text)
            mSchwellwert = ChangePunktToKomma(txtSchwellwert.Text)

        End If
    End Sub


    Private Sub txtGili_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGili.TextChanged
        ' Typing a grid spacing after the form is shown turns a predefined graduation into an
        ' editable one.
        If mFirst = False AndAlso mEditDFlaeche = False Then
            ResetAbstufung()
        End If

    End Sub

    Private Sub frmEditIsoOptions_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        mFirst = False
    End Sub
End Class
