''' <summary>
''' Downloads a background map from a map server on a worker thread and draws it onto a Graphics
''' object supplied by the caller, while this form shows progress and closes when the work ends. The
''' caller must pass the Graphics, options and target dpi through SetOptions before the form loads,
''' because loading starts the thread that runs ControlMapsThread.Execute with those fields. The
''' worker reports back through CBFromThread: status 1 replaces the label text, and any other status
''' closes the form. Large maps are fetched as a grid of tiles of at most 500 by 500 pixels at 150
''' dpi, which are scaled to the target dpi when drawn.
''' </summary>
Public Class frmControlWebMaps

    ''' <summary>
    ''' The worker object exists as soon as the form does, so SetOptions can fill it before the Load
    ''' handler passes its Execute method to the thread.
    ''' </summary>
    Private mThreadObj As New ControlMapsThread
    Private mThread As System.Threading.Thread

    Public Sub SetOptions(ByVal Graph As System.Drawing.Graphics, _
                            ByVal Opt As clsOptGrafik, _
                            ByVal dpi As Integer)

        mThreadObj.Opt = Opt
        mThreadObj.dpi = dpi
        mThreadObj.Graph = Graph
    End Sub

    Private Delegate Sub CBFromThreadDelegate(ByVal Status As Integer, ByVal Msg As String)
    ''' <summary>
    ''' Called on the worker thread. When InvokeRequired is true it calls itself again through
    ''' Invoke on the form's thread, and Invoke blocks the worker until the label update or the
    ''' close has run.
    ''' </summary>
    Public Sub CBFromThread(ByVal Status As Integer, ByVal Msg As String)

        'Necessary for running in the forms own thread
        If Me.InvokeRequired Then
            Dim d As New CBFromThreadDelegate(AddressOf CBFromThread)
            Call Me.Invoke(d, New Object() {Status, Msg})
        Else
            ' Status 1 carries a progress message. Execute sends 0 when drawing is finished, which
            ' falls into Case Else and closes the form.
            Select Case Status
                Case 1
                    Me.lblStatus.Text = Msg
                Case Else
                    Me.Close()
            End Select
        End If
    End Sub

    Private Sub cmdBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        ' This stops the worker wherever it is, so some tiles may already have been drawn on the
        ' Graphics.
        Call mThread.Abort()
        mThread = Nothing
        mThreadObj = Nothing
        Me.Close()
    End Sub

    Private Sub frmControlWebMaps_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The callback has to be set before Start, because the worker's first progress message
        ' calls it.
        mThreadObj.CallMainMsgStatus = AddressOf CBFromThread
        mThread = New System.Threading.Thread(AddressOf mThreadObj.Execute)
        Call mThread.Start()
    End Sub
End Class

''' <summary>
''' Holds the inputs for one drawing run in public fields, which the form sets before the thread
''' starts, and a map object that fetches each image.
''' </summary>
Public Class ControlMapsThread
    Public ThreadNumber As Integer
    Public Graph As System.Drawing.Graphics
    Public Opt As clsOptGrafik
    Public dpi As Integer
    Public CallMainMsgStatus As StatusToMainDelegate
    Private mMap As New clsWebMap

    Private Sub ReportStatus(ByVal Status As Integer, ByVal Msg As String)
        Call Me.CallMainMsgStatus(Status, Msg)
    End Sub

    'Holt die Karte von Bayern and zeichnet sie ins Rechteck
    'Prüft zuvor, ob die Karte größer als 500 Pixel x 500 Pixel wird, und zerlegt sie dann in Kacheln
    '500 Pixel bei 150 dpi wären etwa 8,5x8,5 cm
    Private Sub ZeichneHintergrundkarte(ByVal graph As System.Drawing.Graphics, ByVal opt As clsOptGrafik, ByVal dpi As Integer)
        Dim DstSource, DstSourceY As Double
        Dim D1, D2 As Single
        Dim DstReal As Double
        Dim MafX, MafY As Single
        Dim Breitepixel, Hoehepixel As Single
        Dim BreitepixelReal, hoehepixelreal As Single
        Dim i, j, k, l As Integer
        Dim anzx, anzy, anzgesamt As Integer
        Dim RestX, RestY As Integer
        Dim countb As Integer
        Dim xende, yende As Double
        Dim xstep, ystep As Double
        Dim XTo, yto, xbild, ybild As Double
        Dim Start, xstep2 As Integer
        Dim calcdpi As Integer = 150 'DPI als Grundlage für Umrechnungen
        ' Scale from the 150 dpi tile grid to the output dpi. For example, dpi 300 gives 2, so
        ' each 500 pixel tile covers 1000 output pixels.
        Dim map As Double = dpi / calcdpi

        Try
        mMap.WMSLayers = opt.WMSLayers
        mMap.Mass = opt.MassYmWert
        mMap.MassWert = opt.MassWertMap
        mMap.Dimmwert = opt.DimmWert
        Breitepixel = opt.WidthMedium
        Hoehepixel = opt.HeightMedium

        'Bildskalierung auf die benötigte Auflösung
        MafX = calcdpi / 25.4F
        MafY = calcdpi / 25.4F
        D1 = dpi / 25.4F
        D2 = dpi / 25.4F

        'Hier wird die benötigte Bildgröße bestimmt
        BreitepixelReal = CInt(Breitepixel * MafX)
        ' Page size in millimetres times 150/25.4 gives the pixel count at 150 dpi. For example,
        ' 203.2 mm becomes 1200. These counts decide the tiling and the pixel sizes requested from
        ' the server.
        hoehepixelreal = CInt(Hoehepixel * MafY)
        Breitepixel = CInt(Breitepixel * D1)
        Hoehepixel = CInt(Hoehepixel * D2)

        'Hier liegt die Bildecke oben links
        yende = opt.YUr / opt.MassY
        ' The left edge comes from YUr/MassY, and XTo lies the page width in metres times
        ' MassYmWert to its right.
        XTo = yende + (opt.WidthMedium / 1000.0F * opt.MassYmWert)
        xende = -opt.XUr / opt.MassX
        ' xende is the top edge and yto lies the page height below it, so the single-tile request
        ' passes left, bottom, right, top.
        yto = xende - (opt.HeightMedium / 1000.0F * opt.MassXmWert)

        'Wenn die Kartengröße größer als maxröße wird, muß es in kleinere Bilder
        'Zerlegt werden
        'Kopfdaten der WMS Karte werden für kleinere Bilder eingefügt
        If (BreitepixelReal > 500) Or (hoehepixelreal > 500) Then
            Dim MaxSize As Double = 500 'Maximale größe in Pixeln bei 150 dpi
            DstReal = 500 'Maximale Größe in Pixeln

            'Umrechnung in Maßstabsmeter
            MaxSize = MaxSize * 2.54F / calcdpi / 100
            ' 500 pixels at 150 dpi is about 0.0847 m on paper, and dividing by MassY/1000 turns
            ' that into map units. MaxSize and DstReal end up equal: one is the column step and
            ' the other the row step.
            MaxSize = MaxSize / (opt.MassY / 1000)
            DstReal = DstReal * 2.54F / calcdpi / 100
            DstReal = DstReal / (opt.MassY / 1000)

            'Anzahl der notwendigen Kacheln ermitteln
            anzx = Int(BreitepixelReal / 500)
            ' Int rounds down, so only full tiles are counted here. For example, 1200 by 700
            ' pixels gives anzx 2 and anzy 1.
            anzy = Int(hoehepixelreal / 500)

            'Restbilder berechnen
            RestX = CInt((BreitepixelReal) - (anzx * 500))
            RestY = CInt((hoehepixelreal) - (anzy * 500))
            i = anzx
            If RestX > 0 Then i = i + 1
            j = anzy
            If RestY > 0 Then j = j + 1
            ' Continuing the example, RestX and RestY are both 200, giving a 3 by 2 grid and
            ' anzgesamt 6, which is used only in the progress text.
            anzgesamt = i * j

            'Größe der Restbilder berechnen
            DstSource = RestX
            DstSource = DstSource * 2.54F / calcdpi / 100
            DstSource = DstSource / (opt.MassY / 1000)
            DstSourceY = RestY
            DstSourceY = DstSourceY * 2.54F / calcdpi / 100
            ' The partial tile extents use the same conversion as a full tile, applied to the
            ' leftover pixel counts.
            DstSourceY = DstSourceY / (opt.MassY / 1000)

            ystep = xende
            ybild = xende
            ' Start begins one tile above zero because each row adds one tile height before
            ' drawing, so the first row lands at pixel 0.
            Start = -CInt(500 * map)

            For l = 0 To (anzy - 1)
                Start = Start + CInt(500 * map)
                ' Rows move downward: ystep is the row's bottom edge and ybild, one tile higher,
                ' is its top. xstep and xstep2 reset to the left edge for each row.
                ystep = ystep - DstReal
                xstep = yende
                xstep2 = 0
                ybild = ystep + DstReal

                'Horizontale Kacheln malen
                For k = 0 To (anzx - 1)
                    'Abrufen der FLächen vom Server
                    xbild = xstep + MaxSize
                    countb = countb + 1
                    ReportStatus(1, "Kachel " + countb.ToString + " von " + anzgesamt.ToString + " Kacheln wird geholt")
                    ' Each tile is drawn at xstep2, Start and stretched by map. When no image
                    ' comes back, that spot is left empty but the following tiles keep their
                    ' positions.
                    mMap.GetKarte(xstep, ystep, xbild, ybild, 500, 500)
                    If mMap.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mMap.ImgKarte, xstep2, Start, CInt(mMap.ImgKarte.Width * map), CInt(mMap.ImgKarte.Height * map))
                    End If
                    xstep = xstep + MaxSize
                    xstep2 = xstep2 + CInt(500 * map)
                Next

                ' The last column uses the remainder width, both in map units and in pixels, at
                ' the x position the full-tile loop stopped at.
                If RestX > 0 Then
                    'Abrufen der FLächen vom Server
                    xbild = xstep + DstSource
                    countb = countb + 1
                    ReportStatus(1, "Kachel " + countb.ToString + " von " + anzgesamt.ToString + " Kacheln wird geholt")
                    mMap.GetKarte(xstep, ystep, xbild, ybild, RestX, 500)
                    If mMap.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mMap.ImgKarte, xstep2, Start, CInt(mMap.ImgKarte.Width * map), CInt(mMap.ImgKarte.Height * map))
                    End If
                End If
            Next

            ' The bottom remainder row repeats the column pass with height RestY and extent
            ' DstSourceY, continuing from the last full row's ystep and Start.
            If RestY > 0 Then
                xstep = yende
                xstep2 = 0
                'Größe des Restbildes
                ystep = ystep - DstSourceY
                ybild = ystep + DstSourceY
                Start = Start + CInt(500 * map)

                'Horizontale Kacheln malen
                For k = 0 To (anzx - 1)
                    'Abrufen der FLächen vom Server
                    xbild = xstep + MaxSize
                    countb = countb + 1
                    ReportStatus(1, "Kachel " + countb.ToString + " von " + anzgesamt.ToString + " Kacheln wird geholt")
                    mMap.GetKarte(xstep, ystep, xbild, ybild, 500, RestY)
                    If mMap.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mMap.ImgKarte, xstep2, Start, CInt(mMap.ImgKarte.Width * map), CInt(mMap.ImgKarte.Height * map))
                    End If
                    xstep = xstep + MaxSize
                    xstep2 = xstep2 + CInt(500 * map)
                Next
                If RestX > 0 Then
                    'Abrufen der FLächen vom Server
                    xbild = xstep + DstSource
                    countb = countb + 1
                    ReportStatus(1, "Kachel " + countb.ToString + " von " + anzgesamt.ToString + " Kacheln wird heruntergeladen")
                    ' The corner tile is fetched only when both remainders exist, with size RestX
                    ' by RestY.
                    mMap.GetKarte(xstep, ystep, xbild, ybild, RestX, RestY)
                    If mMap.ImgKarte IsNot Nothing Then
                        graph.DrawImage(mMap.ImgKarte, xstep2, Start, CInt(mMap.ImgKarte.Width * map), CInt(mMap.ImgKarte.Height * map))
                    End If
                End If
            End If


        Else 'Bei kleinem Papierformat, eine einzige Kachel malen
            ' For a small page, the whole map is requested at its 150 dpi pixel size and drawn at
            ' the origin, scaled by map.
            mMap.Mass = opt.MassYmWert
            ReportStatus(1, "Karte wird heruntergeladen")
            mMap.GetKarte(yende, yto, XTo, xende, BreitepixelReal, hoehepixelreal)
            If mMap.ImgKarte IsNot Nothing Then
                graph.DrawImage(mMap.ImgKarte, 0, 0, CInt(mMap.ImgKarte.Width * map), CInt(mMap.ImgKarte.Height * map))
            End If
        End If

        Finally
        'Karte muß immer disposed werden.
        If mMap.ImgKarte IsNot Nothing Then
            ' Runs whether drawing completes or throws, and releases the image mMap currently
            ' holds.
            mMap.ImgKarte.Dispose()
            mMap = Nothing
        End If
        End Try

    End Sub

    Public Sub New()
    End Sub

    'Klasse für Zeichnung Hintergrundkarte auf Grafikobjekt als Thread
    Public Sub Execute()
        Call Me.ZeichneHintergrundkarte(Me.Graph, Me.Opt, Me.dpi)
        ' Status 0 closes the form. It is sent only after drawing returns without an exception.
        ReportStatus(0, "Fertig")
    End Sub
    Public Delegate Sub StatusToMainDelegate(ByVal Status As Integer, ByVal Msg As String)

End Class
