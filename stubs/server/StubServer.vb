' Stand-in for the web servers ELNOLIO talks to: the server that it asks for its newest version
' (ClsVersionen, setting Versionsabfrage in Elnolio.ini) and the WMS map servers of the map
' background (PelroRix clsWebMap, layers in section [WMSLayer] of Elnolio.ini). It runs on this
' machine only:
'     mono stubs/server/bin/Debug/StubServer.exe [port [version]]
' GET /version answers the version given on the command line (default 1.0.0.0) as plain text.
' A WMS GetMap request (REQUEST=GetMap, BBOX=ya,xa,ye,xe, WIDTH, HEIGHT, under any path) answers a
' PNG of WIDTH x HEIGHT pixels that it draws as the map: white, with the grid lines of the
' requested extent every power of ten nearest to a tenth of its larger side.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

Public Module StubServer

    Public Sub Main(ByVal args() As String)
        Dim Port As String = If(args.Length > 0, args(0), "8765")
        Dim Version As String = If(args.Length > 1, args(1), "1.0.0.0")
        Dim Listener As HttpListener = Start("http://localhost:" & Port & "/", Version)
        Console.WriteLine("StubServer auf http://localhost:" & Port & "/ (Version " & Version & ")")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Startet den Server unter prefix und beantwortet die Anfragen im Hintergrund.
    ''' </summary>
    Public Function Start(ByVal Prefix As String, ByVal Version As String) As HttpListener
        Dim Listener As New HttpListener
        Listener.Prefixes.Add(Prefix)
        Listener.Start()
        Dim t As New Threading.Thread(Sub() Bediene(Listener, Version))
        t.IsBackground = True
        t.Start()
        Return Listener
    End Function

    Private Sub Bediene(ByVal Listener As HttpListener, ByVal Version As String)
        Do While Listener.IsListening
            Dim Ctx As HttpListenerContext
            Try
                Ctx = Listener.GetContext()
            Catch
                Exit Do
            End Try
            Dim Antwort() As Byte
            Dim Anfrage As Specialized.NameValueCollection = Ctx.Request.QueryString
            If Ctx.Request.Url.AbsolutePath.TrimEnd("/"c).EndsWith("/version", StringComparison.OrdinalIgnoreCase) Then
                Antwort = Encoding.ASCII.GetBytes(Version)
                Ctx.Response.ContentType = "text/plain"
            ElseIf String.Equals(Anfrage("REQUEST"), "GetMap", StringComparison.OrdinalIgnoreCase) Then
                Antwort = Karte(Anfrage("BBOX"), CInt(Anfrage("WIDTH")), CInt(Anfrage("HEIGHT")))
                Ctx.Response.ContentType = "image/png"
            Else
                Ctx.Response.StatusCode = 404
                Antwort = Encoding.ASCII.GetBytes("nicht gefunden")
            End If
            Ctx.Response.OutputStream.Write(Antwort, 0, Antwort.Length)
            Ctx.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' Kartenbild (PNG) des Ausschnitts Bbox = "ya,xa,ye,xe" (Rechtswert links, Hochwert unten,
    ''' Rechtswert rechts, Hochwert oben): weiß mit schwarzen Gitterlinien.
    ''' </summary>
    Private Function Karte(ByVal Bbox As String, ByVal Breite As Integer, ByVal Hoehe As Integer) As Byte()
        Dim b() As Double = Array.ConvertAll(Bbox.Split(","c), Function(s) Double.Parse(s, CultureInfo.InvariantCulture))
        Dim Abstand As Double = 10 ^ Math.Round(Math.Log10(Math.Max(b(2) - b(0), b(3) - b(1)) / 10))
        Using Bild As New Bitmap(Breite, Hoehe), g As Graphics = Graphics.FromImage(Bild), Speicher As New MemoryStream
            g.Clear(Color.White)
            For y As Double = Math.Ceiling(b(0) / Abstand) * Abstand To b(2) Step Abstand
                Dim px As Integer = CInt((y - b(0)) / (b(2) - b(0)) * Breite)
                g.DrawLine(Pens.Black, px, 0, px, Hoehe)
            Next
            For x As Double = Math.Ceiling(b(1) / Abstand) * Abstand To b(3) Step Abstand
                Dim py As Integer = CInt((b(3) - x) / (b(3) - b(1)) * Hoehe)
                g.DrawLine(Pens.Black, 0, py, Breite, py)
            Next
            Bild.Save(Speicher, Imaging.ImageFormat.Png)
            Return Speicher.ToArray()
        End Using
    End Function
End Module
