Imports System.Data.Odbc
Imports System.Globalization
Imports System.IO
Imports ELNOLIO
Imports IsoLib

''' <summary>
''' DigiAtlas über die ODBC-Datenquelle DigiAtlas (stubs/digiatlas/setup): Isolinien eintragen
''' (frmViewELNOLIOGrafik.WriteIsoToDigiAtlas) und die Anomalien löschen (FrmMain, Menüpunkt
''' DeleteDigiAtlas).
''' </summary>
Public Class ElnolioDigiAtlasTests

    ''' <summary>ODBC-Installer von unixODBC; schreiben leert auch seinen Zwischenspeicher der Einstellungen.</summary>
    <Runtime.InteropServices.DllImport("libodbcinst.so.2")>
    Private Shared Function SQLWritePrivateProfileString(ByVal Abschnitt As String, ByVal Eintrag As String, ByVal Wert As String, ByVal Datei As String) As Boolean
    End Function

    ''' <summary>Führt Sql auf DigiAtlas aus und gibt die erste Spalte der Ergebniszeilen zurück.</summary>
    Private Shared Function DigiAtlas(ByVal Sql As String, ParamArray Werte() As String) As List(Of String)
        Dim Zeilen As New List(Of String)
        Using Con As New OdbcConnection("DSN=DigiAtlas"), Cmd As New OdbcCommand(Sql, Con)
            For Each Wert As String In Werte
                Cmd.Parameters.AddWithValue("", Wert)
            Next
            Con.Open()
            Using Leser As OdbcDataReader = Cmd.ExecuteReader()
                While Leser.Read()
                    Zeilen.Add(Leser(0).ToString())
                End While
            End Using
        End Using
        Return Zeilen
    End Function

    <Fact>
    Public Sub IsolinienWerdenEingetragen()
        ' 3x3 Stützpunkte im Abstand 100 (Rechtswerte mit Zonenkennziffer 32), Werte aus einer Ebene
        Dim Ip As New clsInterpol
        Ip.IniInterFirst(clsInterpol.ARTINT_DISTANZ, 9)
        For dx As Integer = 0 To 200 Step 100
            For dy As Integer = 0 To 200 Step 100
                Ip.AddSP(32514800 + dy, 5714600 + dx, 0.25 + dy / 100 + 2 * dx / 100, 0)
            Next
        Next
        Ip.IniInterSec()
        Dim Iso As New clsIso3
        Iso.Interpol = Ip
        Assert.Null(Iso.IniGitter(100.0))
        Assert.Null(Iso.MakeIsolinien(1.0))

        ' erwartet: je Isolinie eine Zeile, Rechtswerte ohne Zonenkennziffer, auf 2 Stellen
        Dim Erwartet As New List(Of String)
        For Each L As clsIso2Linie In Iso.IsoLinien
            Dim Punkte As New List(Of String)
            For Each P As clsIso2Punkt In L.Punkte
                Punkte.Add(Math.Round(P.Y - 32000000, 2).ToString(CultureInfo.InvariantCulture) & " " & Math.Round(P.X, 2).ToString(CultureInfo.InvariantCulture))
            Next
            Erwartet.Add("MULTILINESTRING((" & String.Join(",", Punkte) & "))")
        Next

        DigiAtlas("delete from anomalien")
        Using Frm As New frmViewELNOLIOGrafik
            Frm.Iso = Iso
            Assert.Null(Frm.WriteIsoToDigiAtlas())
        End Using
        Assert.Equal(6, Erwartet.Count)
        Assert.Equal(Erwartet, DigiAtlas("select ST_AsText(geom) from anomalien order by gid"))
        Assert.Equal({"25832"}, DigiAtlas("select distinct ST_SRID(geom) from anomalien"))
    End Sub

    ''' <summary>Klickt den Menüpunkt und beantwortet die Rückfrage; gibt die Texte der Dialoge zurück.</summary>
    Private Shared Function Loeschen(ByVal Frm As FrmMain, ByVal Antwort As DialogResult, Optional ByVal Meldung As List(Of String) = Nothing) As List(Of String)
        Dim Dialoge As New List(Of Form)
        Dim Texte As List(Of String) = MitDialogen(Sub() Frm.DeleteDigiAtlas.PerformClick(), Antwort,
                                                   Sub(d)
                                                       Dialoge.Add(d)
                                                       If Meldung IsNot Nothing AndAlso TypeOf d Is PelroRix.frmErrCol Then
                                                           Dim Knoten As TreeNode = CType(Feld(d, "mTree"), TreeView).Nodes(0)
                                                           Meldung.Add(Knoten.Text)
                                                           Meldung.Add(Knoten.Nodes(0).Text)
                                                       End If
                                                   End Sub)
        For Each d As Form In Dialoge
            d.Dispose()
        Next
        Return Texte
    End Function

    <Fact>
    Public Sub AnomalienWerdenNachRueckfrageGeloescht()
        Const Frage As String = "Sollen die Anomalien in der DB DSN=DigiAtlas wirklich gelöscht werden?"
        DigiAtlas("insert into anomalien (geom) values (ST_GeomFromEWKT(?))", "SRID=25832;MULTILINESTRING((514800 5714600,514900 5714700))")
        Using Frm As New FrmMain
            MitDialogen(Sub() Frm.Show())
            Assert.Equal({Frage}, Loeschen(Frm, DialogResult.No))
            Assert.NotEqual({"0"}, DigiAtlas("select count(*) from anomalien"))
            Assert.Equal({Frage}, Loeschen(Frm, DialogResult.Yes))
            Assert.Equal({"0"}, DigiAtlas("select count(*) from anomalien"))
            Frm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Ohne Datenbank hinter der Datenquelle: ODBCINI zeigt auf eine Kopie von ~/.odbc.ini, deren
    ''' DigiAtlas auf einen Socketordner ohne Server zeigt. Sie wird über den ODBC-Installer
    ''' geschrieben, denn nur dann liest unixODBC die Einstellungen neu. Die Datenquelle selbst
    ''' bleibt stehen: der Treibermanager behält die Zuordnung Datenquelle - Treiber im Prozess
    ''' (sein eigener Zwischenspeicher); fehlte sie, fehlte sie auch den übrigen Tests.
    ''' </summary>
    <Fact>
    Public Sub OhneDatenbankKommtDieFehlermeldung()
        Dim Kopie As String = Path.GetTempFileName()
        Try
            File.Copy(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".odbc.ini"), Kopie, True)
            Environment.SetEnvironmentVariable("ODBCINI", Kopie)
            Assert.True(SQLWritePrivateProfileString("DigiAtlas", "Servername", Kopie & ".fehlt", Kopie))
            Dim Meldung As New List(Of String)
            Using Frm As New FrmMain
                MitDialogen(Sub() Frm.Show())
                Assert.Equal(2, Loeschen(Frm, DialogResult.Yes, Meldung).Count)
                Frm.Close()
            End Using
            Assert.Equal("Fehler beim Löschen aus DigiAtlas", Meldung(0))
            Assert.StartsWith("allgemeiner Fehler: ERROR [08001]", Meldung(1))
        Finally
            Environment.SetEnvironmentVariable("ODBCINI", Nothing)
            SQLWritePrivateProfileString("DigiAtlas", "Servername", Nothing, Kopie)
            File.Delete(Kopie)
        End Try
    End Sub

End Class
