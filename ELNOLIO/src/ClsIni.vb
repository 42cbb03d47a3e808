Imports System.IO
Imports PelroRix

''' <summary>
''' INI-Datei neben dem Programm, gelesen und geschrieben über die INI-Funktionen von
''' modFB712EngTools.
''' </summary>
Public Class ClsIni
    Private mDateipfad As String

    Public Sub New(ByVal Dateiname As String)
        mDateipfad = Path.Combine(Path.GetDirectoryName(GetType(ClsIni).Assembly.Location), Dateiname)
    End Sub

    ReadOnly Property Dateipfad() As String
        Get
            Return mDateipfad
        End Get
    End Property

    ''' <summary>
    ''' Wert des Schlüssels, sonst Standard. Datei "" steht für Dateipfad.
    ''' </summary>
    Public Function Read(ByVal Abschnitt As String, ByVal Schluessel As String, ByVal Standard As String, ByVal Datei As String) As String
        Dim Puffer As New String(vbNullChar, 260)
        If Datei = "" Then Datei = mDateipfad
        Dim Laenge As Integer = modFB712EngTools.GetPrivateProfileString(Abschnitt, Schluessel, Standard, Puffer, 260, Datei)
        Return Left(Puffer, Laenge)
    End Function

    ''' <summary>
    ''' False, wenn nicht geschrieben werden konnte. Datei "" steht für Dateipfad.
    ''' </summary>
    Public Function Write(ByVal Abschnitt As String, ByVal Schluessel As String, ByVal Wert As String, ByVal Datei As String) As Boolean
        If Datei = "" Then Datei = mDateipfad
        Return modFB712EngTools.WritePrivateProfileString(Abschnitt, Schluessel, Wert, Datei) <> 0
    End Function
End Class
