''' <summary>
''' Dialog that edits a clsOptGrafik's print settings: one scale shared by both axes, four user
''' margins, an optional second scale, and the resulting total width and height. Opt must be
''' assigned before the form loads, because its setter caches DyAusschnitt and DxAusschnitt and Load
''' fills the boxes from it. OptView must be assigned before an OK close. Editing the scale, a
''' margin or one total recomputes the other fields through the Akt* helpers, and mLock suppresses
''' the TextChanged events those helpers raise. On an OK close, OnClosing validates every input,
''' keeps the form open on any error, and otherwise writes the values back to Opt and has it
''' recompute its totals and origin.
''' </summary>
Public Class frmEditPrntOptions

    ''' <summary>
    ''' Options being edited; OnClosing writes the accepted values back into this object.
    ''' </summary>
    Private mOpt As clsOptGrafik
    ''' <summary>
    ''' Only supplies YUrOri and XUrOri for the origin calculation after an OK close; nothing here
    ''' modifies it.
    ''' </summary>
    Private mOptView As clsOptGrafik
    ''' <summary>
    ''' Cached from Opt.DyAusschnitt when Opt is assigned and used for the width total, so later
    ''' changes to Opt's extent are not seen.
    ''' </summary>
    Private mDy As Double
    ''' <summary>
    ''' Cached from Opt.DxAusschnitt when Opt is assigned and used for the height total.
    ''' </summary>
    Private mDx As Double

    ''' <summary>
    ''' True until Load has filled the boxes, so the TextChanged events raised by that filling run
    ''' no recalculation.
    ''' </summary>
    Private mbFirst As Boolean = True
    ''' <summary>
    ''' Set around each programmatic write to a text box, so that box's TextChanged handler skips
    ''' recalculating and the scale and totals do not keep overwriting each other.
    ''' </summary>
    Private mLock As Boolean


    ''' <summary>
    ''' Set only by the OK button; OnClosing validates and saves only when this is set or
    ''' DialogResult is OK.
    ''' </summary>
    Private mCheckData As Boolean
    ''' <summary>
    ''' Controls the second-scale panel at Load and enables that scale's validation and saving.
    ''' </summary>
    Private mWithMassH As Boolean = False
    Private mBez3teDimension As String = "Höhe"

    Public Property WithMassH() As Boolean
        Get
            Return mWithMassH
        End Get
        Set(value As Boolean)
            mWithMassH = value
        End Set
    End Property

    Public Property Bez3teDimension() As String
        Get
            Return mBez3teDimension
        End Get
        Set(value As String)
            ' The name also appears in the second scale's error messages, and the label is updated
            ' immediately.
            mBez3teDimension = value
            LblMassH.Text = "Maßstab " + value
        End Set
    End Property

    Public Property Opt() As clsOptGrafik
        Get
            Return mOpt
        End Get
        Set(ByVal Value As clsOptGrafik)
            mOpt = Value
            ' Value must not be Nothing, because its extents are read straight away.
            mDy = mOpt.DyAusschnitt
            mDx = mOpt.DxAusschnitt
        End Set
    End Property


    Public Property OptView() As clsOptGrafik
        Get
            Return mOptView
        End Get
        Set(ByVal Value As clsOptGrafik)
            mOptView = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills the boxes while mbFirst is still True, then clears it and computes both totals once
    ''' from the loaded scale and margins.
    ''' </summary>
    Private Sub frmEditPrntLinie_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMass.Text = Format(mOpt.MassYWert, "######0.00")
        txtRandLinks.Text = mOpt.UserRandLinks.ToString
        txtRandOben.Text = mOpt.UserRandOben.ToString
        txtRandUnten.Text = mOpt.UserRandUnten.ToString
        txtRandRechts.Text = mOpt.UserRandRechts.ToString

        txtMassH.Text = Format(mOpt.MassZahlH, "######0.00")
        ' Visibility is set only here, so WithMassH must be set before the form is shown.
        panMassH.Visible = mWithMassH

        mbFirst = False
        AktAusmasseBreiteGesamt()
        AktAusmasseHoeheGesamt()


    End Sub



    ''' <summary>
    ''' Width total = (mDy*1000/scale + left and right user margins + Opt's graphic left and right
    ''' margins) / 10. Example: mDy 50, scale 500, user margins 20 and 20, graphic margins 5 and 5
    ''' give 100 + 50 = 150, shown as 15.00. An empty or non-positive scale leaves the box
    ''' untouched, and a conversion error jumps to ErrExit, which also leaves it untouched.
    ''' </summary>
    Private Sub AktAusmasseBreiteGesamt()
        Dim Ausmass As Double
        Dim RandLinks As Double
        Dim RandRechts As Double
        Dim Masstab As Double

        On Error GoTo ErrExit

        If txtMass.Text <> "" Then
            Masstab = ChangePunktToKomma(txtMass.Text)
            If Masstab <= 0 Then
                Exit Sub
            End If
            ' Empty margin boxes count as zero here, although OnClosing rejects them.
            RandLinks = 0
            RandRechts = 0
            If txtRandLinks.Text <> "" Then
                RandLinks = ChangePunktToKomma(txtRandLinks.Text)
            End If
            If txtRandRechts.Text <> "" Then
                RandRechts = ChangePunktToKomma(txtRandRechts.Text)
            End If
            Ausmass = mDy * 1000 / Masstab + RandLinks + RandRechts + Opt.GrafikRandLinks + Opt.GrafikRandRechts
            Ausmass = Ausmass / 10
            ' Lock so txtBreiteGesamt_TextChanged does not call AktMassY and overwrite the scale
            ' just used.
            mLock = True
            txtBreiteGesamt.Text = Format(Ausmass, "0.00")
            mLock = False
        End If

ErrExit:

    End Sub


    ''' <summary>
    ''' Same as the width total but with mDx and the top and bottom margins.
    ''' </summary>
    Private Sub AktAusmasseHoeheGesamt()
        Dim Ausmass As Double
        Dim RandOben As Double
        Dim RandUnten As Double
        Dim Masstab As Double

        On Error GoTo ErrExit

        If txtMass.Text <> "" Then
            Masstab = ChangePunktToKomma(txtMass.Text)
            If Masstab <= 0 Then
                Exit Sub
            End If

            RandOben = 0
            RandUnten = 0
            If txtRandOben.Text <> "" Then
                RandOben = ChangePunktToKomma(txtRandOben.Text)
            End If
            If txtRandUnten.Text <> "" Then
                RandUnten = ChangePunktToKomma(txtRandUnten.Text)
            End If
            Ausmass = mDx * 1000 / Masstab + RandOben + Opt.GrafikRandOben + RandUnten + Opt.GrafikRandUnten
            Ausmass = Ausmass / 10
            mLock = True
            txtHoeheGesamt.Text = Format(Ausmass, "0.00")
            mLock = False

        End If

ErrExit:

    End Sub

    ''' <summary>
    ''' The left margin affects only the width total. Empty text does nothing, and non-numeric text
    ''' shows a message on every change, even while Load fills the box.
    ''' </summary>
    Private Sub txtRandLinks_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRandLinks.TextChanged

        On Error GoTo ErrExit

        If txtRandLinks.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtRandLinks.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktAusmasseBreiteGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If

ErrExit:

    End Sub

    ''' <summary>
    ''' The top margin affects only the height total.
    ''' </summary>
    Private Sub txtRandOben_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRandOben.TextChanged

        On Error GoTo ErrExit

        If txtRandOben.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtRandOben.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktAusmasseHoeheGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If

ErrExit:

    End Sub

    ''' <summary>
    ''' The scale feeds both totals, so both are recomputed.
    ''' </summary>
    Private Sub txtMass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMass.TextChanged


        If txtMass.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtMass.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktAusmasseBreiteGesamt()
                        Call AktAusmasseHoeheGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If

    End Sub

    ''' <summary>
    ''' The user typed a width total: derive the scale from it, then recompute the height with that
    ''' scale. Both helpers write under mLock, so the txtMass and txtHoeheGesamt handlers do not
    ''' react.
    ''' </summary>
    Private Sub txtBreiteGesamt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBreiteGesamt.TextChanged
        If txtBreiteGesamt.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtBreiteGesamt.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktMassY()
                        Call AktAusmasseHoeheGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the width case: the height total drives the scale, and the width follows.
    ''' </summary>
    Private Sub txtHoeheGesamt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHoeheGesamt.TextChanged
        If txtHoeheGesamt.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtHoeheGesamt.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktMassX()
                        Call AktAusmasseBreiteGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inverts AktAusmasseBreiteGesamt: usable width = total*10 minus all four width margins, and
    ''' scale = mDy*1000 / usable width. With the example figures, 15.00 gives 150 - 50 = 100, and
    ''' 50*1000/100 = 500. A non-positive usable width leaves the scale unchanged.
    ''' </summary>
    Private Sub AktMassY()
        Dim MassY As Double
        Dim Mass As Double

        On Error GoTo ErrExit

        If txtBreiteGesamt.Text = "" Then
            Exit Sub
        End If
        MassY = ChangePunktToKomma(txtBreiteGesamt.Text)
        MassY = MassY * 10
        If txtRandLinks.Text <> "" Then
            MassY = MassY - ChangePunktToKomma(txtRandLinks.Text)
        End If
        If txtRandRechts.Text <> "" Then
            MassY = MassY - ChangePunktToKomma(txtRandRechts.Text)
        End If
        MassY = MassY - mOpt.GrafikRandLinks - mOpt.GrafikRandRechts

        If MassY > 0 Then
            Mass = mDy * 1000
            Mass = Mass / MassY
            mLock = True
            txtMass.Text = Format(Mass, "0.0")
            mLock = False
        End If

ErrExit:
    End Sub
    ''' <summary>
    ''' Same inversion for the height total, using mDx and the top and bottom margins.
    ''' </summary>
    Private Sub AktMassX()
        Dim MassX As Double

        On Error GoTo ErrExit
        If txtHoeheGesamt.Text = "" Then
            Exit Sub
        End If
        MassX = ChangePunktToKomma(txtHoeheGesamt.Text)
        MassX = MassX * 10
        If txtRandOben.Text <> "" Then
            MassX = MassX - ChangePunktToKomma(txtRandOben.Text)
        End If
        If txtRandUnten.Text <> "" Then
            MassX = MassX - ChangePunktToKomma(txtRandUnten.Text)
        End If
        MassX = MassX - mOpt.GrafikRandOben - mOpt.GrafikRandUnten
        If MassX > 0 Then
            mLock = True
            txtMass.Text = Format(mDx * 1000 / MassX, "0.00")
            mLock = False
        End If

ErrExit:
    End Sub


    ''' <summary>
    ''' Closes without setting mCheckData, so OnClosing skips validation and saving unless
    ''' DialogResult is OK.
    ''' </summary>
    Private Sub cmdBreak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        mCheckData = True
        Close()
    End Sub

    ''' <summary>
    ''' Runs for every close; the checks below run only for an OK close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Dim col As clsErrCol = New clsErrCol

        If Not mCheckData And Me.DialogResult <> DialogResult.OK Then ' Mono closes on the button's DialogResult before cmdOK_Click
            Exit Sub
        End If

        ' Each field adds at most one message, so the user sees all problems at once.
        If txtRandLinks.Text = "" Then
            col.AddString("Rand links fehlt")
        ElseIf Not IsNumeric(ChangePunktToKomma(txtRandLinks.Text)) Then
            col.AddString("Rand links ungültig")
        End If
        If txtRandOben.Text = "" Then
            col.AddString("Rand oben fehlt")
        ElseIf Not IsNumeric(ChangePunktToKomma(txtRandOben.Text)) Then
            col.AddString("Rand oben ungültig")
        End If
        If txtRandRechts.Text = "" Then
            col.AddString("Rand rechts fehlt")
        ElseIf Not IsNumeric(ChangePunktToKomma(txtRandRechts.Text)) Then
            col.AddString("Rand rechts ungültig")
        End If
        If txtRandUnten.Text = "" Then
            col.AddString("Rand unten fehlt")
        ElseIf Not IsNumeric(ChangePunktToKomma(txtRandUnten.Text)) Then
            col.AddString("Rand unten ungültig")
        End If

        If txtMass.Text = "" Then
            col.AddString("Maßstab für Lage fehlt")
        Else
            If Not IsNumeric(ChangePunktToKomma(txtMass.Text)) Then
                col.AddString("Maßstab für Lage ungültig")
            ElseIf ChangePunktToKomma(txtMass.Text) <= 0 Then
                col.AddString("Maßstabswert für Lage zu klein")
            End If
        End If

        ' The second scale is checked only when its panel is in use.
        If mWithMassH Then
            If txtMassH.Text = "" Then
                col.AddString("Maßstab für " + mBez3teDimension + " fehlt")
            Else
                If Not IsNumeric(ChangePunktToKomma(txtMassH.Text)) Then
                    col.AddString("Maßstab für " + mBez3teDimension + " ungültig")
                ElseIf ChangePunktToKomma(txtMassH.Text) <= 0 Then
                    col.AddString("Maßstabswert für " + mBez3teDimension + " zu klein")
                End If
            End If
        End If

        If txtBreiteGesamt.Text = "" Then
            col.AddString("Ausmaß Breite insgesamt fehlt")
        Else
            If Not IsNumeric(ChangePunktToKomma(txtBreiteGesamt.Text)) Then
                col.AddString("Ausmaß Breite insgesamt ungültig")
            ElseIf ChangePunktToKomma(txtBreiteGesamt.Text) <= 0 Then
                col.AddString("Ausmass für Breite insgesamt zu klein")
            End If
        End If

        ' Keeps the form open. Clearing mCheckData means a later close by other means skips
        ' validation unless DialogResult is OK.
        If col.Count > 0 Then
            MessageBox.Show(col.GetStringAll(), "Fehler")
            mCheckData = False
            e.Cancel = True
            Exit Sub
        End If

        ' Reaching this point means every field written below passed the numeric checks above.
        mOpt.UserRandOben = ChangePunktToKomma(txtRandOben.Text)
        mOpt.UserRandLinks = ChangePunktToKomma(txtRandLinks.Text)
        mOpt.UserRandUnten = ChangePunktToKomma(txtRandUnten.Text)
        mOpt.UserRandRechts = ChangePunktToKomma(txtRandRechts.Text)

        ' Otherwise MassZahlH keeps its previous value.
        If mWithMassH Then
            mOpt.MassZahlH = ChangePunktToKomma(txtMassH.Text)
        End If
        mOpt.MassYWert = ChangePunktToKomma(txtMass.Text)
        ' One scale serves both axes, as in the width and height calculations.
        mOpt.MassXWert = mOpt.MassYWert

        ' Called only after all values are stored; the origin call reads OptView, which must be
        ' assigned.
        mOpt.AktAusmasseGesamtUser()
        mOpt.AktUrsprungGrafikUser(mOptView.YUrOri, mOptView.XUrOri)

    End Sub

    ''' <summary>
    ''' The right margin affects only the width total.
    ''' </summary>
    Private Sub txtRandRechts_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRandRechts.TextChanged
        On Error GoTo ErrExit
        If txtRandRechts.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtRandRechts.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktAusmasseBreiteGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If

ErrExit:
    End Sub

    ''' <summary>
    ''' The bottom margin affects only the height total.
    ''' </summary>
    Private Sub txtRandUnten_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRandUnten.TextChanged
        On Error GoTo ErrExit
        If txtRandUnten.Text <> "" Then
            If IsNumeric(ChangePunktToKomma(txtRandUnten.Text)) Then
                If mbFirst Then
                Else
                    If mLock Then
                    Else
                        Call AktAusmasseHoeheGesamt()
                    End If
                End If
            Else
                MessageBox.Show("ungültige Angabe")
            End If
        End If

ErrExit:
    End Sub

End Class
