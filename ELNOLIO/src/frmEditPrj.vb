''' <summary>
''' A dialog for editing the settings of a ClsELNOLIODoc project. Prj must be set before the form
''' loads, because the Load handler and the browse handlers read mPrj directly. Load copies the
''' document's values into the text boxes and into the ctrlVerw and ctrlAblauf controls. The browse
''' buttons share FileDiaOpen and only fill text boxes, so nothing reaches the document until OK.
''' SaveValues writes everything back, saves the project, and raises the ELNOLIO event with Id 2
''' when the interpolation type, boundary file, boundary flag or isoline file changed.
''' </summary>
Public Class frmEditPrj

    ''' <summary>
    ''' The document is edited in place through this reference, so changes written in SaveValues are
    ''' visible to whoever supplied Prj.
    ''' </summary>
    Private mPrj As ClsELNOLIODoc
    Public Property Prj() As ClsELNOLIODoc
        Get
            Return mPrj
        End Get
        Set(ByVal value As ClsELNOLIODoc)
            mPrj = value
        End Set
    End Property

    ''' <summary>
    ''' SaveValues does not close the form itself; only cmdBreak calls Close here.
    ''' </summary>
    Private Sub CmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' saves changes to project file
        SaveValues()
    End Sub

    ''' <summary>
    ''' Only SaveValues writes to mPrj, so closing keeps unsaved edits out of the document, while
    ''' anything saved by an earlier OK stays saved.
    ''' </summary>
    Private Sub CmdBreak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        ' discards changes, no further action required
        Me.Close()
    End Sub

    Private Sub SaveValues()
        ' save all files and settings
        If Not ctrlVerw.WerteNumerisch() Then Exit Sub
        ' The old values are captured before they are overwritten, so that after saving they can
        ' be compared to decide whether to notify the parent.
        Dim ArtIntOld As Integer = mPrj.ArtInt
        Dim GrenzeOld As String = mPrj.FileGrenze
        Dim boolGrenzeOld As Boolean = mPrj.IsUmringGrenze
        Dim IsoOld As String = mPrj.FileIso

        ' A changed interpolation type discards the isoline file and the Iso and Interpol results.
        ' The cleared text box then flows into FileIso, so a previously set isoline file also
        ' counts as changed.
        If ArtIntOld <> ctrlAblauf.ArtInt Then
            txtFileIso.Text = ""
            mPrj.Iso = Nothing
            mPrj.Interpol = Nothing
        End If

        mPrj.FileIn = Me.txtFileIn.Text
        mPrj.FileLINIV = txtFileLINIV.Text
        mPrj.FileGrenze = txtFileUmring.Text
        mPrj.FileIso = txtFileIso.Text
        mPrj.IsUmringGrenze = chkGrenze.Checked
        mPrj.Ordnung = CInt(Me.ctrlVerw.txtOrdnung.Text)
        mPrj.Genau = CInt(Me.ctrlVerw.txtArtGenau.Text)
        mPrj.Schwerestatus = CInt(Me.ctrlVerw.txtSchwerestatus.Text)
        mPrj.ArtInt = CInt(ctrlAblauf.ArtInt)
        mPrj.Workmodus = CInt(ctrlAblauf.Workmodus)
        mPrj.Arbeitsname = Me.txtArbeitsname.Text
        mPrj.ArchivJahr = Me.txtArchivJahr.Text
        mPrj.ArchivAktNr = Me.txtArchivAkteNr.Text
        ' SaveProjekt returns Nothing or an error collection; errors are shown, but the change
        ' notification below still runs.
        Dim rErr As PelroRix.clsErrCol = mPrj.SaveProjekt()
        If Not rErr Is Nothing Then PelroRix.ShowErrCol(rErr)

        ' Any single difference triggers the notification. For example, toggling only chkGrenze
        ' makes boolGrenzeOld differ and TellToParent(2) is called.
        If ArtIntOld <> mPrj.ArtInt Or GrenzeOld <> mPrj.FileGrenze Or IsoOld <> mPrj.FileIso _
            Or boolGrenzeOld <> mPrj.IsUmringGrenze Then
            TellToParent(2)
        End If

    End Sub

    Private Sub cmdFileIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFileIn.Click
        ' choose file and assign it
        Me.FileDiaOpen.Filter = "LINIV-Punktdateien (*.psi" _
            & mPrj.Hoehenstatus & ")|*.psi" & mPrj.Hoehenstatus & "*|Alle Dateien (*.*)|*.*"
        Me.FileDiaOpen.FileName = "*.psi" & mPrj.Hoehenstatus
        Me.FileDiaOpen.Title = "Punktdatei auswählen"
        If Me.FileDiaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' An empty file name leaves the current path in the text box.
            If Me.FileDiaOpen.FileName <> "" Then
                Me.txtFileIn.Text = Me.FileDiaOpen.FileName
            End If
        End If
    End Sub

    Private Sub frmEditPrj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' display all project parameters
        Me.txtFileIn.Text = mPrj.FileIn
        Me.txtFileLINIV.Text = mPrj.FileLINIV
        Me.ctrlVerw.txtOrdnung.Text = CStr(mPrj.Ordnung)
        Me.ctrlVerw.txtArtGenau.Text = CStr(mPrj.Genau)
        Me.ctrlVerw.txtSchwerestatus.Text = CStr(mPrj.Schwerestatus)
        ctrlAblauf.ArtInt = mPrj.ArtInt
        ctrlAblauf.Workmodus = mPrj.Workmodus
        Me.txtArchivJahr.Text = mPrj.ArchivJahr
        Me.txtArchivAkteNr.Text = mPrj.ArchivAktNr
        Me.txtArbeitsname.Text = mPrj.Arbeitsname
        txtFileUmring.Text = mPrj.FileGrenze
        chkGrenze.Checked = mPrj.IsUmringGrenze
        txtFileIso.Text = mPrj.FileIso
    End Sub

#Region "EventTell"

    Public Event ELNOLIO As ELNOLIOEventHandler

    ''' <summary>
    ''' The Long id is narrowed with CInt into the event args.
    ''' </summary>
    Private Sub TellToParent(ByVal id As Long)
        ' Exceptions thrown by event handlers are swallowed, so a failing subscriber cannot abort
        ' the save that called this.
        Try
            Dim e As New clsELNOLIOEventArgs With {.Id = CInt(id)}
            RaiseEvent ELNOLIO(Me, e)
        Catch
        End Try
        ' DoEvents lets pending window messages be processed after the handlers have run.
        Application.DoEvents()
    End Sub

#End Region

    Private Sub cmdFileUmring_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFileUmring.Click
        ' choose file and assign it
        Me.FileDiaOpen.Filter = "Umringdateien (*.txt)|*.txt*|Alle Dateien (*.*)|*.*"
        Me.FileDiaOpen.FileName = "*.txt"
        Me.FileDiaOpen.Title = "Umringdatei auswählen"
        If Me.FileDiaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Me.FileDiaOpen.FileName <> "" Then
                Me.txtFileUmring.Text = Me.FileDiaOpen.FileName
            End If
        End If
    End Sub

    Private Sub txtFileIn_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileIn.MouseEnter
        ' The tooltip is reset on each mouse enter, so it shows the current full path even when
        ' the box is too narrow to display it.
        ToolTip1.SetToolTip(txtFileIn, txtFileIn.Text)
    End Sub

    Private Sub txtFileLINIV_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileLINIV.MouseEnter
        ToolTip1.SetToolTip(txtFileLINIV, txtFileLINIV.Text)
    End Sub


    Private Sub txtFileUmring_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileUmring.MouseEnter
        ToolTip1.SetToolTip(txtFileUmring, txtFileUmring.Text)
    End Sub


    ''' <summary>
    ''' This works like cmdFileIn, but the extension is ".p" followed by Hoehenstatus.
    ''' </summary>
    Private Sub cmdFileLINIV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFileLINIV.Click
        ' choose file and assign it
        Me.FileDiaOpen.Filter = "LINIV-Punktdateien (*.p" _
            & mPrj.Hoehenstatus & ")|*.p" & mPrj.Hoehenstatus & "*|Alle Dateien (*.*)|*.*"
        Me.FileDiaOpen.FileName = "*.p" & mPrj.Hoehenstatus
        Me.FileDiaOpen.Title = "LINIV-Punktdatei auswählen"
        If Me.FileDiaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Me.FileDiaOpen.FileName <> "" Then
                Me.txtFileLINIV.Text = Me.FileDiaOpen.FileName
            End If
        End If

    End Sub

    Private Sub txtFileIso_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileIso.MouseEnter
        ToolTip1.SetToolTip(txtFileIso, txtFileIso.Text)
    End Sub

    Private Sub cmdFileIso_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFileIso.Click
        ' choose file and assign it
        Me.FileDiaOpen.Filter = "Isoliniendateien (*.txt)|*.txt*|Alle Dateien (*.*)|*.*"
        Me.FileDiaOpen.FileName = "*.txt"
        Me.FileDiaOpen.Title = "Isoliniendatei auswählen"
        If Me.FileDiaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Me.FileDiaOpen.FileName <> "" Then
                Me.txtFileIso.Text = Me.FileDiaOpen.FileName
            End If
        End If
    End Sub
End Class
