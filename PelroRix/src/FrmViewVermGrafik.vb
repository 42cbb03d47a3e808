' A Windows Forms view that draws survey data as a scaled plan, with an optional web map behind
' it, and can print the same drawing. World coordinates use Y for the horizontal axis and X for
' the vertical one: screen position = Y·MassY − YUr and −X·MassX − XUr, and the origin offsets
' YUr/XUr are applied as a TranslateTransform. AktView renders everything into the off-screen
' bitmap mBm and then copies it onto the displayed image, so temporary overlays (crosshair, zoom
' rectangle, markers, rubber lines) can be erased by copying mBm back. The bit flags in mViews
' choose which layers are drawn and are mirrored to the project object. Subclasses supply the data
' through overridable hooks such as GetMinMaxYX, ZeichneBasisFlaechen and ZeichneGrafik, and
' printing reuses those hooks with the separate option set mOptPrint.
Imports System.ComponentModel
Imports KoordtransLib.clsKoord
Imports KoordtransLib.modMain

Public Class FrmViewVermGrafik
    ''' <summary>
    ''' Gap in pixels kept around the picture box on every side; MakeAfterResizeFirst subtracts it
    ''' twice from each client dimension.
    ''' </summary>
    Private Const PICRAND As Integer = 8
    ''' <summary>
    ''' Edge length in pixels of one map tile requested while printing; ZeichneDruckKarte uses it to
    ''' work out how many pixels are left over after the whole tiles.
    ''' </summary>
    Public Const KACHELBH As Integer = 500

    Public Const CMZOLL As Single = 2.54

    ''' <summary>
    ''' Layer flags are single bits, so several can be combined in mViews and tested with And; for
    ''' example 1 Or 4 Or 128 = 133 means signatures, point numbers and map are shown.
    ''' </summary>
    Public Const VIEW_SIGNATUR As Integer = 1
    Public Const VIEW_NHOEHEN As Integer = 2
    Public Const VIEW_PKZ As Integer = 4
    Public Const VIEW_PKZOHNETK As Integer = 8
    Public Const VIEW_TKBLATTSCHNITTE As Integer = 64
    Public Const VIEW_KARTE As Integer = 128
    Public Const VIEW_SCHWELLWERTFLAECHE As Integer = 4096
    Public Const VIEW_LEGENDE As Integer = 8192
    Public Const VIEW_VEKTOR As Integer = 16384
    Public Const VIEW_GITTERKREUZE As Integer = 32768
    Public Const VIEW_UMRING As Integer = 65536

    Public Const LEGEND_HOEHECOLOR As Integer = 15
    Public Const LEGEND_XSTARTHEADER As Integer = 4
    Public Const LEGEND_XSTARTCOLOR As Integer = 15

    ''' <summary>
    ''' Rectangle-zoom state: OFF lets a drag pan the view, KREUZMOVE shows a crosshair that follows
    ''' the mouse, and AUSMASS stretches a rectangle from the press point until the button is
    ''' released.
    ''' </summary>
    Const STATUS_AUSSCHNITT_OFF As Integer = 0
    Const STATUS_AUSSCHNITT_KREUZMOVE As Integer = 2
    Const STATUS_AUSSCHNITT_AUSMASS As Integer = 3

    ''' <summary>
    ''' Full rendered drawing of the current view; it is kept unchanged while overlays are painted
    ''' on the displayed image, so RestoreBitmap can copy it back to erase them.
    ''' </summary>
    Private mBm As Bitmap
    ''' <summary>
    ''' Bitmap assigned to Pic.Image; overlays and markers are drawn on it, and each AktView
    ''' replaces it with a fresh copy of mBm.
    ''' </summary>
    Private mBmAkt As Bitmap

    Private mBmMass As Bitmap
    Private mBmColors As Bitmap
    Private mOptView As clsOptGrafik
    Private mOptPrint As clsOptGrafik
    ''' <summary>
    ''' Combination of VIEW_ flags for the layers currently on; SetView writes every change back to
    ''' the project object's ViewsGrafik.
    ''' </summary>
    Public mViews As Long
    Public mViewsTemp As Long = 0
    ''' <summary>
    ''' Project object, accessed late-bound; only its ViewsGrafik member is read and written here,
    ''' inside Try blocks that ignore failures.
    ''' </summary>
    Private mPrj As Object
    Private mMassViewVektor As Double
    Private mIdSystemLage As Integer
    ''' <summary>
    ''' Web map for the screen view; GetKarte fills its extent from mOptView, and DoAfterCreateBm
    ''' draws its image at the bitmap origin.
    ''' </summary>
    Private mMap As New clsWebMap
    Private mMapPrint As New clsWebMap
    ''' <summary>
    ''' Chosen map scale number from the combo box; −1 means automatic and is also the value used
    ''' when the first combo entry is selected.
    ''' </summary>
    Friend mMassWert As Integer
    ''' <summary>
    ''' Previous anchor point, used as the rectangle's far corner while zooming to a rectangle and
    ''' as the previous position while panning.
    ''' </summary>
    Private mY1Maus, mX1Maus As Single
    ''' <summary>
    ''' Screen position of the last right-button press, exposed through YRMaus/XRMaus, for example
    ''' for a context menu.
    ''' </summary>
    Friend mYRMaus, mXRMaus As Single
    ''' <summary>
    ''' Anchor point: the last press position, updated to the current position during a pan or
    ''' crosshair move; ZoomIn and ZoomOut centre on it.
    ''' </summary>
    Private mY0Maus, mX0Maus As Single
    ''' <summary>
    ''' Latest mouse position in picture pixels; GetRealMausPos converts it to world coordinates for
    ''' the status bar.
    ''' </summary>
    Private mYMausAkt, mXMausAkt As Single
    Private mMausDown As Boolean
    Private mMausMove As Boolean = False
    ''' <summary>
    ''' Holds one of the STATUS_AUSSCHNITT_ values; the mouse handlers branch on it.
    ''' </summary>
    Private mStatusAusschnitt As Long
    Private mAusschnitt As New clsRectAuswahl
    Private mKreuz As New clsFadenkreuz
    ''' <summary>
    ''' Replaced by a new pen on every ZeichneBasisGrafik call, so its width follows the
    ''' Linienstaerke of the option set being drawn, screen or print.
    ''' </summary>
    Private mPenBlack As Pen
    ''' <summary>
    ''' Nothing is fitted, fetched or drawn until this is True; AktView, AktAllView and
    ''' FirstAfterDataChanged all check it first.
    ''' </summary>
    Private mWithData As Boolean
    Private mWMSLayers As SortedList
    Private mScala As clsScala = Nothing
    Private mColors As ArrayList
    ''' <summary>
    ''' One brush per entry in the colour list, built by IniFlaechenfarben2 with the transparency
    ''' applied; the legend routines index it in parallel with the scale items.
    ''' </summary>
    Friend mColBrushes As New ArrayList
    Private mMinAuWi As Double = 150
    Friend mUmrissSTP As ArrayList

    Private mShowMassV As Boolean
    Private mFormatInterwert As String

    Private mAktPKZ As String = ""

    Private mUmring As clsYXKoordinaten = Nothing
    ''' <summary>
    ''' Alpha value from 0 to 255 used for the area brushes; it only takes effect the next time
    ''' IniFlaechenfarben2 rebuilds the brushes.
    ''' </summary>
    Private mTransparenzFlaeche As Integer = 255
    ''' <summary>
    ''' Incremented on every AktView call, including calls that draw nothing because there is no
    ''' data.
    ''' </summary>
    Public mAnzAufrufeAktView As Integer = 0
    Public mAnzAufrufeZeichneGrafik As Integer = 0

    Public Property TransparenzFlaeche() As Integer
        Get
            Return mTransparenzFlaeche
        End Get
        Set(ByVal value As Integer)
            mTransparenzFlaeche = value
        End Set
    End Property

    Public Property Umring() As clsYXKoordinaten
        Get
            Return mUmring
        End Get
        Set(ByVal value As clsYXKoordinaten)
            mUmring = value
        End Set
    End Property

    Public Property Scala() As clsScala
        Get
            Return mScala
        End Get
        Set(ByVal value As clsScala)
            mScala = value
        End Set
    End Property


    Public ReadOnly Property YRMaus() As Single
        Get
            YRMaus = mYRMaus
        End Get
    End Property

    Public ReadOnly Property XRMaus() As Single
        Get
            XRMaus = mXRMaus
        End Get
    End Property

    Public ReadOnly Property Y0Maus() As Single
        Get
            Y0Maus = mY0Maus
        End Get
    End Property

    Public ReadOnly Property X0Maus() As Single
        Get
            X0Maus = mX0Maus
        End Get
    End Property

    Public ReadOnly Property YMausAkt() As Single
        Get
            YMausAkt = mYMausAkt
        End Get
    End Property

    Public ReadOnly Property XMausAkt() As Single
        Get
            XMausAkt = mXMausAkt
        End Get
    End Property

    Public ReadOnly Property Bm() As Bitmap
        Get
            Bm = mBm
        End Get
    End Property


    Public Property Colors() As ArrayList
        Get
            Return mColors
        End Get
        Set(ByVal value As ArrayList)
            mColors = value
        End Set
    End Property


    Public Property FormatInterwert() As String
        Get
            Return mFormatInterwert
        End Get
        Set(ByVal value As String)
            mFormatInterwert = value
        End Set
    End Property

    Public Property BmColors() As Bitmap
        Get
            Return mBmColors
        End Get
        Set(ByVal value As Bitmap)
            mBmColors = value
        End Set
    End Property


    Public Property ShowMassV() As Boolean
        Get
            Return mShowMassV
        End Get
        Set(ByVal value As Boolean)
            mShowMassV = value
        End Set
    End Property


    Public ReadOnly Property ColBrushes() As ArrayList
        Get
            Return mColBrushes
        End Get
    End Property
    Public Property MinAuWi() As Double
        Get
            Return mMinAuWi
        End Get
        Set(ByVal value As Double)
            mMinAuWi = value
        End Set
    End Property

    Public Property Prj() As Object
        Get
            Prj = mPrj
        End Get
        Set(ByVal Value As Object)
            mPrj = Value
            ' Assigning a project immediately pulls its stored layer flags into mViews and syncs
            ' the menu checks; assigning Nothing leaves mViews as it was.
            If Not (mPrj Is Nothing) Then
                MakeAfterConnectPrj()
            End If
        End Set
    End Property

    Public ReadOnly Property OptView() As clsOptGrafik
        Get
            OptView = mOptView
        End Get

    End Property

    Public ReadOnly Property OptPrint() As clsOptGrafik
        Get
            OptPrint = mOptPrint
        End Get
    End Property

    Public Property IdSystemLage() As Integer
        Get
            IdSystemLage = mIdSystemLage
        End Get
        Set(ByVal Value As Integer)
            mIdSystemLage = Value
        End Set
    End Property

    Public ReadOnly Property Map() As clsWebMap
        Get
            Map = mMap
        End Get
    End Property

    Public Property WithData() As Boolean
        Set(ByVal Value As Boolean)
            mWithData = Value
        End Set
        Get
            WithData = mWithData
        End Get
    End Property

    Public ReadOnly Property PenBlack() As Pen
        Get
            Return mPenBlack
        End Get

    End Property

    Public Property WMSLayers() As SortedList
        Get
            WMSLayers = mWMSLayers
        End Get
        Set(ByVal Value As SortedList)
            mWMSLayers = Value
            ' The layer list is also passed to the screen map so its requests use the same layers;
            ' the combo box is only refilled by KartenMassToCb.
            mMap.WMSLayers = Value
        End Set
    End Property

    ''' <summary>
    ''' Startup sequence run from the Shown event. The area brushes and the scale combo are built
    ''' first, then the print defaults are set, and the view is fitted last, because the fitting
    ''' step copies the extents into the print options.
    ''' </summary>
    Public Overridable Sub IniFrm()
        IniFlaechenfarben2()
        KartenMassToCb()
        IniPrintOptions(mOptPrint)
        FirstAfterDataChanged()
    End Sub

    ''' <summary>
    ''' Default print layout values. All margins are built from RandInnenLinks, so changing that one
    ''' value moves all four inner margins. Device 1 is the value DrawTKNr tests to place sheet
    ''' numbers for print output.
    ''' </summary>
    Public Overridable Sub IniPrintOptions(ByRef opt As clsOptGrafik)
        opt.Device = 1
        opt.RadiusSymbol = 0.5
        opt.Linienstaerke = 0.1
        opt.RandInnenLinks = 7
        opt.RandInnenRechts = opt.RandInnenLinks
        opt.RandInnenUnten = opt.RandInnenLinks
        opt.RandInnenOben = opt.RandInnenLinks
        opt.Rahmenbreite = 4
        opt.MassYWert = 50000
        opt.MassXWert = 50000

        opt.GrafikRandLinks = opt.RandInnenLinks
        opt.GrafikRandRechts = opt.RandInnenRechts
        ' These later assignments replace the two above, so the final side margins are
        ' Rahmenbreite + RandInnen = 4 + 7 = 11.
        opt.GrafikRandLinks = opt.Rahmenbreite + opt.RandInnenLinks
        opt.GrafikRandRechts = opt.Rahmenbreite + opt.RandInnenRechts

        ' Top and bottom get 10 and 30 extra on top of frame and inner margin, giving 21 at the
        ' top and 41 at the bottom.
        opt.GrafikRandOben = opt.Rahmenbreite + opt.RandInnenOben + 10
        opt.GrafikRandUnten = opt.Rahmenbreite + opt.RandInnenUnten + 30

        opt.UserRandLinks = 5
        opt.UserRandOben = 5
        opt.UserRandRechts = 5
        opt.UserRandUnten = 5
    End Sub

    ''' <summary>
    ''' Hook that subclasses override to report the data extent. The base version leaves all four
    ''' values as the caller passed them (zeros from FirstAfterDataChanged), so the view is fitted
    ''' to an empty range.
    ''' </summary>
    Public Overridable Function GetMinMaxYX(ByRef minY As Double, ByRef minX As Double, ByRef maxY As Double, ByRef maxX As Double) As Int32
        Return 0
    End Function

    Public Sub UpdateView()
        AktContextMenu()
        AktViewByData()
    End Sub

    ''' <summary>
    ''' Full refresh: the map is fetched again for the current window, then everything is redrawn
    ''' and the status marker turns green. The cheaper AktView alone reuses the existing map image.
    ''' </summary>
    Public Overridable Sub AktAllView()
        If mWithData Then
            If (mViews And VIEW_KARTE) Then
                ' A map is only requested once a displayed image with a positive size exists;
                ' AktView creates that image.
                If (Pic.Image.Width > 0 And Pic.Image.Height > 0) Then
                    GetKarte(mMap, Pic.Image.Width, Pic.Image.Height, mOptView)
                End If
            End If
            AktView()
            SetChangeStatus(False)
        End If
    End Sub

    Public Overridable Sub AktContextMenu()

    End Sub

    ''' <summary>
    ''' Fits the view to the data extent, computes the sheet grid, copies the extent into the print
    ''' options and fetches the map. It does not redraw, so callers follow it with AktView.
    ''' </summary>
    Public Sub FirstAfterDataChanged()
        Dim minY As Double, minX As Double, maxY As Double, maxX As Double
        If mWithData Then
            GetMinMaxYX(minY, minX, maxY, maxX)

            mOptView.GrafikEinpassen(minY, minX, maxY, maxX, Pic.Width, Pic.Height)
            mOptView.BerechneBlattschnitte(mIdSystemLage)
            IniGrafikdruck(mOptView, mOptPrint)
            If (mViews And VIEW_KARTE) Then
                GetKarte(mMap, Pic.Image.Width, Pic.Image.Height, mOptView)
            End If
        End If
    End Sub

    Public Overridable Sub AktViewByData()
        FirstAfterDataChanged()
        AktView()
        SetChangeStatus(False)
    End Sub

    ''' <summary>
    ''' Draw order matters: first white, then the map image at pixel 0,0 (before any transform),
    ''' then the translated background (grid, areas) and finally the subclass graphic on top. With
    ''' no data the method only counts the call; with a zero-sized picture box it skips drawing but
    ''' still refreshes the scale bar.
    ''' </summary>
    Public Overridable Sub AktView()
        Dim g As Graphics
        mAnzAufrufeAktView += 1
        If mWithData Then
            If (Pic.Width > 0 And Pic.Height > 0) Then
                If (Not mBm Is Nothing) Then
                    mBm.Dispose()
                    mBm = Nothing
                End If
                ' A new bitmap is made on every call so that it always matches the current picture
                ' box size after a resize.
                mBm = New Bitmap(Pic.Width, Pic.Height)
                g = Graphics.FromImage(mBm)
                g.Clear(Color.White)
                DoAfterCreateBm(g)
                ' From here on, drawing code works in scaled world units; subtracting the origin
                ' puts the window's top-left corner at pixel 0,0.
                g.TranslateTransform(-mOptView.YUr, -mOptView.XUr)
                ZeichneBackgroundGrafik(g, mOptView)
                ZeichneGrafik(g, mOptView)
                g.Dispose()

                If (Not mBmAkt Is Nothing) Then
                    mBmAkt.Dispose()
                    mBmAkt = Nothing
                End If
                ' The displayed image is a separate bitmap, not mBm itself, so overlays drawn on
                ' Pic.Image never change mBm.
                mBmAkt = New Bitmap(Pic.Width, Pic.Height)
                Pic.Image = mBmAkt
                RestoreBitmap()

                Pic.Visible = True
            End If
            AktViewMass()
        End If
    End Sub

    ''' <summary>
    ''' Erases every overlay by clearing the displayed image and copying mBm over it unscaled;
    ''' OnViewGrafikEvent with Id 3 uses this as well.
    ''' </summary>
    Private Sub RestoreBitmap()
        Dim g As Graphics = Graphics.FromImage(Pic.Image)
        g.Clear(Color.White)
        g.DrawImageUnscaled((mBm), 0, 0)

        g.Dispose()

        Pic.Refresh()
    End Sub

    ''' <summary>
    ''' Resizing only lays out and redraws; the map is fetched again on ResizeEnd through
    ''' AktAllView.
    ''' </summary>
    Public Sub MakeAfterResize()
        MakeAfterResizeFirst()
        AktView()
    End Sub

    ''' <summary>
    ''' Worked example with the legend on, client area 1000×700, status bar 22 and tool panel 200:
    ''' Top = 8, Left = 208, Height = 700 − 22 − 16 = 662, Width = 1000 − 200 − 16 = 784. These
    ''' sizes become the medium size of the screen options.
    ''' </summary>
    Private Sub MakeAfterResizeFirst()
        Dim dhh As Integer = 0
        If (mViews And VIEW_LEGENDE) = VIEW_LEGENDE Then
            dhh = panTools.Width
        End If
        Pic.Top = PICRAND
        Pic.Left = dhh + PICRAND
        Pic.Height = Me.ClientSize.Height - statBar.Height - PICRAND * 2
        If (mViews And VIEW_LEGENDE) = VIEW_LEGENDE Then
            Pic.Width = Me.ClientSize.Width - panTools.Width - PICRAND * 2
        Else
            Pic.Width = Me.ClientSize.Width - PICRAND * 2
        End If
        mOptView.WidthMedium = Pic.Width
        mOptView.HeightMedium = Pic.Height
    End Sub

    ''' <summary>
    ''' If the project lacks ViewsGrafik, or reading it throws, the error is swallowed, and mViews
    ''' keeps its earlier value and the menus are left as they were.
    ''' </summary>
    Public Overridable Sub MakeAfterConnectPrj()
        Try
            If Not (Prj Is Nothing) Then
                mViews = mPrj.ViewsGrafik
                DoAfterSetViews()
            End If
        Catch
        End Try
    End Sub

    Public Overridable Sub ZeichneFirstGrafik(ByRef graph As Graphics, ByRef opt As clsOptGrafik)

    End Sub

    Public Overridable Sub ZeichneGrafik(ByRef graph As Graphics, ByRef opt As clsOptGrafik)

    End Sub

    ''' <summary>
    ''' Subclasses can override ZeichneFirstGrafik to draw beneath the grid and sheet lines of
    ''' ZeichneBasisGrafik.
    ''' </summary>
    Public Overridable Sub ZeichneBackgroundGrafik(ByRef rGraph As Graphics, ByRef rOpt As clsOptGrafik)
        ZeichneFirstGrafik(rGraph, rOpt)
        ZeichneBasisGrafik(rGraph, rOpt)
    End Sub

    Public Overridable Function CreateOptGrafik() As Object
        CreateOptGrafik = New clsOptGrafik
    End Function

    Public Overridable Function CreateFormPrintOptions() As Object
        Return New frmEditPrntOptions
    End Function

    ''' <summary>
    ''' Draws the fill areas, then the grid crosses at sheet intersections, then the sheet lines and
    ''' their numbers. Each part is controlled by its own flag, VIEW_GITTERKREUZE or
    ''' VIEW_TKBLATTSCHNITTE, and only points or lines marked as TK lines are drawn.
    ''' </summary>
    Public Overridable Sub ZeichneBasisGrafik(ByRef graph As Graphics, ByRef opt As clsOptGrafik)
        Dim kreuzg As clsGitterlinienpunkt, linieg As clsGitterlinie
        Dim DrawKreuz As Boolean
        mPenBlack = New Pen(Color.Black, opt.Linienstaerke)
        If (mViews And VIEW_GITTERKREUZE) <> 0 Then
            DrawKreuz = True
        End If

        ZeichneBasisFlaechen(graph, opt)
        If (DrawKreuz) Then
            For AntTK25 As Integer = 0 To opt.Blattschnitte.Schnitte.Count - 1
                kreuzg = opt.Blattschnitte.Schnitte(AntTK25)
                If (kreuzg.TKLinie) Then
                    DrawTKKreuz(graph, mPenBlack, kreuzg.Y, kreuzg.X, opt)
                End If
            Next AntTK25

        End If

        ' Both directions of sheet lines are drawn before the numbers, so the labels end up above
        ' the lines.
        If (mViews And VIEW_TKBLATTSCHNITTE) Then
            For i As Integer = 0 To opt.Blattschnitte.SchnitteY.Count - 1
                linieg = opt.Blattschnitte.SchnitteY(i)
                If linieg.IsTKLinie Then
                    DrawTKLinie(graph, linieg, mPenBlack, opt)
                End If
            Next i
            For i As Integer = 0 To opt.Blattschnitte.SchnitteX.Count - 1
                linieg = opt.Blattschnitte.SchnitteX(i)
                If linieg.IsTKLinie Then
                    DrawTKLinie(graph, linieg, mPenBlack, opt)
                End If
            Next i
            For AntTK25 As Integer = 0 To opt.Blattschnitte.Schnitte.Count - 1
                kreuzg = opt.Blattschnitte.Schnitte(AntTK25)

                If kreuzg.TKLinie Then
                    DrawTKNr(graph, kreuzg.Y, kreuzg.X, kreuzg.TK25Nr, opt)
                End If
            Next AntTK25
        End If
    End Sub

    Public Overridable Sub ZeichneBasisFlaechen(ByRef graph As Graphics, ByRef opt As clsOptGrafik)

    End Sub

    ''' <summary>
    ''' Draws a filled circle with an outline, centred on an already-scaled screen point, with
    ''' radius RadiusSymbol in drawing units. The overload below takes the radius directly.
    ''' </summary>
    Public Sub DrawSignaturSingle(ByRef graph As Graphics, ByVal y1 As Single, ByVal x1 As Single, ByRef pBrush As Brush, ByRef pPen As Pen, ByRef opt As clsOptGrafik)
        Dim rect As RectangleF
        rect.X = y1 - opt.RadiusSymbol
        rect.Y = x1 - opt.RadiusSymbol
        rect.Width = opt.RadiusSymbol * 2
        rect.Height = rect.Width
        graph.FillEllipse(pBrush, rect)
        graph.DrawEllipse(pPen, rect)
    End Sub

    Public Sub DrawSignaturSingle(ByRef graph As Graphics, ByVal y1 As Single, ByVal x1 As Single, ByRef pBrush As Brush, ByRef pPen As Pen, ByRef radius As Single)
        Dim rect As RectangleF
        rect.X = y1 - radius
        rect.Y = x1 - radius
        rect.Width = radius * 2
        rect.Height = rect.Width
        graph.FillEllipse(pBrush, rect)
        graph.DrawEllipse(pPen, rect)
    End Sub

    ''' <summary>
    ''' With VIEW_PKZOHNETK on, the first five characters are dropped and a numeric rest loses its
    ''' leading zeros: "12345  007" becomes "  007", then "7". A label shorter than five characters
    ''' is shown whole. A label of exactly five characters leaves an empty string, which is not
    ''' numeric, so nothing visible is drawn.
    ''' </summary>
    Public Sub DrawPKZSingle(ByRef graph As Graphics, ByVal y As Single, ByVal x As Single, ByVal PKZAll As String, ByRef opt As clsOptGrafik)
        Dim PKZOhneTK As String = ""
        If (mViews And VIEW_PKZOHNETK) Then
            If PKZAll.Length >= 5 Then
                PKZOhneTK = PKZAll.Substring(5)
                If IsNumeric(Trim(PKZOhneTK)) Then
                    PKZOhneTK = CInt(Trim(PKZOhneTK)).ToString
                End If
            Else
                PKZOhneTK = PKZAll
            End If
        Else
            PKZOhneTK = PKZAll
        End If
        DrawPKZDirect(graph, y, x, PKZOhneTK, opt)
    End Sub

    ''' <summary>
    ''' Text is placed RadiusSymbol + 1 to the right of the point and 2·RadiusSymbol above it, so it
    ''' sits beside the symbol drawn by DrawSignaturSingle.
    ''' </summary>
    Public Sub DrawPKZDirect(ByRef graph As Graphics, ByVal y As Single, ByVal x As Single, ByVal PKZAll As String, ByRef opt As clsOptGrafik)
        Dim DrawTKNr As New StringFormat
        Dim DrawFontTKNr As New Font("Arial", 8)
        graph.DrawString(PKZAll, DrawFontTKNr, Brushes.Black, y + opt.RadiusSymbol + 1, x - 2 * opt.RadiusSymbol, DrawTKNr)
    End Sub

    ''' <summary>
    ''' Draws a vertical stick upward from the point: screen y decreases by dhh, so positive values
    ''' point up.
    ''' </summary>
    Public Sub DrawVektor(ByVal graph As Graphics, ByVal pPen As Pen, ByVal y1 As Single, ByVal x1 As Single, ByVal dhh As Single, ByVal opt As clsOptGrafik)
        Dim dhh2 As Single
        dhh2 = dhh
        graph.DrawLine(pPen, y1, x1, y1, x1 - dhh2)
    End Sub


    Public Overridable Function MakeUmring() As clsYXKoordinaten
        Return Nothing
    End Function

    ''' <summary>
    ''' Toggles one layer, runs the side effects for its new state and redraws from the cached map.
    ''' Returns True when the layer is now on, which the menu handlers assign to their Checked
    ''' property.
    ''' </summary>
    Public Overridable Function ChangeView(ByVal view As Long) As Boolean
        Dim bSet As Boolean = False
        bSet = ChangeView2(view)
        DoAfterChangeView(view, bSet)
        AktView()
        Return bSet
    End Function

    ''' <summary>
    ''' Side effects for a layer change. Turning the map on fetches it, the vector flag drives the
    ''' vertical scale bar, and turning the outline on builds it once with MakeUmring and keeps it
    ''' cached. Turning the outline off keeps the cached outline.
    ''' </summary>
    Public Sub DoAfterChangeView(ByVal view As Long, ByVal bSet As Boolean)
        If (view And VIEW_KARTE) Then
            If bSet Then
                GetKarte(mMap, Pic.Image.Width, Pic.Image.Height, mOptView)
            End If
        End If
        If (view And VIEW_VEKTOR) Then
            ShowMassV = bSet
        End If
        If (view And VIEW_UMRING) Then
            If bSet Then
                If mUmring Is Nothing Then
                    mUmring = MakeUmring()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Brings the menu checks into line with flags loaded from the project. The map flag is handled
    ''' differently: it is cleared instead of applied, so the map starts hidden until the user
    ''' switches it on.
    ''' </summary>
    Public Overridable Sub DoAfterSetViews()
        ' Comparing with 1 works here only because VIEW_SIGNATUR itself is 1.
        If (mViews And VIEW_SIGNATUR) = 1 Then
            DoAfterChangeView(VIEW_SIGNATUR, True)
            menViewPunkte.Checked = True
        End If
        If (mViews And VIEW_TKBLATTSCHNITTE) = VIEW_TKBLATTSCHNITTE Then
            DoAfterChangeView(VIEW_TKBLATTSCHNITTE, True)
            menViewTK25Blattschnitte.Checked = True
        End If
        If (mViews And VIEW_LEGENDE) = VIEW_LEGENDE Then
            DoAfterChangeView(VIEW_LEGENDE, True)
            menViewLegende.Checked = True
            panTools.Visible = menViewLegende.Checked
            MakeAfterResizeFirst()
        End If
        ' Clearing the flag also writes the cleared value back to the project through SetView.
        If (mViews And VIEW_KARTE) = VIEW_KARTE Then
            SetView(VIEW_KARTE, False)
        End If
        If (mViews And VIEW_PKZ) = VIEW_PKZ Then
            DoAfterChangeView(VIEW_PKZ, True)
            menViewPKZ.Checked = True
        End If
        If (mViews And VIEW_PKZOHNETK) = VIEW_PKZOHNETK Then
            DoAfterChangeView(VIEW_PKZOHNETK, True)
            menViewPKZohneTK.Checked = True
        End If
        If (mViews And VIEW_GITTERKREUZE) = VIEW_GITTERKREUZE Then
            DoAfterChangeView(VIEW_GITTERKREUZE, True)
            menViewGitterkreuze.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Inverts whichever bits of view are tested: when any of them is already set, all are cleared;
    ''' otherwise all are set.
    ''' </summary>
    Public Function ChangeView2(ByVal view As Long) As Boolean
        Dim bset As Boolean = False
        If (mViews And view) <> 0 Then
            bset = False
        Else
            bset = True
        End If
        SetView(view, bset)
        Return bset
    End Function

    ''' <summary>
    ''' Clearing is done as (mViews Or view) Xor view, which clears the bits whether or not they
    ''' were set. For example, 5 with view 4 gives 5 Or 4 = 5, then 5 Xor 4 = 1.
    ''' </summary>
    Public Sub SetView(ByVal view As Long, ByVal bSet As Boolean)
        If Not bSet Then
            mViews = mViews Or view
            mViews = mViews Xor view
        Else
            mViews = mViews Or view
        End If
        ' A failure while writing to the project, such as no project being connected, is ignored;
        ' the local flags are already updated.
        Try
            Prj.ViewsGrafik = mViews
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same set and clear logic as SetView, but on a flag variable the caller passes in, and
    ''' without writing to the project.
    ''' </summary>
    Public Sub SetMyView(ByRef myView As Long, ByVal view As Long, ByVal bSet As Boolean)
        If Not bSet Then
            myView = myView Or view
            myView = myView Xor view
        Else
            myView = myView Or view
        End If
    End Sub

    Public Function ChangeMyView(ByRef myView As Long, ByVal view As Long) As Boolean
        Dim bset As Boolean = False
        If (myView And view) <> 0 Then
            bset = False
        Else
            bset = True
        End If
        SetMyView(myView, view, bset)
        Return bset
    End Function

    ''' <summary>
    ''' Fills and outlines a polygon scaled by the given factors, with X negated so that north
    ''' points up. The method reads rPoly(0), so the polygon must hold at least one point.
    ''' </summary>
    Public Sub ShowWithUmring(ByRef graph As Graphics, ByRef opt As clsOptGrafik, ByVal massY As Double, ByVal massX As Double, rPoly As clsYXKoordinaten, pBrush As Brush)

        Dim pPen As Pen = New Pen(Color.Black, opt.Linienstaerke * 4)
        Dim i As Int32, ye As Double, xe As Double
        Dim arrPoints(rPoly.Count() - 1) As PointF
        Dim kt1, kt2 As clsYXKoordinate
        kt1 = rPoly(0)
        ye = kt1.Y
        xe = kt1.X
        For i = 0 To rPoly.Count() - 1
            kt2 = rPoly(i)

            ye = kt2.Y
            xe = kt2.X

            arrPoints(i).X = CSng(ye * massY)
            ' The vertical screen coordinate is −X·massX, the same flip used by DrawLinie and the
            ' other world-to-screen conversions.
            arrPoints(i).Y = CSng(xe * massX * -1)
        Next i

        graph.FillPolygon(pBrush, arrPoints)

        graph.DrawPolygon(pPen, arrPoints)

    End Sub

    ''' <summary>
    ''' Draws the outline segment by segment and closes it by itself when the last point differs
    ''' from the first; an empty polygon draws nothing.
    ''' </summary>
    Public Sub ShowUmring(ByRef graph As Graphics, ByRef opt As clsOptGrafik, ByVal massY As Double, ByVal massX As Double, rPoly As clsYXKoordinaten)

        Dim pPen As Pen = New Pen(Color.Black, opt.Linienstaerke * 4)
        Dim i As Int32, ye As Double, xe As Double
        Dim ay As Single, ax As Single, ey As Single, ex As Single
        Dim kt1, kt2 As clsYXKoordinate
        If rPoly.Count() > 0 Then
            kt1 = rPoly(0)
            kt2 = rPoly(0)

            ye = kt1.Y
            xe = kt1.X
            ay = ye * massY
            ax = xe * massX * -1

            ' The pass for index 0 draws a zero-length segment from the first point to itself
            ' before the real segments start.
            For i = 0 To rPoly.Count() - 1
                kt1 = rPoly(i)

                ye = kt1.Y
                xe = kt1.X

                ey = CSng(ye * massY)
                ex = CSng(xe * massX * -1)

                graph.DrawLine(pPen, ay, ax, ey, ex)
                ay = ey
                ax = ex
            Next i
            If kt1.Y <> kt2.Y Or kt1.X <> kt2.X Then
                ye = kt2.Y
                xe = kt2.X

                ey = CSng(ye * massY)
                ex = CSng(xe * massX * -1)

                graph.DrawLine(pPen, ay, ax, ey, ex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same point conversion as ShowWithUmring, but the polygon is filled with a yellow
    ''' backward-diagonal hatch on a transparent background. It also needs at least one point.
    ''' </summary>
    Public Sub ShowUmriss2(ByRef graph As Graphics, ByRef opt As clsOptGrafik, ByVal massY As Double, ByVal massX As Double, rPoly As clsYXKoordinaten)

        Dim pPen As Pen = New Pen(Color.Black, opt.Linienstaerke * 4)
        Dim i As Int32, ye As Double, xe As Double
        Dim arrPoints(rPoly.Count() - 1) As PointF
        Dim kt1 As clsYXKoordinate
        Dim DiagUpFill As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal, Color.Yellow, Color.Empty)

        kt1 = rPoly(0)
        ye = kt1.Y
        xe = kt1.X
        For i = 0 To rPoly.Count() - 1
            kt1 = rPoly(i)

            ye = kt1.Y
            xe = kt1.X

            arrPoints(i).X = CSng(ye * massY)
            arrPoints(i).Y = CSng(xe * massX * -1)
        Next i

        graph.FillPolygon(DiagUpFill, arrPoints)

        graph.DrawPolygon(pPen, arrPoints)
    End Sub

    ''' <summary>
    ''' Connects consecutive grid points. A line with one point draws nothing, and an empty line
    ''' fails at pPoly(0).
    ''' </summary>
    Public Sub DrawTKLinie(ByVal graph As Graphics, ByVal pPoly As clsGitterlinie, ByRef pPen As Pen, ByVal opt As clsOptGrafik)
        Dim kt1, kt2 As clsGitterlinienpunkt
        kt1 = pPoly(0)
        For i As Int32 = 1 To pPoly.Count() - 1

            kt2 = pPoly(i)
            DrawLinie(graph, kt1, kt2, pPen, opt)
            kt1 = kt2
        Next i

    End Sub

    ''' <summary>
    ''' Converts both ends from world to scaled units and draws the segment. When either end is
    ''' Nothing, the segment is skipped instead of raising an error.
    ''' </summary>
    Public Sub DrawLinie(ByRef graph As Graphics, ByVal pA As clsYXKoordinate, ByVal pE As clsYXKoordinate, ByRef pPen As Pen, ByRef opt As clsOptGrafik)
        Dim ay, ax, ey, ex As Single
        If pA Is Nothing Then

            Return
        End If
        If pE Is Nothing Then

            Return
        End If
        ay = pA.Y
        ey = pE.Y
        ay = ay * opt.MassY
        ey = ey * opt.MassY
        ax = -pA.X * opt.MassX
        ex = -pE.X * opt.MassX
        graph.DrawLine(pPen, ay, ax, ey, ex)
    End Sub

    ''' <summary>
    ''' The label starts just right of the grid point. Print output (Device 1) moves it up by a
    ''' fixed 5 units, while the screen moves it up by the font height plus 1 so it sits above the
    ''' point.
    ''' </summary>
    Public Sub DrawTKNr(ByRef graph As Graphics, ByVal y1 As Single, ByVal x1 As Single, ByVal TKNr As String, ByRef opt As clsOptGrafik)
        Dim DrawTKNr As New StringFormat
        Dim DrawFontTKNr As New Font("Arial", 8)
        Dim x, y As Single
        y = y1 * opt.MassY
        x = -x1 * opt.MassX
        If opt.Device = 1 Then
            x = x - 5
        Else
            x = x - DrawFontTKNr.Height - 1
        End If

        graph.DrawString(TKNr, DrawFontTKNr, Brushes.Black, y + opt.RadiusSymbol + 1, x, DrawTKNr)
    End Sub

    ''' <summary>
    ''' Plus-shaped mark with arms 2·RadiusSymbol long on each side; here the local x is the
    ''' horizontal screen value and y the vertical one.
    ''' </summary>
    Public Sub DrawTKKreuz(ByRef graph As Graphics, ByRef pPen As Pen, ByVal y1 As Single, ByVal x1 As Single, ByRef opt As clsOptGrafik)
        Dim x As Single = y1 * opt.MassY
        Dim y As Single = -x1 * opt.MassX

        graph.DrawLine(pPen, x - opt.RadiusSymbol * 2, y, x + opt.RadiusSymbol * 2, y)
        graph.DrawLine(pPen, x, y - opt.RadiusSymbol * 2, x, y + opt.RadiusSymbol * 2)

    End Sub

    ''' <summary>
    ''' Draws a tick as long as the frame width from a frame point toward the outside. Only the
    ''' directions 0, 3, 6 and 9 draw; any other value draws nothing.
    ''' </summary>
    Public Sub DrawTKKreuzHalbe(ByRef graph As Graphics, ByRef pPen As Pen, ByVal y1 As Single, ByVal x1 As Single, ByVal Richt As Integer, ByRef opt As clsOptGrafik)
        Dim DrawTKNr As New StringFormat
        Dim DrawFontTKNr As New Font("Arial", 8)
        Dim drawr As Integer = opt.Rahmenbreite
        Dim x As Single = y1 * opt.MassY
        Dim y As Single = -x1 * opt.MassX
        Select Case Richt
            Case 0 'nach oben
                graph.DrawLine(pPen, x, y, x, y - drawr)
            Case 3 'nach re
                graph.DrawLine(pPen, x, y, x + drawr, y)
            Case 6 'nach unten
                graph.DrawLine(pPen, x, y, x, y + drawr)
            Case 9 'nach links
                graph.DrawLine(pPen, x, y, x - drawr, y)
        End Select
    End Sub

    ''' <summary>
    ''' Turns the visible window into a world extent for the map request. Ya = YUr/MassY is the left
    ''' edge, Ye adds the width, Xe = −XUr/MassX is the top edge, and Xa subtracts the height.
    ''' Example: YUr 1000, MassY 0.5, width 800 gives Ya 2000 and Ye 3600.
    ''' </summary>
    Public Sub GetKarte(ByVal rMap As clsWebMap, _
                        ByVal Breite As Single, _
                        ByVal hoehe As Single, _
                        ByRef opt As clsOptGrafik)
        Dim retValue As Integer

        rMap.Ya = opt.YUr / opt.MassY
        Dim dhhB As Double = Breite / opt.MassY
        rMap.Ye = rMap.Ya + dhhB
        rMap.Xe = opt.XUr / opt.MassX * -1
        Dim dhHH As Double = hoehe / opt.MassX
        rMap.Xa = rMap.Xe - dhHH
        rMap.Breite = Breite
        rMap.Hoehe = hoehe
        rMap.Dimmwert = opt.DimmWert
        rMap.Mass = opt.MassYmWert
        rMap.MassWert = mMassWert
        retValue = rMap.GetKarte
        ' A negative result means no map: −1000 gets its own message, every other negative value
        ' the generic one, and the map info is hidden.
        If retValue < 0 Then
            If retValue = -1000 Then
                MsgBox("Internetseite konnte nicht aufgerufen werden")
            Else
                MsgBox("Karte konnte nicht heruntergeladen werden")
            End If
            ShowKarteninfo(False)
            ShowInfoAktKarte(mMassWert, False)

            Exit Sub
        End If
        ShowKarteninfo(True)
        ShowInfoAktKarte(mMassWert, True)
    End Sub

    ''' <summary>
    ''' The scale number is shown in thousands, so 25 becomes "Karte 1:25000"; zero or negative
    ''' values show the automatic text.
    ''' </summary>
    Public Overridable Sub ShowInfoAktKarte(ByVal MassWert As Int32, ByVal bVisible As Boolean)
        Dim InfoText As String = "Kartenmaßstab automatisch"
        If MassWert > 0 Then
            InfoText = "Karte 1:" & (MassWert * 1000).ToString
        End If
        statMassKarte.Text = InfoText
        statMassKarte.Enabled = bVisible
    End Sub

    Private Sub ShowInfoAktMausPos()
        Dim ry, rx As Double
        GetRealMausPos(ry, rx)
        ShowInfoAktMausPosition(ry, rx)
    End Sub

    Public Overridable Sub ShowInfoAktMausPosition(YMaus As Double, XMaus As Double)
        statYPos.Text = "Y=" & Format2(YMaus, "#######0")
        statXPos.Text = "X=" & Format2(XMaus, "######0")
    End Sub

    ''' <summary>
    ''' Inverse of the world-to-screen mapping for the current mouse position: pixel plus origin,
    ''' divided by the scale, with the X value negated.
    ''' </summary>
    Public Sub GetRealMausPos(ByRef ry As Double, ByRef rx As Double)
        ry = (mOptView.YUr + mYMausAkt) / mOptView.MassY
        rx = -(mOptView.XUr + mXMausAkt) / mOptView.MassX
    End Sub

    ''' <summary>
    ''' Runs before the origin transform is applied, so the map image, which is already the size of
    ''' the window, lands exactly at pixel 0,0.
    ''' </summary>
    Public Sub DoAfterCreateBm(ByVal rGraph As Graphics)
        If (mViews And VIEW_KARTE) Then
            If mMap.ImgKarte IsNot Nothing Then
                rGraph.DrawImageUnscaled(mMap.ImgKarte, 0, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Centres on the last press point and doubles the scale. ys is the world Y under that point;
    ''' after doubling, YUr = ys·MassY − Width/2 puts it at mid-width. Example: YUr 1000, press at
    ''' 200, MassY 0.5 gives ys 2400; with MassY 1 and width 800, YUr becomes 2000, so the point
    ''' lies at pixel 400.
    ''' </summary>
    Public Sub ZoomIn()
        Dim ys, xs, ye, xe As Double

        'Punkt bestimmen, um den die Grafik geöffnet wird
        ys = (mOptView.YUr + mY0Maus) / mOptView.MassY
        ' World X under the press point; the sign flips because screen y grows downward while X
        ' grows northward.
        xe = -(mOptView.XUr + mX0Maus) / mOptView.MassX

        mOptView.MassY = mOptView.MassY * 2
        ye = ys - (Pic.Width / 2) / mOptView.MassY
        mOptView.YUr = CSng(ye * mOptView.MassY)

        mOptView.MassX = mOptView.MassX * 2
        ' xs is the world X at the top edge: half the picture height above the centre point,
        ' measured in world units.
        xs = xe + (Pic.Height / 2) / mOptView.MassX
        mOptView.XUr = CSng(-xs * mOptView.MassX)

        mOptView.AdaptMassM()
        AktAllView()
    End Sub

    ''' <summary>
    ''' Mirror of ZoomIn with the scale halved, again keeping the last press point in the middle of
    ''' the view.
    ''' </summary>
    Public Sub ZoomOut()
        Dim ys, xs, ye, xe As Double
        ys = (mOptView.YUr + mY0Maus) / mOptView.MassY
        xe = -(mOptView.XUr + mX0Maus) / mOptView.MassX

        mOptView.MassY = mOptView.MassY / 2
        ye = ys - (Pic.Width / 2) / mOptView.MassY
        mOptView.YUr = CSng(ye * mOptView.MassY)

        mOptView.MassX = mOptView.MassX / 2
        xs = xe + (Pic.Height / 2) / mOptView.MassX
        mOptView.XUr = CSng(-xs * mOptView.MassX)

        mOptView.AdaptMassM()
        AktAllView()
    End Sub

    ''' <summary>
    ''' The option objects are made through the overridable CreateOptGrafik before
    ''' InitializeComponent runs, and mMassWert starts at −1 (automatic map scale).
    ''' </summary>
    Public Sub New()

        mFormatInterwert = "#0.0"
        mMassWert = -1
        mMassViewVektor = 1
        mMinAuWi = 150
        mIdSystemLage = 0
        mOptView = CreateOptGrafik()
        mOptPrint = CreateOptGrafik()
        mViews = VIEW_SIGNATUR
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    Private Sub FrmViewGrafik_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub


    ''' <summary>
    ''' The screen horizontal (e.X) arrives as YMaus because Y is the horizontal axis here. A left
    ''' or middle press while the crosshair is active removes the crosshair, starts a zero-size
    ''' rectangle at the press point and switches to AUSMASS.
    ''' </summary>
    Public Sub WorkMouseDown(YMaus As Int32, XMaus As Int32, Button As MouseButtons)
        mMausMove = False
        mMausDown = True
        mYMausAkt = YMaus
        mXMausAkt = XMaus

        If (Button = MouseButtons.Right) Then
            mYRMaus = YMaus
            mXRMaus = XMaus
        End If
        ' Right presses only record their position and never start a rectangle.
        If Button <> MouseButtons.Right Then
            If mStatusAusschnitt = STATUS_AUSSCHNITT_KREUZMOVE Then
                mKreuz.RestoreKreuz(Pic.Image, mY0Maus, mX0Maus, Pic.Image.Width, Pic.Image.Height)
                mAusschnitt.SaveRechteck(Pic.Image, YMaus, XMaus, YMaus, XMaus)
                mAusschnitt.ZeichneRechteck(Pic.Image, YMaus, XMaus, YMaus, XMaus)
                mY0Maus = YMaus
                mX0Maus = XMaus
                mY1Maus = mY0Maus
                mX1Maus = mX0Maus
                Pic.Refresh()
                mStatusAusschnitt = STATUS_AUSSCHNITT_AUSMASS
            End If
        End If
        ' The press point becomes the anchor in every case; panning, zooming in or out, and
        ' ZeichneLinieToFrm all start from it.
        mY0Maus = YMaus
        mX0Maus = XMaus

    End Sub

    ''' <summary>
    ''' Always updates the coordinate display. Then, depending on the zoom state, it pans the view,
    ''' moves the crosshair, or stretches the rectangle.
    ''' </summary>
    Public Sub WorkMouseMove(YMaus As Int32, XMaus As Int32)

        If mMausDown Then
            mMausMove = True
        End If
        mYMausAkt = YMaus
        mXMausAkt = XMaus
        ShowInfoAktMausPos()

        ' Panning: the origin shifts by the mouse delta since the last move, and the view is
        ' redrawn from the cached map. The status marker turns red because the map is only fetched
        ' again after release.
        If mStatusAusschnitt = STATUS_AUSSCHNITT_OFF Then
            If mMausDown Then
                mY1Maus = mY0Maus
                mX1Maus = mX0Maus
                mY0Maus = YMaus
                mX0Maus = XMaus
                mOptView.YUr = mOptView.YUr - (mY0Maus - mY1Maus)
                mOptView.XUr = mOptView.XUr - (mX0Maus - mX1Maus)
                If (mViews And VIEW_KARTE) = VIEW_KARTE Then
                    SetChangeStatus(True)
                End If
                AktView()

            End If
        End If
        ' For both overlays, the saved pixels are restored first and the pixels under the new
        ' position are saved before drawing, so the next move can undo this one.
        If mStatusAusschnitt <> STATUS_AUSSCHNITT_OFF Then
            If (mStatusAusschnitt = STATUS_AUSSCHNITT_KREUZMOVE) Then

                mKreuz.RestoreKreuz(Pic.Image, mY0Maus, mX0Maus, Pic.Image.Width, Pic.Image.Height)
                Pic.Refresh()
                mKreuz.SaveKreuz(Pic.Image, YMaus, XMaus, Pic.Image.Width, Pic.Image.Height)
                mKreuz.ZeichneKreuz(Pic.Image, YMaus, XMaus, Pic.Image.Width, Pic.Image.Height)

                Pic.Refresh()
                mY0Maus = YMaus
                mX0Maus = XMaus
            ElseIf mStatusAusschnitt = STATUS_AUSSCHNITT_AUSMASS Then
                ' The old rectangle is restored using the previous far corner mY1Maus, and only
                ' then is the far corner updated.
                mAusschnitt.RestoreRechteck(Pic.Image, mY0Maus, mX0Maus, mY1Maus, mX1Maus)
                mAusschnitt.SaveRechteck(Pic.Image, mY0Maus, mX0Maus, YMaus, XMaus)
                mAusschnitt.ZeichneRechteck(Pic.Image, mY0Maus, mX0Maus, YMaus, XMaus)
                Pic.Refresh()
                mY1Maus = YMaus
                mX1Maus = XMaus
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only a left release completes a pan or a rectangle zoom; other buttons just record the
    ''' position and clear the pressed state.
    ''' </summary>
    Public Sub WorkMouseUp(YMaus As Int32, XMaus As Int32, Button As MouseButtons)
        mMausDown = False
        mYMausAkt = YMaus
        mXMausAkt = XMaus
        If (Button = MouseButtons.Left) Then
            WorkMouseUp(YMaus, XMaus)

        End If
    End Sub

    ''' <summary>
    ''' Ends a drag or a rectangle zoom. NoMove becomes True when the mouse moved while the button
    ''' was held or when a rectangle was finished, and that triggers a full redraw that fetches the
    ''' map again.
    ''' </summary>
    Public Sub WorkMouseUp(YMaus As Int32, XMaus As Int32)

        Dim NoMove As Boolean
        If mMausMove = True Then
            NoMove = True
        End If

        mMausMove = False
        mMausDown = False
        mYMausAkt = YMaus
        mXMausAkt = XMaus
        If mStatusAusschnitt = STATUS_AUSSCHNITT_AUSMASS Then
            Dim ys, xs, ye, xe, dys, dxs As Double
            Dim ys1, xs1, ys2, xs2 As Single
            ' The corners are sorted so that ys1/xs1 are the left and top edges, whichever way the
            ' rectangle was dragged.
            If mY1Maus < mY0Maus Then
                ys1 = mY1Maus
                ys2 = mY0Maus
            Else
                ys1 = mY0Maus
                ys2 = mY1Maus
            End If
            If (mX1Maus < mX0Maus) Then
                xs1 = mX1Maus
                xs2 = mX0Maus
            Else
                xs1 = mX0Maus
                xs2 = mX1Maus
            End If

            ' The rectangle overlay is removed and the state returns to OFF before the view is
            ' changed.
            mAusschnitt.RestoreRechteck(Pic.Image, mY0Maus, mX0Maus, mY1Maus, mX1Maus)
            Pic.Refresh()
            mStatusAusschnitt = 0

            ' A rectangle with zero width or zero height is ignored as a zoom, but the view is
            ' still redrawn.
            If ((mY0Maus <> mY1Maus) And (mX0Maus <> mX1Maus)) Then
                'Punkt bestimmen, um den die Grafik geöffnet wird
                ys = (mOptView.YUr + ys1) / mOptView.MassY
                ' ys and xe are the world coordinates of the rectangle's top-left corner; dys and
                ' dxs below are its world extent.
                xe = -(mOptView.XUr + xs1) / mOptView.MassX

                'Maßstab berechnen
                dys = (ys2 - ys1) / mOptView.MassY
                dxs = (xs2 - xs1) / mOptView.MassX
                ' BerechneMass sets the new scales from the world extent and the image size; the
                ' origin is then derived from those new scales.
                mOptView.BerechneMass(dys, dxs, Pic.Image.Width, Pic.Image.Height)
                ' Placing the top-left world corner at the new origin makes the rectangle's corner
                ' the top-left of the view.
                mOptView.YUr = ys * mOptView.MassY
                mOptView.XUr = -xe * mOptView.MassX

            End If
            NoMove = True
        End If
        If (NoMove = True) Then
            AktAllView()
        End If

    End Sub

    ''' <summary>
    ''' e.X and e.Y are passed in this order because screen horizontal is the Y axis.
    ''' </summary>
    Private Sub Pic_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic.MouseDown
        WorkMouseDown(e.X, e.Y, e.Button)

    End Sub

    Private Sub Pic_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic.MouseMove
        WorkMouseMove(e.X, e.Y)
    End Sub


    Private Sub Pic_MouseUp(sender As Object, e As MouseEventArgs) Handles Pic.MouseUp

        WorkMouseUp(e.X, e.Y, e.Button)
    End Sub

    ''' <summary>
    ''' Enters rectangle-zoom mode by saving the pixels under a crosshair at the last anchor point
    ''' and drawing it; the next press starts the rectangle.
    ''' </summary>
    Public Sub StartAusschnitt()
        mKreuz.SaveKreuz(Pic.Image, mY0Maus, mX0Maus, Pic.Image.Width, Pic.Image.Height)
        mKreuz.ZeichneKreuz(Pic.Image, mY0Maus, mX0Maus, Pic.Image.Width, Pic.Image.Height)
        Pic.Refresh()
        mStatusAusschnitt = STATUS_AUSSCHNITT_KREUZMOVE

    End Sub

    ''' <summary>
    ''' Id 2 draws a rubber line to the sender's position, Id 3 erases overlays; any other Id is
    ''' ignored.
    ''' </summary>
    Public Sub OnViewGrafikEvent(ByVal sender As Object, ByVal e As clsViewGrafikEventArgs)
        Select Case e.Id
            Case 2
                ZeichneLinieToFrm(sender)
            Case 3
                RestoreBitmap()
        End Select
    End Sub

    ''' <summary>
    ''' Redraws the clean view and adds a black line from the press point to the sender's screen
    ''' position. The sender is accessed late-bound, so it needs Left and Top members. The offset is
    ''' the sender's position minus the screen position of the press point.
    ''' </summary>
    Public Sub ZeichneLinieToFrm(ByVal sender As Object)
        Dim g As Graphics = Graphics.FromImage(Pic.Image)
        g.Clear(Pic.BackColor)
        g.DrawImageUnscaled(mBm, 0, 0, mBm.Width, mBm.Height)
        Dim left1 As Single, top1 As Single
        Dim midP As New System.Drawing.Point

        midP.X = mY0Maus
        midP.Y = mX0Maus
        midP = Me.PointToScreen(midP)
        left1 = sender.left - midP.X
        top1 = sender.Top - midP.Y
        g.DrawLine(Pens.Black, mY0Maus, mX0Maus, mY0Maus + left1, mX0Maus + top1)
        g.Dispose()
        Pic.Refresh()
    End Sub
    Private Sub PrintDoc_PrintPage(ByVal sender As System.Object, _
                                   ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
                                   Handles PrintDoc.PrintPage
        ' Print options are taken from the current view before each page, and the sheet grid is
        ' computed over the print window, which starts at the view's original origin with the
        ' print extent DyAusschnitt × DxAusschnitt.
        mOptPrint.MassWertMap = mMassWert
        mOptPrint.PrepareForPrint(mOptView)
        mOptPrint.BerechneBlattschnitte(mOptView.YUrOri, mOptView.XUrOri - mOptPrint.DxAusschnitt, mOptView.YUrOri + mOptPrint.DyAusschnitt, mOptView.XUrOri, mIdSystemLage)
        ZeichneDruckGrafik(sender, e)

    End Sub

    ''' <summary>
    ''' With the map on, a dialog gets the printer graphics in pixel units together with the
    ''' printer's horizontal resolution. After that, the page is switched to millimetres, clipped to
    ''' the medium, shifted by the print origin, and drawn with the same routines as the screen.
    ''' </summary>
    Public Overridable Sub ZeichneDruckGrafik(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If (mViews And VIEW_KARTE) Then
            e.Graphics.PageUnit = GraphicsUnit.Pixel
            Dim FrmControlKarte As New frmControlWebMaps
            mOptPrint.MassYmWert = mOptPrint.MassYWert
            mOptPrint.MassXmWert = mOptPrint.MassXWert
            mOptPrint.WMSLayers = mWMSLayers
            mOptPrint.DimmWert = mOptView.DimmWert
            Dim Dpi As Integer = e.PageSettings.PrinterResolution.X
            FrmControlKarte.SetOptions(e.Graphics, mOptPrint, Dpi)
            FrmControlKarte.ShowDialog()
        End If
        e.Graphics.PageUnit = GraphicsUnit.Millimeter
        e.Graphics.Clip = New Region(New RectangleF(0, 0, mOptPrint.WidthMedium, mOptPrint.HeightMedium))
        e.Graphics.TranslateTransform(-mOptPrint.YUr, -mOptPrint.XUr)

        Me.ZeichneBackgroundGrafik(e.Graphics, mOptPrint)
        Me.ZeichneGrafik(e.Graphics, mOptPrint)
    End Sub

    ''' <summary>
    ''' Calls the polygon overload for the four outer grid lines: first and last lines of each
    ''' direction, with position codes 0 to 3.
    ''' </summary>
    Public Sub DeleteKartenRand(ByVal graph As Graphics)
        Dim pPoly As clsGitterlinie
        With mOptPrint

            pPoly = .Blattschnitte.SchnitteY(0)
            DeleteKartenRand(graph, pPoly, mOptPrint, 0)
            pPoly = .Blattschnitte.SchnitteY(.Blattschnitte.SchnitteY.Count - 1)
            DeleteKartenRand(graph, pPoly, mOptPrint, 1)
            pPoly = .Blattschnitte.SchnitteX(0)
            DeleteKartenRand(graph, pPoly, mOptPrint, 2)
            pPoly = .Blattschnitte.SchnitteX(.Blattschnitte.SchnitteX.Count - 1)
            DeleteKartenRand(graph, pPoly, mOptPrint, 3)
        End With
    End Sub

    ''' <summary>
    ''' Builds a print map from tiles so that no single request gets too large. The page size is
    ''' converted to pixels with hR15 per 25.4 mm, and every fetched tile is then drawn scaled by
    ''' mapR1 = dpi / hR15.
    ''' </summary>
    Private Sub ZeichneDruckKarte(ByVal graph As Graphics, ByVal opt As clsOptGrafik, ByVal dpi As Integer)
        Dim w As Single, h As Single, StaB, StaH, StdH As Single
        Dim AuB, AuH, PixB, PixH As Single
        Dim AnzY, AnzX, RestB, RestH, nY, nX, AntIm, nkachel, hR15 As Integer
        Dim PosB, PosH As Integer
        Dim mapL As New clsWebMap
        Dim mapR1 As Double
        Dim StaY, StaX, EndY, EndX As Double
        Dim Ya, Xa, Yend, Xend As Double
        Dim dYKachel, dXKachel, dYRest, dXRest As Double

        hR15 = 150
        mapR1 = dpi / hR15

        mapL.WMSLayers = WMSLayers
        mapL.Mass = opt.MassYmWert
        mapL.MassWert = -1

        StaB = opt.WidthMedium
        StaH = opt.HeightMedium

        ' Example for a 210 × 297 page: w = 150/25.4 ≈ 5.906, so PixB = 1240 and PixH = 1754. At
        ' 600 dpi, mapR1 = 4, so each 500-pixel tile takes 2000 printer pixels.
        w = hR15 / 25.4F
        h = hR15 / 25.4F
        AuB = dpi / 25.4F
        AuH = dpi / 25.4F
        'Kartenausschnitt

        PixB = CInt(StaB * w)
        PixH = CInt(StaH * h)

        StaB = CInt(StaB * AuB)
        StdH = CInt(StaH * AuH)

        ' The world window starts at the print origin. Its extent is the medium size divided by
        ' 1000 and multiplied by the scale value, going right in Y and down in X.
        StaY = opt.YUr / opt.MassY
        EndY = StaY + opt.WidthMedium / 1000 * opt.MassYmWert

        StaX = -opt.XUr / opt.MassX
        EndX = StaX - opt.HeightMedium / 1000 * opt.MassXmWert

        ' Tiling is used as soon as either dimension exceeds one tile; otherwise the whole window
        ' is requested once below.
        If PixB > 500 Or PixH > 500 Then
            dYKachel = 500
            dYKachel = dYKachel * CMZOLL / hR15 / 100
            dYKachel = dYKachel / (opt.MassY / 1000)
            dXKachel = 500
            dXKachel = dXKachel * CMZOLL / hR15 / 100
            dXKachel = dXKachel / (opt.MassY / 1000)

            ' Continuing the example: AnzY = 2 and RestB = 240, AnzX = 3 and RestH = 254. That
            ' gives nY = 3 and nX = 4, so 12 tiles are announced.
            AnzY = CInt(Math.Floor(PixB / 500))
            AnzX = CInt(Math.Floor(PixH / 500))
            RestB = CInt(PixB - AnzY * KACHELBH)
            RestH = CInt(PixH - AnzX * KACHELBH)
            nY = AnzY
            If RestB > 0 Then
                nY += 1
            End If
            nX = AnzX
            If RestH > 0 Then
                nX += 1
            End If
            AntIm = nY * nX

            ' The leftover pixel widths are converted to world extents with the same formula as a
            ' whole tile, so the last column or row covers just the remainder.
            dYRest = RestB
            dYRest = dYRest * CMZOLL / hR15 / 100
            dYRest = dYRest / (opt.MassY / 1000)
            dXRest = RestH
            dXRest = dXRest * CMZOLL / hR15 / 100
            dXRest = dXRest / (opt.MassY / 1000)

            Xa = StaX
            Xend = StaX
            ' PosH starts one tile step above zero so that the first loop pass moves it to 0. Rows
            ' go downward: Xa drops by one tile height per row.
            PosH = 0 - CInt(500 * mapR1)
            For kg As Integer = 0 To AnzX - 1
                PosH += CInt(500 * mapR1)
                Xa = Xa - dXKachel
                Ya = StaY
                PosB = 0
                Xend = Xa + dXKachel
                For kb As Integer = 0 To AnzY - 1
                    Yend = Ya + dYKachel
                    nkachel += 1
                    ReportStatus(1, "Kachel " & nkachel.ToString & " von " & AntIm.ToString & " Kacheln wird geholt")
                    mapL.GetKarte(Ya, Xa, Yend, Xend, 500, 500)

                    If mapL.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mapL.ImgKarte, PosB, PosH, CInt(mapL.ImgKarte.Width * mapR1), CInt(mapL.ImgKarte.Height * mapR1))
                    End If
                    Ya = Ya + dYKachel
                    PosB += CInt(500 * mapR1)
                Next kb
                If RestB > 0 Then
                    Yend = Ya + dYRest
                    nkachel += 1
                    ReportStatus(1, "Kachel " & nkachel.ToString & " von " & AntIm.ToString & " Kacheln wird geholt")
                    mapL.GetKarte(Ya, Xa, Yend, Xend, RestB, 500)

                    If mapL.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mapL.ImgKarte, PosB, PosH, CInt(mapL.ImgKarte.Width * mapR1), CInt(mapL.ImgKarte.Height * mapR1))
                    End If

                End If
            Next kg
            ' The final partial row uses the remaining height RestH, and it also gets a partial
            ' tile at the right when RestB is positive.
            If RestH > 0 Then

                Ya = StaY
                PosB = 0
                Xa = Xa - dXRest
                Xend = Xa + dXRest
                PosH += CInt(500 * mapR1)
                For kb As Integer = 0 To AnzY - 1
                    Yend = Ya + dYKachel
                    nkachel += 1
                    ReportStatus(1, "Kachel " & nkachel.ToString & " von " & AntIm.ToString & " Kacheln wird geholt")
                    mapL.GetKarte(Ya, Xa, Yend, Xend, 500, RestH)

                    If mapL.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mapL.ImgKarte, PosB, PosH, CInt(mapL.ImgKarte.Width * mapR1), CInt(mapL.ImgKarte.Height * mapR1))
                    End If
                    Ya = Ya + dYKachel
                    PosB += CInt(500 * mapR1)
                Next kb
                If RestB > 0 Then
                    Yend = Ya + dYRest
                    nkachel += 1
                    ReportStatus(1, "Kachel " & nkachel.ToString & " von " & AntIm.ToString & " Kacheln wird heruntergeladen")
                    mapL.GetKarte(Ya, Xa, Yend, Xend, RestB, RestH)

                    If mapL.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mapL.ImgKarte, PosB, PosH, CInt(mapL.ImgKarte.Width * mapR1), CInt(mapL.ImgKarte.Height * mapR1))
                    End If
                End If
            End If

        Else
            ' Small pages get one request for the whole window, using the pixel size from above.
            mapL.Mass = opt.MassYmWert
            ReportStatus(1, "Karte wird heruntergeladen")
            mapL.GetKarte(StaY, EndX, EndY, StaX, PixB, PixH)

            If mapL.ImgKarte IsNot Nothing Then
                graph.DrawImage(mapL.ImgKarte, 0, 0, CInt(mapL.ImgKarte.Width * mapR1), CInt(mapL.ImgKarte.Height * mapR1))
            End If
        End If
        mapL.ImgKarte.Dispose()
        mapL = Nothing

    End Sub

    Private Sub ReportStatus(ByVal zahl As Integer, ByVal Info As String)

    End Sub

    Private Sub PrintDoc_QueryPageSettings(ByVal sender As Object, _
                                           ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) _
                                           Handles PrintDoc.QueryPageSettings
        ' nothing to set: the unit of a new measurement graphics never reached the page, and Mono throws in CreateMeasurementGraphics
    End Sub

    ''' <summary>
    ''' Print options get the view's data extent and a 210 × 297 medium, which matches an A4
    ''' portrait page in millimetres, the page unit used for printing. The sheet grid, scale and
    ''' user origin are then derived from that extent.
    ''' </summary>
    Public Sub IniGrafikdruck(optView As clsOptGrafik, optPrint As clsOptGrafik)
        optPrint.MinY = optView.MinY
        optPrint.MinX = optView.MinX
        optPrint.MaxY = optView.MaxY
        optPrint.MaxX = optView.MaxX
        optPrint.Dy = optView.Dy
        optPrint.Dx = optView.Dx
        optPrint.WidthMedium = 210
        optPrint.HeightMedium = 297
        optPrint.BerechneBlattschnitte(mIdSystemLage)
        optPrint.BerechneMassByAusmass()
        optPrint.AktUrsprungGrafikUser()
    End Sub

    ''' <summary>
    ''' Builds a closed polygon from one outer grid line plus points along the medium's edges and
    ''' fills it white, which blanks the map between the frame and the paper edge. The array is
    ''' sized from the line's point count plus extra corner slots that depend on the side.
    ''' </summary>
    Friend Sub DeleteKartenRand(ByVal graph As Graphics, ByVal pPoly As clsGitterlinie, _
                         ByVal opt As clsOptGrafik, ByVal pos As Integer)
        Const POS_TOP As Integer = 0
        Const POS_LEFT As Integer = 1
        Const POS_BOTTOM As Integer = 2
        Const POS_RIGHT As Integer = 3

        Dim kt As clsGitterlinienpunkt
        Dim arrPoints() As PointF
        Dim ye, xe As Single, i As Integer

        ' ymaxme is the far vertical edge of the medium and xmaxme the far horizontal edge, both
        ' in scaled units.
        Dim ymaxme As Double = opt.XUr + opt.HeightMedium
        Dim xmaxme As Double = opt.YUr + opt.WidthMedium
        ' After the loop below, i equals the point count, so the extra corner points are written
        ' starting right after the last line point.
        If pos = POS_LEFT Then
            i = pPoly.Count() + 3
        ElseIf pos = POS_TOP Then
            i = pPoly.Count() + 5
        Else
            i = pPoly.Count() + 4
        End If

        ReDim arrPoints(i)
        For i = 0 To pPoly.Count() - 1
            kt = pPoly(i)

            ye = kt.Y
            ye = ye * opt.MassY
            xe = -kt.X * opt.MassX
            arrPoints(i).Y = xe
            arrPoints(i).X = ye
        Next i
        ' Each branch runs from the line's last point out to medium edges and back to the first
        ' point, so the fill closes along the grid line.
        If pos = POS_LEFT Then
            arrPoints(i).X = arrPoints(i - 1).X

            arrPoints(i).Y = opt.XUr
            arrPoints(i + 1).X = arrPoints(0).X
            arrPoints(i + 1).Y = opt.XUr
            arrPoints(i + 2).X = arrPoints(0).X
            arrPoints(i + 2).Y = arrPoints(0).Y
        ElseIf pos = POS_TOP Then
            arrPoints(i).X = xmaxme
            arrPoints(i).Y = arrPoints(i - 1).Y
            arrPoints(i + 1).X = xmaxme
            arrPoints(i + 1).Y = ymaxme
            arrPoints(i + 2).X = opt.YUr
            arrPoints(i + 2).Y = ymaxme
            arrPoints(i + 3).X = opt.YUr
            arrPoints(i + 3).Y = arrPoints(0).Y
            arrPoints(i + 4).X = arrPoints(0).X
            arrPoints(i + 4).Y = arrPoints(0).Y
        ElseIf pos = POS_BOTTOM Then
            arrPoints(i).X = arrPoints(i - 1).X
            arrPoints(i).Y = opt.XUr

            arrPoints(i + 1).X = opt.YUr
            arrPoints(i + 1).Y = opt.XUr

            arrPoints(i + 2).X = opt.YUr
            arrPoints(i + 2).Y = arrPoints(0).Y

            arrPoints(i + 3).X = arrPoints(0).X
            arrPoints(i + 3).Y = arrPoints(0).Y
        Else
            arrPoints(i).X = arrPoints(i - 1).X
            arrPoints(i).Y = opt.XUr

            arrPoints(i + 1).X = xmaxme
            arrPoints(i + 1).Y = opt.XUr


            arrPoints(i + 2).X = xmaxme

            arrPoints(i + 2).Y = arrPoints(0).Y
            arrPoints(i + 3).X = arrPoints(0).X
            arrPoints(i + 3).Y = arrPoints(0).Y

        End If
        graph.FillPolygon(Brushes.White, arrPoints)

    End Sub


    ''' <summary>
    ''' Centres the view on the point, redraws fully, then paints a green marker onto the displayed
    ''' image only, so the next AktView or RestoreBitmap removes it.
    ''' </summary>
    Public Sub MarkerPunkt(ym As Double, xm As Double, opt As clsOptGrafik)
        Dim pPen As New Pen(Color.Green, 1)
        ChangeUrsprungByMiddle(ym, xm)

        AktAllView()
        Dim g As Graphics = Graphics.FromImage(Pic.Image)
        g.TranslateTransform(-mOptView.YUr, -mOptView.XUr)

        DrawSignatur2(g, ym, xm, Brushes.GreenYellow, pPen, mOptView)
        g.Dispose()
        Pic.Refresh()
    End Sub

    ''' <summary>
    ''' Places the world point at the picture centre. Example: PosY 5000, width 800, MassY 0.5: 5000
    ''' − 400/0.5 = 4200, times 0.5 gives YUr = 2100. Then 5000·0.5 − 2100 = 400, which is the
    ''' middle.
    ''' </summary>
    Public Sub ChangeUrsprungByMiddle(ByVal PosY As Double, PosX As Double)
        Dim aktUrsprung As Double = PosY - (Pic.Width / 2) / mOptView.MassY
        mOptView.YUr = aktUrsprung * mOptView.MassY

        aktUrsprung = PosX + (Pic.Height / 2) / mOptView.MassX
        mOptView.XUr = -aktUrsprung * mOptView.MassX
    End Sub
    ''' <summary>
    ''' Converts a world point to scaled units and delegates to DrawSignaturSingle, with the radius
    ''' taken from the options.
    ''' </summary>
    Public Sub DrawSignatur2(ByRef graph As Graphics, ByVal y1p As Single, ByVal x1p As Single, ByRef pBrush As Brush, ByRef pPen As Pen, ByRef opt As clsOptGrafik)
        Dim y1 As Single, x1 As Single

        y1 = y1p * opt.MassY
        x1 = -x1p * opt.MassX
        DrawSignaturSingle(graph, y1, x1, pBrush, pPen, opt)

    End Sub


    ''' <summary>
    ''' Rebuilds the area brushes from the colour list. Without a scale, the existing brushes are
    ''' kept. A missing colour list is created with up to ten fixed colours chosen by the scale
    ''' count and generated colours after that. A list that is too short is padded with generated
    ''' colours.
    ''' </summary>
    Public Sub IniFlaechenfarben2(ByVal rScala As clsScala, ByRef rColors As ArrayList)
        Dim col As Color, i, anz As Integer
        Dim colb As SolidBrush
        Dim ArrayCol1 As ArrayList, ArrayColInScala As ArrayList
        With mColBrushes
            If rScala Is Nothing Then
            Else
                .Clear()
                ' The parameter is ByRef, and the parameterless overload passes the Colors
                ' property, so VB writes the new list back through the property setter.
                If rColors Is Nothing Then
                    rColors = New ArrayList
                    col = Color.Red
                    rColors.Add(col)
                    If rScala.Count >= 2 Then
                        col = Color.Green
                        rColors.Add(col)
                        If rScala.Count >= 3 Then
                            col = Color.Blue
                            rColors.Add(col)

                            If rScala.Count >= 4 Then

                                col = Color.BlueViolet
                                rColors.Add(col)

                                If rScala.Count >= 5 Then
                                    col = Color.CadetBlue
                                    rColors.Add(col)


                                    If rScala.Count >= 6 Then
                                        col = Color.Brown
                                        rColors.Add(col)

                                        If rScala.Count >= 7 Then
                                            col = Color.Cyan
                                            rColors.Add(col)

                                            If rScala.Count >= 8 Then
                                                col = Color.LightCyan
                                                rColors.Add(col)

                                                If rScala.Count >= 9 Then
                                                    col = Color.LightBlue
                                                    rColors.Add(col)

                                                    If rScala.Count >= 10 Then
                                                        col = Color.LightCoral
                                                        rColors.Add(col)


                                                        If rScala.Count >= 11 Then
                                                            ArrayColInScala = CreateColors(rScala.Count - 10)
                                                            For i = 0 To ArrayColInScala.Count - 1
                                                                col = ArrayColInScala.Item(i)
                                                                rColors.Add(col)
                                                            Next i
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                ElseIf rColors.Count < rScala.Count Then
                    ' Only the missing count is generated. A list longer than the scale is kept as
                    ' it is, which gives more brushes than scale items.
                    anz = rScala.Count - rColors.Count
                    ArrayCol1 = CreateColors(anz)
                    For i = 0 To ArrayCol1.Count - 1
                        col = ArrayCol1.Item(i)
                        rColors.Add(col)
                    Next i
                End If

                ' Every brush gets the current alpha mTransparenzFlaeche; the colour's own alpha
                ' value is replaced.
                For i = 0 To rColors.Count - 1
                    col = Color.FromArgb(mTransparenzFlaeche, CType(rColors(i), Color))
                    colb = New SolidBrush(col)
                    .Add(colb)
                Next i
            End If
        End With
    End Sub

    Public Sub IniFlaechenfarben2()

        IniFlaechenfarben2(Scala, Colors)
    End Sub


    ''' <summary>
    ''' Spreads colours over an ih³ grid in RGB space, where ih is the cube root of the count
    ''' rounded up; the step is 256/(ih+1) and the first value is half a step. For 10 colours: ih =
    ''' 3, step 64, values 32/96/160. The tenth colour is (32,32,96). A count of 0 returns an empty
    ''' list.
    ''' </summary>
    Public Function CreateColors(ByVal anzColors As Integer) As ArrayList
        CreateColors = New ArrayList
        Dim ih As Integer, col As Color, ccdif As Integer
        Dim iR As Integer = 0, iG As Integer = 0, iB As Integer = 0
        Dim cnt As Integer = 0

        ih = CInt(Math.Ceiling(anzColors ^ (1 / 3)))
        ccdif = CInt(256 / (ih + 1))
        iB = CInt(ccdif / 2)
        For AntRot As Integer = 0 To ih - 1
            iG = CInt(ccdif / 2)
            For AntGrün As Integer = 0 To ih - 1
                iR = CInt(ccdif / 2)
                ' Although the loops carry colour names, the innermost loop changes red, the
                ' middle one green and the outer one blue.
                For AntBlau As Integer = 0 To ih - 1
                    cnt += 1
                    col = New Color
                    col = Color.FromArgb(iR, iG, iB)
                    CreateColors.Add(col)
                    iR = iR + ccdif
                    ' The GoTo leaves all three loops as soon as enough colours exist, so the grid
                    ' is not filled completely.
                    If cnt >= anzColors Then
                        GoTo Ausgang
                    End If
                Next AntBlau
                iG = iG + ccdif
            Next AntGrün
            iB = iB + ccdif
        Next AntRot
Ausgang:
    End Function

    ''' <summary>
    ''' Draws the four outer grid lines as the frame. Interior points on each edge get outward
    ''' ticks: bottom edge 6, top 0, left 9, right 3. The sheet numbers are then written along each
    ''' edge. The ticks are skipped when an edge has only its two corner points.
    ''' </summary>
    Public Sub DrawKartenrahmen(ByVal graph As Graphics, ByRef pPen As Pen, ByVal opt As clsOptGrafik)
        Dim i As Integer
        Dim linieg As clsGitterlinie
        Dim kreuzg As clsGitterlinienpunkt

        linieg = opt.Blattschnitte.SchnitteY(0)
        DrawTKLinie(graph, linieg, pPen, opt)
        linieg = opt.Blattschnitte.SchnitteY(opt.Blattschnitte.SchnitteY.Count - 1)
        DrawTKLinie(graph, linieg, pPen, opt)
        linieg = opt.Blattschnitte.SchnitteX(0)
        DrawTKLinie(graph, linieg, pPen, opt)
        linieg = opt.Blattschnitte.SchnitteX(opt.Blattschnitte.SchnitteX.Count - 1)
        DrawTKLinie(graph, linieg, pPen, opt)
        linieg = opt.Blattschnitte.SchnitteY(0)
        If linieg.Count > 2 Then

            For i = 1 To linieg.Count - 2
                kreuzg = linieg(i)
                DrawTKKreuzHalbe(graph, pPen, kreuzg.Y, kreuzg.X, 6, opt)
            Next
            linieg = opt.Blattschnitte.SchnitteY(opt.Blattschnitte.SchnitteY.Count - 1)
            For i = 1 To linieg.Count - 2
                kreuzg = linieg(i)

                DrawTKKreuzHalbe(graph, pPen, kreuzg.Y, kreuzg.X, 0, opt)
            Next
        End If

        linieg = opt.Blattschnitte.SchnitteX(0)

        If linieg.Count > 2 Then

            For i = 1 To linieg.Count - 2
                kreuzg = linieg(i)

                DrawTKKreuzHalbe(graph, pPen, kreuzg.Y, kreuzg.X, 9, opt)
            Next
            linieg = opt.Blattschnitte.SchnitteX(opt.Blattschnitte.SchnitteX.Count - 1)
            For i = 1 To linieg.Count - 2
                kreuzg = linieg(i)

                DrawTKKreuzHalbe(graph, pPen, kreuzg.Y, kreuzg.X, 3, opt)
            Next
        End If
        linieg = opt.Blattschnitte.SchnitteY(0)
        ZeichneTKNrRand(graph, linieg, pPen, 6, opt)

        linieg = opt.Blattschnitte.SchnitteY(opt.Blattschnitte.SchnitteY.Count - 1)
        ZeichneTKNrRand(graph, linieg, pPen, 0, opt)

        linieg = opt.Blattschnitte.SchnitteX(0)
        ZeichneTKNrRand(graph, linieg, pPen, 9, opt)

        linieg = opt.Blattschnitte.SchnitteX(opt.Blattschnitte.SchnitteX.Count - 1)
        ZeichneTKNrRand(graph, linieg, pPen, 3, opt)


    End Sub

    ''' <summary>
    ''' Writes one label at the middle of each frame segment. Top and bottom labels use the sheet
    ''' number from its third character on, left and right labels its first two characters: "3527"
    ''' gives "27" and "35". The position is shifted outward per direction.
    ''' </summary>
    Public Sub ZeichneTKNrRand(ByVal graph As Graphics, ByVal pPoly As clsGitterlinie, ByRef pPen As Pen, ByVal Richt As Integer, ByVal opt As clsOptGrafik)
        Dim DrawTKNr As New StringFormat
        Dim DrawFontTKNr As New Font("Arial", 8)
        Dim ay, ax, ey, ex, ha, he As Single
        Dim kt1, kt2 As clsGitterlinienpunkt
        Dim i As Integer
        Dim TKNr As String = ""
        Dim dxy As Integer = 4
        Dim ypos As Integer = dxy
        kt1 = pPoly(0)
        For i = 1 To pPoly.Count() - 1
            kt2 = pPoly(i)

            ay = kt1.Y * opt.MassY

            ax = -kt1.X * opt.MassX
            ey = kt2.Y * opt.MassY

            ex = -kt2.X * opt.MassX

            ha = (ay + ey) / 2
            he = (ax + ex) / 2
            Select Case Richt
                Case 0
                    he = he - ypos
                    TKNr = Mid(kt1.TK25Nr, 3)
                Case 3

                    ha = ha + 1
                    TKNr = Mid(kt1.TK25Nr, 1, 2)
                Case 6

                    he = he + 1
                    TKNr = Mid(kt1.TK25Nr, 3)
                Case 9

                    ha = ha - ypos
                    TKNr = Mid(kt1.TK25Nr, 1, 2)
            End Select

            graph.DrawString(TKNr, DrawFontTKNr, Brushes.Black, ha, he, DrawTKNr)
            kt1 = kt2
        Next i

    End Sub

    ''' <summary>
    ''' The print options are prepared from the view before the dialog so that it shows current
    ''' values; the sheet grid is recomputed only when the dialog returns OK.
    ''' </summary>
    Public Sub PrintEditOptions()
        mOptPrint.PrepareForPrint(mOptView)
        Dim frmEditOption As frmEditPrntOptions = CreateFormPrintOptions()
        frmEditOption.Opt = mOptPrint
        frmEditOption.OptView = mOptView

        If frmEditOption.ShowDialog = Windows.Forms.DialogResult.OK Then
            mOptPrint.BerechneBlattschnitte(mIdSystemLage)
        End If
        frmEditOption.Dispose()
    End Sub

    ''' <summary>
    ''' The combo box index matches the layer list shifted by one, because entry 0 is "Automatisch".
    ''' A scale number of 25 is shown as "25.000".
    ''' </summary>
    Public Sub KartenMassToCb()
        Dim i As Long
        Dim wmsLayer As clsWMSLayer
        cbMasskarte.Items.Clear()
        cbMasskarte.Items.Add("Automatisch")
        If Not mWMSLayers Is Nothing Then
            For i = 0 To mWMSLayers.Count - 1
                wmsLayer = mWMSLayers.GetByIndex(i)
                cbMasskarte.Items.Add(wmsLayer.MassZahl.ToString & ".000")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Index i selects layer i−1. Index 0, or −1 with nothing selected, means automatic (−1). A
    ''' full refresh follows, which fetches the map at the new scale.
    ''' </summary>
    Private Sub CbMasskarte_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMasskarte.SelectedIndexChanged
        Dim i As Long = cbMasskarte.SelectedIndex
        Dim wmsLayer As clsWMSLayer
        If i > 0 Then

            wmsLayer = mWMSLayers.GetByIndex(i - 1)
            mMassWert = wmsLayer.MassZahl
        Else
            mMassWert = -1
        End If
        ShowInfoAktKarte(mMassWert, False)
        AktAllView()
    End Sub

    ''' <summary>
    ''' Red marks a view whose map no longer matches the window, for example after panning; green
    ''' marks a map that is up to date.
    ''' </summary>
    Private Sub SetChangeStatus(ByVal IsChanged As Boolean)
        If IsChanged Then
            statStatus.BackColor = Color.Red
        Else
            statStatus.BackColor = Color.GreenYellow
        End If
    End Sub

    ''' <summary>
    ''' Shows the scale number the map object reports, in thousands: 25 becomes "1: 25000"; nothing
    ''' is shown for zero or negative values.
    ''' </summary>
    Public Sub ShowKarteninfo(bVisible As Boolean)
        txtKarte.Text = ""
        If bVisible Then
            If mMap.MassWert > 0 Then
                txtKarte.Text = "1: " & Format2(mMap.MassWert * 1000, "######0")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dims the cached map image and redraws it without a new fetch. Exceptions are swallowed, and
    ''' without a map only the stored value changes.
    ''' </summary>
    Public Sub ChangeDimming()

        Try
            mOptView.DimmWert = trackDimm.Value
            If Not (mMap.ImgKarte Is Nothing) Then
                mMap.Dimmwert = mOptView.DimmWert
                mMap.DimmImgKarte2()
                AktView()
            End If
        Catch
        End Try
    End Sub

    Private Sub TrackDimm_KeyUp(sender As Object, e As KeyEventArgs) Handles trackDimm.KeyUp
        ChangeDimming()
    End Sub

    Private Sub TrackDimm_MouseUp(sender As Object, e As MouseEventArgs) Handles trackDimm.MouseUp
        ChangeDimming()
    End Sub

    ''' <summary>
    ''' The scale bar box gets a new bitmap on every view refresh; the vertical bar is added only
    ''' when ShowMassV is on.
    ''' </summary>
    Private Sub AktViewMass()
        Dim g As Graphics

        If Not (mBmMass Is Nothing) Then
            mBmMass.Dispose()
            mBmMass = Nothing
        End If
        mBmMass = New Bitmap(PicMass.Width, PicMass.Height)


        g = Graphics.FromImage(mBmMass)
        g.Clear(PicColors.BackColor)
        DrawVergleichsmasstabH(g, mOptView)
        If mShowMassV Then
            DrawVergleichsmasstabV(g, mOptView)
        End If
        g.Dispose()
        PicMass.Image = mBmMass

    End Sub

    ''' <summary>
    ''' Horizontal scale bar with two black halves in a stair-step and an outline. Its length is 95
    ''' pixels divided by MassY, cut down to its leading digit. Example: MassY 0.05 gives 1900, then
    ''' "1000"; each half is 500 m, which is 25 pixels, and the label reads "1km".
    ''' </summary>
    Public Overridable Sub DrawVergleichsmasstabH(ByRef graph As Graphics, ByRef opt As clsOptGrafik)
        Dim ymass As Single = 5
        Dim redmass As Double
        Dim StartY, StartX As Single
        Dim redM As Double
        Dim redmassString As String
        Dim lR As Integer
        Dim bFarbe As Boolean
        Dim AusgabeString As String
        Dim Rect As RectangleF
        Dim drawPenMass As New Pen(Color.Black, opt.Linienstaerke)
        Dim DrawFontMasss As New Font("Arial", 8)
        Dim DrawTKNrRotate As New StringFormat(StringFormatFlags.DirectionRightToLeft)
        Dim DrawTKNr As New StringFormat

        ymass = 5
        ' The CMZOLL factors cancel, so StartX = 1 + 10 = 11; StartY is 120 − 10 − 6 = 104.
        StartX = CMZOLL * 2 / CMZOLL + ymass * 2
        StartY = 120 - ymass * 2 - 4 - 2
        redM = (105 - (ymass * 2)) / (opt.MassY)
        redM = Math.Round(redM)
        redmassString = redM.ToString
        lR = redmassString.Length
        ' Keeping only the leading digit and padding with zeros rounds the length down to a round
        ' value such as 1000 or 300.
        If lR > 1 Then
            redmassString = redmassString.Substring(0, 1) & New String("0"c, lR - 1)
        End If
        redmass = CDbl(redmassString)
        redmass = redmass / 2
        Rect.X = StartX
        Rect.Y = StartY
        Rect.Height = ymass
        Rect.Width = redmass * opt.MassY
        bFarbe = True
        graph.FillRectangle(Brushes.Black, Rect)
        Rect.X = StartX + redmass * opt.MassY
        Rect.Y = StartY + ymass
        Rect.Height = ymass
        Rect.Width = redmass * opt.MassY
        graph.FillRectangle(Brushes.Black, Rect)
        Rect.X = StartX
        Rect.Y = StartY
        Rect.Height = 2 * ymass
        Rect.Width = 2 * redmass * opt.MassY
        graph.DrawRectangle(drawPenMass, Rect.X, Rect.Y, Rect.Width, Rect.Height)

        ' Values of four or more digits are shown in km by dropping the last three digits; this
        ' assumes the rounded value ends in zeros.
        If redmassString.Length > 3 Then
            AusgabeString = " " & redmassString.Substring(0, redmassString.Length - 3) & "km"
        Else
            AusgabeString = " " & redmassString & "m"
        End If
        ' The right-to-left format ends the text at the bar's right end.
        graph.DrawString(AusgabeString, DrawFontMasss, Brushes.Black, StartX + 2 * redmass * opt.MassY, StartY - 12, DrawTKNrRotate)


    End Sub


    ''' <summary>
    ''' Vertical bar for vectors, scaled by mMassViewVektor. With the factor 1: (116 − 10)/1 = 106,
    ''' giving "100". The bar starts at 120 − 10 − 100 − 6 = 4, the halves are 50 each, and the
    ''' label reads " 100mm".
    ''' </summary>
    Public Overridable Sub DrawVergleichsmasstabV(ByRef graph As Graphics, ByRef opt As clsOptGrafik)
        Dim xmass As Single = 2
        Dim redmass As Double
        Dim StartY, StartX As Single
        Dim redM As Double
        Dim redmassString As String
        Dim lR As Integer
        Dim bFarbe As Boolean
        Dim AusgabeString As String
        Dim Rect As RectangleF
        Dim drawPenMass As New Pen(Color.Black, opt.Linienstaerke)
        Dim DrawFontMasss As New Font("Arial", 8)
        Dim DrawTKNrRotate As New StringFormat
        StartX = xmass
        redmass = 5
        redM = (116 - (redmass * 2)) / (mMassViewVektor)
        redM = Math.Round(redM)
        redmassString = redM.ToString
        lR = redmassString.Length
        If lR > 1 Then
            redmassString = redmassString.Substring(0, 1) & New String("0"c, lR - 1)
        End If
        xmass = CSng(redmassString)

        StartY = 120 - (redmass * 2) - (xmass * mMassViewVektor) - 4 - 2
        xmass = xmass / 2

        Rect.X = StartX
        Rect.Y = StartY
        Rect.Height = xmass * mMassViewVektor
        Rect.Width = redmass
        bFarbe = True
        graph.FillRectangle(Brushes.Black, Rect)
        Rect.X = StartX + redmass
        Rect.Y = StartY + xmass * mMassViewVektor
        Rect.Height = xmass * mMassViewVektor
        Rect.Width = redmass
        graph.FillRectangle(Brushes.Black, Rect)
        Rect.X = StartX
        Rect.Y = StartY
        Rect.Height = 2 * xmass * mMassViewVektor
        Rect.Width = 2 * redmass

        graph.DrawRectangle(drawPenMass, Rect.X, Rect.Y, Rect.Width, Rect.Height)


        AusgabeString = " " & redmassString & "mm"
        graph.DrawString(AusgabeString, DrawFontMasss, Brushes.Black, StartX + 2 * redmass, StartY, DrawTKNrRotate)


    End Sub

    ''' <summary>
    ''' Scale bar for print. The length is 60 units divided by MassY, rounded up and cut to its
    ''' leading digit. With WithHeight, the bar moves right by the difference so its right end stays
    ''' where the unrounded bar would end. Example: MassY 0.025 gives 2400, then 2000, with a shift
    ''' of 10.
    ''' </summary>
    Public Sub DrawHMassPrint(ByRef graph As Graphics, ByRef opt As clsOptGrafik, ByVal y As Single, ByVal x As Single, ByVal WithHeight As Boolean)
        Dim ymass As Single
        Dim redm As Double
        Dim lR As Integer
        Dim bFarbe As Boolean
        Dim AusgabeString As String
        Dim redmassString As String
        Dim Rect As RectangleF
        Dim DrawTKNrRotate As New StringFormat
        Dim DrawFontMasss As New Font("Arial", 10)
        Dim drawPenMass As New Pen(Color.Black, opt.Linienstaerke)

        ymass = 1.5
        redm = 60 / opt.MassY

        redm = Math.Ceiling(redm)
        redmassString = redm.ToString
        lR = redmassString.Length
        If lR > 1 Then
            redmassString = redmassString.Substring(0, 1) & New String("0"c, lR - 1)
        End If
        ymass = redmassString
        ' The string is converted to Single by assigning it to ymass, so it must be numeric.
        If (WithHeight) Then
            y = y + (redm * opt.MassY) - ymass * opt.MassY
        End If
        ymass = ymass / 2


        Rect.X = y
        Rect.Y = x
        Rect.Height = 1.5
        Rect.Width = ymass * opt.MassY
        bFarbe = True
        graph.FillRectangle(Brushes.Black, Rect)
        Rect.X = y + ymass * opt.MassY
        Rect.Y = x + 1.5
        Rect.Height = 1.5
        Rect.Width = ymass * opt.MassY
        graph.FillRectangle(Brushes.Black, Rect)
        Rect.X = y
        Rect.Y = x
        Rect.Height = 2 * 1.5
        Rect.Width = 2 * ymass * opt.MassY
        graph.DrawRectangle(drawPenMass, Rect.X, Rect.Y, Rect.Width, Rect.Height)
        If redmassString.Length > 3 Then
            AusgabeString = " " & redmassString.Substring(0, redmassString.Length - 3) & "km"
        Else
            AusgabeString = " " & redmassString & "m"
        End If
        graph.DrawString(AusgabeString, DrawFontMasss, Brushes.Black, y + 2 * ymass * opt.MassY, x, DrawTKNrRotate)

    End Sub
    Private Sub MenZoomIn_Click(sender As Object, e As EventArgs) Handles menZoomIn.Click
        ZoomIn()
    End Sub

    Private Sub MenZoomOut_Click(sender As Object, e As EventArgs) Handles menZoomOut.Click
        ZoomOut()
    End Sub

    ''' <summary>
    ''' Fits the view to the picture size using the options' stored extent, then fetches the map
    ''' again.
    ''' </summary>
    Private Sub MenEinpassen_Click(sender As Object, e As EventArgs) Handles menEinpassen.Click
        mOptView.GrafikEinpassen(Pic.Width, Pic.Height)
        AktAllView()
    End Sub

    Private Sub MenPrintPrev_Click(sender As Object, e As EventArgs) Handles menPrintPrev.Click
        Druckvorschau()
    End Sub

    Private Sub MenPrint_Click(sender As Object, e As EventArgs) Handles menPrint.Click
        GrafikDrucken()
    End Sub

    Private Sub MenEditDruckOptions_Click(sender As Object, e As EventArgs) Handles menEditDruckOptions.Click
        PrintEditOptions()
    End Sub

    ''' <summary>
    ''' Runs the print dialog, then the preview; the document is printed only when the preview
    ''' dialog also returns OK.
    ''' </summary>
    Public Sub Druckvorschau()
        PrintPrevDia.Document = PrintDoc
        PrintDia.Document = PrintDoc
        If PrintDia.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If PrintPrevDia.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                PrintDoc.Print()
            End If
        End If

    End Sub

    Public Sub GrafikDrucken()
        PrintDia.Document = Me.PrintDoc
        If PrintDia.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            PrintDoc.Print()
        End If
    End Sub

    Private Sub MenZoomAusschnitt_Click(sender As Object, e As EventArgs) Handles menZoomAusschnitt.Click
        StartAusschnitt()
    End Sub

    ''' <summary>
    ''' The two point-number layers exclude each other: switching one on clears the other and its
    ''' menu check. Switching one off leaves the other as it was.
    ''' </summary>
    Private Sub ChangeViewPKZ(ByVal viewPKZ As Integer)
        Dim bSet As Boolean = ChangeView2(viewPKZ)
        If viewPKZ = VIEW_PKZ Then
            menViewPKZ.Checked = bSet
            If (bSet) Then
                SetView(VIEW_PKZOHNETK, False)
                menViewPKZohneTK.Checked = False
            End If
        Else
            menViewPKZohneTK.Checked = bSet
            If (bSet) Then
                SetView(VIEW_PKZ, False)
                menViewPKZ.Checked = False
            End If
        End If
        AktView()
    End Sub

    Private Sub MenViewTK25Blattschnitte_Click(sender As Object, e As EventArgs) Handles menViewTK25Blattschnitte.Click
        menViewTK25Blattschnitte.Checked = ChangeView(VIEW_TKBLATTSCHNITTE)

    End Sub
    Private Sub MenViewPKZ_Click(sender As Object, e As EventArgs) Handles menViewPKZ.Click
        ChangeViewPKZ(VIEW_PKZ)
    End Sub

    Private Sub MenViewPKZohneTK_Click(sender As Object, e As EventArgs) Handles menViewPKZohneTK.Click
        ChangeViewPKZ(VIEW_PKZOHNETK)
    End Sub

    Private Sub MenViewKarte_Click(sender As Object, e As EventArgs) Handles menViewKarte.Click
        menViewKarte.Checked = ChangeView(VIEW_KARTE)

    End Sub

    Private Sub MenViewPunktinfo_Click(sender As Object, e As EventArgs) Handles menViewPunktinfo.Click
        ShowPunktinfo()
    End Sub

    Public Overridable Sub ShowPunktinfo()

    End Sub


    ''' <summary>
    ''' Asks for a point number starting from the last one searched, then calls the overridable
    ''' MarkerPunktByPKZ; the base version of that method does nothing.
    ''' </summary>
    Public Sub SearchPKZ()
        Dim frmEditPKZ As New frmEditPKZ With {.PKZ = mAktPKZ}
        If frmEditPKZ.ShowDialog() = Windows.Forms.DialogResult.OK Then
            mAktPKZ = frmEditPKZ.PKZ
            MarkerPunktByPKZ(mAktPKZ, mOptView)
        End If
        frmEditPKZ.Dispose()
    End Sub

    Public Overridable Sub MarkerPunktByPKZ(ByVal PKZ As String)
        MarkerPunktByPKZ(PKZ, mOptView)
    End Sub
    Public Overridable Sub MarkerPunktByPKZ(ByVal PKZ As String, ByVal rOpt As clsOptGrafik)

    End Sub

    Private Sub MenSearchPunkt_Click(sender As Object, e As EventArgs) Handles menSearchPunkt.Click
        SearchPKZ()
    End Sub

    ''' <summary>
    ''' Centres the view on a world point and redraws fully, including a new map request.
    ''' </summary>
    Public Sub MoveToPosition(ym As Double, xm As Double)
        Dim g As Graphics
        ChangeUrsprungByMiddle(ym, xm)
        AktAllView()
        g = Graphics.FromImage(Pic.Image)
        g.TranslateTransform(-mOptView.YUr, -mOptView.XUr)
        g.Dispose()
        Pic.Refresh()
    End Sub

    Private Sub MenViewPunkte_Click(sender As Object, e As EventArgs) Handles menViewPunkte.Click
        menViewPunkte.Checked = ChangeView(VIEW_SIGNATUR)
    End Sub

    Private Sub MenViewGitterkreuze_Click(sender As Object, e As EventArgs) Handles menViewGitterkreuze.Click
        menViewGitterkreuze.Checked = ChangeView(VIEW_GITTERKREUZE)
    End Sub

    ''' <summary>
    ''' Stacks one coloured box per scale item upward from a fixed top offset, with item 0 at the
    ''' bottom. The boxes are 15 units high. Each label is shifted by half a box minus one from the
    ''' box edges, and the last item's end value is written above the top box. ColBrushes must hold
    ''' at least as many brushes as the scale has items.
    ''' </summary>
    Public Sub DrawFarblegende(ByVal pScalen As clsScala, ByVal graph As Graphics, ByVal Textausgabeformat As String)
        Dim ycm As Single, xcm As Single, Rect As RectangleF
        Dim xp, yp As Single
        Dim AusgabeString As String
        Dim Pos As Integer
        Dim DrawTKNr As New StringFormat
        Dim DrawFontTKNr As New Font("Arial", 8)


        If Not pScalen Is Nothing Then
            If pScalen.Count > 0 Then
                xcm = 10
                ycm = 15
                xp = 10
                yp = 4
                AusgabeString = "Farbzuordnung"

                graph.DrawString(AusgabeString, DrawFontTKNr, Brushes.Black, xp - 6, yp, DrawTKNr)
                yp = 15
                ' The start is one box below the bottom box, because each pass moves up before
                ' drawing. For 3 items the start is 75, and the boxes are drawn at 60, 45 and 30.
                yp = yp + (pScalen.Count + 1) * ycm

                For Pos = 0 To pScalen.Count - 1
                    Rect.X = xp
                    yp = yp - ycm
                    Rect.Y = yp
                    Rect.Height = ycm
                    Rect.Width = xcm
                    graph.FillRectangle(ColBrushes(Pos), Rect)

                Next
                yp = 15
                yp = yp + (pScalen.Count + 2) * ycm - ycm / 2 - 1
                For Pos = 0 To pScalen.Count - 1
                    yp = yp - ycm
                    AusgabeString = Format2(CType(pScalen(Pos), ClsScalaItem).Startwert, Textausgabeformat)
                    graph.DrawString(AusgabeString, DrawFontTKNr, Brushes.Black, xp + xcm, yp, DrawTKNr)
                Next
                yp = yp - ycm
                AusgabeString = Format2(CType(pScalen(pScalen.Count - 1), ClsScalaItem).Endwert, Textausgabeformat)
                graph.DrawString(AusgabeString, DrawFontTKNr, Brushes.Black, xp + xcm, yp, DrawTKNr)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Print version of the legend. Box sizes follow RadiusSymbol (3× wide, 10× high), values
    ''' always use three decimals, and the layout starts at the given position.
    ''' </summary>
    Public Sub DrawFarblegendeToPrint(ByRef pScalen As clsScala, ByRef graph As Graphics, ByVal y As Single, ByVal x As Single, ByRef opt As clsOptGrafik)
        Dim xcm As Single, ycm As Single, Rect As RectangleF
        Dim ypa, yp, xp As Single
        Dim AusgabeString As String
        Dim Pos As Integer
        Dim DrawTKNr As New StringFormat
        Dim DrawFontTKNr As New Font("Arial", 8)

        If pScalen.Count > 0 Then
            ycm = opt.RadiusSymbol * 3
            xcm = opt.RadiusSymbol * 10
            xp = y
            yp = x
            AusgabeString = "Farbzuordnung"

            graph.DrawString(AusgabeString, DrawFontTKNr, Brushes.Black, xp - 6, yp, DrawTKNr)
            yp = x + opt.RadiusSymbol
            yp = yp + (pScalen.Count + 1) * xcm

            For Pos = 0 To pScalen.Count - 1
                ypa = xp
                yp = yp - xcm
                Rect.X = ypa
                Rect.Y = yp
                Rect.Height = xcm
                Rect.Width = ycm
                graph.FillRectangle(ColBrushes(Pos), Rect)

            Next
            yp = x + opt.RadiusSymbol
            yp = yp + (pScalen.Count + 2) * xcm - (xcm / 4)
            For Pos = 0 To pScalen.Count - 1
                yp = yp - xcm
                AusgabeString = Format2(CType(pScalen(Pos), ClsScalaItem).Startwert, "####0.000")
                graph.DrawString(AusgabeString, DrawFontTKNr, Brushes.Black, xp + ycm, yp, DrawTKNr)
            Next
            yp = yp - xcm
            AusgabeString = Format2(CType(pScalen(pScalen.Count - 1), ClsScalaItem).Endwert, "####0.000")
            graph.DrawString(AusgabeString, DrawFontTKNr, Brushes.Black, xp + ycm, yp, DrawTKNr)


        End If

    End Sub
    Private Sub MenAktKarte_Click(sender As Object, e As EventArgs) Handles menAktKarte.Click
        AktKarte()
    End Sub
    Private Sub AktKarte()

        AktAllView()

    End Sub

    ''' <summary>
    ''' Resets the temporary view flags and runs the full data refresh: fitting, sheet grid, map
    ''' fetch and redraw.
    ''' </summary>
    Private Sub MenAktGrafikBase_Click(sender As Object, e As EventArgs) Handles menAktGrafikBase.Click

        mViewsTemp = 0
        AktViewByData()
    End Sub

    ''' <summary>
    ''' Redrawing from mBm removes markers that were painted only onto the displayed image.
    ''' </summary>
    Private Sub MenDeleteMarker_Click(sender As Object, e As EventArgs) Handles menDeleteMarker.Click
        mViewsTemp = 0
        AktView()
    End Sub

    Private Sub MenCopyGrafik_Click(sender As Object, e As EventArgs) Handles menCopyGrafik.Click
        Clipboard.SetDataObject(Pic.Image)
    End Sub

    Private Sub MenSaveGrafik_Click(sender As Object, e As EventArgs) Handles menSaveGrafik.Click
        GrafikSpeichern()
    End Sub

    ''' <summary>
    ''' The file is always written as JPEG, whatever name or filter the user picks.
    ''' </summary>
    Private Sub GrafikSpeichern()

        FileDiaSave.FileName = "Grafik.jpg"
        FileDiaSave.Filter = "Bilddateien (*.jpg)|*.jpg|All files (*.*)|*.*"
        If Not (FileDiaSave.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
            If FileDiaSave.FileName <> "" Then
                Pic.Image.Save(FileDiaSave.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resize fires repeatedly while dragging, so only the cheap layout and redraw run here; the
    ''' map is fetched on ResizeEnd.
    ''' </summary>
    Private Sub FrmViewVermGrafik_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MakeAfterResize()
    End Sub

    Private Sub FrmViewVermGrafik_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        AktAllView()
    End Sub

    ''' <summary>
    ''' Setting the combo box index fires its change handler, which sets the automatic scale and
    ''' runs a full refresh with map request.
    ''' </summary>
    Private Sub FrmViewVermGrafik_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        IniFrm()
        AktContextMenu()

        cbMasskarte.SelectedIndex = 0
        trackDimm.Value = mOptView.DimmWert
    End Sub

    ''' <summary>
    ''' The legend flag also decides the picture box's left offset, so the layout is recomputed
    ''' after the panel is shown or hidden.
    ''' </summary>
    Private Sub MenViewLegende_Click(sender As Object, e As EventArgs) Handles menViewLegende.Click
        menViewLegende.Checked = ChangeView(VIEW_LEGENDE)
        panTools.Visible = menViewLegende.Checked
        MakeAfterResize()
    End Sub

End Class
