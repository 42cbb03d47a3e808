Imports System.Net

''' <summary>
''' Version des Programms und Prüfung auf eine neuere Version. Die neueste Version liest sie als
''' Text (z.B. "1.2.0.0") von der Adresse, die die Einstellung Versionsabfrage in Elnolio.ini nennt;
''' die Webseite steht in der Einstellung Webseite.
''' </summary>
Public Class ClsVersionen

    ReadOnly Property Version() As Version
        Get
            Return GetType(ClsVersionen).Assembly.GetName().Version
        End Get
    End Property
    ReadOnly Property Versionsinfo() As String
        Get
            Return "Version " & Version.ToString
        End Get
    End Property
    ReadOnly Property IsExecutedInIDE() As Boolean
        Get
            Return Debugger.IsAttached
        End Get
    End Property
    ReadOnly Property Webseite() As String
        Get
            Return Ini.Read(Application.ProductName, "Webseite", "", "")
        End Get
    End Property

    ''' <summary>
    ''' Adresse "" steht für die Einstellung Versionsabfrage.
    ''' </summary>
    Private Function NeuesteVersion(ByVal Adresse As String) As Version
        If Adresse = "" Then Adresse = Ini.Read(Application.ProductName, "Versionsabfrage", "", "")
        Using Client As New WebClient
            Return New Version(Client.DownloadString(Adresse).Trim)
        End Using
    End Function
    Private Sub MeldeNeueVersion(ByVal Neu As Version)
        MsgBox("Eine neue Version " & Neu.ToString & " von " & Application.ProductName & " ist verfügbar (installiert: " & Version.ToString & ")." & vbCrLf & Webseite, MsgBoxStyle.Information, "Neue Version")
    End Sub

    ''' <summary>
    ''' Beim Programmstart: meldet sich nur, wenn es eine neuere Version gibt.
    ''' </summary>
    Public Sub UpdateCheck(ByVal Adresse As String)
        Try
            Dim Neu As Version = NeuesteVersion(Adresse)
            If Neu > Version Then MeldeNeueVersion(Neu)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Menüpunkt: meldet das Ergebnis in jedem Fall, auch wenn die Prüfung nicht möglich war.
    ''' </summary>
    Public Sub AufNeueVersionPrüfenMenu()
        Dim Neu As Version
        Try
            Neu = NeuesteVersion("")
        Catch ex As Exception
            MsgBox("Die Prüfung auf eine neue Version war nicht möglich: " & ex.Message, MsgBoxStyle.Exclamation, "Neue Version")
            Exit Sub
        End Try
        If Neu > Version Then
            MeldeNeueVersion(Neu)
        Else
            MsgBox("Sie verwenden die aktuelle Version " & Version.ToString & ".", MsgBoxStyle.Information, "Neue Version")
        End If
    End Sub
End Class
