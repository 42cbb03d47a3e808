' Turns a grid of terrain points into flat colored quadrilaterals, one per grid cell, colors each
' by the height band its mean height falls in, and draws them with a color legend. Assigning DreiD
' builds the polygons in m2DPolys. IniFrm computes the height scale if none exists, then attaches
' brushes and resets the controls. UpdateAll recomputes the terrain data and rebuilds the polygons
' and brushes before redrawing. The view buttons and the rotation timer change the viewing angles
' in DELTAW steps, and the update button turns red until the next update.
Imports PelroRix
Imports PelroRix.modFB712EngTools

Public Class frmView3D

#Region "Methods"

    Dim m3D As clsGelaendepunkte
    Public Property FormatWert() As String
        Get
            FormatWert = mFormatWert
        End Get
        Set(ByVal Value As String)
            mFormatWert = Value
        End Set
    End Property

    Public Property PrjName() As String
        Get
            PrjName = mPrjName
        End Get
        Set(ByVal Value As String)
            mPrjName = Value
        End Set
    End Property

    Public Property DreiD() As clsGelaendepunkte
        Get
            DreiD = m3D
        End Get
        Set(ByVal Value As clsGelaendepunkte)
            ' Assigning the data rebuilds the polygons at once, so a later IniFrm or AktView finds
            ' them ready.
            m3D = Value
            Me.Berechne2D()
            MyBase.WithData = True
        End Set
    End Property

    'Berechnung der 2D-Arrays 
    Private Sub Berechne2D()

        Dim Eck1(4), Eck2(4), UmrissPunkte(0 To 3) As Point
        Dim minX As Integer
        Dim maxX As Integer
        Dim TYPOfGV2 As Integer
        Dim i, Ausblenden As Integer

        Ausblenden = 0

        ' With an empty grid the method returns before Clear, so the previous polygons stay in
        ' place.
        If m3D.Anzahl <= 0 Then Exit Sub
        m2DPolys.Clear()

        Dim YXKoordinate1 As clsYXKoordinate
        Dim YXKoordinate2 As clsYXKoordinate
        Dim YXKoordinate3 As clsYXKoordinate
        Dim YXKoordinate4 As clsYXKoordinate

        YXKoordinate1 = m3D.Umriss.Item(0)
        YXKoordinate2 = m3D.Umriss.Item(1)
        YXKoordinate3 = m3D.Umriss.Item(2)
        YXKoordinate4 = m3D.Umriss.Item(3)
        minX = m3D.Reihen - 1
        maxX = m3D.Reihen * (m3D.Spalten - 1)
        TYPOfGV2 = m3D.Reihen * m3D.Spalten - 1
        Dim eckPunkt1 As clsGelaendepunkt
        Dim eckPunkt2 As clsGelaendepunkt
        Dim eckPunkt3 As clsGelaendepunkt
        Dim eckPunkt4 As clsGelaendepunkt
        eckPunkt1 = m3D.Item(0)
        eckPunkt2 = m3D.Item(minX)
        eckPunkt3 = m3D.Item(TYPOfGV2)
        eckPunkt4 = m3D.Item(maxX)


        Dim new2DPolygon As cls2DPoly
        Dim clsGelp1, clsGelp2, clsGelp3, clsGelp4 As clsGelaendepunkt
        Dim maxY As Integer

        maxY = 0
        ' Cell i uses points i, i+1, i+Reihen+1 and i+Reihen, so i+Reihen+1 must stay below
        ' Anzahl; hence the upper bound Anzahl - Reihen - 2.
        For i = 0 To m3D.Anzahl - m3D.Reihen - 1 - 1
            Ausblenden = 0
            clsGelp1 = m3D.Item(i)
            clsGelp2 = m3D.Item(i + 1)
            clsGelp3 = m3D.Item(m3D.Reihen + 1 + i)
            clsGelp4 = m3D.Item(m3D.Reihen + i)
            new2DPolygon = New cls2DPoly
            ' Dx is stored as the polygon's Y and Dy as its X; ZeichneGrafik and the click lookup
            ' rely on this swapped order.
            new2DPolygon.poly(0).Y = CInt(clsGelp1.Dx)
            new2DPolygon.poly(0).X = CInt(clsGelp1.Dy)
            new2DPolygon.poly(1).Y = CInt(clsGelp2.Dx)
            new2DPolygon.poly(1).X = CInt(clsGelp2.Dy)
            new2DPolygon.poly(2).Y = CInt(clsGelp3.Dx)
            new2DPolygon.poly(2).X = CInt(clsGelp3.Dy)
            new2DPolygon.poly(3).Y = CInt(clsGelp4.Dx)
            new2DPolygon.poly(3).X = CInt(clsGelp4.Dy)

            ' The fifth point repeats the first so the outline is closed.
            new2DPolygon.poly(4).Y = CInt(clsGelp1.Dx)
            new2DPolygon.poly(4).X = CInt(clsGelp1.Dy)

            ' The cell's value is the mean of its four corner heights, and this value picks its
            ' color band.
            new2DPolygon.wert = (clsGelp1.Dz + clsGelp2.Dz + clsGelp3.Dz + clsGelp4.Dz) / 4

            'Ausblenden
            If clsGelp1.Dz = 0 Then Ausblenden += 1

            If clsGelp2.Dz = 0 Then Ausblenden += 1

            If clsGelp3.Dz = 0 Then Ausblenden += 1

            If clsGelp4.Dz = 0 Then Ausblenden += 1

            ' A cell is dropped only when all four corners have height zero; a cell with one
            ' nonzero corner is still drawn.
            If Ausblenden < 4 Then
                m2DPolys.Add(new2DPolygon)
            End If
            ' After Reihen - 1 cells the extra increment skips one start index so no cell joins
            ' the last point of one run to the first of the next. For example, with Reihen = 3,
            ' cells start at 0 and 1, then i jumps from 1 to 2 and Next makes it 3.
            maxY += 1
            If maxY = (m3D.Reihen - 1) Then
                i += 1
                maxY = 0
            End If
        Next

        m2DPolys.BerechneMaxWerte()
    End Sub

    'Scala berechnen
    Private Sub BerechneScala()
        Dim Diff, z As Double

        Scala = New clsScala

        ' The height range is scaled by FaktorZ, and its magnitude picks the band width. For
        ' example, MinWert 0, MaxWert 250 and FaktorZ 10 give z = 25 and a width of 10. MinW2
        ' becomes 0 and MaxW2 becomes 30.
        Diff = m2DPolys.MaxWert - m2DPolys.MinWert
        z = Diff / m3D.FaktorZ
        If Math.Abs(z) < 1 Then
            mDiffWertColors = 0.1
        ElseIf Math.Abs(z) < 10 Then
            mDiffWertColors = 1
        ElseIf Math.Abs(z) < 100 Then
            mDiffWertColors = 10
        ElseIf Math.Abs(z) < 1000 Then
            mDiffWertColors = 100
        Else
            ' Above 1000 the width is chosen so that the range spreads across the available
            ' brushes.
            mDiffWertColors = z / ColBrushes.Count
        End If

        Dim MinW2, MaxW2 As Double
        MinW2 = Math.Floor((m2DPolys.MinWert / m3D.FaktorZ) / mDiffWertColors) * mDiffWertColors
        MaxW2 = Math.Ceiling((m2DPolys.MaxWert / m3D.FaktorZ) / mDiffWertColors) * mDiffWertColors
        ' IniByValue returns the number of bands, and mAnzShowColors keeps that count.
        mAnzShowColors = Scala.IniByValue(MinW2, MaxW2, mDiffWertColors)

    End Sub

    'konstante Anzahl von Brushes an Scala übergeben
    Private Sub AttachBrushesToPoly()
        Dim clsPoly As cls2DPoly
        Dim clsScalaItem As ClsScalaItem
        Dim i, j As Integer
        Dim Brush1 As Brush
        ' Each polygon gets the brush whose index matches the first scale band containing its
        ' scaled value. Scale items and brushes are therefore indexed in parallel, and a value in
        ' no band keeps brush 0.
        For i = 0 To m2DPolys.Count - 1
            clsPoly = m2DPolys.Item(i)
            clsScalaItem = Scala.Item(0)
            Brush1 = ColBrushes.Item(0)
            For j = 0 To Scala.Count - 1
                clsScalaItem = Scala.Item(j)
                If clsPoly.wert / m3D.FaktorZ >= clsScalaItem.Startwert And clsPoly.wert / m3D.FaktorZ <= clsScalaItem.Endwert Then
                    Brush1 = Me.ColBrushes.Item(j)
                    Exit For
                End If
            Next
            clsPoly.Farbe = Brush1

        Next i

    End Sub

    ''' <summary>
    ''' The bounds come from the polygons' coordinates, and the return value is the polygon count.
    ''' </summary>
    Public Overrides Function GetMinMaxYX(ByRef minY As Double, ByRef minX As Double, ByRef maxY As Double, ByRef maxX As Double) As Integer
        minY = m2DPolys.MinY
        maxY = m2DPolys.MaxY
        minX = m2DPolys.MinX
        maxX = m2DPolys.MaxX

        Return m2DPolys.Count
    End Function
#End Region

#Region "Steuerfunktionen"

    'Vert Blickwinkel bewegen
    '15er schritte machen keinen sinn
    Private Sub MoveVView(ByVal wert As Boolean)
        ' The angle wraps into 0 to below 360, so 350 + 15 gives 5 and 5 - 15 gives 350. A single
        ' wrap is enough only while the stored angle already lies in that range.
        If wert Then
            m3D.V_S = m3D.V_S + DELTAW
            If m3D.V_S >= 360 Then m3D.V_S = m3D.V_S - 360
        Else
            m3D.V_S = m3D.V_S - DELTAW
            If m3D.V_S < 0 Then m3D.V_S = m3D.V_S + 360
        End If
        Me.txtAugeHR.Text = m3D.V_S.ToString
        Me.ChangeCmdUpdate()
    End Sub


    'Horizontal Blickwinkel bewegen
    Private Sub MoveHView(ByVal wert As Boolean)
        ' This uses the same wrap as MoveVView, applied to the horizontal angle Al_S.
        If wert Then
            m3D.Al_S = m3D.Al_S + DELTAW
            If m3D.Al_S >= 360 Then m3D.Al_S = m3D.Al_S - 360
        Else
            m3D.Al_S = m3D.Al_S - DELTAW
            If m3D.Al_S < 0 Then m3D.Al_S = m3D.Al_S + 360
        End If

        Me.txtAugeLR.Text = m3D.Al_S.ToString
        Me.ChangeCmdUpdate()
    End Sub

    'Update-Button rot hinterlegen
    'Nach Update dieser also dunkel
    Private mResetFrm As Boolean
    Private Sub ChangeCmdUpdate()
        ' While ResetFrm writes the text boxes, their TextChanged handlers call this, and
        ' mResetFrm keeps the button from turning red for those programmatic changes.
        If Me.mResetFrm = False Then
            Me.cmdUpdate.BackColor = Color.Red
        End If
    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' Each view-button press or timer tick changes an angle by this many degrees.
    ''' </summary>
    Private Const DELTAW As Integer = 15
    Private m2DPolys As New cls2DPolys
    Private mColorUpdate As Color
    Private mRotation As Boolean
    Private mPrjName As String
    Private mDiffWertColors As Double
    Friend mAnzShowColors As Integer
    ''' <summary>
    ''' The number format used for the legend labels in AktView.
    ''' </summary>
    Private mFormatWert As String = "0.0"
#End Region

#Region "Contextmenu"
    Private menViewFlaechenwert As ToolStripMenuItem
    Private Const CONMENU_VIEW_FLAECHENWERT As String = "Flächenwert"
#End Region


#Region "Consructor"
    Public Sub New()
        ' ConMen1 is used before InitializeComponent runs, so it must already exist at this point.
        Me.menViewFlaechenwert = New ToolStripMenuItem(CONMENU_VIEW_FLAECHENWERT, Nothing, AddressOf Me.menViewFlaechenwert_Click)
        Me.ConMen1.Items.Add(Me.menViewFlaechenwert)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region


#Region "Contextmenu"

    'show FlächenValue in Messagebox
    Private Sub menViewFlaechenwert_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim x, y As Integer
        Dim clr As Color
        Dim clsollveb As ClsScalaItem
        Dim sbrush1 As SolidBrush
        ' The mouse Y goes in as the bitmap's x coordinate, which matches the swapped axes used
        ' when drawing.
        y = CInt(MyBase.YMausAkt)
        x = CInt(MyBase.XMausAkt)
        'get color of xy
        clr = CType(Me.Pic.Image, Bitmap).GetPixel(y, x)

        ' The pixel must equal a brush color exactly. A click on a black outline or the background
        ' matches no brush and falls through to the message below.
        For i2 As Integer = 0 To ColBrushes.Count - 1
            sbrush1 = CType(ColBrushes.Item(i2), SolidBrush)
            If clr = sbrush1.Color Then
                clsollveb = Me.Scala.Item(i2)
                MsgBox("Wertebereich für die angegebene Fläche: " & clsollveb.Startwert & " bis " & clsollveb.Endwert)
                Exit Sub
            End If
        Next
        MsgBox("Es konnte kein Flächenwert zugeordnet werden")
    End Sub


#End Region

#Region "Eventhandler"
    ''' <summary>
    ''' Each tick turns the view one step and does a full recomputation and redraw.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.MoveHView(True)
        Me.UpdateAll()
    End Sub

    Private Sub cmdAugeHoch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAugeHoch.Click
        MoveVView(True)
    End Sub

    Private Sub cmdAugeRunter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAugeRunter.Click
        MoveVView(False)
    End Sub

    Private Sub cmdAugeLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAugeLinks.Click
        MoveHView(False)
    End Sub

    Private Sub cmdAugeRechts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAugeRechts.Click
        MoveHView(True)
    End Sub


    Private Sub cmdRotation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRotation.Click
        ' The button toggles the timer on and off, and its caption shows the next action.
        If mRotation Then
            Timer1.Enabled = False
            mRotation = False
            Me.cmdRotation.Text = "StartRotation"
        Else
            Me.cmdRotation.Text = "StopRotation"
            mRotation = True
            Timer1.Enabled = True
        End If

    End Sub

    Private Sub txtMS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMS.TextChanged
        ' Text that cannot be converted throws, and the empty Catch then leaves the old MS value
        ' and does not mark the update button.
        Try
            m3D.MS = CDbl(ChangePunktToKomma(txtMS.Text))
            Me.ChangeCmdUpdate()

        Catch
        End Try
    End Sub


    Private Sub txtFaktorZ_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFaktorZ.TextChanged
        Try
            ' The new factor affects banding and brush assignment only at the next update, and the
            ' scale itself is not recomputed.
            m3D.FaktorZ = CDbl(ChangePunktToKomma(txtFaktorZ.Text))
            Me.ChangeCmdUpdate()
        Catch
        End Try
    End Sub


    Public Overrides Sub ZeichneGrafik(ByRef graph As System.Drawing.Graphics, ByRef opt As clsOptGrafik)

        Dim PC As Pen

        Dim pic3D(4) As Point
        Dim i As Integer
        Dim new2DPolygon As cls2DPoly
        If Me.m2DPolys.Count <= 0 Then Exit Sub


        'Innerhalb des Umrisses zeichnen

        PC = New Pen(Color.Black, opt.Linienstaerke)

        For i = 0 To m2DPolys.Count - 1
            new2DPolygon = CType(m2DPolys.Item(i), cls2DPoly)
            ' Screen X comes from the polygon's Y, and screen Y is the negated polygon X, so
            ' larger X values are drawn higher up.
            pic3D(0).X = CInt(new2DPolygon.poly(0).Y * opt.MassY)
            pic3D(1).X = CInt(new2DPolygon.poly(1).Y * opt.MassY)
            pic3D(2).X = CInt(new2DPolygon.poly(2).Y * opt.MassY)
            pic3D(3).X = CInt(new2DPolygon.poly(3).Y * opt.MassY)
            pic3D(4).X = CInt(new2DPolygon.poly(4).Y * opt.MassY)
            pic3D(0).Y = CInt(-new2DPolygon.poly(0).X * opt.MassX)
            pic3D(1).Y = CInt(-new2DPolygon.poly(1).X * opt.MassX)
            pic3D(2).Y = CInt(-new2DPolygon.poly(2).X * opt.MassX)
            pic3D(3).Y = CInt(-new2DPolygon.poly(3).X * opt.MassX)
            pic3D(4).Y = CInt(-new2DPolygon.poly(4).X * opt.MassX)


            ' Each polygon is filled first and then outlined in black, so the outline stays
            ' visible over the fill.
            graph.FillPolygon(new2DPolygon.Farbe, pic3D)
            graph.DrawPolygon(PC, pic3D)

        Next i
        PC.Dispose()

        'Titel zeichnen
        If opt.Device = 1 Then
            Dim font As New Font("Arial", 12, FontStyle.Bold)
            Dim format As New StringFormat
            Dim titel As String
            titel = "3D-Darstellung zum Verfahren " & mPrjName

            graph.DrawString(titel, font, Brushes.Black, opt.YUr + 20, opt.XUr + 10, format)
            format.Dispose()
            font.Dispose()
        End If

    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        m3D.Reset()
        Me.ResetFrm()
    End Sub

    Private Sub ResetFrm()
        ' The flag stays set only while the text boxes are refilled from m3D, and AktView then
        ' redraws with the reset values.
        mResetFrm = True
        txtMS.Text = m3D.MS.ToString
        txtFaktorZ.Text = m3D.FaktorZ.ToString
        txtAugeLR.Text = m3D.Al_S.ToString
        txtAugeHR.Text = m3D.V_S.ToString
        AktView()
        mResetFrm = False
    End Sub
#End Region

#Region "Framework"
    Public Overrides Sub IniFrm()
        ' The scale is built only once, so later updates keep the same bands even when heights
        ' change.
        If Scala Is Nothing Then
            BerechneScala()
        End If
        MyBase.IniFrm()
        Me.grpKarte.Visible = False
        Me.menAktKarte.Visible = False
        Me.menSearchPunkt.Visible = False
        Me.menInfos.Visible = False
        Me.ContextMenuStrip.Items.Add(Me.menViewLegende)
        Me.menViews.Visible = False
        ' Brushes are attached after the base setup and before ResetFrm, so the first AktView
        ' finds colored polygons.
        Me.AttachBrushesToPoly()
        Me.statBar.Visible = False
        Me.mColorUpdate = cmdUpdate.BackColor
        Me.ResetFrm()

    End Sub

    Public Overrides Sub IniPrintOptions(ByRef opt As clsOptGrafik)
        Call MyBase.IniPrintOptions(opt)
        ' Printing uses a scale factor of 1 on both axes and fixed margins, with the top margin
        ' left free for the title.
        opt.MassfaktorY = 1.0
        opt.MassfaktorX = 1.0
        opt.GrafikRandLinks = 0
        opt.GrafikRandOben = 20.0
        opt.GrafikRandUnten = 0
        opt.GrafikRandRechts = 30

    End Sub

    'Click auf Update-Button
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Me.UpdateAll()
    End Sub

    Private Sub UpdateAll()
        ' The update button's normal color is restored first, and mColorUpdate was saved in
        ' IniFrm.
        Me.cmdUpdate.BackColor = mColorUpdate
        ' The order matters: the terrain is recomputed, then the polygons are rebuilt from it,
        ' then brushes are attached to the new polygons, and only then is the view redrawn.
        m3D.AktBerechnung()
        Me.Berechne2D()
        Me.AttachBrushesToPoly()
        Me.AktView()
    End Sub

    Public Overrides Sub AktView()
        ' A resize while the window opens maximized comes before IniFrm. The patches and the legend
        ' have no brushes yet, and IniFrm draws the view once it has attached them.
        If ColBrushes.Count = 0 Then Exit Sub
        MyBase.AktView()
        Dim g As Graphics

        ' The previous legend bitmap is disposed before a new one is created at the current
        ' PicColors size.
        If Not MyBase.BmColors Is Nothing Then
            MyBase.BmColors.Dispose()
            MyBase.BmColors = Nothing
        End If
        MyBase.BmColors = New Bitmap(Me.PicColors.Width, Me.PicColors.Height)
        g = Graphics.FromImage(MyBase.BmColors)
        DrawFarblegende(MyBase.Scala, g, mFormatWert)
        g.Dispose()
        Me.PicColors.Image = MyBase.BmColors

    End Sub

#End Region


End Class
