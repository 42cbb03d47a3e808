Public Class FrmEditPrg

    '----------------------------------------------------------------------
    '   Einstellungen beim Start des Grid-Programms anzeigen
    '
    Private Sub FrmEditPrg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Reitern Daten anzeigen
        ctrlVerw.txtOrdnung.Text = gOptPrg.Ordnung
        ctrlVerw.txtArtGenau.Text = gOptPrg.Genauigkeitsart
        ctrlVerw.txtSchwerestatus.Text = gOptPrg.Schwerestatus

        ' Ablaufsteuerung     steuert Grid...Programm
        CtrlAblauf.ArtInt = gOptPrg.Interpolationsart
        CtrlAblauf.Workmodus = gOptPrg.Workmodus

        ' Sonstiges
        txtEditor.Text = gOptPrg.FileEditor
        ' The path boxes are read-only, so paths can change only through the file dialogs below.
        txtFileKoeff.Text = gOptPrg.FileSP
        txtFileUmring.Text = gOptPrg.FileGrenze
        ' The check box is disabled in the designer and nothing here enables it, so this value is
        ' only passed through unchanged to the OK handler.
        chkGrenze.Checked = gOptPrg.IsUmringGrenze

        ' Updateprüfung
        ChkUpdateprüfung.Checked = gOptPrg.Versionsprüfung

    End Sub

    '-----------------------------------------------------
    '  Übernahme und Speichern neuer Werte
    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If Not ctrlVerw.WerteNumerisch() Then Me.DialogResult = DialogResult.None : Exit Sub

        ' Verwaltungsdaten
        gOptPrg.Ordnung = ctrlVerw.txtOrdnung.Text
        gOptPrg.Genauigkeitsart = ctrlVerw.txtArtGenau.Text
        gOptPrg.Schwerestatus = ctrlVerw.txtSchwerestatus.Text

        ' Ablaufsteuerung
        gOptPrg.Interpolationsart = CtrlAblauf.ArtInt
        gOptPrg.Workmodus = CtrlAblauf.Workmodus

        ' Sonstiges
        gOptPrg.FileEditor = txtEditor.Text
        gOptPrg.FileSP = txtFileKoeff.Text
        gOptPrg.FileGrenze = txtFileUmring.Text
        gOptPrg.IsUmringGrenze = chkGrenze.Checked

        ' Updateprüfung
        gOptPrg.Versionsprüfung = ChkUpdateprüfung.Checked

        ' Speichern der Werte in XML-Datei
        gOptPrg.SaveOptions()

        ' The OK button's DialogResult already closes a modal dialog; Close also ends the form
        ' when it is shown modelessly.
        Me.Close()
    End Sub

    Private Sub CmdBreak_Click(sender As Object, e As EventArgs) Handles cmdBreak.Click
        ' Nothing is written to gOptPrg here, so every edit made in the dialog is discarded.
        Me.Close()
    End Sub

    Private Sub CmdFileEditor_Click(sender As Object, e As EventArgs) Handles cmdFileEditor.Click

        ' Dialog S:* zum öffnen von Files aufbauen
        FileDiaOpen.Filter = "Editierprogramme (*.exe)|*.exe*|Alle Dateien (*.*)|*.*"
        ' The filename preset makes the dialog list matching files. The filter "*.exe*" also
        ' matches longer extensions beginning with .exe.
        FileDiaOpen.FileName = "*.exe"
        FileDiaOpen.Title = "Editierprogramm auswählen"
        ' Wurde die Dateiauswahl Beendet bzw. Abbruch
        If FileDiaOpen.ShowDialog() = DialogResult.OK Then

            ' Ist ein File ausgewählt worden ?
            If FileDiaOpen.FileName <> "" Then
                ' Only an OK with a non-empty name replaces the path, so cancelling keeps the
                ' previous value.
                txtEditor.Text = FileDiaOpen.FileName
            End If
        End If

    End Sub

    Private Sub CmdFileKoeff_Click(sender As Object, e As EventArgs) Handles cmdFileKoeff.Click

        ' Dialog S:* zum öffnen von Files aufbauen
        FileDiaOpen.Filter = "Koeffizientendateien (*.koeff)|*.koeff*|Alle Dateien (*.*)|*.*"
        FileDiaOpen.FileName = "*.koeff"
        FileDiaOpen.Title = "Koeffizientendatei auswählen"
        ' Wurde die Dateiauswahl Beendet bzw. Abbruch
        If FileDiaOpen.ShowDialog() = DialogResult.OK Then

            ' Ist ein File ausgewählt worden ?
            If FileDiaOpen.FileName <> "" Then
                txtFileKoeff.Text = FileDiaOpen.FileName
            End If
        End If

    End Sub

    Private Sub TxtFileKoeff_MouseEnter(sender As Object, e As EventArgs) Handles txtFileKoeff.MouseEnter

        ' The tooltip is reset on each entry so it shows the current full path, which may be
        ' longer than the box.
        ToolTip1.SetToolTip(txtFileKoeff, txtFileKoeff.Text)

    End Sub

    Private Sub TxtEditor_MouseEnter(sender As Object, e As EventArgs) Handles txtEditor.MouseEnter

        ToolTip1.SetToolTip(txtEditor, txtEditor.Text)

    End Sub

    Private Sub CmdFileUmring_Click(sender As Object, e As EventArgs) Handles cmdFileUmring.Click

        ' Dialog S:* zum öffnen von Files aufbauen
        FileDiaOpen.Filter = "Umringdateien (*.txt)|*.txt*|Alle Dateien (*.*)|*.*"
        FileDiaOpen.FileName = "*.txt"
        FileDiaOpen.Title = "Umringdatei auswählen"
        ' Wurde die Dateiauswahl Beendet bzw. Abbruch
        If FileDiaOpen.ShowDialog() = DialogResult.OK Then

            ' Ist ein File ausgewählt worden ?
            If FileDiaOpen.FileName <> "" Then
                txtFileUmring.Text = FileDiaOpen.FileName
            End If
        End If

    End Sub

    Private Sub TxtFileUmring_MouseEnter(sender As Object, e As EventArgs) Handles txtFileUmring.MouseEnter

        ToolTip1.SetToolTip(txtFileUmring, txtFileUmring.Text)

    End Sub


End Class
