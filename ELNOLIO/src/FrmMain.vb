' Main MDI window: it reads a project file name from the command line, loads the program options,
' builds the recent-files menu and manages one current project held in mAktPrj through opening,
' viewing, computing, saving and closing. Opening runs OpenProjekt, CheckData and OpenFiles on a
' fresh document and gathers their messages into one error collection, which decides whether the
' document becomes current. Child windows are found again by their exact title text, so most views
' are reused rather than opened twice. Child forms report back through OnELNOLIOEvent, which
' reloads the project or passes messages on to the graphics window. mErr keeps the last error
' collection for the info window and the "last messages" menu, and several menu commands run file
' conversions and an ODBC delete that do not touch the current project.
Option Strict Off
Option Explicit On

Imports System.IO
Imports PelroRix
Imports PelroRix.modFB712EngTools
Imports IsoLib
Imports NivDatenLib
Imports System.Data.Odbc


Public Class FrmMain
    ''' <summary>
    ''' Window titles double as lookup keys: FindMdiFrm and FindAppFrm match on Form.Text, so
    ''' changing one of these strings changes which open window a later call finds.
    ''' </summary>
    Private Const WINNAME_INFO As String = "Infofenster"

    Private Const WINNAME_VIEW_SP As String = "Stützpunkte"
    Private Const WINNAME_VIEW_NP As String = "Neupunkte"
    Private Const WINNAME_VIEW_GRAFIK As String = "Grafik"
    Private Const WINNAME_VIEW_FILEPROT_FF As String = "Protokolldatei"
    Private Const WINNAME_VIEW_FILERESULT_FF As String = "Ergebnisdatei"
    Private Const WINNAME_VIEW_FILEPRJ_FF As String = "Verfahrensdatei"
    Private Const WINNAME_VIEW_FILEAFIS_FF As String = "AFIS-Übernahmedatei"
    Private Const WINNAME_VIEW_FILELINIV_FF As String = "zu aktualisierende LINIV-Datei"
    Private Const WINNAME_VIEW_FILEIN_FF As String = "Eingabedatei"
    Private Const WINNAME_VIEW_PROJEKT As String = "Verfahrenseinstellungen"

    ''' <summary>
    ''' ODBC data source name, used both in the confirmation question and in the connection string
    ''' "DSN=" &amp; DSN_DIGIATLAS of DeleteAnoInDigiAtlas.
    ''' </summary>
    Private Const DSN_DIGIATLAS As String = "DigiAtlas"

    ''' <summary>
    ''' Current project; Nothing means no project is loaded. PrgAktView hides menWork, menViews and
    ''' tbStart in that case, and handlers that use this field without a check rely on that.
    ''' </summary>
    Private mAktPrj As ClsELNOLIODoc
    ''' <summary>
    ''' Project file name taken from the command line in FrmMain_Load and opened at the end of Load
    ''' when it is not empty.
    ''' </summary>
    Private mFilename As String

    ''' <summary>
    ''' Menu items created once in FrmMain_Load, one per recent-file slot; item i shows
    ''' RecentFiles.Files(i).
    ''' </summary>
    Private mViewRecFiles As New ArrayList()
    ''' <summary>
    ''' Last error collection; ShowErrColMDI displays it, so callers assign it before calling that
    ''' method.
    ''' </summary>
    Private mErr As clsErrCol

    ''' <summary>
    ''' Order matters: command-line name first, then options (everything below reads gOptPrg), then
    ''' the recent-file items, then menus, then the project is opened and the title and update check
    ''' are handled.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ArgsList As ArrayList

        Dim argStrs() As String
        '========================
        argStrs = Environment.GetCommandLineArgs

        If argStrs.Length > 1 Then

            ' The first argument is split with "/" as separator and its first token becomes the
            ' project file name; further tokens are not used here.
            ArgsList = TokensToArrayList2(argStrs(1), "/")
            If Not ArgsList Is Nothing Then
                If ArgsList.Count > 0 Then
                    Me.Filename = ArgsList(0)
                End If
            End If

        End If

        ' Options laden
        gOptPrg = New ClsOptPrg
        ' LoadOptions returns Nothing on success; any collection is shown modally before the
        ' application is asked to exit.
        Dim rErr As clsErrCol = gOptPrg.LoadOptions
        If Not rErr Is Nothing Then
            ' was gefunden
            '-------------
            Call ShowErrCol(rErr)
            Application.Exit()
        End If

        ' letzte Verfahren (MRU)

        For intTmp As Integer = 0 To gOptPrg.RecentFiles.MaxFiles - 1
            ' Each slot item is named "RecFile" plus its index and hidden until AktViewRecentFiles
            ' fills it; all of them share MenRecentFiles_Click, which reads the file path from the
            ' item's Text.
            Dim ToolStripItem As ToolStripMenuItem = menRecentFiles.DropDownItems.Add("RecFile" + intTmp.ToString, Nothing, AddressOf MenRecentFiles_Click)
            ToolStripItem.Name = "RecFile" + intTmp.ToString
            ToolStripItem.Visible = False
            mViewRecFiles.Add(ToolStripItem)
        Next

        Dim mErr As New clsErrCol()


        ' Sets the menus for the "no project" state before a command-line project is opened;
        ' PrjOpenNeu calls PrgAktView again when it ends.
        Call PrgAktView()

        If mFilename <> "" Then
            ' GetFullPath resolves a relative command-line path against the current directory, so
            ' the recent-files list receives an absolute path.
            Call PrjOpenNeu(Path.GetFullPath(mFilename))
        End If

        ' Appended to the title that PrgAktView or PrjOpenNeu has just set.
        Me.Text = Me.Text & "  " & Versionen.Versionsinfo

        ' The update check runs only when the option asks for it and the program is not running
        ' inside the IDE.
        If gOptPrg.Versionsprüfung And Not Versionen.IsExecutedInIDE Then
            Versionen.UpdateCheck("")
        End If
    End Sub

    ''' <summary>
    ''' Closing is cancelled when PrjClose returns False, that is when the user declines in one of
    ''' its questions.
    ''' </summary>
    Private Sub FrmELNOLIO_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        e.Cancel = Not PrjClose()
    End Sub

    ''' <summary>
    ''' Read in FrmMain_Load to decide whether a project is opened at start.
    ''' </summary>
    Public Property Filename() As String
        Get
            Filename = mFilename
        End Get
        Set(ByVal Value As String)
            mFilename = Value
        End Set
    End Property


    Private Sub MenPrjOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menPrjOpen.Click
        StartPrjOpenNeu()
    End Sub

    ''' <summary>
    ''' Opens a project file as the new current project. A fresh document gets option defaults, then
    ''' OpenProjekt, CheckData and OpenFiles run in that order; an error collection with ErrCode -1
    ''' from any of them stops the sequence, other codes are kept as warnings and the next step
    ''' runs. Only when all three pass is the document made current and added to the recent files.
    ''' Messages end up in mErr and the info window.
    ''' </summary>
    Public Sub PrjOpenNeu(ByVal Filename As String)
        Dim rErr As clsErrCol = Nothing
        Dim rErrCol As New clsErrCol(-2)

        ' Closing the current project may ask the user; if he cancels, the jump to ende_ skips all
        ' messages and the old project stays loaded.
        If Not mAktPrj Is Nothing Then
            If Not PrjClose() Then
                GoTo ende_
            End If
        End If

        Dim rPrj As New ClsELNOLIODoc
        ' Defaults from the program options are copied before the project file is read.
        Call SetStandard(rPrj)

        rErr = rPrj.OpenProjekt(Filename)
        If Not rErr Is Nothing Then rErrCol.AddCol(rErr)
        ' Example: OpenProjekt returns a collection with ErrCode 0; it is added as a warning and
        ' CheckData still runs. With ErrCode -1 the whole block is skipped and mAktPrj stays
        ' Nothing.
        If rErr Is Nothing OrElse rErr.ErrCode <> -1 Then
            rErr = rPrj.CheckData
            If Not rErr Is Nothing Then
                rErrCol.AddCol(rErr)
                ' A file whose data check fails with -1 is taken out of the recent-files list and
                ' the options are saved, so the broken entry does not come back at next start.
                If rErr.ErrCode = -1 Then
                    If Filename <> "" Then
                        gOptPrg.RecentFiles.RemoveFile(Filename)
                        gOptPrg.SaveOptions()
                    End If
                    GoTo meldung_
                End If
            End If

            rErr = rPrj.OpenFiles()
            If Not rErr Is Nothing Then
                rErrCol.Add(rErr)
                If rErr.ErrCode = -1 Then
                    GoTo meldung_
                End If
            End If

            ' Only reached after all three steps passed without -1; on any earlier exit mAktPrj
            ' keeps the Nothing that PrjClose left.
            mAktPrj = rPrj
            ' in Options aufnehmen und speichern

            gOptPrg.RecentFiles.AddFile(Filename)
            gOptPrg.SaveOptions()

            If Not mAktPrj Is Nothing Then
                ' ------------------------------
                Call ShowProjekt()
            End If
        End If

' Reached on success and on failure. An empty collection becomes Nothing; otherwise the name marks
' it as error when the combined ErrCode is -1 and as warning otherwise.
meldung_:
        If rErrCol.Count = 0 Then
            rErrCol = Nothing
        ElseIf rErrCol.ErrCode = -1 Then
            rErrCol.Name = "Fehler beim Öffnen des Verfahren: " & rPrj.PrjName
        Else
            rErrCol.Name = "Warnung beim Öffnen des Verfahren: " & rPrj.PrjName
        End If
        ' mErr is replaced even with Nothing, so a clean open clears the messages of the previous
        ' action.
        mErr = rErrCol
        If Not mErr Is Nothing Then
            ShowErrColMDI()
        End If

ende_:
        ' Every path, the cancelled close included, ends here so menus and title match whether a
        ' project is now loaded.
        Call PrgAktView()
    End Sub

    ''' <summary>
    ''' Copies the default settings from the program options into a new document; the boundary file
    ''' is copied only when the boundary option is switched on.
    ''' </summary>
    Private Sub SetStandard(ByVal rPrj As ClsELNOLIODoc)
        '============================================

        rPrj.ArtInt = gOptPrg.Interpolationsart
        rPrj.Schwerestatus = gOptPrg.Schwerestatus
        rPrj.Ordnung = gOptPrg.Ordnung
        rPrj.Genau = gOptPrg.Genauigkeitsart
        rPrj.Workmodus = gOptPrg.Workmodus
        rPrj.Hoehenstatus = gOptPrg.Hoehenstatus
        rPrj.StrFormatNPMGal = gOptPrg.StrFormatNPMGal
        rPrj.DIsoGili = gOptPrg.DIsoGili
        rPrj.DIsoHoeli = gOptPrg.DIsoHoeli
        rPrj.DIsoFlaeche = gOptPrg.DIsoFlaeche
        rPrj.IsoSchwellwert = gOptPrg.Schwellwert
        rPrj.IsUmringGrenze = gOptPrg.IsUmringGrenze
        If gOptPrg.IsUmringGrenze Then
            rPrj.FileGrenze = gOptPrg.FileGrenze
        End If
        rPrj.ViewsGrafik = gOptPrg.ViewsGrafik
        rPrj.ViewsIso = gOptPrg.ViewsIso
    End Sub

    ''' <summary>
    ''' Rebuilds title and menu state: everything project-related is first switched off, then
    ''' switched on when mAktPrj is set. menRecentFiles is disabled here for a loaded project, but
    ''' AktViewRecentFiles runs last and enables it again whenever the recent list is not empty.
    ''' </summary>
    Private Sub PrgAktView()
        ' zeigt die werden Menus und die Toolstripmenus an bzw. nicht an
        '---------------------------------------------------------------

        ' Grundeinstellung, kein Verfahren geladen 
        ' -----------------------------------------
        tbStart.Visible = False

        menWork.Visible = False
        menViews.Visible = False

        menPrjClose.Enabled = False
        menPrjSave.Enabled = False

        If Not mAktPrj Is Nothing Then
            ' ein Projekt ist geladen
            '-------------------------
            Me.Text = Application.ProductName & " -  " & mAktPrj.FilePrj

            tbStart.Visible = True

            menWork.Visible = True
            menViews.Visible = True

            menPrjClose.Enabled = True
            menPrjSave.Enabled = True

            menRecentFiles.Visible = True
            menRecentFiles.Enabled = False

            Call PrjAktView()
        Else
            Me.Text = Application.ProductName & " - Kein Verfahren geladen"
            ' Without a project the status bar shows the interpolation type from the program
            ' options.
            Call Me.ShowInfoArtInt(gOptPrg.Interpolationsart)
        End If

        AktViewRecentFiles()
    End Sub

    ''' <summary>
    ''' Brings the recent-file items in line with gOptPrg.RecentFiles.Files. Entries are mapped by
    ''' position, so entry i uses item i; the list must not hold more entries than the items created
    ''' in FrmMain_Load.
    ''' </summary>
    Private Sub AktViewRecentFiles()
        Dim aktControl As Object
        Dim strName As String
        '=================================

        ' erst mal alle weg
        If mViewRecFiles.Count > 0 Then
            ' Slots 0 to 3 are hidden before the current list is applied.
            For i As Integer = 0 To 3
                aktControl = mViewRecFiles(i)
                aktControl.Visible = False
            Next
        End If


        If gOptPrg.RecentFiles.Files.Count > 0 Then
            ' Menu aktivieren und die Dateien zuweisen

            menRecentFiles.Enabled = True

            For intTmp As Integer = 0 To gOptPrg.RecentFiles.Files.Count - 1
                ' RecentFile-Pfad und Dateiname (LONG!) extrahieren
                strName = gOptPrg.RecentFiles.Files(intTmp)

                ' The full path is stored as item text; MenRecentFiles_Click uses that text
                ' directly as the file to open.
                aktControl = mViewRecFiles(intTmp)  ' the ToolStripMenuItem object for the recent file
                aktControl.Text = strName           ' set its text
                aktControl.Visible = True

            Next

        Else
            ' Menu deaktivieren, keine recent files		
            menRecentFiles.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the current project's interpolation type in the status bar; does nothing without a
    ''' project.
    ''' </summary>
    Private Sub PrjAktView()
        '======================
        If ((Not mAktPrj Is Nothing)) Then
            Call ShowInfoArtInt(mAktPrj.ArtInt)
        End If


    End Sub

    Private Sub MenViewGrafik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menViewGrafik.Click
        ShowGrafik()
    End Sub

    ''' <summary>
    ''' Shows the graphics window, creating it once and bringing it to front afterwards. A new
    ''' window gets points, iso object and settings from mAktPrj; scale and colours come from the
    ''' options first and are replaced by the project's own iso-surface scale and colours when those
    ''' are complete. Any exception, including one from a missing project part, is shown as a
    ''' message.
    ''' </summary>
    Private Sub ShowGrafik()
        '==================
        Try
            Dim rWinName As String = WINNAME_VIEW_GRAFIK
            Dim rForm As Form = FindMdiFrm(rWinName)

            If rForm Is Nothing Then

                Dim rFrm As New frmViewELNOLIOGrafik

                rFrm.SP = mAktPrj.SPunkte
                rFrm.NP = mAktPrj.NPunkte
                rFrm.Prj = mAktPrj
                rFrm.Iso = mAktPrj.Iso


                ' Events from the graphics window come back to OnELNOLIOEvent through this
                ' delegate rather than through AddHandler.
                rFrm.ELNOLIOEvent = New ELNOLIOEventHandler(AddressOf OnELNOLIOEvent)

                ' Format der Interwerte aus Schnittstellendateien
                rFrm.FormatInterwert = mAktPrj.FormatInterwert

                ' Grafikeinstellungen
                rFrm.DIsoGili = mAktPrj.DIsoGili
                rFrm.DIsoHoeli = mAktPrj.DIsoHoeli
                rFrm.DIsoFlaeche = mAktPrj.DIsoFlaeche

                ' Einstellungen für die Isolinienmap
                If Not gOptPrg.IsoScala Is Nothing Then
                    ' Option defaults; they stay in effect when the project has no complete iso
                    ' surfaces.
                    rFrm.ScalaIsoFlaechen = gOptPrg.IsoScala.CloneMe
                End If
                If Not gOptPrg.Colors Is Nothing Then
                    rFrm.ColorsIsoFlaechen = gOptPrg.Colors.CloneMe
                End If


                ' Scala und Colors überschreiben die Voreinstellungen
                '------------------------------------------------------
                If Not mAktPrj.Iso Is Nothing AndAlso mAktPrj.Iso.IsIsoFlaechenComplete Then

                    ' reset der Isofarben auf die Originalfarben
                    '-------------------------------------------
                    If Not mAktPrj.Iso.IsoFlaechen.Scala Is Nothing Then
                        rFrm.ScalaIsoFlaechen = mAktPrj.Iso.IsoFlaechen.Scala
                    End If

                    If Not mAktPrj.Iso.IsoFlaechen.Colors Is Nothing Then
                        rFrm.ColorsIsoFlaechen = mAktPrj.Iso.IsoFlaechen.Colors
                    End If


                End If

                ' weitere Einstellungen übernehmen - Global und Projektweise
                '------------------------------------------------------------
                rFrm.TransparenzFlaeche = gOptPrg.TransparenzIsoFlaeche
                rFrm.MinAuWi = gOptPrg.MinAuWi

                ' The boundary and the map layers are set on the window before it is shown.
                rFrm.Umring = mAktPrj.UmringGrenze.GetUmring()
                rFrm.WMSLayers = gOptPrg.WMSLayers

                '------
                rFrm.Text = rWinName
                ' The title is set before Show so FindMdiFrm finds this window by
                ' WINNAME_VIEW_GRAFIK on later calls.
                rFrm.MdiParent = Me
                rFrm.Show()

            Else
                rForm.BringToFront()
            End If
        Catch ex As Exception
            MsgBox("Grafik kann nicht angezeigt werden: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the project settings window once and brings it to front afterwards; errors while
    ''' creating it end in one message box.
    ''' </summary>
    Private Sub ShowProjekt()
        ' anzeigen der Daten und des prüfbaren Isoobjektes 
        '-------------------------------------------------

        ' schon anzeigen?
        '-----------------
        On Error GoTo err_
        Dim rWinName As String = WINNAME_VIEW_PROJEKT
        Dim rForm As Form = FindMdiFrm(rWinName)

        If rForm Is Nothing Then
            Dim rFrm As New frmEditPrj
            rFrm.Prj = mAktPrj
            ' Events from the settings window reach OnELNOLIOEvent; id 2 there makes UpdateProjekt
            ' close all windows and call this method again.
            AddHandler rFrm.ELNOLIO, AddressOf OnELNOLIOEvent

            rFrm.Text = rWinName
            rFrm.MdiParent = Me
            rFrm.Show()
        Else
            rForm.BringToFront()
        End If

        Exit Sub
err_:
        MsgBox("Verfahrenseinstellungen kann nicht angezeigt werden")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Refreshes the settings window by closing and reopening it, so it is built from the current
    ''' values of mAktPrj; when it is not open nothing happens.
    ''' </summary>
    Private Sub UpdateProjektFrm()
        ' anzeigen der Daten und des prüfbaren Isoobjektes 
        '-------------------------------------------------

        ' schon anzeigen?
        '-----------------
        On Error GoTo Err_
        Dim rWinName As String = WINNAME_VIEW_PROJEKT
        Dim rForm As Form = FindMdiFrm(rWinName)

        If rForm Is Nothing Then
            Exit Sub
        Else
            rForm.Close()
            Call ShowProjekt()

        End If

        Exit Sub
Err_:
        MsgBox("Verfahrenseinstellungen kann nicht angezeigt werden")
        Exit Sub
    End Sub

    Private Sub MenEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The clicked item's text is the file path. A missing file is removed from the list, the
    ''' options are saved and the menu rebuilt before returning; an existing file goes to
    ''' PrjOpenNeu.
    ''' </summary>
    Private Sub MenRecentFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Verfahren laden MRU
        '---------------------
        Dim rToolStripItem As ToolStripMenuItem = sender
        Dim rFilename As String = rToolStripItem.Text

        If System.IO.File.Exists(rFilename) = False Then
            MsgBox("Verfahrensdatei " & rFilename & " nicht gefunden")
            ' aus den recentFiles rausnehmen
            gOptPrg.RecentFiles.RemoveFile(rFilename)
            gOptPrg.SaveOptions()
            AktViewRecentFiles()
            Exit Sub
        Else
            Call PrjOpenNeu(rFilename)
            Exit Sub
        End If
    End Sub


    Private Sub MenPrgInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenPrgInfo.Click
        ' Modal info dialog, disposed right after it closes.
        Dim rFrm As New FrmLogo()
        rFrm.ShowDialog()
        rFrm.Dispose()
    End Sub

    Private Sub MenDoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenDoku.Click
        HilfeStarten()
    End Sub

    ''' <summary>
    ''' Opens the PDF named after the product in the program folder: StartupPath, a backslash,
    ''' ProductName and "Dokumentation.pdf". The file is handed to explorer via Shell; an error
    ''' raised by Shell ends in a message with the path.
    ''' </summary>
    Private Sub HilfeStarten()
        '=========================
        Dim DocuFile As String
        '---------------------------
        DocuFile = Application.StartupPath & "\" & Application.ProductName & "Dokumentation.pdf"

        On Error GoTo err_
        Dim intTmp As Long = Shell("explorer " & DocuFile, AppWinStyle.NormalFocus)

        Exit Sub
err_:
        MsgBox("Datei " & DocuFile & " konnte nicht geladen werden")

    End Sub

    ''' <summary>
    ''' MdiChildren returns an array, so closing windows inside the loop does not change the
    ''' collection being walked.
    ''' </summary>
    Private Sub CloseMDIWindows()
        ' alle offenen Fenster schließen 
        '--------------------------------------
        ' Schleife über alle offenen Fenster

        For Each MDIform As Form In Me.MdiChildren

            MDIform.Close()

        Next MDIform
    End Sub

    ''' <summary>
    ''' Asks the result, protocol and graphics windows to reload. The first two are found by
    ''' constant, a space and the file path, so they are updated only if their title was built the
    ''' same way. UpdateView is bound at run time, which Option Strict Off allows.
    ''' </summary>
    Private Sub UpdateWinResults()
        ' Ergebnis-, Protokoll- und Grafikfenster aktualisieren
        '--------------------------------------------------------

        Dim FrmName As String

        FrmName = WINNAME_VIEW_FILERESULT_FF & " " & mAktPrj.FileOut
        Dim rForm As Object = FindMdiFrm(FrmName)

        If rForm Is Nothing = False Then
            rForm.UpdateView()
        End If

        FrmName = WINNAME_VIEW_FILEPROT_FF & " " & mAktPrj.FileProtokoll
        rForm = FindMdiFrm(FrmName)

        If rForm Is Nothing = False Then
            rForm.UpdateView()
        End If


        FrmName = WINNAME_VIEW_GRAFIK
        rForm = FindMdiFrm(FrmName)

        If rForm Is Nothing = False Then
            rForm.UpdateView()
        End If

    End Sub
    ''' <summary>
    ''' Calls UpdateView on every child window; children without that member raise an error at run
    ''' time, which the empty Catch ignores so the loop goes on.
    ''' </summary>
    Private Sub UpdateMDIWindows()
        ' alle offenen Fenster updaten
        '--------------------------------------
        Dim rForm As Object

        For Each rForm In Me.MdiChildren

            Try
                rForm.UpdateView()
            Catch

            End Try

        Next rForm

    End Sub

    Private Sub MenPrjClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menPrjClose.Click
        Call PrjClose()
    End Sub

    ''' <summary>
    ''' Returns True when no project is loaded or it was closed, False when the user stops it.
    ''' Unsaved iso values are asked about first, then the project is saved without asking when
    ''' SavePrjClosing is set, or the user is asked when it was changed. Only then are the field
    ''' cleared, the child windows closed and the menus reset.
    ''' </summary>
    Private Function PrjClose() As Boolean
        '****************************
        If mAktPrj Is Nothing Then
            Return True
        End If


        ' Iso geändert?
        '--------------
        If Not mAktPrj.Iso Is Nothing Then
            If mAktPrj.Iso.ChangedIso Then
                Dim iret As Integer = MsgBox("Isowerte verändert, aber nicht gespeichert, trotzdem fortfahren?", MsgBoxStyle.YesNo)
                If iret = vbNo Then
                    Return False
                End If
            End If
        End If

        ' Projekt speichern?
        '-------------------
        If gOptPrg.SavePrjClosing Then
            Call PrjSave()
        ElseIf Me.mAktPrj.Changed Then
            ' Yes saves, No closes without saving, Cancel keeps the project open.
            Dim iret As Integer = MsgBox("Verfahren " & mAktPrj.FilePrj & " geändert, speichern?", vbYesNoCancel)
            If iret = vbCancel Then
                Return False
            ElseIf iret = vbYes Then
                ' speichern
                '----------
                Call PrjSave()
            End If
        End If

        ' alles, weg
        '-----------
        mAktPrj = Nothing
        Call CloseMDIWindows()
        Call PrgAktView()


        Return True

    End Function

    ''' <summary>
    ''' Errors are shown modally and kept in mErr; the status bar is refreshed afterwards.
    ''' </summary>
    Private Sub PrjSave()
        ' Speichern des Projekts
        '-----------------------
        mErr = mAktPrj.SaveProjekt()
        If Not mErr Is Nothing Then
            ShowErrCol(mErr)
        End If
        Call PrjAktView()
    End Sub

    ''' <summary>
    ''' Support and new points share one view class; IsSP chooses the set, and the different titles
    ''' let both windows be open together.
    ''' </summary>
    Private Sub MenViewSP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menViewSP.Click
        '------------------------------------------------------------------
        Dim rFrmStpkt As Form

        ' schon anzeigen?
        '-----------------
        On Error GoTo err_
        rFrmStpkt = FindMdiFrm(WINNAME_VIEW_SP)
        If rFrmStpkt Is Nothing Then
            Dim rFrm As New frmViewELNOLIOPunkte
            AddHandler rFrm.ELNOLIO, AddressOf OnELNOLIOEvent
            rFrm.IsSP = True
            rFrm.AktPrj = mAktPrj

            rFrm.Text = WINNAME_VIEW_SP
            rFrm.MdiParent = Me
            rFrm.Show()
        Else
            CType(rFrmStpkt, frmViewELNOLIOPunkte).BringToFront()
        End If
' Any error jumps here and ends the handler without a message.
err_:
    End Sub

    Private Sub MenViewNP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menViewNP.Click
        '------------------------------------------------------------------
        Dim rFrmStpkt As Form

        ' schon anzeigen?
        '-----------------
        On Error GoTo err_
        rFrmStpkt = FindMdiFrm(WINNAME_VIEW_NP)
        If rFrmStpkt Is Nothing Then
            Dim rFrm As New frmViewELNOLIOPunkte()

            AddHandler rFrm.ELNOLIO, AddressOf OnELNOLIOEvent
            rFrm.IsSP = False
            rFrm.AktPrj = mAktPrj

            rFrm.Text = WINNAME_VIEW_NP
            rFrm.MdiParent = Me
            rFrm.Show()
        Else
            CType(rFrmStpkt, frmViewELNOLIOPunkte).BringToFront()
        End If
' Any error jumps here and ends the handler without a message.
err_:
    End Sub

    ''' <summary>
    ''' Returns the first MDI child whose title equals the given text, or Nothing. The comparison is
    ''' binary, so case and every character of the title must match.
    ''' </summary>
    Private Function FindMdiFrm(ByVal titel As String) As Form
        ' sucht ein offenes Fenster nach dem Winname
        '--------------------------------------------
        ' Schleife über alle offenen Fenster
        For Each MDIform As Form In Me.MdiChildren

            If MDIform.Text = titel Then
                Return MDIform
            End If

        Next MDIform

        Return Nothing

    End Function

    ''' <summary>
    ''' Displays mErr in the info window: a new window gets it on creation, an existing one gets the
    ''' new collection and rebuilds its tree with ShowTree. Errors while showing end silently.
    ''' </summary>
    Private Sub ShowErrColMDI()
        ' zeigt das Fehlerprotokoll als MDI-window an
        '----------------------------------------------
        On Error GoTo err_

        Dim rFrm As Form
        rFrm = FindMdiFrm(WINNAME_INFO)

        If rFrm Is Nothing Then
            Dim frmErr As New frmErrCol()

            frmErr.Err = mErr
            frmErr.Text = WINNAME_INFO
            frmErr.MdiParent = Me
            frmErr.Show()

        Else
            Dim frmTest As frmErrCol = rFrm
            frmTest.Err = mErr

            frmTest.ShowTree()
            frmTest.BringToFront()

        End If

        Exit Sub
err_:
    End Sub


    Private Sub MenInterpolation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menInterpolation.Click
        Call StartBerechnung()
    End Sub

    ''' <summary>
    ''' File.Delete raises no error when a file does not exist, so a first computation without old
    ''' results passes here.
    ''' </summary>
    Private Sub DeleteResults()
        ' Löschen der Ergebnisdatei und der Protokolldatei
        ' ------------------------------------------------

        ' loeschen der beiden Dateien
        ' ----------------------------
        System.IO.File.Delete(mAktPrj.FileOut)
        System.IO.File.Delete(mAktPrj.FileProtokoll)

    End Sub

    ''' <summary>
    ''' Starts the interpolation of the current project. An unsaved project may be saved first, old
    ''' result and protocol files are deleted, the graphics window is closed, and the modal control
    ''' form runs the computation. Its error object decides between a success message and the info
    ''' window, and the result windows are refreshed at the end.
    ''' </summary>
    Private Sub StartBerechnung()
        Dim intResp As Integer
        '-------------------------

        ' erst mal checken, ob geändert und evtl. eine Abfrage zum Speichern
        '--------------------------------------------------
        If mAktPrj.Changed Then

            ' Cancel leaves before anything is deleted; No goes on with the unsaved settings still
            ' in memory.
            intResp = MsgBox("Verfahren wurde geändert, speichern?", MsgBoxStyle.YesNoCancel)
            If intResp = vbCancel Then
                'gleich raus
                Exit Sub
            ElseIf intResp = vbYes Then
                Call PrjSave()
            End If

        End If


        ' Dateien löschen
        Call DeleteResults()

        ' View der Ergebnisgrafik schließen, wenn geöffnet - konnte ja bis jetzt noch nicht geöffnet sein wiel PrjAktDaten not done
        Dim rForm As Form = FindMdiFrm(WINNAME_VIEW_GRAFIK)
        If Not rForm Is Nothing Then
            rForm.Close()
        End If


        ' jetzt kann man Anstoßen

        ' Formular laden und übergeben
        '------------------------------
        Dim FrmTest As New frmControlInterpol

        FrmTest.Prj = mAktPrj
        ' Modal: the code below runs only after the computation form is closed, and GetErrObj
        ' returns Nothing when no error was recorded.
        FrmTest.ShowDialog()

        mErr = FrmTest.GetErrObj
        If mErr Is Nothing Then
            MsgBox("Interpolation erfolgreich beendet")
        Else
            ShowErrColMDI()
        End If

        '-----------------------------------
        FrmTest = Nothing

        Call PrjAktView()

        Call UpdateWinResults()     ' hat sich was geändert, sollte jedes update gefordert werden

    End Sub


    Private Sub TbStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbStart.Click
        Call StartBerechnung()
    End Sub

    Private Sub TbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbOpen.Click
        StartPrjOpenNeu()
    End Sub


    ''' <summary>
    ''' Lets the user pick a project or point file and opens it. The filter includes the height
    ''' status option: with a value of "7" the first entry shows *.ini and *.psi7* files. Any error
    ''' ends the handler silently.
    ''' </summary>
    Private Sub StartPrjOpenNeu()
        ' Öffnen eines ELNOLIOProjektes
        '-------------------------------
        On Error GoTo err_
        FileDiaOpen.FileName = ""
        FileDiaOpen.InitialDirectory = gOptPrg.DirDaten

        FileDiaOpen.Filter = "Verfahrens-/Punktdateien (*.ini;*.psi" & gOptPrg.Hoehenstatus & ")|*.ini;*.psi" & gOptPrg.Hoehenstatus & "*|Verfahrensdateien (*.ini)|*.ini|Punktdateien (*.psi" & gOptPrg.Hoehenstatus & ")|*.psi" & gOptPrg.Hoehenstatus & "*|Alle Dateien (*.*)|*.*"

        If FileDiaOpen.ShowDialog() = DialogResult.OK Then
            If FileDiaOpen.FileName <> "" Then
                Call PrjOpenNeu(FileDiaOpen.FileName)
            End If
        End If
err_:
    End Sub


    Private Sub TbDoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDoku.Click
        Call HilfeStarten()
    End Sub

    Private Sub TbExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbExit.Click
        Me.Close()
    End Sub

    Private Sub MenWorkPrj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menWorkPrj.Click
        Call ShowProjekt()
    End Sub

    ''' <summary>
    ''' Program options dialog; on OK the menus and the status bar are refreshed, which shows a
    ''' changed default interpolation type when no project is loaded.
    ''' </summary>
    Private Sub MenEditPrg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menEditPrg.Click
        Dim FrmTest As FrmEditPrg

        FrmTest = New FrmEditPrg()
        If FrmTest.ShowDialog() = DialogResult.OK Then
            Call PrgAktView()
        End If
        FrmTest.Dispose()
    End Sub

    ''' <summary>
    ''' ShowWithEditor catches its own start errors, so this handler only reports errors raised
    ''' before the call, such as a missing project.
    ''' </summary>
    Private Sub ShowFileProtokoll()
        '****************************
        On Error GoTo err_
        Call ShowWithEditor(mAktPrj.FileProtokoll)

        Exit Sub
err_:
        MsgBox("Protokolldatei " & mAktPrj.FileProtokoll & " kann nicht angezeigt werden")
    End Sub

    Private Sub ShowFileResult()
        '****************************
        On Error GoTo err_
        Call ShowWithEditor(mAktPrj.FileOut)

        Exit Sub
err_:
        MsgBox("Ergebnisdatei " & mAktPrj.FileOut & " kann nicht angezeigt werden")
    End Sub

    Private Sub ShowFileIn()
        '****************************
        On Error GoTo err_
        Call ShowWithEditor(mAktPrj.FileIn)

        Exit Sub
err_:
        MsgBox("Eingabedatei " & mAktPrj.FileIn & " kann nicht angezeigt werden")
    End Sub

    Private Sub ShowFilePrj()
        '***************************
        On Error GoTo err_
        Call ShowWithEditor(mAktPrj.FilePrj)

        Exit Sub
err_:
        MsgBox("Verfahrensdatei " & mAktPrj.FilePrj & " kann nicht angezeigt werden")
    End Sub

    Private Sub ShowFileAFIS()
        '***************************
        On Error GoTo err_
        Call ShowWithEditor(mAktPrj.FileAFIS)

        Exit Sub
err_:
        MsgBox("AFIS-Übernahmedatei " & mAktPrj.FileAFIS & " kann nicht angezeigt werden")
    End Sub

    Private Sub ShowFileLINIV()
        '***************************
        On Error GoTo err_
        Call ShowWithEditor(mAktPrj.FileLINIV)

        Exit Sub
err_:
        MsgBox("zu aktualisierende LINIV-Datei " & mAktPrj.FileLINIV & " kann nicht angezeigt werden")
    End Sub


    Private Sub MenShowFileResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowFileResult.Click
        Call ShowFileResult()
    End Sub

    Private Sub MenShowFileProtokoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowFileProtokoll.Click
        Call ShowFileProtokoll()
    End Sub

    Private Sub MenShowFilePrj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowFilePrj.Click
        Call ShowFilePrj()
    End Sub

    Private Sub MenShowFileLINIV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowFileLINIV.Click
        Call ShowFileLINIV()
    End Sub

    Private Sub MenShowFileIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowFileIn.Click
        Call ShowFileIn()
    End Sub

    ''' <summary>
    ''' Writes the LINIV point file named in the project; errors go to mErr and the info window,
    ''' success gives a message.
    ''' </summary>
    Private Sub MenAktLINIVDatei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menAktLINIVDatei.Click
        mErr = mAktPrj.AktLINIVPktDatei(mAktPrj.FileLINIV)
        If Not mErr Is Nothing Then
            Call ShowErrColMDI()
        Else
            MsgBox("LINIV-Datei wurde erzeugt")
        End If
    End Sub

    ''' <summary>
    ''' Maps the interpolation type to the status bar text: 1, 2 and 3 have their own names, every
    ''' other value, 0 and negatives included, shows the distance-based method.
    ''' </summary>
    Public Overridable Sub ShowInfoArtInt(ByVal ArtInt As Integer)
        ' Anzeigen Interpolationsmodus
        '----------------------------
        Dim strTmp As String

        If ArtInt = 1 Then
            ' multiquadratisch
            '-----------------
            strTmp = "Multiquadratisch"
        ElseIf ArtInt = 2 Then
            ' Natural Neighbour
            '------------------------------------
            strTmp = "Natural Neighbour"
        ElseIf ArtInt = 3 Then
            ' multiquadratisch mit Koeffizienten 
            '--------------------------------------
            strTmp = "Multiquadratisch mit Koeffizienten"
        Else
            strTmp = "Entfernungsabhängig"
        End If
        statArtInt.Text = strTmp

    End Sub

    ''' <summary>
    ''' Asks for an input point file and an output file (.koeff suffix) and builds the coefficient
    ''' file from them; errors are kept in mErr and shown modally.
    ''' </summary>
    Private Sub MenCreateKoeffFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menCreateKoeffFile.Click
        ' erstellt Koeffizientendatei aus Stützpunktdatei
        '-------------------------------------------------
        Dim FrmFifo As New frmFileToFile
        Dim rErr As clsErrCol

        FrmFifo.BezFileIn = "Eingabe: Datei der Stützpunkte"
        FrmFifo.BezFileOut = "Ausgabe: Datei der Stützpunkte mit Koeffizienten"
        FrmFifo.SuffixFileIn = ".psi" & gOptPrg.Hoehenstatus
        FrmFifo.SuffixFileOut = ".koeff"

        If FrmFifo.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Programmaufruf
            '---------------
            rErr = MakeKoeffFile(FrmFifo.FileIn, FrmFifo.FileOut)
            If Not rErr Is Nothing Then
                mErr = rErr
                ShowErrCol(rErr)
            Else
                MessageBox.Show("Koeffizentendatei wurde erstellt")
            End If
        End If
        FrmFifo.Dispose()


    End Sub

    ''' <summary>
    ''' Builds a coefficient file from a support point file without using the current project. Reads
    ''' the points, refuses files with new points, computes normal gravity and anomalies, loads all
    ''' points into a new interpolation object and lets the modal control form compute. Coefficients
    ''' are copied back by index and written to FileOut. Returns Nothing on success, otherwise one
    ''' named collection.
    ''' </summary>
    Private Function MakeKoeffFile(ByVal FileIn As String, ByVal FileOut As String) As clsErrCol
        ' liest eine Stützpunktdatei und erstellt Koeffizienten
        '------------------------------------------------------
        Dim rSPunkte As New clsELNOLIOPunkte
        Dim rErr As clsErrCol
        Dim sp As ClsELNOLIOPunkt
        Dim rInter As New clsInterpol
        Dim rErrCol As New clsErrCol

        ' lesen der Einlesedatei
        '-----------------------
        rErr = rSPunkte.ReadFromFile(FileIn)

        ' Fehlerbehandlung
        '-----------------
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        ' checken, ob mehr als einen Schwerewert vorhanden ist
        '-----------------------------------------------------
        rErr = rSPunkte.IsNPExists()
        If Not rErr Is Nothing Then
            rErr.Name = "Die Stützpunktdatei enthält " & rErr.Count & " Schwereneupunkte"
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        ' Berechnung der Normalschwere
        '-----------------------------

        rErr = rSPunkte.BerechneNormalSchwere()
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        rSPunkte.BerechneSchwereAnomalie()
        ' berechnen der Koeffizienten direkt aus der MQ-Stützpunktdatei 
        '=============================================================
        ' initialisieren des Interpol-Objektes
        rErr = rInter.IniInterFirst(1, rSPunkte.Count)
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        ' Reinstecken der Punkte
        '-----------------------
        Dim Index As Integer
        For Index = 0 To rSPunkte.Count - 1
            sp = rSPunkte.GetByIndex(Index)
            ' A failed AddSP is recorded and the loop goes on; the computation still runs, but the
            ' collection is no longer empty, so the function reports an error even if the file is
            ' written.
            rErr = rInter.AddSP(sp.YM, sp.XM, sp.Ano, sp.Koeff)
            If Not rErr Is Nothing Then
                rErr.Name = "Fehler beim Hinzufügen des Punktes " & sp.PKZ & " zum Interpolationsobjekt"
                rErrCol.Add(rErr)
            End If
        Next Index

        ' hier die Koeffizienten berechnen
        '---------------------------------
        Dim FrmCont As New frmControlMQIni

        FrmCont.Interpol = rInter
        FrmCont.ShowDialog()

        ' Fehler auswerten
        '-----------------
        rErr = FrmCont.GetErrObj()
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        ' Übertrag der Koeffizienten in die Stützpunktdatei
        '--------------------------------------------------
        For Index = 0 To rSPunkte.Count - 1
            sp = rSPunkte.GetByIndex(Index)
            ' Coefficient i belongs to point i because the points were added to the interpolation
            ' object in the same index order.
            sp.Koeff = rInter.GetKoeffByIndex(Index)
        Next Index

        ' Start Koeffizienten
        '--------------------
        rSPunkte.Koeff1 = rInter.Koeff1
        rSPunkte.Koeff2 = rInter.Koeff2
        rSPunkte.Koeff3 = rInter.Koeff3
        ' Marks the point set as carrying coefficients before it is written.
        rSPunkte.WithKoeff = True

        ' Speichern der Stützpunktdatei
        '------------------------------
        rErr = rSPunkte.WriteKoeffToFile(FileOut)
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
        End If

        ' raus hier
        '----------
raus_:
        ' An empty collection means success and is returned as Nothing.
        If rErrCol.Count = 0 Then
            rErrCol = Nothing
        Else
            rErrCol.Name = "Fehler beim Erstellen der Koeffizientendatei"
        End If
        Return rErrCol

    End Function

    ''' <summary>
    ''' Re-reads the project's files without reopening the project; the interpolation object is
    ''' dropped first. Errors are shown modally and end the method before the success message.
    ''' </summary>
    Private Sub PrjAktDaten()
        ' Aktualisierung der Projektdaten
        '--------------------------------

        Dim rErr As clsErrCol

        mAktPrj.Interpol = Nothing
        rErr = mAktPrj.OpenFiles()

        If Not rErr Is Nothing Then
            ShowErrCol(rErr)
            Exit Sub
        End If


        MsgBox("Dateien wurden neu geladen")

    End Sub

    Private Sub MenPrjAkt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menPrjAkt.Click
        Call PrjAktDaten()
    End Sub

    Private Sub MenShowGelaendemodell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowGelaendemodell.Click
        ' zeigt im 3D ein Geländemodell an
        '---------------------------------
        Call ShowGelaendemodell()
    End Sub

    ''' <summary>
    ''' Builds a terrain model from the current project and shows it in a 3D window. A new window is
    ''' created on every call and not looked up by title, so several can be open. Errors from
    ''' MakeGelaendemodell are shown and nothing is opened.
    ''' </summary>
    Private Sub ShowGelaendemodell()
        ' zeigt im 3D ein Geländemodell an
        '---------------------------------
        Dim rErr As clsErrCol
        Dim r3D As New clsGelaendepunkte

        ' lade Geländedaten
        '------------------
        rErr = mAktPrj.MakeGelaendemodell(r3D)

        If Not rErr Is Nothing Then
            Call ShowErrCol(rErr)
            Exit Sub
        End If

        ' Anzeigen des Geländemodells
        '------------------------------
        Dim rFrmView As New frmView3D
        Dim winName As String
        winName = "Geländemodell"

        rFrmView.PrjName = mAktPrj.PrjName
        rFrmView.DreiD = r3D
        rFrmView.IdSystemLage = mAktPrj.SPunkte.IdSystemlage   ' wird benötigt für die Transformation in lokale Systeme

        ' Anzeigeeinstellungen für die Grafik des Geländemodells
        '----------------------------------------------------------
        rFrmView.Scala = gOptPrg.ScalaGM
        rFrmView.Colors = gOptPrg.ColorsGM
    
        rFrmView.MdiParent = Me
        rFrmView.Text = winName
        rFrmView.Show()

    End Sub

    ''' <summary>
    ''' Writes the AFIS file named in the project; errors go to mErr and the info window, success
    ''' gives a message.
    ''' </summary>
    Private Sub MenCreateAFISFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menCreateAFISFile.Click
        mErr = mAktPrj.MakeFortfuehrung(mAktPrj.FileAFIS)
        If Not mErr Is Nothing Then
            Call ShowErrColMDI()
        Else
            MsgBox("AFIS-Übernahmedatei wurde erzeugt")
        End If
    End Sub

    Private Sub MenShowFileAFIS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menShowFileAFIS.Click
        Call ShowFileAFIS()
    End Sub

    Private Sub SpeicherreservierungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeicherreservierungToolStripMenuItem.Click
        ' Modal dialog, disposed right after it closes.
        Dim frm As New frmEditRes
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for an input point file and an output file (.ano suffix) and exports the anomalies;
    ''' errors are kept in mErr and shown modally.
    ''' </summary>
    Private Sub MenCreateFileAno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menCreateFileAno.Click
        ' erstellt Punktdatei mit Schwereanomalien aus Stützpunktdatei
        '--------------------------------------------------------------
        Dim FrmFifo As New frmFileToFile
        Dim rErr As clsErrCol

        FrmFifo.SuffixFileIn = ".psi" & gOptPrg.Hoehenstatus
        FrmFifo.SuffixFileOut = ".ano"

        If FrmFifo.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Programmaufruf
            '---------------
            rErr = MakeFileAno(FrmFifo.FileIn, FrmFifo.FileOut)
            If Not rErr Is Nothing Then
                mErr = rErr
                ShowErrCol(rErr)
            Else
                MessageBox.Show("Punktdatei mit Anomalien wurde erstellt")
            End If
        End If
        FrmFifo.Dispose()

    End Sub


    ''' <summary>
    ''' Same reading and checking steps as MakeKoeffFile up to the anomalies, which are then
    ''' exported to FileOut instead of being interpolated. Returns Nothing on success, otherwise one
    ''' named collection.
    ''' </summary>
    Private Function MakeFileAno(ByVal FileIn As String, ByVal FileOut As String) As clsErrCol
        ' liest eine Stützpunktdatei und erstellt eine Punktdatei mit Schwereanomalien
        '------------------------------------------------------------------------------
        Dim rSPunkte As New clsELNOLIOPunkte
        Dim rErr As clsErrCol
        Dim rInter As New clsInterpol
        Dim rErrCol As New clsErrCol

        ' lesen der Einlesedatei
        '-----------------------
        rErr = rSPunkte.ReadFromFile(FileIn)

        ' Fehlerbehandlung
        '-----------------
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        ' checken, ob mehr als einen Schwerewert vorhanden ist
        '-----------------------------------------------------
        rErr = rSPunkte.IsNPExists()
        If Not rErr Is Nothing Then
            rErr.Name = "Berechnung von Anomalien nur für Punkte mit Schwerewerten. Folgende Punkte sind ohne Schwerewert:"
            rErrCol.Add(rErr)
            GoTo raus_
        End If


        ' Berechnung der Normalschwere
        '-----------------------------

        rErr = rSPunkte.BerechneNormalSchwere()
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If

        rSPunkte.BerechneSchwereAnomalie()

        ' Export in eine Punktdatei mit Anomalien
        '---------------------------------------
        rErr = rSPunkte.ExportAnoToFile(FileOut)
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
        End If

        ' raus hier
        '----------
raus_:
        If rErrCol.Count = 0 Then
            rErrCol = Nothing
        Else
            rErrCol.Name = "Fehler beim Erstellen der Stützpunktdatei mit Anomalien"
        End If
        Return rErrCol

    End Function

    ''' <summary>
    ''' Only an explicit Yes runs the delete; errors are shown modally.
    ''' </summary>
    Private Sub DeleteDigiAtlas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteDigiAtlas.Click
        ' löschen der Anomalien-Tabelle in DigiAtlas
        '-------------------------------------------


        Select Case MsgBox("Sollen die Anomalien in der DB DSN=" & DSN_DIGIATLAS & " wirklich gelöscht werden?", MsgBoxStyle.YesNo)
            Case MsgBoxResult.Yes
                Dim rErr As clsErrCol = DeleteAnoInDigiAtlas()
                If Not rErr Is Nothing Then
                    ShowErrCol(rErr)
                End If
            Case Else
        End Select

    End Sub


    ''' <summary>
    ''' Deletes every row of table anomalien in the ODBC source; the statement has no WHERE clause.
    ''' The Using block closes the connection on success and on error, and any exception becomes one
    ''' message line. Returns Nothing on success.
    ''' </summary>
    Private Function DeleteAnoInDigiAtlas() As clsErrCol
        ' löschen der Anomalien-Tabelle in DigiAtlas
        '-------------------------------------------
        Dim rErr As New clsErrCol
        Dim mySql As String
        mySql = "delete from anomalien"

        Try

            Dim cmdTest As New OdbcCommand(mySql)
            Using MyCon As New OdbcConnection("DSN=" & DSN_DIGIATLAS) 'DigiAtlas dsn connection
                cmdTest.Connection = MyCon ' assign connection

                MyCon.Open()
                cmdTest.ExecuteNonQuery()
            End Using


        Catch ex As Exception
            rErr.AddString("allgemeiner Fehler: " & ex.Message)
        End Try

        If rErr.Count = 0 Then
            rErr = Nothing
        Else
            rErr.Name = "Fehler beim Löschen aus DigiAtlas"
        End If
        Return rErr
    End Function

    ''' <summary>
    ''' Dispatches events from child windows by id: 1 shows the project's error collection, 2
    ''' reloads the project, 3 and 4 are forwarded to the graphics window. Each case does nothing
    ''' without a current project; other ids are ignored.
    ''' </summary>
    Public Sub OnELNOLIOEvent(ByVal sender As Object, ByVal e As clsELNOLIOEventArgs)

        Select Case e.Id
            Case 1
                ' Verfahren fehlerhaft, Fehler anzeigen
                '--------------------------------------------------
                If Not mAktPrj Is Nothing AndAlso Not mAktPrj.ErrCol Is Nothing Then
                    mErr = mAktPrj.ErrCol
                    ShowErrColMDI()
                End If

            Case 2
                ' Verfahren geändert
                '---------------------
                If Not mAktPrj Is Nothing Then
                    Call UpdateProjekt()
                End If

            Case 3
                ' Grafikinhalt geholt
                If Not mAktPrj Is Nothing Then
                    ' Ids 3 and 4 are passed on unchanged; FindAppFrm searches all open forms, not
                    ' only MDI children.
                    Me.SendMsgToAppFrm(WINNAME_VIEW_GRAFIK, 3)
                End If

            Case 4
                ' Grafikinhalt  nicht abholbar, nochmaliges Abrufen notwendig
                If Not mAktPrj Is Nothing Then
                    Me.SendMsgToAppFrm(WINNAME_VIEW_GRAFIK, 4)
                End If

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Reloads after the project settings changed. All windows are closed and the iso and
    ''' interpolation objects dropped, the settings window is opened again, then OpenFiles runs.
    ''' With ErrCode -1 it stops after showing the errors; otherwise the open windows are refreshed
    ''' and the menus updated.
    ''' </summary>
    Private Sub UpdateProjekt()
        ' Projekt ist geändert Wurden neue Dateien eingestellt, dann wird aktualisiert
        '------------------------------------------------------------------------------

        ' löschen aller MDI-Windows und der Interpol-Objekte
        '--------------------------------------------------------
        Call CloseMDIWindows()

        ' isoobjekt löschen
        '------------------
        mAktPrj.Iso = Nothing
        mAktPrj.Interpol = Nothing

        ' Anzeige projektdaten (Verfahrenseinstellungen)
        '------------------------------------------------
        Call ShowProjekt()

        ' öffnen der Dateien und setzen eventuell wenn geändert
        '-------------------------------------------------

        mErr = mAktPrj.OpenFiles()
        ' Messages are shown even when they are only warnings; only -1 stops the update.
        If Not mErr Is Nothing Then
            Call ShowErrColMDI()
            If mErr.ErrCode = -1 Then Exit Sub
        End If

        ' MDI Updaten
        '------------
        Call UpdateMDIWindows()
        Call PrjAktView()


    End Sub

    Private Sub LetzteMeldungenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LetzteMeldungenToolStripMenuItem.Click

        If Not mErr Is Nothing Then
            Call ShowErrColMDI()
            Exit Sub
        Else
            MsgBox("keine Meldungen vorhanden")
        End If

    End Sub

    Private Sub ShowWithEditor(ByVal FileToShow As String)
        ' Anzeigen einer Datei mit Editor
        '-------------------------------
        Try
            ' The editor comes from the program options and gets the file path as its argument,
            ' with "/" for the "\" the project paths are joined with (Mono would drop them).
            ' Start failures are shown, not raised.
            Dim p As Process = Process.Start(gOptPrg.FileEditor, FileToShow.Replace("\", "/"))
        Catch ex As Exception
            MsgBox("Fehler beim Start des Editors '" & gOptPrg.FileEditor & "': " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for an input file (.swe) and an output point file whose suffix contains the height
    ''' status option, e.g. ".p7" for a value of "7"; errors are kept in mErr and shown modally.
    ''' </summary>
    Private Sub MenCreateLINIVFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menCreateLINIVFile.Click
        Dim FrmFifo As New frmFileToFile
        Dim rErr As clsErrCol

        FrmFifo.SuffixFileIn = ".swe"
        FrmFifo.SuffixFileOut = ".p" & gOptPrg.Hoehenstatus

        If FrmFifo.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Programmaufruf
            '---------------
            rErr = MakeLINIVFile(FrmFifo.FileIn, FrmFifo.FileOut)
            If Not rErr Is Nothing Then
                mErr = rErr
                ShowErrCol(rErr)
            Else
                MessageBox.Show("LINIV-Punktdatei wurde erstellt")
            End If
        End If
        FrmFifo.Dispose()

    End Sub

    ''' <summary>
    ''' Converts an input file to a point file without using the current project. The three
    ''' reference system names are set on the point set before reading. Returns Nothing on success,
    ''' otherwise one named collection.
    ''' </summary>
    Private Function MakeLINIVFile(ByVal FileIn As String, ByVal FileOut As String) As clsErrCol
        ' liest eine ELNOLIO-Datei und erstellt eine LINIV-Punktdatei
        '--------------------------------------------------------------
        Dim rSPunkte As New clsELNOLIOPunkte
        Dim rErr As clsErrCol
        Dim rErrCol As New clsErrCol

        ' lesen der Einlesedatei
        '-----------------------
        rSPunkte.SystemLage = "ETRS89"
        rSPunkte.SystemHoehe = "DHHN92"
        rSPunkte.SystemSchwere = "DHSN96"
        rErr = rSPunkte.ReadFromELNOLIOFile(FileIn)

        ' Fehlerbehandlung
        '-----------------
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
            GoTo raus_
        End If


        ' Speichern der Datei als Punktdatei
        '-----------------------------------
        rErr = rSPunkte.SaveFileAs(FileOut)
        If Not rErr Is Nothing Then
            rErrCol.Add(rErr)
        End If

        ' raus hier
        '----------
raus_:
        If rErrCol.Count = 0 Then
            rErrCol = Nothing
        Else
            rErrCol.Name = "Fehler beim Erstellen der LINIV-Punktdatei"
        End If
        Return rErrCol

    End Function

    ''' <summary>
    ''' Passes an event id to the window with the given title; UpdateByMsg is bound at run time, so
    ''' the window must offer it. Nothing happens when no such window is open.
    ''' </summary>
    Private Sub SendMsgToAppFrm(ByVal WinName As String, ByVal msg As Integer)
        ' sucht ein offenes Fenster nach dem Winname, Works also for parents
        '-------------------------------------------------------------------

        Dim obj As Object
        obj = FindAppFrm(WinName)
        If obj Is Nothing = False Then
            obj.UpdateByMsg(msg)
            obj.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Like FindMdiFrm, but searches Application.OpenForms, so it also finds forms that are not MDI
    ''' children; returns the first exact title match or Nothing.
    ''' </summary>
    Private Function FindAppFrm(ByVal titel As String) As Form
        ' sucht ein offenes Fenster nach dem Winname, Works also for parents
        '-------------------------------------------------------------------
        For Each appFrm As Form In Application.OpenForms
            If appFrm.Text = titel Then

                Return appFrm
            End If
        Next appFrm
        Return Nothing
    End Function


    ''' <summary>
    ''' Exports the outline of the support points to a text file, writing coordinates with the
    ''' format "########0.000", i.e. three decimals. With no support points an error collection is
    ''' built and shown without opening a dialog. An exception jumps to err_ with rErr as it was, so
    ''' it is shown only if a collection had already been set.
    ''' </summary>
    Private Sub MenExportGebiet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menExportGebiet.Click
        Dim rErr As clsErrCol = Nothing

        On Error GoTo err_

        If mAktPrj.SPunkte.Count = 0 Then
            ' Fehlermeldung wenn keine Punkte da sind
            ' -------------------------------------
            rErr = New clsErrCol("Keine Stützpunkte vorhanden")
        Else

            FileDiaSave.FileName = ""
            FileDiaSave.InitialDirectory = gOptPrg.DirDaten
            FileDiaSave.Filter = "Daten-/Textdateien (*.dat;*.txt)|*.dat;*.txt*|Alle Dateien (*.*)|*.*"


            If FileDiaSave.ShowDialog() = DialogResult.OK Then
                If FileDiaSave.FileName <> "" Then
                    rErr = mAktPrj.SPunkte.Umring.SaveFileAs(FileDiaSave.FileName, "########0.000")
                End If
            End If
        End If
err_:
        If Not rErr Is Nothing Then
            rErr.Name = "Fehler beim Export des Umfanges des Arbeitsgebietes"
            ShowErrCol(rErr)
        End If
    End Sub


    Private Sub MenEnde_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menEnde.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the iso values under a chosen name; the default name joins project name,
    ''' "_Isolinien_", DIsoHoeli, "_", DIsoGili and ".txt", e.g. "A_Isolinien_5_2.txt" for project A
    ''' with 5 and 2. For type 1 the coefficient file is written first, then the iso file; its path
    ''' is stored in the project, the project saved and the settings window refreshed. Any error
    ''' skips to err_ and is shown.
    ''' </summary>
    Private Sub MenSaveIso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menSaveIso.Click
        ' Isowerte speichern
        '------------------
        Dim rErr As clsErrCol = Nothing


        If Not mAktPrj.Iso Is Nothing Then

            FileDiaSave.FileName = mAktPrj.PrjName & "_Isolinien_" & mAktPrj.Iso.DIsoHoeli.ToString & "_" & mAktPrj.Iso.DIsoGili.ToString & ".txt"
            FileDiaSave.InitialDirectory = gOptPrg.DirDaten
            FileDiaSave.Filter = "Textdateien (*.txt)|*;*.txt|Alle Dateien (*.*)|*.*"


            If FileDiaSave.ShowDialog() = DialogResult.OK Then
                If FileDiaSave.FileName <> "" Then
                    If mAktPrj.ArtInt = 1 Then
                        rErr = mAktPrj.SPunkte.WriteKoeffToFile(mAktPrj.FileKoeff)
                        If Not rErr Is Nothing Then
                            GoTo err_
                        End If
                    End If

                    ' The reference file written with the iso values is the support point file
                    ' from the options for type 3 and the project's input file otherwise.
                    If mAktPrj.ArtInt = 3 Then
                        mAktPrj.Iso.FileBezug = gOptPrg.FileSP
                    Else
                        mAktPrj.Iso.FileBezug = mAktPrj.FileIn
                    End If

                    rErr = mAktPrj.Iso.WriteToFile(FileDiaSave.FileName)
                    If Not rErr Is Nothing Then
                        GoTo err_
                    End If

                    mAktPrj.FileIso = FileDiaSave.FileName

                    ' Errors from SaveProjekt are not checked here but reach err_ below and are
                    ' shown there.
                    rErr = mAktPrj.SaveProjekt
                    UpdateProjektFrm()
                End If
            End If

        Else
            MessageBox.Show("Kein Iso-Objekt vorhanden")
        End If
err_:
        If Not rErr Is Nothing Then
            Call ShowErrCol(rErr)
        End If

    End Sub

    ''' <summary>
    ''' Saves the project and shows errors modally; unlike PrjSave it does not refresh the status
    ''' bar.
    ''' </summary>
    Private Sub MenPrjSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menPrjSave.Click
        ' Speichern des Verfahrens
        '--------------------------
        If Not mAktPrj Is Nothing Then
            mErr = mAktPrj.SaveProjekt()
            If Not mErr Is Nothing Then
                ShowErrCol(mErr)
            End If
        End If
    End Sub


    Private Sub ELNOLIOImWebToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ELNOLIOImWebToolStripMenuItem.Click
        ' explorer opens the address in the browser; Mono 6 no longer hands addresses to a browser itself
        Process.Start("explorer", Versionen.Webseite)
    End Sub

    Private Sub AufNeueVersionPrüfenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AufNeueVersionPrüfenToolStripMenuItem.Click
        Versionen.AufNeueVersionPrüfenMenu()
    End Sub
End Class
