' Shows an interpolation's support points (Stützpunkte) and new points (Neupunkte) together with
' the products of an iso grid: the grid itself, iso lines, iso areas, threshold areas and clipping
' to the boundary ring. Two bit masks decide what is drawn: the inherited mViews and this form's
' own mViewsIso, which is copied to the project whenever it changes. A menu click runs
' ChangeViewIso, which flips the bit with SetViewIso and then has DoAfterChangeViewIso build
' whatever is still missing (IniIso, MakeIsolinien, MakeIsoFlaechen, MakeSchwellwertFlaechen)
' before AktView redraws. Iso areas and threshold areas take turns in the inherited Scala and
' Colors, so switching between them also swaps those objects. MakeAfterConnectPrj takes the views
' and the interpolation from the project, and Load then restores the scales from the project's iso
' and replays the views.
Option Explicit On
Imports PelroRix
Imports System.Drawing
Imports KoordtransLib
Public Class frmViewIsoGrafik
    Inherits PelroRix.FrmViewVermGrafik

    ''' <summary>
    ''' Name of the status-bar label that Load adds; ShowInfoAktMausPosition finds the label by this
    ''' name.
    ''' </summary>
    Private Const STATBAR_INTWERT As String = "statIntWert"

    'Diese Konstanten beziehen sich auf das Attribut "ViewsIso"
    Public Const VIEWISO_NP As Integer = 65536      'Konstante für Neupunkte - Ansicht
    Public Const VIEWISO_SP As Integer = 131072     'Konstante für Stützpunkte - Ansicht
    Public Const VIEWISO_INTERPOLWERTE As Integer = 512 'Konstante für Ansicht der Interpolationswerte 
    Public Const VIEWISO_ISOWERTE As Integer = 32   'Konstante für Ansicht der Isolinienwerte
    Public Const VIEWISO_ISOFLAECHEN As Integer = 2048  'Konstante für Ansicht von Isoflächen
    Public Const VIEWISO_ISOLINIEN As Integer = 16      'Konstante für Ansicht von Isolinien
    Public Const VIEWISO_ISOGITTER As Integer = 256     'Konstante für Ansicht eines Isogitters
    Public Const VIEWISO_ISOWERT_BILDPUNKT As Integer = 1024    'Konstante für Ansicht der Isowerte auf den Stützpunkten
    Public Const VIEWISO_SCHWELLWERTFLAECHE As Integer = 4096   'Konstante für Ansicht der Schwellwertflächen
    Public Const VIEWISO_SCHWELLWERTFLAECHEPM As Integer = 32768  'Konstante für Ansicht der Schwellwertflächen mit Plusminus bzgl. der LN
    Public Const VIEWISO_INUMRING As Integer = 524288 'Konstante für Ansicht der innerhalb des Umrings liegenden Flächen

    'Konstanten für Kontextmenüeinträge
    Private Const CONMENU_VIEW_SP As String = "Stützpunkte"
    Private Const CONMENU_VIEW_NP As String = "Neupunkte"
    Private Const CONMENU_VIEW_INTERPOLWERTE As String = "Interpolationswerte anzeigen"
    Private Const CONMENU_VIEW_ISOLINIEN As String = "Isolinien"
    Private Const CONMENU_VIEW_ISOLINIENWERTE As String = "Isolinienwerte"
    Private Const CONMENU_VIEW_ISOOPTIONS As String = "Isoeinstellungen"
    Private Const CONMENU_VIEW_ISOFLAECHEN As String = "Isoflächen"
    Private Const CONMENU_VIEW_ISOGITTER As String = "Gitter"
    Private Const CONMENU_VIEW_ISOLINIENINFO As String = "Isolinieninformationen"
    Private Const CONMENU_VIEW_3D As String = "3D"
    Private Const CONMENU_VIEW_ISOSCHWELLWERTFLAECHE As String = "Schwellwertfläche"
    Private Const CONMENU_VIEW_VEKTOR As String = "Vektor"
    Private Const CONMENU_VIEW_UMRINGSP As String = "Umring"
    Private Const CONMENU_VIEW_INUMRING As String = "auf Umring begrenzen"

    Private Const CONMENU_INFO_ISOFWERT As String = "Flächenwert"

    'Kontextmenüeinträge
    Private menViewSP As New ToolStripMenuItem(CONMENU_VIEW_SP, Nothing, AddressOf menViewSP_Click)
    Private menViewNP As New ToolStripMenuItem(CONMENU_VIEW_NP, Nothing, AddressOf menViewNP_Click)
    Private menViewIsoLinien As New ToolStripMenuItem(CONMENU_VIEW_ISOLINIEN, Nothing, AddressOf menViewIsoLinien_Click)
    Private menViewIsolinienWerte As New ToolStripMenuItem(CONMENU_VIEW_ISOLINIENWERTE, Nothing, AddressOf menViewIsolinienwerte_Click)
    Private menViewInterpolWerte As New ToolStripMenuItem(CONMENU_VIEW_INTERPOLWERTE, Nothing, AddressOf menViewInterpolWerte_Click)
    Private menEditIsoOptions As New ToolStripMenuItem(CONMENU_VIEW_ISOOPTIONS, Nothing, AddressOf menEditIsoOptions_Click)
    Private menViewIsoFlaechen As New ToolStripMenuItem(CONMENU_VIEW_ISOFLAECHEN, Nothing, AddressOf menViewIsoflaechen_Click)
    Private menViewIsoGitter As New ToolStripMenuItem(CONMENU_VIEW_ISOGITTER, Nothing, AddressOf menViewIsoGitter_Click)
    Private menViewIsolinienInfo As New ToolStripMenuItem(CONMENU_VIEW_ISOLINIENINFO, Nothing, AddressOf menViewIsolinienInfo_Click)
    Private menViewIsoSchwellwertFlaeche As New ToolStripMenuItem(CONMENU_VIEW_ISOSCHWELLWERTFLAECHE, Nothing, AddressOf menViewIsoSchwellwertflaeche_Click)
    Private menView3D As New ToolStripMenuItem(CONMENU_VIEW_3D, Nothing, AddressOf menView3D_Click)
    Private menViewVektor As New ToolStripMenuItem(CONMENU_VIEW_VEKTOR, Nothing, AddressOf menViewVektor_Click)
    Private menViewUmringSP As New ToolStripMenuItem(CONMENU_VIEW_UMRINGSP, Nothing, AddressOf menViewUmringSP_Click)
    Private menViewInUmring As New ToolStripMenuItem(CONMENU_VIEW_INUMRING, Nothing, AddressOf menViewInUmring_Click)

    ''' <summary>
    ''' This item is hooked into the inherited Infos drop-down, not the context menu, and opens the
    ''' value of the iso area under the mouse.
    ''' </summary>
    Protected menInfoIsoFWert As New ToolStripMenuItem(CONMENU_INFO_ISOFWERT, Nothing, AddressOf menInfoIsoFWert_Click)


    ''' <summary>
    ''' Must be set before any view that has VIEWISO_SP is drawn or searched, because ZeichneGrafik,
    ''' GetNearestPunkt, DrawPrjInfo and MakeUmring use it without a Nothing check.
    ''' </summary>
    Private mSP As clsVermPunkte    'Stützpunkte
    ''' <summary>
    ''' The same rule holds as for mSP, but for VIEWISO_NP. DrawPrjInfo reads its Count whenever
    ''' either point view is on.
    ''' </summary>
    Private mNP As clsVermPunkte    'Neupunkte

    ''' <summary>
    ''' A value of -1 (set in the constructor) stands for "not chosen yet". While mIso exists, the
    ''' DIsoHoeli property returns the iso's interval instead of this field.
    ''' </summary>
    Private mDIsoHoeli As Double    'Isolinienintervall
    Private mDIsoGili As Double     'Gitterintervall
    ''' <summary>
    ''' Kept as a string because the dialog and the iso scale exchange the step as text. It is
    ''' passed unchanged to MakeIsoFlaechenByMinMax.
    ''' </summary>
    Private mDIsoFlaeche As String     'Isoflächenabstufung

    Private mIsoSchwellwert As Double  'Schwellwert, mit dem die Schwellwertfläche berechnet wird

    ''' <summary>
    ''' Until MakeAfterConnectPrj reads the project's settings, only the support points are shown.
    ''' </summary>
    Private mViewsIso As Integer = VIEWISO_SP
    ''' <summary>
    ''' Created on demand by IniIso, the first time an iso view is switched on. It is also
    ''' registered as Prj.Iso.
    ''' </summary>
    Private mIso As clsIso3      'Isoliniengitter
    ''' <summary>
    ''' Stays Nothing unless the project has an interpolation whose ArtInt is not 0. While it is
    ''' Nothing, the iso menu items are disabled and DoAfterSetViewsIso clears the iso view bits.
    ''' </summary>
    Private mInterpol As clsInterpol = Nothing
    Public mBrushSP As Brush 'Brush für die Stützpunkte
    Public mBrushNP As Brush 'Brush für die Neupunkte
    ''' <summary>
    ''' This initial "0.00" never takes effect, because the constructor replaces it with "#0.0".
    ''' </summary>
    Private mViewFormatInterwert As String = "0.00" 'Formatstring für die Anzeige des interpolierten Wertes
    ''' <summary>
    ''' Replaced in MakeIsoFlaechen by the format the iso area scale reports, and used by AktView to
    ''' label the colour legend.
    ''' </summary>
    Private mViewFormatWertFarblegende As String = "0.00" 'Formatstring für die Farblegende
    ''' <summary>
    ''' When set, its iso lines are drawn by ZeichneBasisGrafik whatever the view bits say.
    ''' </summary>
    Private mIsoLoaded As clsIso3 = Nothing 'Isogitter das aus einer Datei gelesen wurde


    ''' <summary>
    ''' Iso areas and threshold areas each keep their own scale and colour list here, while the
    ''' inherited Scala and Colors hold whichever of the two is currently active.
    ''' </summary>
    Private mScalaIsoflaechen As clsScala = Nothing 'Individuelle Scala für Isoflächen
    Private mColorsIsoflaechen As ArrayList = Nothing

    Private mScalaSchwellwert As clsScala = Nothing 'Individuelle Scala für Schwellwertflächen
    Private mColorsSchwellwert As ArrayList = Nothing

    ''' <summary>
    ''' The field defaults are set before the menus are filled. -1 marks both intervals as unset, so
    ''' the getters return it until an iso exists.
    ''' </summary>
    Public Sub New()
        mViewFormatInterwert = "#0.0"
        mDIsoGili = -1
        mDIsoHoeli = -1
        ' The default step for iso areas is the number 3 in the current culture's text form.
        mDIsoFlaeche = (3.0).ToString()
        mBrushSP = New SolidBrush(Color.Blue)
        mBrushNP = New SolidBrush(Color.Red)

        ' Only the context menu gets these items; AktContextMenu later enables or disables the iso
        ' entries depending on whether an interpolation exists.
        ConMen1.Items.Add(menViewSP)
        ConMen1.Items.Add(menViewNP)
        ConMen1.Items.Add(menViewIsoLinien)
        ConMen1.Items.Add(menViewInterpolWerte)
        ConMen1.Items.Add(menViewIsolinienWerte)
        ConMen1.Items.Add(menViewIsoFlaechen)
        ConMen1.Items.Add(menViewIsoGitter)
        ConMen1.Items.Add(menEditIsoOptions)
        ConMen1.Items.Add(menView3D)
        ConMen1.Items.Add(menViewIsoSchwellwertFlaeche)
        ConMen1.Items.Add(menViewVektor)
        ConMen1.Items.Add(menViewUmringSP)
        ConMen1.Items.Add(menViewInUmring)

        menInfos.DropDownItems.Add(menInfoIsoFWert)

        InitializeComponent()
    End Sub

    Public Property ViewFormInterwert() As String
        Get
            ViewFormInterwert = mViewFormatInterwert
        End Get
        Set(ByVal Value As String)
            mViewFormatInterwert = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading takes the value from the view options only, but writing sets the view and print
    ''' options together, so a printout uses the same scale for values as the screen.
    ''' </summary>
    Public Property MassZahlInterwert() As Double
        Get
            MassZahlInterwert = OptView.MassZahlH
        End Get
        Set(ByVal Value As Double)
            OptView.MassZahlH = Value
            OptPrint.MassZahlH = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the points also marks the form as having data and takes the positional reference
    ''' system from the points, so the value must not be Nothing.
    ''' </summary>
    Public Property SP() As clsVermPunkte
        Get
            SP = mSP
        End Get
        Set(ByVal Value As clsVermPunkte)
            mSP = Value
            WithData = True
            IdSystemLage = mSP.IdSystemlage
        End Set
    End Property

    Public Property NP() As clsVermPunkte
        Get
            NP = mNP
        End Get
        Set(ByVal Value As clsVermPunkte)
            mNP = Value
            WithData = True
            IdSystemLage = mNP.IdSystemlage
        End Set
    End Property

    ''' <summary>
    ''' Writing changes only the field. An existing iso gets the new interval only when
    ''' MakeIsolinien(mDIsoHoeli) is called, as EditIsoOptions does.
    ''' </summary>
    Public Property DIsoHoeli() As Double
        Get
            If Not mIso Is Nothing Then
                DIsoHoeli = mIso.DIsoHoeli
            Else
                DIsoHoeli = mDIsoHoeli
            End If
        End Get
        Set(ByVal Value As Double)
            mDIsoHoeli = Value
        End Set
    End Property

    ''' <summary>
    ''' Once an iso exists, the getter reports its interval. A new value reaches the iso only
    ''' through IniGitter, as in EditIsoOptions.
    ''' </summary>
    Public Property DIsoGili() As Double
        Get
            If Not mIso Is Nothing Then
                DIsoGili = mIso.DIsoGili
            Else
                DIsoGili = mDIsoGili
            End If
        End Get
        Set(ByVal Value As Double)
            mDIsoGili = Value
        End Set
    End Property

    ''' <summary>
    ''' The iso's step is reported only once its iso areas are complete; before that the locally
    ''' kept step is returned.
    ''' </summary>
    Public Property DIsoFlaeche() As String
        Get
            DIsoFlaeche = mDIsoFlaeche
            If Not mIso Is Nothing Then
                If mIso.IsIsoFlaechenComplete Then
                    DIsoFlaeche = mIso.IsoFlaechen.Abstufung
                End If
            End If
        End Get
        Set(ByVal Value As String)
            mDIsoFlaeche = Value
        End Set
    End Property

    Public Property IsoSchwellwert() As Double
        Get
            IsoSchwellwert = mIsoSchwellwert
        End Get
        Set(ByVal Value As Double)
            mIsoSchwellwert = Value
        End Set
    End Property

    Public Property Iso() As clsIso3
        Get
            Iso = mIso
        End Get
        Set(ByVal Value As clsIso3)
            mIso = Value
        End Set
    End Property

    ''' <summary>
    ''' The base form gets a CloneMe of the scale, not the stored object. Setting Nothing clears
    ''' only the stored scale and leaves the inherited Scala as it was.
    ''' </summary>
    Public Property ScalaIsoFlaechen() As clsScala
        Get
            ScalaIsoFlaechen = mScalaIsoflaechen
        End Get
        Set(ByVal Value As clsScala)
            mScalaIsoflaechen = Value
            If Not mScalaIsoflaechen Is Nothing Then
                Me.Scala = mScalaIsoflaechen.CloneMe
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base form gets a new list holding the same colour entries (see CloneColorList). Setting
    ''' Nothing leaves the inherited Colors unchanged.
    ''' </summary>
    Public Property ColorsIsoFlaechen() As ArrayList
        Get
            ColorsIsoFlaechen = mColorsIsoflaechen
        End Get
        Set(ByVal Value As ArrayList)
            mColorsIsoflaechen = Value
            If Not mColorsIsoflaechen Is Nothing Then
                Me.Colors = CloneColorList(mColorsIsoflaechen)
            End If
        End Set
    End Property



    ''' <summary>
    ''' Only the background is clipped to the boundary. The clip is saved first and put back
    ''' afterwards, so the layers drawn later are not limited by LimitUmring's SetClip with Replace.
    ''' </summary>
    Public Overrides Sub ZeichneBackgroundGrafik(ByRef rGraph As Graphics, _
                            ByRef opt As clsOptGrafik)
        Dim oldRegion As System.Drawing.Region = rGraph.Clip
        If (mViewsIso And VIEWISO_INUMRING) Then
            LimitUmring(rGraph, opt)
        End If

        MyBase.ZeichneBackgroundGrafik(rGraph, opt)

        rGraph.Clip = oldRegion
    End Sub

    ''' <summary>
    ''' Draws both point sets with their symbols, point numbers, values and value vectors; when
    ''' printing, it also adds the frame and the project block. Project Y becomes the horizontal
    ''' drawing coordinate, and X is negated to become the vertical one, so a larger X is drawn
    ''' higher up.
    ''' </summary>
    Public Overrides Sub ZeichneGrafik(ByRef graph As Graphics, ByRef opt As clsOptGrafik)
        Dim y As Single
        Dim x As Single
        Dim obj As Object
        Dim pen1 As Pen = New Pen(Color.Black, opt.Linienstaerke)
        Dim penRed As Pen = New Pen(Color.Red, opt.Linienstaerke)
        Dim penBlue As Pen = New Pen(Color.Blue, opt.Linienstaerke)
        Dim penV As Pen
        Dim vektor As Double
        Dim i As Integer

        ' Counts the calls of this override in the inherited counter.
        mAnzAufrufeZeichneGrafik += 1

        'Stützpunkte
        If mViewsIso And VIEWISO_SP Then
            For i = 0 To mSP.Count - 1
                obj = mSP.GetByIndex(i)
                y = obj.Y * opt.MassY
                x = -obj.X * opt.MassX
                If mViews And VIEW_SIGNATUR Then DrawSignaturSingle(graph, y, x, mBrushSP, PenBlack, opt)
                ' And binds more tightly than Or, so this reads (mViews And VIEW_PKZ) Or (mViews
                ' And VIEW_PKZOHNETK): either flag draws the point number.
                If mViews And VIEW_PKZ Or mViews And VIEW_PKZOHNETK Then DrawPKZSingle(graph, y, x, obj.PKZ, opt)

                ' Stützpunkt values follow the base flag VIEW_NHOEHEN. Neupunkt values further down
                ' follow VIEWISO_INTERPOLWERTE instead.
                If mViews And VIEW_NHOEHEN Then
                    DrawInterWert(graph, y, x, Format2(obj.InterWert, mViewFormatInterwert), opt)
                End If
                If mViews And VIEW_VEKTOR Then
                    ' The vector length is the value times the height scale, and its sign picks
                    ' the pen. For example, InterWert -0.02 with MassH 1000 gives -20, which is
                    ' drawn in red; 0 and positive values are drawn in blue.
                    vektor = obj.InterWert * opt.MassH
                    If vektor >= 0 Then
                        penV = penBlue
                    Else
                        penV = penRed
                    End If
                    DrawVektor(graph, penV, y, x, vektor, opt)
                End If
            Next
        End If

        'Neupunkte
        If mViewsIso And VIEWISO_NP Then
            For i = 0 To mNP.Count - 1
                obj = mNP.GetByIndex(i)
                y = obj.Y * opt.MassY
                x = -obj.X * opt.MassX
                If mViews And VIEW_SIGNATUR Then DrawSignaturSingle(graph, y, x, mBrushNP, PenBlack, opt)
                If mViews And VIEW_PKZ Or mViews And VIEW_PKZOHNETK Then DrawPKZSingle(graph, y, x, obj.PKZ, opt)
                ' For new points the value label follows the iso flag, not VIEW_NHOEHEN, so the
                ' two sets can be labelled independently.
                If mViewsIso And VIEWISO_INTERPOLWERTE Then
                    DrawInterWert(graph, y, x, Format2(obj.InterWert, mViewFormatInterwert), opt)
                End If
                If mViews And VIEW_VEKTOR Then
                    vektor = obj.InterWert * opt.MassH
                    If vektor >= 0 Then
                        penV = penBlue
                    Else
                        penV = penRed
                    End If
                    DrawVektor(graph, penV, y, x, vektor, opt)
                End If
            Next
        End If
        If mViews And VIEW_UMRING Then
            ShowUmring(graph, opt, opt.MassY, opt.MassX, Umring)
        End If

        ' The frame and the project information block go only to the printer; the screen view
        ' never shows them.
        If opt.Device = clsOptGrafik.DEV_PRINTER Then
            DeleteKartenRand(graph)
            DrawKartenrahmen(graph, pen1, opt)
            DrawPrjInfo(graph, opt)
        End If
        ' The three pens were created for this call, so they are released here. penV only refers
        ' to one of them.
        pen1.Dispose()
        penRed.Dispose()
        penBlue.Dispose()
    End Sub

    ''' <summary>
    ''' After the base class has restored mViews, the boundary and vector views get the same
    ''' follow-up as a click would, and their menu ticks are set. This form's own iso views are
    ''' replayed separately in DoAfterSetViewsIso.
    ''' </summary>
    Public Overrides Sub DoAfterSetViews()
        MyBase.DoAfterSetViews()
        If (mViews And VIEW_UMRING) = VIEW_UMRING Then
            DoAfterChangeView(VIEW_UMRING, True)
            menViewUmringSP.Checked = True
        End If
        If (mViews And VIEW_VEKTOR) = VIEW_VEKTOR Then
            DoAfterChangeView(VIEW_VEKTOR, True)
            menViewVektor.Checked = True
        End If
    End Sub

    'Der Rückgabewert der Funktion GetMinMaxYX ist hier die Anzahl
    'der Punkte.
    Public Overrides Function GetMinMaxYX(ByRef minY As Double, ByRef minX As Double, ByRef maxY As Double, ByRef maxX As Double) As Integer
        Dim min2Y As Double, max2Y As Double
        Dim min2X As Double, max2X As Double
        Dim hasMin As Boolean = False
        Dim hasMin2 As Boolean = False
        Dim anz As Integer = 0
        minY = 0
        maxY = 0
        minX = 0
        maxX = 0

        If Not mSP Is Nothing Then
            If mSP.Count > 0 Then
                mSP.GetMinMaxYX(minY, minX, maxY, maxX)
                hasMin = True
                anz = mSP.Count
            End If
        End If
        If Not mNP Is Nothing Then
            If mNP.Count > 0 Then
                mNP.GetMinMaxYX(min2Y, min2X, max2Y, max2X)
                hasMin2 = True
                anz = anz + mNP.Count
            End If
        End If
        ' When both sets have points, the union is taken. When only the new points have any, their
        ' box is used as it is.
        If hasMin And hasMin2 Then
            If min2Y < minY Then minY = min2Y
            If max2Y > maxY Then maxY = max2Y
            If min2X < minX Then minX = min2X
            If max2X > maxX Then maxX = max2X
        ElseIf hasMin2 Then
            minY = min2Y
            maxY = max2Y
            minX = min2X
            maxX = max2X
        End If
        If maxY - minY = 0 Then
            minY = minY - 100
            maxY = maxY + 100
        End If
        If maxX - minX = 0 Then
            minX = minX - 100
            maxX = maxX + 100
        End If

        GetMinMaxYX = anz
    End Function

    Public Overrides Sub MakeAfterConnectPrj()
        MyBase.MakeAfterConnectPrj()

        ' Any exception in these blocks leaves the defaults in place, so the window still opens.
        ' The views read here are followed up in Load, once the interpolation is set below and
        ' the caller has handed in the iso and its intervals.
        If Not Prj Is Nothing Then
            Try
                mViewsIso = Prj.ViewsIso
            Catch

            End Try
        End If

        If Not Prj Is Nothing Then
            Try
                Umring = Prj.SPunkte.Umring
                If Not Prj.Interpol Is Nothing Then
                    ' An interpolation with ArtInt 0 is treated as none, so mInterpol stays
                    ' Nothing and the iso features remain unavailable.
                    If Prj.Interpol.ArtInt <> 0 Then mInterpol = Prj.Interpol
                End If
            Catch

            End Try
        End If
        ' The form is marked as having data even when reading the project failed.
        Me.WithData = True
    End Sub

    ''' <summary>
    ''' Finds the iso area cell under the last mouse position, or returns Nothing when there is no
    ''' iso or no areas yet. The mouse offset is added to the view origin, divided by the scale and
    ''' the X sign is turned back, which gives project coordinates.
    ''' </summary>
    Public Function GetAktFlaeche() As clsIso2Flaeche
        Dim Y As Double, X As Double
        Dim y1 As Double, x1 As Double
        Dim flaeche As clsIso2Flaeche = Nothing
        If Not Iso Is Nothing Then
            If Not Iso.IsoFlaechen Is Nothing Then
                Y = Y0Maus
                X = X0Maus
                y1 = OptView.YUr + Y0Maus
                x1 = OptView.XUr + X0Maus

                ' For example, YUr 100, Y0Maus 50 and MassY 0.5 give Y = 150 / 0.5 = 300 in
                ' project units.
                Y = y1 / OptView.MassY
                X = -x1 / OptView.MassX
                flaeche = Iso.IsoFlaechen.GetFlaecheByPos(Y, X)
            End If
        End If
        GetAktFlaeche = flaeche
    End Function

    ''' <summary>
    ''' Uses the same mouse-to-project conversion as GetAktFlaeche and searches mIso within a radius
    ''' of 10 drawing units converted to project units. With MassY 0.5, for example, the radius is
    ''' 20.
    ''' </summary>
    Private Function GetNearestIsolinie() As clsIso2Linie
        Dim Y As Double, X As Double
        Dim y1 As Double, x1 As Double
        Dim inRadius As Double
        Dim linie As clsIso2Linie
        Y = Y0Maus
        X = X0Maus
        y1 = OptView.YUr + Y0Maus
        x1 = OptView.XUr + X0Maus

        Y = y1 / OptView.MassY
        X = -x1 / OptView.MassX

        inRadius = 10 / OptView.MassY

        linie = Iso.GetNearestLinie(Y, X, inRadius)
        GetNearestIsolinie = linie
    End Function

    ''' <summary>
    ''' Opens the options dialog filled with the current intervals and the threshold. On OK it works
    ''' out which products have become outdated: a new grid interval outdates everything, a new line
    ''' interval only the lines, a new area step only the iso areas, and a new threshold only the
    ''' threshold areas.
    ''' </summary>
    Private Sub EditIsoOptions()
        Dim frm As New frmEditIsoOptions
        Dim bNewGitter As Boolean = False
        Dim bNewIsoLinien As Boolean = False
        Dim bNewIsoFlaechen As Boolean = False
        Dim bNewIsoBildpunkte As Boolean = False
        Dim bNewIsoSchwellwertFlaechen As Boolean = False
        Dim bScalaIndividual As Boolean = False
        Dim errcol As clsErrCol


        frm.DHoeli = Me.DIsoHoeli
        frm.DGili = Me.DIsoGili
        frm.DFlaeche = Me.DIsoFlaeche
        If Not Me.ScalaIsoFlaechen Is Nothing Then
            ' With an individual scale, the dialog shows that scale's step and is told not to
            ' allow editing the step.
            frm.EditDFlaeche = Not Me.ScalaIsoFlaechen.IsIndividuell
            If Me.ScalaIsoFlaechen.IsIndividuell Then
                frm.DFlaeche = Me.ScalaIsoFlaechen.Abstufung
            End If
            bScalaIndividual = Me.ScalaIsoFlaechen.IsIndividuell
        End If

        frm.Schwellwert = Me.IsoSchwellwert
        Select Case frm.ShowDialog
            Case DialogResult.OK
                If frm.DGili <> Me.DIsoGili Then
                    bNewGitter = True
                    bNewIsoLinien = True
                    bNewIsoFlaechen = True
                    bNewIsoSchwellwertFlaechen = True
                    mDIsoGili = frm.DGili
                End If
                If frm.DHoeli <> Me.DIsoHoeli Then
                    bNewIsoLinien = True
                    Me.DIsoHoeli = frm.DHoeli
                End If

                ' If the dialog comes back allowing the step to be edited while the scale was
                ' individual, the individual scale is dropped entirely, and the iso areas are
                ' rebuilt from the step even if the step text did not change.
                If frm.EditDFlaeche Then
                    If bScalaIndividual Then
                        Me.Scala = Nothing
                        Me.Colors = Nothing
                        Me.ScalaIsoFlaechen = Nothing
                        bNewIsoFlaechen = True
                        mDIsoFlaeche = frm.DFlaeche
                    ElseIf frm.DFlaeche <> Me.mDIsoFlaeche Then
                        bNewIsoFlaechen = True
                        mDIsoFlaeche = frm.DFlaeche
                    End If
                End If
                If frm.Schwellwert <> Me.mIsoSchwellwert Then
                    bNewIsoSchwellwertFlaechen = True
                    Me.mIsoSchwellwert = frm.Schwellwert
                End If
                ' Only products that were already computed are rebuilt now. The others just have
                ' their scale reset, so they are built with the new settings the next time their
                ' view is switched on.
                If Not mIso Is Nothing Then
                    If bNewGitter Then mIso.IniGitter(Me.mDIsoGili)
                    If bNewIsoLinien Then
                        If mIso.IsIsolinienComplete Then
                            errcol = mIso.MakeIsolinien(mDIsoHoeli)
                            If Not errcol Is Nothing Then
                                ShowErrCol(errcol)
                            End If
                        End If
                    End If
                    If bNewIsoFlaechen Then
                        ' Clearing the stored scale makes MakeIsoFlaechen create a new scale from
                        ' the minimum, maximum and step instead of reusing the old one.
                        mScalaIsoflaechen = Nothing
                        Me.Scala = Nothing
                        Me.Colors = Nothing
                        If mIso.IsIsoFlaechenComplete Then
                            MakeIsoFlaechen()
                        End If
                    End If
                    If bNewIsoSchwellwertFlaechen Then
                        mScalaSchwellwert = Nothing
                        If mIso.IsSchwellFlaechenComplete Then
                            MakeSchwellwertFlaechen()
                        End If
                    End If

                End If
                ' The view is redrawn after any OK, even when nothing was recomputed or no iso
                ' exists yet.
                AktView()
        End Select
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the iso areas in mIso, which must already exist, in one of three ways. An individual
    ''' scale fixes the classes. An existing ordinary scale is refilled from the minimum, maximum
    ''' and step. With no scale, a new one is filled and kept only if that succeeds. On any error,
    ''' the jump to oops skips setting up colours and the legend and shows the errors.
    ''' </summary>
    Public Sub MakeIsoFlaechen()
        Dim errcol As clsErrCol = Nothing
        Dim pScala As clsScala = mScalaIsoflaechen
        If Not pScala Is Nothing Then
            If pScala.IsIndividuell Then
                errcol = mIso.MakeIsoFlaechenByScala(pScala)

                If Not errcol Is Nothing Then GoTo oops
            Else
                errcol = mIso.MakeIsoFlaechenByMinMax(mDIsoFlaeche, pScala)
                If Not errcol Is Nothing Then GoTo oops
            End If
        Else
            pScala = New clsScala
            errcol = mIso.MakeIsoFlaechenByMinMax(mDIsoFlaeche, pScala)
            If Not errcol Is Nothing Then GoTo oops
            mScalaIsoflaechen = pScala
        End If

        ' The base form receives the stored scale object itself here, not a clone as the
        ' ScalaIsoFlaechen setter gives it.
        Me.Scala = mScalaIsoflaechen
        IniFlaechenfarben2(Me.Scala, mColorsIsoflaechen)
        Me.Colors = mColorsIsoflaechen
        ' The step, legend format and colours are copied into the iso's own area data, which is
        ' where Load reads the scale and colours back from Prj.Iso.
        If Not mIso.IsoFlaechen Is Nothing Then
            If Not Iso.IsoFlaechen.Scala Is Nothing Then
                Iso.IsoFlaechen.Scala.Abstufung = mDIsoFlaeche
                mViewFormatWertFarblegende = Iso.IsoFlaechen.Scala.GetFormatWert
                mIso.IsoFlaechen.Colors = clsIsoColors.CreateByArray(mColorsIsoflaechen)
            End If

        End If
oops:
        If Not errcol Is Nothing Then ShowErrCol(errcol)
    End Sub

    ''' <summary>
    ''' Builds the threshold areas for mIsoSchwellwert in mIso, which must exist. It returns False
    ''' on an error or when no area reaches the threshold, and DoAfterChangeViewIso then switches
    ''' the view off. Only on success are the scale and colours stored and made active in the base
    ''' form.
    ''' </summary>
    Public Function MakeSchwellwertFlaechen() As Boolean
        Dim rc As Boolean = True
        Dim errcol As clsErrCol
        Dim scSchwellwert As clsScala = mScalaSchwellwert
        If scSchwellwert Is Nothing Then
            scSchwellwert = New clsScala
        End If
        errcol = mIso.MakeIsoFlaechenGrpBySchwellwert(mIsoSchwellwert, scSchwellwert, 1)
        If Not errcol Is Nothing Then
            errcol.Name = "Fehler bei der Berechnung der Schwellwertfläche"
            ShowErrCol(errcol)
            rc = False
        ElseIf mIso.IsoFlaechen.AnzSchwellwertflaechen = 0 Then
            MsgBox("Keine Schwellwertfläche vorhanden")
            rc = False
        Else
            mScalaSchwellwert = scSchwellwert
            Me.Scala = mScalaSchwellwert
            IniFlaechenfarben2(Me.Scala, mColorsSchwellwert)
            Me.Colors = mColorsSchwellwert
            If Not mIso.IsoFlaechen Is Nothing Then
                mIso.IsoFlaechen.ColorsBBG = clsIsoColors.CreateByArray(mColorsSchwellwert)
            End If
        End If
        MakeSchwellwertFlaechen = rc
    End Function

    ''' <summary>
    ''' Draws each iso line of rIso as a polyline. When the iso values view is on, it also draws the
    ''' line's value as a label, rotated along the line's centre segment on a filled box so that the
    ''' line does not show through the text.
    ''' </summary>
    Public Sub ShowIsolinien(ByRef graph As Graphics, _
                             ByRef opt As clsOptGrafik, _
                             ByVal massY As Double, _
                             ByVal massX As Double, _
                             ByRef rIso As clsIso3)
        Dim pen1 As Pen = New Pen(Color.Black, opt.Linienstaerke)
        Dim penR As Pen = New Pen(Color.Green, opt.Linienstaerke)
        Dim brush1 As Brush = New SolidBrush(Me.BackColor)
        Dim x1Double As Double
        Dim y1Double As Double
        Dim x2Double As Double
        Dim y2Double As Double
        Dim x1 As Single = 0.0
        Dim y1 As Single = 0.0
        Dim x2 As Single = 0.0
        Dim y2 As Single = 0.0
        Dim LpIso As clsIso2Linie
        Dim coll As ArrayList
        Dim i As Long
        Dim j As Long
        Dim anz As Long
        Dim nextPunkt As clsIso2Punkt
        Dim xDouble As Double
        Dim yDouble As Double
        Dim dxdouble As Double
        Dim dyDouble As Double
        Dim richtungRad As Double
        Dim richtGrad As Double
        Dim nextView As Long
        Dim faktor As Double
        Dim lPen As Long
        Dim pPen As Pen
        Dim breite As Single

        Dim xxDouble As Double
        Dim yyDouble As Double

        Dim sngwinkel As Single
        Dim txt As String
        Dim newsize As SizeF
        Dim abstDouble As Double
        Dim xyRect As RectangleF

        Dim BrushText As New SolidBrush(Color.Black)
        Dim fText As New System.Drawing.Font("Arial", 8)

        Dim xf As Single
        Dim yf As Single
        Dim gs As Drawing2D.GraphicsState
        Dim stringFormat As StringFormat = New StringFormat


        coll = rIso.IsoLinien

        j = 0
        x1 = rIso.Gitter.YMin
        y1 = rIso.Gitter.XMax
        x2 = rIso.Gitter.YMax
        y2 = rIso.Gitter.XMin


        If coll.Count > 0 Then
            For Each LpIso In coll
                j = j + 1
                faktor = 2 * rIso.DIsoHoeli
                anz = LpIso.AnzPunkte
                lPen = LpIso.H Mod faktor
                nextView = j * 65793
                nextPunkt = LpIso.IsoPunkt(0)
                y1Double = nextPunkt.Y
                x1Double = nextPunkt.X
                x1 = y1Double * massY
                y1 = -(x1Double * massX)
                pPen = pen1
                breite = LpIso.H
                For i = 1 To anz - 1
                    nextPunkt = LpIso.IsoPunkt(i)
                    y2Double = nextPunkt.Y
                    x2Double = nextPunkt.X
                    x2 = y2Double * massY
                    y2 = -(x2Double * massX)
                    graph.DrawLine(pPen, x1, y1, x2, y2)
                    x1 = x2
                    y1 = y2
                Next

                If mViewsIso And VIEWISO_ISOWERTE Then

                    txt = LpIso.H
                    LpIso.GetZentrumslinie(x1Double, y1Double, x2Double, y2Double)
                    ' When the slope is at most 1, the two ends are swapped, which changes the
                    ' direction the angle is measured in and so the way the label faces.
                    If LpIso.Steigung <= 1 Then
                        'Wenn Steigung <= 1: Linke und rechte Seite tauschen!
                        xDouble = x1Double
                        yDouble = y1Double
                        x1Double = x2Double
                        y1Double = y2Double
                        x2Double = xDouble
                        y2Double = yDouble
                    End If
                    xDouble = (x1Double + x2Double) / 2.0
                    yDouble = (y1Double + y2Double) / 2.0

                    dxdouble = x2Double - x1Double
                    dyDouble = y2Double - y1Double

                    'Winkel berechnen
                    If dyDouble <> 0 Then
                        richtGrad = GetRichtung(x1Double, y1Double, x2Double, y2Double)
                        richtungRad = richtGrad / (180 / Math.PI)
                        sngwinkel = richtGrad - 90
                    Else
                        sngwinkel = 90
                        richtungRad = 0.0
                    End If


                    newsize = graph.MeasureString(txt, fText)
                    ' The label's origin is moved away from the midpoint of the segment by half
                    ' the text box's diagonal, in the line direction turned by π plus the
                    ' diagonal's angle. For example, a 20×10 text gives a distance of √(100+25) ≈
                    ' 11.18 and an added angle of atan(5/10) ≈ 0.464 rad. The distance is then
                    ' divided by massY to turn it into project units.
                    abstDouble = Math.Sqrt((newsize.Width / 2) * (newsize.Width / 2) + (newsize.Height / 2) * (newsize.Height / 2))

                    richtungRad = richtungRad + Math.PI
                    If newsize.Height <> 0 Then
                        richtungRad = richtungRad + Math.Atan(newsize.Height / 2 / (newsize.Width / 2))
                    End If
                    abstDouble = abstDouble / massY
                    dxdouble = abstDouble * Math.Sin(richtungRad)
                    dyDouble = abstDouble * Math.Cos(richtungRad)

                    xxDouble = xDouble + dxdouble
                    yyDouble = yDouble + dyDouble

                    xf = xxDouble * massY
                    yf = -yyDouble * massX

                    xyRect = New RectangleF(0, 0, newsize.Width, newsize.Height)

                    ' The rotation is applied around the label's origin, and restoring the saved
                    ' state keeps it from affecting the next line or label.
                    gs = graph.Save
                    graph.TranslateTransform(xf, yf)
                    graph.RotateTransform(sngwinkel)

                    ' Output that is not device 0 gets a white box behind the label; device 0 uses
                    ' the form's background colour.
                    If opt.Device <> 0 Then
                        graph.FillRectangle(Brushes.White, xyRect)
                    Else
                        graph.FillRectangle(brush1, xyRect)
                    End If
                    graph.DrawString(txt, fText, BrushText, 0, 0, stringFormat)
                    graph.Restore(gs)

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills each iso area cell as the rectangle between its corner points GP_LO and GP_RU, using
    ''' the brush for its scale class. With no cells, a message box appears on every repaint. Any
    ''' runtime error ends the drawing silently and keeps the cells already drawn.
    ''' </summary>
    Public Sub ShowIsoflaechen2(ByRef graph As Graphics, _
                             ByRef opt As clsOptGrafik, _
                             ByVal massY As Double, _
                             ByVal massX As Double, _
                             ByRef rIso As clsIso3)
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim i As Integer
        Dim iso2Flaeche As clsIso2Flaeche
        Dim brush As Brush
        Dim re As RectangleF

        On Error GoTo Fehler

        If rIso.IsoFlaechen.Count > 0 Then
            For i = 0 To rIso.IsoFlaechen.Count - 1
                iso2Flaeche = rIso.IsoFlaechen(i)
                x1 = iso2Flaeche.GP_LO.Y * opt.MassY
                y1 = -(iso2Flaeche.GP_LO.X * opt.MassX)
                x2 = iso2Flaeche.GP_RU.Y * opt.MassY
                y2 = -(iso2Flaeche.GP_RU.X * opt.MassX)
                re.X = x1
                re.Y = y1
                re.Width = x2 - x1
                re.Height = y2 - y1
                brush = ColBrushes(iso2Flaeche.IdxItemScala)
                graph.FillRectangle(brush, re)
            Next
        Else
            MsgBox("Keine Isoflaechen vorhanden")
        End If
        Exit Sub

Fehler:

    End Sub
    ''' <summary>
    ''' Works like ShowIsoflaechen2 but fills only the cells whose scale class equals IdxScala.
    ''' ZeichneBasisFlaechen passes 0 to show the threshold areas.
    ''' </summary>
    Public Sub ShowIsoflaechenByIdxScala(ByRef graph As Graphics, _
                             ByRef opt As clsOptGrafik, _
                             ByVal massY As Double, _
                             ByVal massX As Double, _
                             ByRef rIso As clsIso3, _
                             ByVal IdxScala As Integer)
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim i As Integer
        Dim iso2Flaeche As clsIso2Flaeche
        Dim brush As Brush
        Dim re As RectangleF

        On Error GoTo Fehler

        If rIso.IsoFlaechen.Count > 0 Then
            For i = 0 To rIso.IsoFlaechen.Count - 1
                iso2Flaeche = rIso.IsoFlaechen(i)
                If iso2Flaeche.IdxItemScala = IdxScala Then
                    x1 = iso2Flaeche.GP_LO.Y * opt.MassY
                    y1 = -(iso2Flaeche.GP_LO.X * opt.MassX)
                    x2 = iso2Flaeche.GP_RU.Y * opt.MassY
                    y2 = -(iso2Flaeche.GP_RU.X * opt.MassX)
                    re.X = x1
                    re.Y = y1
                    re.Width = x2 - x1
                    re.Height = y2 - y1
                    brush = ColBrushes(iso2Flaeche.IdxItemScala)
                    graph.FillRectangle(brush, re)
                End If
            Next
        Else
            MsgBox("Keine Isoflaechen vorhanden")
        End If
        Exit Sub

Fehler:

    End Sub
    ''' <summary>
    ''' Fills every cell that has any bit of Marker set in its Marker field, all with one brush. If
    ''' no brush is given, the brush of the first scale class is used.
    ''' </summary>
    Public Sub ShowIsoflaechenByMarker(ByRef graph As Graphics, _
                        ByRef opt As clsOptGrafik, _
                        ByVal massY As Double, _
                        ByVal massX As Double, _
                        ByRef rIso As clsIso3, _
                        ByVal Marker As Integer, _
                        Optional ByVal rBrush As Brush = Nothing)

        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim i As Integer
        Dim iso2Flaeche As clsIso2Flaeche

        Dim re As RectangleF


        On Error GoTo Fehler

        If rIso.IsoFlaechen.Count > 0 Then
            If rBrush Is Nothing Then
                rBrush = ColBrushes(0)
            End If

            For i = 0 To rIso.IsoFlaechen.Count - 1
                iso2Flaeche = rIso.IsoFlaechen(i)
                If iso2Flaeche.Marker And Marker Then
                    x1 = iso2Flaeche.GP_LO.Y * opt.MassY
                    y1 = -(iso2Flaeche.GP_LO.X * opt.MassX)
                    x2 = iso2Flaeche.GP_RU.Y * opt.MassY
                    y2 = -(iso2Flaeche.GP_RU.X * opt.MassX)
                    re.X = x1
                    re.Y = y1
                    re.Width = x2 - x1
                    re.Height = y2 - y1

                    graph.FillRectangle(rBrush, re)
                End If
            Next
        Else
            MsgBox("Keine Isoflaechen vorhanden")
        End If
        Exit Sub

Fehler:

    End Sub


    'Das Isogitter zeichnen
    Public Sub ShowIsoGitter(ByRef graph As Graphics, _
                            ByRef opt As clsOptGrafik, _
                            ByVal massY As Double, _
                            ByVal massX As Double)
        Dim y As Double
        Dim x As Double
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single

        Dim penGit As Pen = New Pen(Color.Black, opt.Linienstaerke)

        For y = mIso.Gitter.YMin To mIso.Gitter.YMax Step mIso.DIsoGili
            y1 = y * opt.MassY
            x1 = -mIso.Gitter.XMin * opt.MassX
            x2 = -mIso.Gitter.XMax * opt.MassX
            graph.DrawLine(penGit, y1, x1, y1, x2)
        Next y
        For x = mIso.Gitter.XMin To mIso.Gitter.XMax Step mIso.DIsoGili
            y1 = mIso.Gitter.YMin * opt.MassY
            x1 = -x * opt.MassX
            y2 = mIso.Gitter.YMax * opt.MassY
            graph.DrawLine(penGit, y1, x1, y2, x1)
        Next x

    End Sub

    ''' <summary>
    ''' Looks for the nearest visible point within 10 drawing units of the mouse, first among the
    ''' support points and then among the new points. When both sets have a hit, the closer one
    ''' wins, and on equal distance the support point is returned. Hidden point sets are never
    ''' searched.
    ''' </summary>
    Public Overridable Function GetNearestPunkt() As Object
        Dim Y As Double, X As Double
        Dim y1 As Double, x1 As Double
        Dim inRadius As Double
        Dim ptSP As Object
        Dim ptNP As Object
        Dim retPunkt As Object = Nothing
        Dim d1 As Double, d2 As Double
        ptSP = Nothing
        ptNP = Nothing
        Y = Y0Maus
        X = X0Maus
        y1 = OptView.YUr + Y0Maus
        x1 = OptView.XUr + X0Maus

        Y = y1 / OptView.MassY
        X = -x1 / OptView.MassX

        inRadius = 10 / OptView.MassY

        If (mViewsIso And VIEWISO_SP) = VIEWISO_SP Then
            ptSP = mSP.GetNearestPunkt(Y, X, inRadius)
            If Not ptSP Is Nothing Then
                retPunkt = ptSP
            End If
        End If

        If (mViewsIso And VIEWISO_NP) = VIEWISO_NP Then
            ptNP = mNP.GetNearestPunkt(Y, X, inRadius)
            If Not ptNP Is Nothing Then
                retPunkt = ptNP
            End If
        End If
        If Not ptSP Is Nothing And Not ptNP Is Nothing Then
            d1 = ptSP.GetDistanz(Y, X)
            d2 = ptNP.GetDistanz(Y, X)
            If d2 < d1 Then
                retPunkt = ptNP
            Else
                retPunkt = ptSP
            End If

        End If
        GetNearestPunkt = retPunkt
    End Function

    ''' <summary>
    ''' Looks the point number up among the support points first and then among the new points, and
    ''' marks the first match. The lookups rely on the collections' indexers returning Nothing for a
    ''' number they do not hold.
    ''' </summary>
    Public Overrides Sub MarkerPunktByPKZ(ByVal PKZ As String, ByVal rOpt As clsOptGrafik)
        Dim pkt As clsVermPunkt

        pkt = CType(mSP(PKZ), clsVermPunkt)
        If pkt Is Nothing Then
            pkt = CType(mNP(PKZ), clsVermPunkt)
            If pkt Is Nothing Then
                MsgBox("Punkt " & PKZ & " nicht gefunden")
                Exit Sub
            End If
        End If
        MarkerPunkt(pkt.Y, pkt.X, rOpt)
    End Sub

    ''' <summary>
    ''' The nearest point is shown in a modal info dialog whose ViewGrafik event is routed back to
    ''' this form. Any runtime error, such as a hit that is not a clsInterPunkt, ends the call
    ''' silently.
    ''' </summary>
    Public Overrides Sub ShowPunktinfo()
        Dim frmInfo As frmViewInterPunkt
        Dim pInterPkt As clsInterPunkt

        On Error GoTo Fehler

        pInterPkt = GetNearestPunkt()
        If Not pInterPkt Is Nothing Then
            frmInfo = New frmViewInterPunkt
            frmInfo.Punkt = CType(pInterPkt, clsInterPunkt)
            AddHandler frmInfo.ViewGrafik, AddressOf Me.OnViewGrafikEvent
            frmInfo.ShowDialog()
            frmInfo.Dispose()
        Else
            MsgBox("Keinen Punkt innerhalb Suchradius von 10 Pixel gefunden")
        End If
        Exit Sub
Fehler:
    End Sub

    Public Sub ShowInfoIsolinie()
        Dim isolinie As clsIso2Linie
        Dim frmInfo As frmViewMoveInfo

        On Error GoTo Fehler
        ' The same 10-unit search radius as for points is used, but the search runs against the
        ' iso lines of mIso.
        isolinie = GetNearestIsolinie()
        If Not isolinie Is Nothing Then
            frmInfo = New frmViewMoveInfo
            frmInfo.Text = "Isolinienwert"
            frmInfo.Info = isolinie.H.ToString
            AddHandler frmInfo.ViewGrafik, AddressOf OnViewGrafikEvent
            frmInfo.ShowDialog()
            frmInfo.Dispose()
        Else
            MsgBox("Keine Linie innerhalb Suchradius von 10 Pixel gefunden")
        End If
        Exit Sub
Fehler:
    End Sub

    ''' <summary>
    ''' Writes the printed information block: project name, scales, point counts with symbol key,
    ''' creation date, colour legend and height scale. The block is positioned from the first and
    ''' last Y grid lines of the sheet layout, and successive rows move down in steps of 4 in the
    ''' printer graphic's units.
    ''' </summary>
    Public Sub DrawPrjInfo(ByRef graph As Graphics, ByRef opt As clsOptGrafik)

        Dim param As StringFormat = New StringFormat
        Dim fontA10 As New Font("Arial", 10)
        Dim fontA14 As New Font("Arial", 12, FontStyle.Bold)
        Dim s As String
        Dim pen1 As Pen = New Pen(Color.Black, opt.Linienstaerke)
        Dim brush1 As Brush = New SolidBrush(Me.BackColor)
        Dim brush As Brush = New SolidBrush(Color.Black)
        Dim yLeft As Single
        Dim yText As Single
        Dim xUnten As Single
        Dim xOben As Single
        Dim gitterlinie As clsGitterlinie = CType(opt.Blattschnitte.SchnitteY(opt.Blattschnitte.SchnitteY.Count - 1), clsGitterlinie)
        Dim ptO As clsGitterlinienpunkt = CType(gitterlinie(0), clsGitterlinienpunkt)
        Dim ptU As clsGitterlinienpunkt = CType(gitterlinie(gitterlinie.Count - 1), clsGitterlinienpunkt)


        Dim gitterlinie1 As clsGitterlinie = CType(opt.Blattschnitte.SchnitteY(0), clsGitterlinie)
        Dim ptO1 As clsGitterlinienpunkt = CType(gitterlinie1(0), clsGitterlinienpunkt)
        Dim ptU1 As clsGitterlinienpunkt = CType(gitterlinie1(gitterlinie1.Count - 1), clsGitterlinienpunkt)


        ' The block's left edge is the further right of the two grid lines' first points, and the
        ' project name is placed 13 units above the lower edge, which is taken as the smaller X of
        ' the last grid line.
        If ptO1.Y > ptO.Y Then
            yLeft = ptO1.Y * opt.MassY
        Else
            yLeft = ptO.Y * opt.MassY
        End If
        If ptU.X < ptO.X Then
            xUnten = -ptU.X * opt.MassX
        Else
            xUnten = -ptO.X * opt.MassX
        End If

        s = "Verfahren: " & Prj.PrjName
        graph.DrawString(s, fontA14, Brushes.Black, yLeft, xUnten - 13, param)


        If ptO1.X < ptU1.X Then
            xOben = -ptO1.X * opt.MassX
        Else
            xOben = -ptU1.X * opt.MassX
        End If

        ' The rows below the name start 5 units under the lower edge of the first grid line.
        xOben = xOben + 5
        xUnten = xOben
        s = "Maßstab Lage: 1: " & Trim(Format2(opt.MassYWert, "########0"))
        graph.DrawString(s, fontA10, Brushes.Black, yLeft, xUnten, param)

        If mViews And VIEW_VEKTOR Then
            xUnten = xUnten + 4
            s = "Maßstab Interpolationswert: 1: " & Trim(Format2(opt.MassZahlH, "########0"))
            graph.DrawString(s, fontA10, Brushes.Black, yLeft, xUnten, param)
        End If

        If mViewsIso And VIEWISO_SP Or mViewsIso And VIEWISO_NP Then
            xUnten = xUnten + 4
            s = "Anzahl Punkte: " & (mSP.Count + mNP.Count)
            graph.DrawString(s, fontA10, Brushes.Black, yLeft, xUnten, param)

            ' The symbol key draws circles with a diameter of four times the symbol radius. The
            ' support point symbol sits 40 units right of the block's left edge; the new point
            ' symbol sits at 70 when the support points are also shown, and at 40 otherwise.
            Dim xs = xUnten + 2
            Dim ys = yLeft + 40
            Dim r As RectangleF
            If mViewsIso And VIEWISO_SP Then
                r.X = ys - opt.RadiusSymbol * 2
                r.Y = xs - opt.RadiusSymbol * 2
                r.Width = opt.RadiusSymbol * 4
                r.Height = opt.RadiusSymbol * 4
                graph.FillEllipse(mBrushSP, r)
                graph.DrawEllipse(pen1, r)

                s = " = Stützpunkt"
                graph.DrawString(s, fontA10, Brushes.Black, ys + 3, xUnten, param)
                ys = yLeft + 70
            End If
            If mViewsIso And VIEWISO_NP Then
                r.X = ys - opt.RadiusSymbol * 2
                r.Y = xs - opt.RadiusSymbol * 2
                r.Width = opt.RadiusSymbol * 4
                r.Height = opt.RadiusSymbol * 4
                graph.FillEllipse(mBrushNP, r)
                graph.DrawEllipse(pen1, r)
                s = " = Neupunkt"
                graph.DrawString(s, fontA10, Brushes.Black, ys + 1, xUnten, param)
            End If
        End If

        If mViewsIso And VIEWISO_SP Or mViewsIso And VIEWISO_NP Then
            xUnten = xUnten + 4
            s = "Anzahl Stützpunkte: " & mSP.Count
            graph.DrawString(s, fontA10, Brushes.Black, yLeft, xUnten, param)
            s = "Anzahl Neupunkte: " & mNP.Count
            graph.DrawString(s, fontA10, Brushes.Black, yLeft + 50, xUnten, param)
        End If

        ' The date goes 100 units to the right of the block's start, and the colour legend goes
        ' 170 units to the right, but only while iso areas are shown.
        yText = yLeft
        yLeft = yLeft + 100
        xUnten = xOben
        s = "Datum der Erstellung: " & Now.Day & "." & Now.Month & "." & Now.Year
        graph.DrawString(s, fontA10, Brushes.Black, yLeft, xUnten, param)

        yLeft = yText + 170

        If mViewsIso And VIEWISO_ISOFLAECHEN Then
            DrawFarblegendeToPrint(Iso.IsoFlaechen.Scala, graph, yLeft, xUnten, opt)
        End If
        yLeft = yText + 100
        xUnten = xUnten + 6
        DrawHMassPrint(graph, opt, yLeft, xUnten, False)
    End Sub

    ''' <summary>
    ''' Hatches the polygons of each iso area group and hands them to ShowWithUmring. viewStyle is
    ''' fixed at 2, so every group is drawn in yellow hatching over a transparent background,
    ''' whatever its scale class.
    ''' </summary>
    Public Sub ShowIsoflaechenWithUmring2(ByRef graph As Graphics, _
                             ByRef opt As clsOptGrafik, _
                             ByVal massY As Double, _
                             ByVal massX As Double, _
                             ByRef pIso As clsIso3)


        Dim i As Integer
        Dim brush As Drawing2D.HatchBrush
        Dim coll As ArrayList
        Dim farbe As Color
        Dim gruppen As SortedList
        Dim viewStyle As Integer = 2
        Dim IdxScala As Integer
        On Error GoTo Fehler

        gruppen = pIso.IsoFlaechen.Gruppen
        If gruppen.Count > 0 Then
            For i = 0 To gruppen.Count - 1
                IdxScala = CType(gruppen.GetByIndex(i), clsIsoGruppe).IdxItemScala
                farbe = CType(ColBrushes(IdxScala).Color, Color)
                If viewStyle = 2 Then
                    farbe = Color.Yellow
                ElseIf viewStyle = 4 Then
                    farbe = Color.Blue
                ElseIf viewStyle = 5 Then
                    farbe = Color.Red
                ElseIf viewStyle = 3 Then
                    If IdxScala = 0 Then farbe = Color.Red Else farbe = Color.Blue
                End If
                brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, farbe, Color.Empty)
                coll = mIso.IsoFlaechen.GrpPolygone(i)
                ShowWithUmring(graph, opt, opt.MassY, opt.MassX, coll, brush)
            Next
        Else
            MsgBox("Kein Bodenbewegungsgebiet vorhanden")
        End If
        Exit Sub

Fehler:

    End Sub

    ''' <summary>
    ''' Builds and draws the outline of each iso area group, passing MinAuWi to MakeUmringGruppe. It
    ''' stops at the first group that fails and returns that group's errors; it returns Nothing when
    ''' all groups were drawn or when there are none.
    ''' </summary>
    Public Function ShowIsoflaechenUmriss(ByRef graph As Graphics, _
                         ByRef opt As clsOptGrafik, _
                         ByVal massY As Double, _
                         ByVal massX As Double, _
                         ByRef rIso As clsIso3) As clsErrCol
        Dim brush As Brush = New SolidBrush(Me.BackColor)
        Dim i As Integer
        Dim coll As clsYXKoordinaten
        Dim errcol As clsErrCol = Nothing

        On Error GoTo Fehler

        If rIso.IsoFlaechen.Gruppen.Count > 0 Then

            For i = 0 To rIso.IsoFlaechen.Gruppen.Count - 1
                coll = New clsYXKoordinaten
                errcol = rIso.IsoFlaechen.MakeUmringGruppe(i, Me.MinAuWi, coll)
                If Not errcol Is Nothing Then
                    ShowIsoflaechenUmriss = errcol
                    Exit Function
                End If

                ShowUmriss2(graph, opt, massY, massX, coll)
            Next
        Else
            MsgBox("Keine Fläche vorhanden")
        End If

        ShowIsoflaechenUmriss = errcol
        Exit Function

Fehler:
        ShowIsoflaechenUmriss = errcol
    End Function

    ''' <summary>
    ''' Creates a new iso, registers it in the project, gives it the interpolation and builds its
    ''' grid with mDIsoGili. If no project is connected, the registration fails silently. Any
    ''' earlier iso held by the form is replaced.
    ''' </summary>
    Public Function IniIso() As clsErrCol
        Dim rc As clsErrCol = Nothing

        mIso = New clsIso3
        Try
            Prj.Iso = mIso
        Catch ex As Exception

        End Try

        mIso.Interpol = mInterpol
        rc = mIso.IniGitter(mDIsoGili)
        IniIso = rc
        Exit Function

    End Function
    ''' <summary>
    ''' Unlike the overload without parameters, this one also copies the project's intervals into
    ''' the new iso and sets the required extent before the grid is built.
    ''' </summary>
    Public Function IniIso(ByVal YMin As Double, _
                           ByVal XMin As Double, _
                           ByVal YMax As Double, _
                           ByVal XMax As Double) As clsErrCol

        Dim rc As clsErrCol = Nothing

        mIso = New clsIso3
        Try
            mIso.DIsoGili = Prj.DIsoGili
            mIso.DIsoHoeli = Prj.DIsoHoeli
            Prj.Iso = mIso
        Catch ex As Exception

        End Try

        mIso.Interpol = mInterpol
        mIso.SetAusmasseSoll(YMin, XMin, YMax, XMax)

        rc = mIso.IniGitter(mDIsoGili)
        IniIso = rc
        Exit Function

    End Function

    ''' <summary>
    ''' Opens a separate, non-modal 3D window inside the same MDI parent. This needs iso areas or
    ''' threshold areas to be complete, and the window gets whichever scale and colours are active.
    ''' </summary>
    Private Sub Show3D()
        If Not Iso Is Nothing Then
            If mIso.IsIsoFlaechenComplete Or mIso.IsSchwellFlaechenComplete Then
                Dim dreiD As clsGelaendepunkte
                Dim f3D As frmView3D
                Dim titel As String

                dreiD = New clsGelaendepunkte
                f3D = New frmView3D
                titel = "3D-Darstellung"
                ' The height factor stretches the grid's height range to 1000 units. For example,
                ' HMin 2 and HMax 12 give 1000 / 10 = 100.
                dreiD.FaktorZ = Math.Abs(1000 / (Iso.Gitter.HMax - Iso.Gitter.HMin))
                dreiD.IniFromIsoGitter(Iso.Gitter)
                f3D.PrjName = Prj.PrjName
                f3D.Scala = Me.Scala
                f3D.Colors = Me.Colors
                f3D.DreiD = dreiD
                f3D.MdiParent = Me.MdiParent
                f3D.Text = titel
                f3D.IdSystemLage = -1
                f3D.Show()
            Else
                MsgBox("3D-Darstellung nur für Isoflächen oder Schwellwertflächen")
            End If
        Else
            MsgBox("3D-Darstellung nur für Isoflächen oder Schwellwertflächen")
        End If
    End Sub

    ''' <summary>
    ''' Besides the inherited position display, the interpolated value at the mouse position is
    ''' shown when an interpolation exists. The status label this writes to is the one added in
    ''' Load.
    ''' </summary>
    Public Overrides Sub ShowInfoAktMausPosition(ByVal YMaus As Double, ByVal XMaus As Double)
        Dim Wert As Double
        MyBase.ShowInfoAktMausPosition(YMaus, XMaus)
        If Not mInterpol Is Nothing Then

            mInterpol.Konvert(YMaus, XMaus, Wert)
            Me.statBar.Items(STATBAR_INTWERT).Text = "Wert=" & Format2(Wert, mViewFormatInterwert)
        End If
    End Sub

    Private Sub menViewSP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        menViewSP.Checked = ChangeViewIso(VIEWISO_SP)
    End Sub

    Private Sub menViewNP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        menViewNP.Checked = ChangeViewIso(VIEWISO_NP)
    End Sub

    Private Sub menViewIsolinienwerte_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.menViewIsolinienWerte.Checked = Me.ChangeViewIso(VIEWISO_ISOWERTE)
    End Sub

    Private Sub menViewInterpolWerte_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.menViewInterpolWerte.Checked = Me.ChangeViewIso(VIEWISO_INTERPOLWERTE)
    End Sub

    Private Sub menViewIsoLinien_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.menViewIsoLinien.Checked = Me.ChangeViewIso(VIEWISO_ISOLINIEN)
    End Sub

    ''' <summary>
    ''' Toggles a view bit, lets the follow-up build what is missing or refuse, and redraws. The
    ''' returned state is used by the callers as the menu tick.
    ''' </summary>
    Public Function ChangeViewIso(ByVal view As Long) As Boolean
        Dim rc As Boolean = False

        rc = Me.ChangeView2Iso(view)
        rc = Me.DoAfterChangeViewIso(view, rc)
        Me.AktView()
        Return rc
    End Function

    ''' <summary>
    ''' Handles the follow-up after a view bit changes. Switching on the in-boundary view creates
    ''' the boundary if it is missing. Switching on lines, grid, areas or threshold areas creates
    ''' the iso first. It returns bSet, or False when a required step failed and the view was
    ''' switched off again.
    ''' </summary>
    Public Function DoAfterChangeViewIso(ByVal view As Long, ByVal bSet As Boolean) As Boolean
        Dim xVon As Double
        Dim yVon As Double
        Dim xBis As Double
        Dim yBis As Double
        Dim errCol As clsErrCol

        If view = VIEWISO_INUMRING Then
            If Umring Is Nothing Then Umring = Me.MakeUmring
        End If

        If view And VIEW_VEKTOR Then
            ShowMassV = bSet
        End If

        If view = VIEWISO_ISOLINIEN Or _
            view = VIEWISO_ISOGITTER Or _
            view = VIEWISO_ISOFLAECHEN Or _
            view = VIEWISO_SCHWELLWERTFLAECHE Then

            ' Switching a view off needs no follow-up; bSet is simply returned as False.
            If bSet Then
                If mIso Is Nothing Then
                    Prj.GetMinMaxYX(xVon, yVon, xBis, yBis)
                    errCol = IniIso(xVon, yVon, xBis, yBis)
                    If Not errCol Is Nothing Then
                        ShowErrCol(errCol)
                        Me.SetViewIso(view, False)
                        DoAfterChangeViewIso = False
                        Exit Function
                    End If
                End If

                If view = VIEWISO_ISOLINIEN Then
                    If Not mIso.IsIsolinienComplete Then
                        errCol = mIso.MakeIsolinien(Me.mDIsoHoeli)
                        If Not errCol Is Nothing Then
                            ShowErrCol(errCol)
                            ' Only error code -1 from MakeIsolinien switches the line view off
                            ' again. Other errors are shown, but the view stays on.
                            If errCol.ErrCode = -1 Then
                                SetViewIso(view, False)
                                DoAfterChangeViewIso = False
                                Exit Function
                            End If
                        End If
                    End If
                End If
                ' MakeIsoFlaechen reports its own errors, and the iso area view stays on even when
                ' the areas could not be built.
                If view = VIEWISO_ISOFLAECHEN Then
                    If Not mIso.IsIsoFlaechenComplete Then
                        MakeIsoFlaechen()
                    End If
                End If
                If view = VIEWISO_SCHWELLWERTFLAECHE Then
                    If Not mIso.IsSchwellFlaechenComplete Then
                        bSet = MakeSchwellwertFlaechen()
                        If Not bSet Then
                            SetViewIso(view, False)
                        End If
                    End If
                End If

            End If
        End If
        Return bSet
    End Function

    ''' <summary>
    ''' If any bit of view is already set, the view is cleared; otherwise it is set. The returned
    ''' value is the new state.
    ''' </summary>
    Public Function ChangeView2Iso(ByVal view As Long) As Boolean

        Dim bUse As Boolean = False

        If mViewsIso And view Then
            bUse = False
        Else
            bUse = True
        End If
        SetViewIso(view, bUse)
        Return bUse
    End Function

    ''' <summary>
    ''' Or followed by Xor clears the bits whatever their previous state. For example, 0b10010 with
    ''' view 16 becomes 0b10010 after Or and 0b00010 after Xor. The new mask is then copied to the
    ''' project, and without a project that step is skipped silently.
    ''' </summary>
    Public Sub SetViewIso(ByVal view As Long, ByVal bSet As Boolean)

        If Not bSet Then
            mViewsIso = mViewsIso Or view
            mViewsIso = mViewsIso Xor view
        Else
            mViewsIso = mViewsIso Or view
        End If
        Try
            Prj.ViewsIso = mViewsIso
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Computes the boundary ring around the support points, passing MinAuWi. It is assigned to
    ''' Umring even when the calculation reports errors, in which case it may be empty.
    ''' </summary>
    Public Overrides Function MakeUmring() As clsYXKoordinaten
        Dim errcol As clsErrCol

        Umring = New clsYXKoordinaten
        errcol = mSP.MakeUmring(Umring, True, MinAuWi)
        If Not errcol Is Nothing Then
            errcol.Name = "Fehler bei Berechnung des Umrings mit Natural Neighbour"
            ShowErrCol(errcol)
        End If

        Return Umring
    End Function
    ''' <summary>
    ''' The grid is drawn first and the iso lines on top of it. Lines read from a file are drawn
    ''' whenever they exist, independent of the view bits.
    ''' </summary>
    Public Overrides Sub ZeichneBasisGrafik(ByRef graph As System.Drawing.Graphics, _
                                            ByRef opt As clsOptGrafik)
        MyBase.ZeichneBasisGrafik(graph, opt)

        If mViewsIso And VIEWISO_ISOGITTER Then
            ShowIsoGitter(graph, opt, opt.MassY, opt.MassX)
        End If

        If mViewsIso And VIEWISO_ISOLINIEN Then
            ShowIsolinien(graph, opt, opt.MassY, opt.MassX, mIso)
        End If

        If Not mIsoLoaded Is Nothing Then
            ShowIsolinien(graph, opt, opt.MassY, opt.MassX, mIsoLoaded)
        End If


    End Sub

    Private Sub LimitUmring(ByRef graph As System.Drawing.Graphics, _
                            ByRef opt As clsOptGrafik)
        Dim i As Integer
        Dim pt As clsYXKoordinate
        ' Umring must be set when VIEWISO_INUMRING is on. DoAfterChangeViewIso builds it when that
        ' view is switched on. A failed calculation leaves it empty, and nothing is clipped.
        If Umring.Count = 0 Then Exit Sub
        ' CInt rounds each coordinate to the nearest whole number, so the clip polygon can differ
        ' from the exact boundary by up to half a unit.
        Dim ptArr() As Point = New Point(Umring.Count - 1) {}
        Dim ptInt As Point
        Dim gPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim gReg As Region
        Dim myPen As Pen

        For i = 0 To Umring.Count - 1
            pt = CType(Umring(i), clsYXKoordinate)
            ptInt = New Point(CInt(pt.Y * opt.MassY), CInt(-pt.X * opt.MassX))
            ptArr(i) = ptInt
        Next
        gPath.AddPolygon(ptArr)
        gReg = New Region(gPath)
        myPen = Pens.Black
        graph.DrawPath(myPen, gPath)
        ' Replace discards any clip already in place. ZeichneBackgroundGrafik restores the
        ' previous clip after drawing the background.
        graph.SetClip(gReg, Drawing2D.CombineMode.Replace)
    End Sub

    ''' <summary>
    ''' The iso menu items are usable only while an interpolation exists. The point, vector,
    ''' boundary and in-boundary items are not affected by this.
    ''' </summary>
    Public Overrides Sub AktContextMenu()
        If Not Me.mInterpol Is Nothing Then
            Me.menViewIsoLinien.Enabled = True
            Me.menViewIsoFlaechen.Enabled = True
            Me.menViewIsolinienInfo.Enabled = True
            Me.menViewIsoGitter.Enabled = True
            Me.menViewIsolinienWerte.Enabled = True
            Me.menEditIsoOptions.Enabled = True
            Me.menView3D.Enabled = True
            Me.menViewIsoSchwellwertFlaeche.Enabled = True
            Me.menViewInterpolWerte.Enabled = True
        Else
            Me.menViewIsoLinien.Enabled = False
            Me.menEditIsoOptions.Enabled = False
            Me.menViewIsolinienWerte.Enabled = False
            Me.menViewIsoGitter.Enabled = False
            Me.menViewIsoFlaechen.Enabled = False
            Me.menView3D.Enabled = False
            Me.menViewIsolinienInfo.Enabled = False
            Me.menViewIsoSchwellwertFlaeche.Enabled = False
            Me.menViewInterpolWerte.Enabled = False
        End If

    End Sub

    Private Sub menViewIsolinienInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowInfoIsolinie()
    End Sub

    Private Sub menViewIsoGitter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        menViewIsoGitter.Checked = ChangeViewIso(VIEWISO_ISOGITTER)
    End Sub

    ''' <summary>
    ''' Iso areas and threshold areas share the area scale and colours, so an active threshold view
    ''' is switched off first. If threshold areas were computed, or the iso areas are not complete,
    ''' the threshold areas are marked outdated and copies of the iso area scale and colours are put
    ''' back in place before the iso area view is toggled.
    ''' </summary>
    Private Sub menViewIsoflaechen_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me.mViewsIso And VIEWISO_SCHWELLWERTFLAECHE Then
            Me.menViewIsoSchwellwertFlaeche.Checked = ChangeViewIso(VIEWISO_SCHWELLWERTFLAECHE)
        End If

        If Not Me.mIso Is Nothing Then
            If mIso.IsSchwellFlaechenComplete Or (Not mIso.IsIsoFlaechenComplete) Then
                mIso.IsSchwellFlaechenComplete = False
                Me.Scala = Nothing
                Me.Colors = Nothing
                If Not Me.mScalaIsoflaechen Is Nothing Then
                    Me.Scala = mScalaIsoflaechen.CloneMe()
                End If
                If Not Me.mColorsIsoflaechen Is Nothing Then
                    Me.Colors = CloneColorList(mColorsIsoflaechen)
                    IniFlaechenfarben2(Me.Scala, Me.Colors)
                End If
            End If
        Else
            If Me.Scala Is Nothing And Not Me.mScalaIsoflaechen Is Nothing Then
                Me.Scala = Me.mScalaIsoflaechen.CloneMe
            End If
        End If

        menViewIsoFlaechen.Checked = ChangeViewIso(VIEWISO_ISOFLAECHEN)
    End Sub

    Private Sub menEditIsoOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        EditIsoOptions()
    End Sub

    Private Sub menView3D_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Show3D()
    End Sub


    ''' <summary>
    ''' This mirrors the iso area handler: an active iso area view is switched off, and then, unless
    ''' only finished threshold areas exist, the iso areas are marked outdated and the threshold
    ''' scale and colours (not copies) become active before the view is toggled.
    ''' </summary>
    Private Sub menViewIsoSchwellwertflaeche_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me.mViewsIso And VIEWISO_ISOFLAECHEN Then
            menViewIsoFlaechen.Checked = ChangeViewIso(VIEWISO_ISOFLAECHEN)
        End If
        If Not Me.mIso Is Nothing Then
            ' Not binds to the first operand only, so this reads (Not threshold complete) Or (iso
            ' areas complete).
            If Not mIso.IsSchwellFlaechenComplete Or mIso.IsIsoFlaechenComplete Then
                mIso.IsIsoFlaechenComplete = False
                Me.Scala = Me.mScalaSchwellwert
                Me.Colors = Me.mColorsSchwellwert
                If Not Me.mIso.IsoFlaechen Is Nothing Then
                    Me.mIso.IsoFlaechen.ScalaBBG = Me.mScalaSchwellwert
                End If
            End If
        End If
        Me.menViewIsoSchwellwertFlaeche.Checked = Me.ChangeViewIso(VIEWISO_SCHWELLWERTFLAECHE)

    End Sub

    ''' <summary>
    ''' The vector and boundary views belong to the inherited mask and are toggled through the base
    ''' ChangeView.
    ''' </summary>
    Private Sub menViewVektor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        menViewVektor.Checked = ChangeView(VIEW_VEKTOR)
    End Sub

    Private Sub menViewUmringSP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        menViewUmringSP.Checked = ChangeView(VIEW_UMRING)
    End Sub

    Private Sub menViewInUmring_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        menViewInUmring.Checked = ChangeViewIso(VIEWISO_INUMRING)
    End Sub

    ''' <summary>
    ''' The colour legend bitmap is rebuilt on every redraw. Its height is 15 plus 15 for each scale
    ''' class and two extra rows; for example, 5 classes give 120. When the iso area view is off,
    ''' the old bitmap is released and the picture box is left empty.
    ''' </summary>
    Public Overrides Sub AktView()
        MyBase.AktView()

        If Not Iso Is Nothing Then
            If Not BmColors Is Nothing Then
                BmColors.Dispose()
                BmColors = Nothing
            End If
            If Me.mViewsIso And VIEWISO_ISOFLAECHEN Then
                Dim z As Integer
                Dim g As Graphics

                z = 15 + (Iso.IsoFlaechen.Scala.Count + 2) * 15
                Me.PicColors.Height = z
                BmColors = New Bitmap(PicColors.Width, PicColors.Height)
                g = Graphics.FromImage(BmColors)
                g.Clear(Color.White)
                DrawFarblegende(Iso.IsoFlaechen.Scala, g, mViewFormatWertFarblegende)
                g.Dispose()
            End If
            PicColors.Image = BmColors
        Else
            PicColors.Image = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Iso areas are always filled when their view is on. Threshold areas (scale class 0) are
    ''' filled here only when no map image exists or when printing.
    ''' </summary>
    Public Overrides Sub ZeichneBasisFlaechen(ByRef graph As System.Drawing.Graphics, _
                                              ByRef opt As clsOptGrafik)
        If mViewsIso And VIEWISO_ISOFLAECHEN Then
            ShowIsoflaechen2(graph, opt, opt.MassY, opt.MassX, mIso)
        End If
        If (mViewsIso And VIEWISO_SCHWELLWERTFLAECHE) Then
            If Me.Map.ImgKarte Is Nothing Or opt.Device = opt.DEV_PRINTER Then
                ShowIsoflaechenByIdxScala(graph, opt, opt.MassY, opt.MassX, mIso, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The value is written in green to the lower right of the point symbol, one unit beyond its
    ''' radius.
    ''' </summary>
    Public Sub DrawInterWert(ByRef graph As System.Drawing.Graphics, _
                              ByVal y As Single, _
                              ByVal x As Single, _
                              ByVal Wert As String, _
                              ByRef opt As clsOptGrafik)
        Dim stringFormat As StringFormat = New StringFormat
        Dim pFont As System.Drawing.Font = New Font("Arial", 7)
        Dim xText As Single
        Dim yText As Single

        xText = x + opt.RadiusSymbol + 1 'Rand zwischen Symbol und Text
        yText = y + opt.RadiusSymbol + 1 'Rand zwischen Symbol und Text

        graph.DrawString(Wert, pFont, Brushes.Green, yText, xText, stringFormat)

    End Sub

    ''' <summary>
    ''' Only event id 1 is handled, by drawing the sender's line onto this form; other ids are
    ''' ignored.
    ''' </summary>
    Public Sub OnViewIsoLibEvent(ByVal sender As Object, ByVal e As clsIsoLibEventArgs)
        Select Case e.Id
            Case 1
                ZeichneLinieToFrm(sender)
        End Select
    End Sub

    ''' <summary>
    ''' Adds the value label to the status bar, then takes the area and threshold scales and colours
    ''' from the project's iso, sharing the objects rather than copying them. When both kinds are
    ''' complete, the threshold ones end up active because they are assigned last. Any error while
    ''' replaying the views is ignored, so the form still opens.
    ''' </summary>
    Private Sub frmViewIsoGrafik_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sbarItem As New ToolStripStatusLabel

        sbarItem.Text = "Wert"
        sbarItem.Name = STATBAR_INTWERT
        statBar.Items.Add(sbarItem)

        If Not Prj Is Nothing Then
            Dim mIsoPrj As clsIso3
            mIsoPrj = CType(Prj.Iso, clsIso3)
            If Not mIsoPrj Is Nothing Then
                If Not mIsoPrj.IsoFlaechen Is Nothing Then
                    If Not mIsoPrj.IsoFlaechen.Scala Is Nothing Then
                        Me.mScalaIsoflaechen = mIsoPrj.IsoFlaechen.Scala
                        If Not mIsoPrj.IsoFlaechen.Colors Is Nothing Then
                            Me.mColorsIsoflaechen = mIsoPrj.IsoFlaechen.Colors
                        End If
                        If mIsoPrj.IsIsoFlaechenComplete Then
                            Me.Scala = Me.mScalaIsoflaechen
                            Me.Colors = Me.mColorsIsoflaechen
                            IniFlaechenfarben2(Me.mScalaIsoflaechen, Me.Colors)
                        End If
                    End If
                    If Not mIsoPrj.IsoFlaechen.ScalaBBG Is Nothing Then
                        Me.mScalaSchwellwert = mIsoPrj.IsoFlaechen.ScalaBBG
                        If Not mIsoPrj.IsoFlaechen.ColorsBBG Is Nothing Then
                            Me.mColorsSchwellwert = mIsoPrj.IsoFlaechen.ColorsBBG
                        End If
                        If mIsoPrj.IsSchwellFlaechenComplete Then
                            Me.Scala = Me.mScalaSchwellwert
                            Me.Colors = Me.mColorsSchwellwert
                            IniFlaechenfarben2(Me.mScalaSchwellwert, Me.Colors)
                        End If
                    End If
                End If
            End If
            Try
                DoAfterSetViewsIso()
            Catch

            End Try
        End If

    End Sub

    ''' <summary>
    ''' A new iso replaces the previously loaded one before reading. Even when reading reports
    ''' errors, the new object stays in place and ZeichneBasisGrafik will draw it.
    ''' </summary>
    Public Function ReadIsoFromFile(ByVal Filename As String) As clsErrCol
        Me.mIsoLoaded = New clsIso3
        ReadIsoFromFile = Me.mIsoLoaded.ReadFromFile(Filename)
    End Function

    Private Sub menInfoIsoFWert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowInfoIsoFWert()
    End Sub

    ''' <summary>
    ''' Shows the iso area cell under the mouse in a modal dialog, whose IsoLib events are routed to
    ''' OnViewIsoLibEvent.
    ''' </summary>
    Private Sub ShowInfoIsoFWert()
        Dim flaeche As clsIso2Flaeche
        Dim frmInfo As frmViewIsoFlaecheInfo

        flaeche = GetAktFlaeche()
        If Not flaeche Is Nothing Then
            frmInfo = New frmViewIsoFlaecheInfo
            frmInfo.Flaeche = flaeche
            AddHandler frmInfo.IsoLib, AddressOf Me.OnViewIsoLibEvent
            frmInfo.ShowDialog()
            frmInfo.Dispose()
        Else
            MsgBox("Keine Fläche vorhanden")
        End If

    End Sub

    Public Overrides Function CreateOptGrafik() As Object
        Dim opt As clsOptGrafik
        opt = New clsOptGrafik

        ' The default height scale number is 1000, which DrawPrjInfo prints as "1: 1000" when the
        ' vector view is on.
        opt.MassZahlH = 1000

        Return opt
    End Function

    Public Overrides Function CreateFormPrintOptions() As Object
        Dim frmPrintOpt As frmEditPrntOptions

        frmPrintOpt = New frmEditPrntOptions
        frmPrintOpt.WithMassH = True
        frmPrintOpt.Bez3teDimension = "Wert"
        Return frmPrintOpt
    End Function
    ''' <summary>
    ''' Produces a new list holding the same entries, so adding or removing entries in one list does
    ''' not affect the other. The entries themselves are shared, and Nothing as input fails on
    ''' Count.
    ''' </summary>
    Private Function CloneColorList(ByVal rList As ArrayList) As ArrayList
        Dim i As Integer
        Dim pList As New ArrayList
        For i = 0 To rList.Count - 1
            pList.Add(rList(i))
        Next
        CloneColorList = pList
    End Function

    Private Sub DoAfterSetViewsIso()
        Dim rc As Boolean
        If (mViewsIso And VIEWISO_SP) = VIEWISO_SP Then
            ' The points, the boundary and the iso views are followed up after loading the
            ' project's view settings; the iso views are built as when they are switched on.
            rc = DoAfterChangeViewIso(VIEWISO_SP, True)
            menViewSP.Checked = rc
        End If

        If (mViewsIso And VIEWISO_NP) = VIEWISO_NP Then
            rc = DoAfterChangeViewIso(VIEWISO_NP, True)
            menViewNP.Checked = rc
        End If

        If (mViewsIso And VIEWISO_INUMRING) = VIEWISO_INUMRING Then
            rc = DoAfterChangeViewIso(VIEWISO_INUMRING, True)
            menViewInUmring.Checked = rc
        End If

        ' Without an interpolation no iso is built and the iso views stay off in this window, as
        ' in its context menu. The project keeps them for a graphic opened after the interpolation.
        If mInterpol Is Nothing Then
            mViewsIso = mViewsIso And Not (VIEWISO_ISOLINIEN Or VIEWISO_ISOGITTER Or VIEWISO_ISOFLAECHEN Or VIEWISO_SCHWELLWERTFLAECHE)
        End If

        ' Lines, grid, iso areas and threshold areas are replayed in this order. Unlike the menu
        ' handlers, this does not keep iso areas and threshold areas exclusive, so both are built
        ' when the project has both bits set.
        If (mViewsIso And VIEWISO_ISOLINIEN) = VIEWISO_ISOLINIEN Then
            rc = DoAfterChangeViewIso(VIEWISO_ISOLINIEN, True)
            menViewIsoLinien.Checked = rc
        End If

        If (mViewsIso And VIEWISO_ISOGITTER) = VIEWISO_ISOGITTER Then
            rc = DoAfterChangeViewIso(VIEWISO_ISOGITTER, True)
            menViewIsoGitter.Checked = rc
        End If

        If (mViewsIso And VIEWISO_ISOFLAECHEN) = VIEWISO_ISOFLAECHEN Then
            rc = DoAfterChangeViewIso(VIEWISO_ISOFLAECHEN, True)
            menViewIsoFlaechen.Checked = rc
        End If

        If (mViewsIso And VIEWISO_SCHWELLWERTFLAECHE) = VIEWISO_SCHWELLWERTFLAECHE Then
            rc = DoAfterChangeViewIso(VIEWISO_SCHWELLWERTFLAECHE, True)
            menViewIsoSchwellwertFlaeche.Checked = rc
        End If

    End Sub

End Class
