' Shows one clsNIVSchleife in a form. The caller must set Schleife before the form is shown,
' because Load reads mSchleife. Load fills the sections list view with one row per KnVerb entry
' and fills the summary text boxes, then fills the points list view from GetPunktliste. A single
' click remembers the selected section connection in mAktKnVerb. A double click then opens a
' frmViewAbschnitt for that connection, or brings an already owned window with the same title to
' the front.
Imports PelroRix

Public Class frmViewSchleife

    ''' <summary>
    ''' Column headers for viewAbschnitte; the SPP_ constants below are the headers for viewPunkte.
    ''' </summary>
    Private Const SP_KEY = "Key"
    Private Const SP_NAME = "Name"
    Private Const SP_PKZ_AP = "AP"
    Private Const SP_PKZ_EP = "EP"

    Private Const SPP_KEY = "Key"
    Private Const SPP_PKZ = "PKZ"

    Private mSchleife As clsNIVSchleife

    ''' <summary>
    ''' Set only by viewAbschnitte_Click and read by ShowAbschnitt; the fill routines declare local
    ''' variables that shadow mViewItem, so refilling leaves this selection state alone.
    ''' </summary>
    Private mAktKnVerb As clsNivKnVerb
    Private mViewItem As ListViewItem

    Public Property Schleife() As clsNIVSchleife
        Get
            Schleife = mSchleife
        End Get
        Set(ByVal Value As clsNIVSchleife)
            mSchleife = Value
        End Set
    End Property

    Private Sub frmViewSchleife_Load(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles Me.Load
        SchleifeToView(mSchleife)
        PunkteToView(mSchleife)
    End Sub

    Private Sub PunkteToView(ByVal rSchleife As clsNIVSchleife)

        Dim ii As Long
        Dim spaltenbreite As Integer
        Dim anzSpalten As Integer
        Dim mViewItem As ListViewItem
        Dim xx As ArrayList
        Dim yy As clsLINIVPunkt

        xx = rSchleife.GetPunktliste
        anzSpalten = 2
        viewPunkte.Clear()
        viewPunkte.View = View.Details

        ' With two columns the divisor is 1, so the PKZ column gets the whole view width (e.g. 300
        ' px gives 300).
        spaltenbreite = viewPunkte.Width / (anzSpalten - 1)

        viewPunkte.GridLines = True
        viewPunkte.AllowColumnReorder = True
        viewPunkte.FullRowSelect = True

        ' Zero width hides the Key column, although each row still carries its index as item text.
        viewPunkte.Columns.Add(SPP_KEY, 0, HorizontalAlignment.Left)
        viewPunkte.Columns.Add(SPP_PKZ, spaltenbreite, HorizontalAlignment.Left)

        If xx.Count > 0 Then

            For ii = 0 To xx.Count - 1
                yy = xx(CInt(ii))

                ' The row text is the zero-based list index, and Tag holds the point object for
                ' later lookup.
                mViewItem = New ListViewItem(ii.ToString)
                mViewItem.Tag = yy
                mViewItem.SubItems.Add(yy.PKZ)


                viewPunkte.Items.Add(mViewItem)
            Next
        End If

    End Sub

    Private Sub SchleifeToView(ByVal rSchleife As clsNIVSchleife)

        Dim ii As Long
        Dim spaltenbreite As Integer
        Dim anzSpalten As Integer
        Dim mViewItem As ListViewItem
        Dim aktKnVerb As clsNivKnVerb

        anzSpalten = 4
        viewAbschnitte.Clear()
        viewAbschnitte.View = View.Details

        ' Each of the four columns gets a third of the width, so together they span four thirds of
        ' the view (e.g. 600 px gives 200 per column, 800 in all).
        spaltenbreite = viewAbschnitte.Width / (anzSpalten - 1)

        viewAbschnitte.GridLines = True
        viewAbschnitte.AllowColumnReorder = True
        viewAbschnitte.FullRowSelect = True

        viewAbschnitte.Columns.Add(SP_KEY, spaltenbreite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_NAME, spaltenbreite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_PKZ_AP, spaltenbreite, HorizontalAlignment.Left)
        viewAbschnitte.Columns.Add(SP_PKZ_EP, spaltenbreite, HorizontalAlignment.Left)

        If rSchleife.KnVerb.Count > 0 Then
            For ii = 0 To rSchleife.KnVerb.Count - 1
                aktKnVerb = rSchleife.KnVerb(CInt(ii))
                mViewItem = New ListViewItem(ii.ToString)
                mViewItem.Tag = aktKnVerb
                mViewItem.SubItems.Add(aktKnVerb.Abschnitt.Name)
                ' If either node is missing, both the AP and EP columns fall back to the loop's
                ' StartPKZ.
                If aktKnVerb.Aktknoten IsNot Nothing And aktKnVerb.Zielknoten IsNot Nothing Then
                    mViewItem.SubItems.Add(aktKnVerb.Aktknoten.PKZ)
                    mViewItem.SubItems.Add(aktKnVerb.Zielknoten.PKZ)
                Else
                    mViewItem.SubItems.Add(rSchleife.StartPKZ)
                    mViewItem.SubItems.Add(rSchleife.StartPKZ)
                End If

                viewAbschnitte.Items.Add(mViewItem)
            Next
        End If

        ' The count, key and start point are shown as text, and the measured values go through
        ' PelroRix.Format2 with the pattern strings given.
        txtAnzAbschnitte.Text = CStr(rSchleife.KnVerb.Count)
        txtNr.Text = rSchleife.Key.ToString
        txtStartPKZ.Text = rSchleife.StartPKZ
        txtSchluss.Text = PelroRix.Format2(rSchleife.SchleifenschlussMess, "##0.0000")
        txtUmfang.Text = PelroRix.Format2(rSchleife.UmfangKM, "###0.0")
        txtSchlussZul.Text = PelroRix.Format2(rSchleife.SchleifenschlussMessZul, "##0.0")

    End Sub

    Private Sub viewAbschnitte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.Click
        ' With no selection the previously remembered connection stays in mAktKnVerb.
        If viewAbschnitte.SelectedItems.Count = 0 Then Exit Sub
        mViewItem = viewAbschnitte.SelectedItems(0)
        mAktKnVerb = mViewItem.Tag

    End Sub

    Private Sub viewAbschnitte_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewAbschnitte.DoubleClick

        ' Relies on mAktKnVerb from the Click handler that fires before the double click.
        Call ShowAbschnitt()

    End Sub


    Private Sub ShowAbschnitt()

        Dim formHandle As Form

        If mAktKnVerb Is Nothing Then
            MsgBox("Erst Linienabschnitt auswählen")
            Return
        End If

        formHandle = Nothing
        ' The window title serves as the lookup key, so connections with the same Name share one
        ' window.
        formHandle = Me.FindMyFrm("Linienabschnitt " & mAktKnVerb.Name)
        If formHandle Is Nothing Then
            Dim frmViewAbschnitt As New frmViewAbschnitt

            frmViewAbschnitt.Text = "Linienabschnitt " & mAktKnVerb.Name
            frmViewAbschnitt.Abschnitt = mAktKnVerb.Abschnitt

            frmViewAbschnitt.Show()
            ' Registering it as owned is what lets FindMyFrm find it on the next double click.
            Me.AddOwnedForm(frmViewAbschnitt)
        Else
            formHandle.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Searches OwnedForms in order for an exact title match and returns Nothing when none matches.
    ''' </summary>
    Private Function FindMyFrm(ByVal titel As String) As System.Windows.Forms.Form
        'find if the form with this title is on the list

        Dim myForm As Form
        For Each myForm In Me.OwnedForms
            If myForm.Text = titel Then
                FindMyFrm = myForm
                Return FindMyFrm
            End If
        Next
        Return Nothing
    End Function

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
End Class
