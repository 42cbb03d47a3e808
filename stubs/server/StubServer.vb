' Stand-in for the web server that ELNOLIO asks for its newest version (ClsVersionen, setting
' Versionsabfrage in Elnolio.ini). It runs on this machine only:
'     mono stubs/server/bin/Debug/StubServer.exe [port [version]]
' GET /version answers the version given on the command line (default 1.0.0.0) as plain text.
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
            If Ctx.Request.Url.AbsolutePath.TrimEnd("/"c).EndsWith("/version", StringComparison.OrdinalIgnoreCase) Then
                Antwort = Encoding.ASCII.GetBytes(Version)
                Ctx.Response.ContentType = "text/plain"
            Else
                Ctx.Response.StatusCode = 404
                Antwort = Encoding.ASCII.GetBytes("nicht gefunden")
            End If
            Ctx.Response.OutputStream.Write(Antwort, 0, Antwort.Length)
            Ctx.Response.Close()
        Loop
    End Sub
End Module
