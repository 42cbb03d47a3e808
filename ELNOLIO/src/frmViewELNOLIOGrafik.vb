' Extends the isoline graphic view with extra context-menu actions, a point-info dialog, a terrain
' model of the visible section and an anomaly statistics overlay. SetViewStatVerteilung calls
' GetStatVerteilung, which lays a 4000-unit grid over the isoline grid, assigns grid points to
' cells and marks only cells whose four corners lie inside a boundary polygon. The results are
' kept in mStatFlaechen and mStatGitter, and ZeichneBasisFlaechen paints the marked cells on every
' redraw. Isolines can be written to a text file or inserted through ODBC as MULTILINESTRING rows,
' and UpdateByMsg marks the active point when it changes.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports PelroRix
Imports IsoLib
Imports System.Drawing

Public Class frmViewELNOLIOGrafik
    Inherits IsoLib.frmViewIsoGrafik

    Const CONMENU_EXPORT_ISOLINIEN As String = "Isolinien für DigiAtlas exportieren"
    Const CONMENU_EXP_ISOLINIEN As String = "Isolinien exportieren"
    Const CONMENU_IMP_ISOLINIEN As String = "Isolinien importieren"
    Const CONMENU_VIEW_GM As String = "Geländemodell (Ausschnitt)"

    ''' <summary>
    ''' Each item is wired to its click handler here; the constructor decides which of them appear
    ''' in ConMen1.
    ''' </summary>
    Dim menExportIsoLinien = New System.Windows.Forms.ToolStripMenuItem(CONMENU_EXPORT_ISOLINIEN, CType(Nothing, System.Drawing.Image), AddressOf MenExportIsoLinien_Click)
    Dim menViewGM = New System.Windows.Forms.ToolStripMenuItem(CONMENU_VIEW_GM, CType(Nothing, System.Drawing.Image), AddressOf MenViewGM_Click)
    Dim menExpIsoLinien = New System.Windows.Forms.ToolStripMenuItem(CONMENU_EXP_ISOLINIEN, CType(Nothing, System.Drawing.Image), AddressOf MenExpIsoLinien_Click)
    Dim menImpIsoLinien = New System.Windows.Forms.ToolStripMenuItem(CONMENU_IMP_ISOLINIEN, CType(Nothing, System.Drawing.Image), AddressOf MenImpIsoLinien_Click)

    ''' <summary>
    ''' Both stay Nothing until the statistics are computed; once mStatFlaechen is set, every redraw
    ''' paints the anomaly cells, and ShowStatGitter reads mStatGitter without a Nothing check.
    ''' </summary>
    Dim mStatFlaechen As clsIsoStatFlaechen = Nothing
    Dim mStatGitter As clsIso2GitterPunkte = Nothing

    ''' <summary>
    ''' Invoked by TellToParent; the owner assigns it, and while it is Nothing the invocation fails
    ''' inside a Try and is ignored.
    ''' </summary>
    Public ELNOLIOEvent As ELNOLIOEventHandler

    Public Sub New()

        ' Interval values are shown with three decimals, e.g. 12.5 becomes 12.500.
        ViewFormInterwert = "####0.000"

        ' The base constructor has already run at this point, so ConMen1 and menInfoIsoFWert exist
        ' before InitializeComponent is called.
        Me.ConMen1.Items.Add(menExportIsoLinien)
        Me.ConMen1.Items.Add(menViewGM)

        menInfoIsoFWert.Text = "Flächenanomalie"


        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Opens the info dialog for the point returned by GetNearestPunkt, or shows a message when it
    ''' returns Nothing. The dialog's ViewGrafikEvent is routed to this form's OnViewGrafikEvent, so
    ''' it can act on this view while it is open. Any runtime error ends the method silently through
    ''' ErrorHandler.
    ''' </summary>
    Public Overrides Sub ShowPunktinfo()
        Dim Punkt As ClsELNOLIOPunkt
        Dim frmPInfo As frmViewELNOLIOPunkt

        On Error GoTo ErrorHandler

        Punkt = GetNearestPunkt()

        If Punkt Is Nothing = False Then

            frmPInfo = New frmViewELNOLIOPunkt
            frmPInfo.Punkt = Punkt
            frmPInfo.ViewGrafikEvent = New ViewGrafikEventHandler(AddressOf OnViewGrafikEvent)
            frmPInfo.ShowDialog()
            ' ShowDialog is modal, so the dialog is disposed only after the user closes it.
            frmPInfo.Dispose()
        Else
            MsgBox("Keinen Punkt innerhalb Suchradius von 10 Pixel gefunden")
        End If
        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Builds a terrain model from only the points inside the current view and opens it in a new
    ''' MDI child window. Screen sizes are turned into model units by dividing by the scale factors,
    ''' e.g. a bitmap 800 wide with MassY 0.1 gives Distx 8000. A non-Nothing error collection from
    ''' MakeGelaendemodellByArrayList means no model was built; the errors are shown and no window
    ''' opens.
    ''' </summary>
    Public Sub ShowGM()
        Dim errCol As clsErrCol
        Dim DreiD As clsGelaendepunkte
        Dim Titel As String
        Dim FrmView3D As IsoLib.frmView3D
        Dim arrPunkte As ArrayList

        'Die Darstellung auf die Punkte beschraenken, die im sichtbaren Bereich liegen:

        Dim YMax As Double = (OptView.YUr / OptView.MassY)
        Dim XMin As Double = (-OptView.XUr / OptView.MassX)
        Dim Distx As Double = (bm.Width / OptView.MassY)
        Dim Disty As Double = (bm.Height / OptView.MassX)

        ' The cast requires SP to hold a clsELNOLIOPunkte; CType throws otherwise, and this method
        ' has no error handler.
        arrPunkte = CType(SP, clsELNOLIOPunkte).SelectPunkteByArea(YMax, XMin - Disty, YMax + Distx, XMin)

        DreiD = New IsoLib.clsGelaendepunkte
        errCol = Prj.MakeGelaendemodellByArrayList(DreiD, arrPunkte)

        If errCol Is Nothing = False Then
            ShowErrCol(errCol)
        Else
            FrmView3D = New IsoLib.frmView3D
            Titel = "Geländemodell(Ausschnitt)"
            FrmView3D.PrjName = Prj.PrjName
            FrmView3D.DreiD = DreiD
            FrmView3D.IdSystemLage = IdSystemLage

            FrmView3D.Scala = modELNOLIO.gOptPrg.ScalaGM
            FrmView3D.Colors = gOptPrg.ColorsGM

            FrmView3D.MdiParent = Me.MdiParent
            FrmView3D.Text = Titel
            ' This assignment comes after the copy from the form above, so the 3D window ends up
            ' with -1.
            FrmView3D.IdSystemLage = -1
            FrmView3D.Show()
        End If

    End Sub

    ''' <summary>
    ''' Exposes the protected drawing routine, forwarding the graphics object and options unchanged.
    ''' </summary>
    Public Sub ZeichneGrafikTEST(ByRef graph As System.Drawing.Graphics, ByRef opt As Object)
        ZeichneGrafik(graph, opt)
    End Sub

    ''' <summary>
    ''' Paints each cell carrying marker 16 as a red rectangle; screen x comes from Y and screen y
    ''' from negated X, the same mapping ShowStatGitter uses. Example: GP_LO at Y 4000, X 8000 and
    ''' GP_RU at Y 8000, X 4000 with both scales 0.01 give x1 40, y1 -80, x2 80, y2 -40, a 40 by 40
    ''' rectangle. Errors end the method silently.
    ''' </summary>
    Public Sub ShowStatflaechen(ByRef graph As System.Drawing.Graphics, rIsoFlaechen As clsIso2Flaechen, ByRef opt As clsOptGrafik)

        Dim FilledRect As RectangleF
        Dim ii As Integer
        Dim objFlaeche As clsIsoStatFlaeche
        Dim objBrush As Brush
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim anzAnomalien As Integer = 0


        On Error GoTo ErrorHandler

        If rIsoFlaechen.Count > 0 Then
            For ii = 0 To rIsoFlaechen.Count - 1
                objFlaeche = CType(rIsoFlaechen.Item(ii), clsIsoStatFlaeche)

                'Anomalien eintragen:
                If objFlaeche.IsMarker(16) Then
                    anzAnomalien = anzAnomalien + 1
                    x1 = CSng(objFlaeche.GP_LO.Y * opt.MassY)
                    y1 = CSng(-objFlaeche.GP_LO.X * opt.MassX)
                    x2 = CSng(objFlaeche.GP_RU.Y * opt.MassY)
                    y2 = CSng(-objFlaeche.GP_RU.X * opt.MassX)

                    '... setzen:
                    FilledRect.X = x1
                    FilledRect.Y = y1
                    FilledRect.Width = x2 - x1
                    FilledRect.Height = y2 - y1
                    '...färben:
                    objBrush = System.Drawing.Brushes.Red
                    '...anwenden:
                    graph.FillRectangle(objBrush, FilledRect)


                End If

            Next ii

        Else
            ' Because ZeichneBasisFlaechen calls this method, an empty collection raises this
            ' message box while the view is being painted.
            MsgBox("Keine Isoflaechen vorhanden")
        End If

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Computes the anomaly statistics for the current isolines and reports them through the
    ''' project's error collection. mStatFlaechen is replaced before GetStatVerteilung fills it, so
    ''' the AktView redraw afterwards picks up the new marked cells. Without an Iso object only a
    ''' hint is reported and any earlier statistics stay in place.
    ''' </summary>
    Private Sub SetViewStatVerteilung()
        Dim errCol As New clsErrCol
        Dim StatScala As clsScala
        Dim StatItem As ClsScalaItem
        Dim cntFlaechen As Integer
        Dim statFlaechen As clsIsoStatFlaechen
        Dim errColL As clsErrCol

        Dim ii As Integer


        If (Iso Is Nothing) = False Then

            mStatFlaechen = New clsIsoStatFlaechen
            statFlaechen = mStatFlaechen
            StatScala = New clsScala
            'GetStatVerteilung kontrolliert die Isoflachen, interpoliert bei Bedarf und gibt eine Verteilung sowohl als Scaladaten
            'und als ErrColstring zurück
            errColL = GetStatVerteilung(statFlaechen, StatScala)

            If (errColL Is Nothing) = False Then
                errCol.Add(errColL)
            End If

            errCol.AddString("")
            ' The report lists each class of the scale with its bounds and the Zaehler of its
            ' item, e.g. "1 bis 2 mgal,  Anzahl: n".
            errCol.AddString("Verteilung der Anomalien bei " & statFlaechen.Count & " Flächen a 4x4 km ")
            errCol.AddString("")
            For ii = 0 To statFlaechen.Scala.Count - 1
                StatItem = CType(statFlaechen.Scala.Item(ii), ClsScalaItem)
                errCol.AddString(StatItem.Startwert.ToString & " bis " & StatItem.Endwert & " mgal,  Anzahl: " & StatItem.Zaehler)
                cntFlaechen = cntFlaechen + StatItem.Zaehler
            Next ii

            errCol.Name = "Verteilung der Schwereanomalien"

            AktView()
        Else
            errCol.AddString("Kein Isoobjekt vorhanden, erst Iso-Darstellung aktivieren")
        End If

        ' Both branches hand the report over through Prj.ErrCol and then notify the owner with id
        ' 1.
        Prj.ErrCol = errCol

        TellToParent(1)

    End Sub

    ''' <summary>
    ''' Fills rScala with fixed classes and rFlaechen with the 4000-unit cells that lie fully inside
    ''' the boundary polygon, each holding the isoline grid points that fall into it. The grid
    ''' extent line is always added once the grid is built, so the returned collection is not
    ''' Nothing on either path.
    ''' </summary>
    Private Function GetStatVerteilung(rFlaechen As clsIsoStatFlaechen, rScala As clsScala) As clsErrCol

        Dim ii As Integer
        Dim cntIso As Integer = 0
        Dim objPunkt As clsIso2Gitterpunkt
        Dim inkrement As Double
        Dim flaechenNr As Integer
        Dim objFlaeche As clsIsoStatFlaeche
        Dim statScalaItem As ClsScalaItem
        Dim errCol As New clsErrCol
        Dim errColl As clsErrCol
        Dim yxKoordinate As clsYXKoordinaten
        Dim objUmringSQL As clsUmring
        Dim swInside As Integer
        Dim anzPktinPoly As Integer = 0
        Dim GpFlaechen As clsIso2GitterPunkte

        inkrement = 4000

        'Hier legen wir die Klassengrenzen fest:
        statScalaItem = New ClsScalaItem
        ' Nine contiguous classes: below 1, unit steps from 1 to 8, then 8 and above; the values
        ' of 1E+18 act as open ends.
        statScalaItem.Startwert = -1.0E+18
        statScalaItem.Endwert = 1
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 1
        statScalaItem.Endwert = 2
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 2
        statScalaItem.Endwert = 3
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 3
        statScalaItem.Endwert = 4
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 4
        statScalaItem.Endwert = 5
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 5
        statScalaItem.Endwert = 6
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 6
        statScalaItem.Endwert = 7
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 7
        statScalaItem.Endwert = 8
        rScala.Add(statScalaItem)

        statScalaItem = New ClsScalaItem
        statScalaItem.Startwert = 8
        statScalaItem.Endwert = 1.0E+18
        rScala.Add(statScalaItem)


        'Gitter über Isogitter definieren:
        mStatGitter = New clsIso2GitterPunkte
        GpFlaechen = mStatGitter
        'Gitter für die Statistik (4000/4000 Meter) erzeugen
        'Im Gitternetz für Statistik ist die Position des SW Punktes die Linke Ecke einer Fläche
        GpFlaechen.YMin = Math.Floor(Iso.Gitter.YMin / inkrement) * inkrement
        GpFlaechen.XMin = Math.Floor(Iso.Gitter.XMin / inkrement) * inkrement
        GpFlaechen.YMax = Math.Ceiling(Iso.Gitter.YMax / inkrement) * inkrement
        GpFlaechen.XMax = Math.Ceiling(Iso.Gitter.XMax / inkrement) * inkrement
        ' Ini is called only after all four bounds are set, with the step passed as Long.
        GpFlaechen.Ini(CLng(inkrement))

        'statFlaechenliste initialisieren:
        rFlaechen.IniByGitter(GpFlaechen)

        'ErrString anmelden:
        errCol.AddString("Flächenausmaße YMin " & GpFlaechen.YMin & " XMin " & GpFlaechen.XMin & " YMax " & GpFlaechen.YMax & " XMax " & GpFlaechen.XMax)

        'Die Schweremesspunkte den entsprechenden Flächen zuordnen:
        'Achtung - Im Gitternetz für Berechnung ist die Position des SW Punktes der Mittelpunkt einer Fläche

        For ii = 0 To Iso.Gitter.Count - 1

            'Der Einfachheit halber berechnen wir den Index der Fläche, die als Bezugsfläche in Frage kommt:
            'Der Center der Fläche: wir brauchen den SW-Punkt:

            objPunkt = CType(Iso.Gitter.Item(ii), clsIso2Gitterpunkt)

            ' A negative index means the point lies in no cell; such points are counted and listed
            ' instead of being added to a cell's GP_S.
            flaechenNr = rFlaechen.GetIdxFlaecheByPos(objPunkt.Y, objPunkt.X)

            If flaechenNr >= 0 Then
                objFlaeche = CType(rFlaechen.Item(flaechenNr), clsIsoStatFlaeche)
                objFlaeche.GP_S.Add(objPunkt)
            Else
                cntIso = cntIso + 1
                errCol.AddString("Gitterpunkt " & ii.ToString & " " & objPunkt.Y.ToString & " " & objPunkt.X.ToString & " keiner Fläche zuordbar")
            End If
        Next ii

        If cntIso > 0 Then
            errCol.AddString(cntIso & " Punkte  von " & Iso.Gitter.Count & " konnten keiner Flaeche zugeordnet werden")
        End If
        'Selektieren:
        cntIso = 0
        'Readfromfile initialisieren nach Schweregrenze:
        yxKoordinate = New clsYXKoordinaten

        'Flächen, die zum Gebiet zählen aussondern:
        'UmringPolygon initialisieren:
        objUmringSQL = New clsUmring
        anzPktinPoly = 0
        ' The boundary comes from the file in Prj.FileGrenze or from the interpolation's support
        ' points; a read error jumps straight to ExitProc, leaving the cells unmarked and
        ' rFlaechen.Scala unset.
        If Prj.IsUmringGrenze = True Then
            'Einlesen über Datei:
            errColl = yxKoordinate.ReadFromFile(Prj.FileGrenze)

            If (errColl Is Nothing) = False Then
                errCol.Add(errColl)
                GoTo ExitProc
            End If
            'Das Polygon über die Punkte aufspannen:
            objUmringSQL.IniByUmringPunkte(yxKoordinate)
        Else
            'Bei einem Grenzpolygon mit Stützpunkten aus dem ELNOLIO:
            objUmringSQL.IniByAnzSP(Iso.Interpol.nSP)
            For ii = 0 To Iso.Interpol.nSP - 1
                objUmringSQL.AddStuetzpunkt(Iso.Interpol.YSP(ii), Iso.Interpol.XSP(ii))
            Next ii
            objUmringSQL.BerechneUmring()
        End If

        'Jetzt die ganzen Flächen kontrollieren und die Anomalien betonen:
        For ii = 0 To rFlaechen.Count - 1
            objFlaeche = CType(rFlaechen.Item(ii), clsIsoStatFlaeche)
            ' A cell qualifies only when GetLageByKoord returns a positive value for all four
            ' corners; the nested checks stop at the first corner that fails.
            swInside = objUmringSQL.GetLageByKoord(objFlaeche.GP_LO.Y, objFlaeche.GP_LO.X)
            If swInside > 0 Then
                swInside = objUmringSQL.GetLageByKoord(objFlaeche.GP_RO.Y, objFlaeche.GP_RO.X)
                If swInside > 0 Then
                    swInside = objUmringSQL.GetLageByKoord(objFlaeche.GP_LU.Y, objFlaeche.GP_LU.X)
                    If swInside > 0 Then
                        swInside = objUmringSQL.GetLageByKoord(objFlaeche.GP_RU.Y, objFlaeche.GP_RU.X)
                        If swInside > 0 Then
                            'eine Fläche, die sowohl im Umring, als auch im Grenzpolygon liegt
                            anzPktinPoly = anzPktinPoly + 1
                            ' Marker 16 is what ShowStatflaechen and the removal loop below test
                            ' for.
                            objFlaeche.AddMarker(16)
                        End If
                    End If
                End If
            End If
        Next ii

        'Flächen aussondern, die nicht komplett im Grenzpolygon liegen:

        For ii = rFlaechen.Count - 1 To 0 Step -1

            ' Walking backwards keeps RemoveAt from shifting cells that have not been checked yet.
            objFlaeche = CType(rFlaechen.Item(ii), clsIsoStatFlaeche)
            'Die statFlaeche muss komplett wärend der Modellierung belegt sein
            'Andernfalls: entfernen
            If objFlaeche.IsMarker(16) = False Then
                rFlaechen.RemoveAt(ii)
            End If

        Next ii


        'Min Max Werte der Flächen ermitteln, Mittelwert einsetzen
        For ii = 0 To rFlaechen.Count - 1
            objFlaeche = CType(rFlaechen.Item(ii), clsIsoStatFlaeche)
            ' Each kept cell computes its extremes from its assigned points, and the min-max
            ' difference is then stored in Mittelwert.
            objFlaeche.BerechneMinMax()
            objFlaeche.Mittelwert = objFlaeche.DiffMinMax
        Next ii

        ' The scale is attached only on the normal path; the file-error exit skips this line.
        rFlaechen.Scala = rScala

ExitProc:
        'Leere Error-String-Col entfernen:
        If errCol.Count = 0 Then
            errCol = Nothing
        End If

        Return errCol
    End Function

    ''' <summary>
    ''' Draws the statistics grid with lines every GiLi units between its bounds; GetStatVerteilung
    ''' must have set mStatGitter first. Each Y step draws a line of constant screen x spanning XMin
    ''' to XMax, and each X step a line of constant screen y spanning YMin to YMax. The pen is
    ''' disposed at the end.
    ''' </summary>
    Public Sub ShowStatGitter(ByRef graph As System.Drawing.Graphics, ByRef opt As clsOptGrafik)
        Dim gi As clsIso2GitterPunkte
        Dim ii As Double
        Dim jj As Double
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim objPen As Pen

        objPen = New Pen(System.Drawing.Color.Black, opt.Linienstaerke)

        gi = mStatGitter

        'horizontale Linien
        For ii = gi.YMin To gi.YMax Step gi.GiLi
            x1 = CSng(ii * opt.MassY)
            y1 = CSng(-(gi.XMin * opt.MassX))
            y2 = CSng(-(gi.XMax * opt.MassX))
            graph.DrawLine(objPen, x1, y1, x1, y2)
        Next ii

        'vertikale Linien:
        For jj = gi.XMin To gi.XMax Step gi.GiLi
            x1 = CSng(gi.YMin * opt.MassY)
            y1 = CSng(-(jj * opt.MassX))
            x2 = CSng(gi.YMax * opt.MassY)
            graph.DrawLine(objPen, x1, y1, x2, y1)
        Next jj
        objPen.Dispose()

    End Sub

    ''' <summary>
    ''' Sends an event id to the owner; any exception, including the one raised when no handler is
    ''' assigned, is swallowed.
    ''' </summary>
    Private Sub TellToParent(ByVal id As Integer)

        Try
            Dim s As New clsELNOLIOEventArgs
            s.Id = id
            ELNOLIOEvent.Invoke(Me, s)
        Catch ex As Exception
            'Parent ist nicht da
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a target file and writes the coordinate text of all isolines into it; a cancelled
    ''' dialog or empty name writes nothing, and export errors are shown.
    ''' </summary>
    Private Sub MenExportIsoLinien_Click(sender As Object, e As EventArgs)
        Dim errCol As clsErrCol

        errCol = Nothing
        'Isolinien als SQL Anweisung aufbereitet in eine Datei für Datenübertragung nach DigiAtlas 
        'zwischen schreiben

        FileDiaSave.FileName = ""
        ' The first filter entry includes *, so it lists all files as well as .txt files.
        FileDiaSave.Filter = "Textdateien (*.txt)|*;*.txt|Alle Dateien (*.*)|*.*"

        If FileDiaSave.ShowDialog() = DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then
                errCol = ExportSqlStrForDigiAtlas(FileDiaSave.FileName)
            End If
        End If

        If (errCol Is Nothing) = False Then
            ShowErrCol(errCol)
        End If

    End Sub

    ''' <summary>
    ''' Saves the isolines with Iso.WriteToFile; the dialog handling matches the export above.
    ''' </summary>
    Private Sub MenExpIsoLinien_Click(sender As Object, e As EventArgs)
        Dim errCol As clsErrCol

        errCol = Nothing
        'Isolinien im IsolinienFileFormat abspeichern

        FileDiaSave.FileName = ""
        FileDiaSave.Filter = "Textdateien (*.txt)|*;*.txt|Alle Dateien (*.*)|*.*"

        If FileDiaSave.ShowDialog() = DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then
                errCol = Iso.WriteToFile(FileDiaSave.FileName)
            End If
        End If

        If (errCol Is Nothing) = False Then
            ShowErrCol(errCol)
        End If

    End Sub

    ''' <summary>
    ''' Loads isolines with ReadIsoFromFile, using the save dialog to choose the source file.
    ''' </summary>
    Private Sub MenImpIsoLinien_Click(sender As Object, e As EventArgs)
        Dim errCol As clsErrCol

        errCol = Nothing
        'Isolinien im IsolinienFileFormat aus einer Datei einlesen

        FileDiaSave.FileName = ""
        FileDiaSave.Filter = "Textdateien (*.txt)|*;*.txt|Alle Dateien (*.*)|*.*"

        If FileDiaSave.ShowDialog() = DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then
                errCol = ReadIsoFromFile(FileDiaSave.FileName)
            End If
        End If

        If (errCol Is Nothing) = False Then
            ShowErrCol(errCol)
        End If

    End Sub

    Private Sub MenViewGM_Click(sender As Object, e As EventArgs)

        ShowGM()

    End Sub

    ''' <summary>
    ''' Writes the joined coordinate text from CreateSQLDatenForDigiAtlas as one line to FileOut.
    ''' Only a failure to open the file is collected; it skips the writing and returns the titled
    ''' collection, while success returns Nothing.
    ''' </summary>
    Public Function ExportSqlStrForDigiAtlas(FileOut As String) As clsErrCol
        Dim errCol As New clsErrCol
        Dim FileBuf As Integer
        Dim SQLString As String

        SQLString = CreateSQLDatenForDigiAtlas(Iso.IsoL.colIsoL)
        ' FreeFile supplies an unused file number for the FileOpen, PrintLine and FileClose calls
        ' below.
        FileBuf = FreeFile()

        'Datei vorbereiten:
        Try
            FileOpen(FileBuf, FileOut, OpenMode.Output, OpenAccess.Write)
        Catch ex As Exception
            errCol.AddString("Datei " & FileOut & " konnte nicht geöffnet werden")
            errCol.AddString(ex.Message)
            GoTo ExitProc
        End Try

        'In Datei schreiben:
        PrintLine(FileBuf, SQLString)

        FileClose(FileBuf)

ExitProc:

        If errCol.Count = 0 Then
            errCol = Nothing
        Else
            errCol.Name = "Fehler beim Schreiben des SQL-String für Isoliniendarstellung im DigiAtlas"
        End If

        Return errCol
    End Function

    ''' <summary>
    ''' Inserts each isoline as its own MULTILINESTRING row, opening a fresh connection through the
    ''' DigiAtlas DSN for every line. The first exception ends the loop; no transaction wraps the
    ''' loop, so rows inserted before it are not undone. Returns Nothing when every insert succeeds,
    ''' otherwise a titled collection with the message.
    ''' </summary>
    Public Function WriteIsoToDigiAtlas() As clsErrCol
        'nachdem ein schweremodell aufgebaut wurde, die IsoLinien auf Anfrage
        'nach DigiAtlas übertragen
        Dim errCol As New clsErrCol
        Dim ii As Integer
        Dim objIsoL As clsIso2Linie
        Dim sqlUpdate As String
        Dim sqlString As String
        Dim cmd As System.Data.Odbc.OdbcCommand

        Try
            For ii = 0 To Iso.IsoL.colIsoL.Count - 1
                objIsoL = CType(Iso.IsoL.colIsoL.Item(ii), clsIso2Linie)
                sqlString = CreateSQLDatenForDigiAtlasByLinie(objIsoL)
                ' The single parenthesised line text makes a MULTILINESTRING with one member,
                ' tagged and transformed to srid 25832.
                sqlUpdate = "insert into anomalien (geom) Values (transform('srid=25832; MULTILINESTRING(" & sqlString & ")', 25832))"

                cmd = New System.Data.Odbc.OdbcCommand(sqlUpdate)
                Using conDB As New System.Data.Odbc.OdbcConnection("DSN=DigiAtlas")
                    cmd.Connection = conDB
                    conDB.Open()
                    cmd.ExecuteNonQuery()
                End Using

            Next ii
        Catch ex As Exception
            errCol.AddString("Fehler beim Eintrag in DB: " & ex.Message)
        End Try

        If errCol.Count = 0 Then
            errCol = Nothing
        Else
            errCol.Name = "Fehler beim Schreiben der Isoliniendaten in DigiAtlas"
        End If

        Return errCol
    End Function
    ''' <summary>
    ''' Base areas are drawn first so the red anomaly cells lie on top; they appear only once
    ''' mStatFlaechen has been set.
    ''' </summary>
    Public Overrides Sub ZeichneBasisFlaechen(ByRef graph As Drawing.Graphics, ByRef opt As clsOptGrafik)

        Call MyBase.ZeichneBasisFlaechen(graph, opt)

        If (mStatFlaechen Is Nothing) = False Then
            ShowStatflaechen(graph, mStatFlaechen, opt)
        End If
    End Sub
    ''' <summary>
    ''' Message 3 follows the active point of SP and 4 that of NP; other values are ignored.
    ''' </summary>
    Public Sub UpdateByMsg(msg As Integer)
        Select Case msg

            Case 3
                ViewAktSP()
            Case 4
                ViewAktNP()

        End Select
    End Sub
    ''' <summary>
    ''' NewAktPnr is Object and Option Strict is Off, so PKZ is resolved at run time; the active
    ''' point must expose PKZ or the call throws.
    ''' </summary>
    Public Sub ViewAktSP()
        Dim NewAktPnr As Object
        'Library und View-Programm sind gekoppelt:
        'In der Library wird der aktuelle Punkt verändert,
        'Hier nachgeführt,
        'gibt realen Aktivpunkt der Library

        If (SP Is Nothing) = False Then
            NewAktPnr = SP.AktPunkt
            If (NewAktPnr Is Nothing) = False Then
                MarkerPunktByPKZ(NewAktPnr.PKZ)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same as ViewAktSP, but follows the active point of NP.
    ''' </summary>
    Public Sub ViewAktNP()
        Dim NewAktPnr As Object
        'Library und View-Programm sind gekoppelt:
        'In der Library wird der aktuelle Punkt verändert,
        'Hier nachgeführt,
        'gibt realen Aktivpunkt der Library

        If (NP Is Nothing) = False Then
            NewAktPnr = NP.AktPunkt
            If (NewAktPnr Is Nothing) = False Then
                MarkerPunktByPKZ(NewAktPnr.PKZ)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Koordinatentext aller Isolinien für einen MULTILINESTRING: "(y x, y x, ...),(...)".
    ''' </summary>
    Private Function CreateSQLDatenForDigiAtlas(ByVal colIsoL As ArrayList) As String
        ' An empty collection yields an empty string; several lines are joined by commas, e.g.
        ' "(a),(b)".
        Dim Linien As New List(Of String)
        For Each rIsoL As clsIso2Linie In colIsoL
            Linien.Add(CreateSQLDatenForDigiAtlasByLinie(rIsoL))
        Next
        Return String.Join(",", Linien)
    End Function
    ''' <summary>
    ''' Koordinatentext einer Isolinie für einen MULTILINESTRING: "(y x, y x, ...)". Die Rechtswerte
    ''' verlieren die Zonenkennziffer, wie srid 25832 (UTM Zone 32) sie erwartet.
    ''' </summary>
    Private Function CreateSQLDatenForDigiAtlasByLinie(ByVal isoLinie As clsIso2Linie) As String
        Dim Punkte As New List(Of String)
        For Each rPunkt As clsIso2Punkt In isoLinie.Punkte
            ' Example: Y 32512345.678 Mod 1000000 gives 512345.678, which is formatted with two
            ' decimals and followed by X after a space.
            Punkte.Add(Trim(Format2(rPunkt.Y Mod 1000000, "0.00")) & " " & Trim(Format2(rPunkt.X, "0.00")))
        Next
        Return "(" & String.Join(", ", Punkte) & ")"
    End Function

End Class
