Imports System.IO
Imports NivDatenLib

''' <summary>
''' LINIV-Punktdateien (Format 20080901 mit 114 Spalten und altes Format mit 91 Spalten) über
''' clsLINIVPunktdaten, wie ELNOLIO sie liest, aktualisiert und zurückschreibt; das Punktfenster;
''' die zulässigen Widersprüche aus NivFG über clsZWIRNHRStrecken.
''' </summary>
Public Class NivDatenLibTests

    <Fact>
    Public Sub PunktdateiV2AktualisierenUndBlockZurueckschreiben()
        ' wie ClsELNOLIODoc.AktLINIVPktDatei: ReadBlock, ReadFromFile, AktDaten, SaveBlockFile
        Dim Datei As String = Path.GetTempFileName()
        ' The test works on a temporary copy because SaveBlockFile writes back into the file that
        ' was read, and the Finally deletes the copy even when an assertion fails.
        File.Copy(Daten("liniv_v2.p"), Datei, True)
        Try
            Dim Pd As New clsLINIVPunktdaten
            ' ReadBlock is set before reading. The later SaveBlockFile then rewrites the point
            ' records, and the lines around them come back unchanged: the comment line at index 4
            ' and the text after the end marker at index 9.
            Pd.ReadBlock = True
            ' ReadFromFile returns Nothing on success. Otherwise it returns an error collection,
            ' as the next test shows.
            Assert.Null(Pd.ReadFromFile(Datei))
            Assert.Equal(clsLINIVPunktdaten.LINIVFORMAT_V2, Pd.LINIVFormat)
            Assert.Equal("ETRS89", Pd.SystemLage)
            Assert.Equal("DHSN2016", Pd.SystemSchwere)
            Assert.Equal(2, Pd.Count)
            Dim P As clsLINIVPunkt = Pd.Item("3512900125")
            ' Hoehe keeps the column text with its leading blanks, while YM is parsed as a number.
            ' The old format yields "123.456" without padding.
            Assert.Equal("  123.456", P.Hoehe)
            Assert.Equal(32512345.678, P.YM, 6)
            Assert.Equal("981234.567", P.Schwere)
            Assert.True(P.IsAP)

            Dim Neu As New clsLINIVPunktdaten
            P = New clsLINIVPunkt With {.PKZ = "3512900126", .Schwere = "981240.100", .SStatus = "131"}
            Neu.Add(P.PKZ, P)
            P = New clsLINIVPunkt With {.PKZ = "3512900199", .Schwere = "981250.200", .SStatus = "131"}
            Neu.Add(P.PKZ, P)
            ' AktDaten merges Neu by PKZ. Record 3512900126 already exists and takes the new
            ' Schwere and SStatus but keeps its other fields. Record 3512900199 is new, so it is
            ' appended with "*" in every field it does not give. Count goes from 2 to 3.
            Assert.Equal(0, Pd.AktDaten(Neu))
            Assert.Null(Pd.SaveBlockFile())

            Dim Zeilen() As String = File.ReadAllLines(Datei)
            ' Ten lines: header and comment lines at 0 to 4, the three point records at 5 to 7,
            ' the end marker at 8 and the trailing text at 9.
            Assert.Equal(10, Zeilen.Length)
            Assert.Equal("* Kommentar", Zeilen(4))
            Assert.Equal("3512900126;1;  ;1;  124.001;160;2019;01;Musterpunkt B                 ;32512845.120;5612650.300;100;981240.100;131", Zeilen(6))
            Assert.Equal("3512900199;*;  ;*;*        ;*  ;*   ;* ;*                             ;*           ;*          ;*  ;981250.200;131", Zeilen(7))
            Assert.Equal("       -99", Zeilen(8))
            Assert.Equal("nach dem Ende", Zeilen(9))

            ' A fresh object rereads the written file, which checks that the rewritten block
            ' parses again and that the appended record can be found by its PKZ.
            Pd = New clsLINIVPunktdaten
            Assert.Null(Pd.ReadFromFile(Datei))
            Assert.Equal(3, Pd.Count)
            Assert.Equal("981250.200", CType(Pd.Item("3512900199"), clsLINIVPunkt).Schwere)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub PunktdateiAltesFormatFehlerhafterSatzUndZurueckschreiben()
        Dim Pd As New clsLINIVPunktdaten
        ' This file is only read, so no temporary copy is needed until the test writes.
        Dim Err As PelroRix.clsErrCol = Pd.ReadFromFile(Daten("liniv_old.p"))
        ' der Satz mit Schwere unter 978000 mGal wird gemeldet (als Warnung) und nicht übernommen
        Assert.NotNull(Err)
        ' A non-null collection with ErrCode 0 reports a warning, and reading goes on. Err(0)
        ' holds the summary; Err(1) holds the faulty line, with its messages as children.
        Assert.Equal(0, Err.ErrCode)
        Assert.Equal("1 Datensätze mit Fehlern", CType(Err(0), PelroRix.clsErrCol).Name)
        Dim Satz As PelroRix.clsErrCol = Err(1)
        Assert.Equal("Zeile 3", Satz.Name)
        Assert.Contains("kleiner 978000", CType(Satz(0), PelroRix.clsErrCol).Name)
        ' Item gives Nothing for an unknown PKZ, so the rejected record is absent, and Count stays
        ' at 2.
        Assert.Null(Pd.Item("3512900127"))

        Assert.Equal(clsLINIVPunktdaten.LINIVFORMATOLD, Pd.LINIVFormat)
        Assert.Equal("DHDN90", Pd.SystemLage)
        Assert.Equal(2, Pd.Count)
        Dim P As clsLINIVPunkt = Pd.Item("3512900125")
        Assert.Equal("123.456", P.Hoehe)
        Assert.Equal("3512345.678", P.YStr)
        Assert.Equal("5612345.678", P.XStr)
        Assert.Equal("981234.567", P.Schwere)

        ' geändert und im alten Format gespeichert, liest sich die Datei ohne Meldung wieder
        CType(Pd.Item("3512900126"), clsLINIVPunkt).Schwere = "981240.100"
        Dim Datei As String = Path.GetTempFileName()
        Try
            ' The data was read in the old format and is written back in it. Reading it again
            ' returns Nothing, which means not even a warning.
            Assert.Null(Pd.SaveFileAs(Datei))
            Pd = New clsLINIVPunktdaten
            Assert.Null(Pd.ReadFromFile(Datei))
            Assert.Equal(2, Pd.Count)
            P = Pd.Item("3512900125")
            Assert.Equal("123.456", P.Hoehe)
            Assert.Equal("3512345.678", P.YStr)
            Assert.Equal("981240.100", CType(Pd.Item("3512900126"), clsLINIVPunkt).Schwere)
        Finally
            File.Delete(Datei)
        End Try
    End Sub

    <Fact>
    Public Sub PunktfensterZeigtDieFelder()
        Dim Pd As New clsLINIVPunktdaten
        Assert.Null(Pd.ReadFromFile(Daten("liniv_v2.p")))
        Using Frm As New frmViewLINIVPunkt
            Frm.PunktInfo = Pd.Item("3512900125")
            Frm.Show()
            ' Controls.Find searches nested containers as well, and indexing (0) throws if no
            ' control has that name.
            Dim Feld = Function(Name As String) Frm.Controls.Find(Name, True)(0).Text
            Assert.Equal("3512900125", Feld("txtPKZ"))
            Assert.Equal("32512345.678", Feld("txtRechts"))
            Assert.Equal("5612345.678", Feld("txtHoch"))
            Assert.Equal("  123.456", Feld("txtHoehe"))
            Assert.Equal("981234.567", Feld("txtSchwere"))
            ' The form shows field texts as stored, padding included, so only the name is trimmed
            ' here.
            Assert.Equal("Musterpunkt A", Feld("txtName").Trim())
            Assert.Equal(" 1", Feld("txtAP"))
            Assert.Equal("130", Feld("txtSStatus"))
            Frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ZulaessigeWiderspruecheAusNivFG()
        ' 4 km, 1. Ordnung: ±2 mm * Wurzel(4) = ±4 mm, gespeichert in 0,1 mm
        Dim Strecken As New clsZWIRNHRStrecken
        Dim Str As New clsZWIRNHRStrecke With {.Weg = 4000}
        Strecken.Add(Str)
        ' Worked example: 4000 m is 4 km, and 2 mm times sqrt(4) is 4 mm, which is 40 in 0.1 mm
        ' units. The upper and lower bounds are symmetric.
        Strecken.BerechneZulWidersprueche(5, 1)
        Assert.Equal(40.0, Str.ErlDiffdHO, 9)
        Assert.Equal(-40.0, Str.ErlDiffdHU, 9)
        Assert.False(Str.ErlDiffNo)
        ' Accuracy class 3 doubles the factor: 4 mm times sqrt(4) is 8 mm, which is 80.
        Strecken.BerechneZulWidersprueche(5, 3)
        Assert.Equal(80.0, Str.ErlDiffdHO, 9)
        ' ohne Fehlergrenze (Genauigkeit 7) und bei unbekanntem Land: keine zulässige Differenz
        Strecken.BerechneZulWidersprueche(5, 7)
        Assert.True(Str.ErlDiffNo)
        Strecken.BerechneZulWidersprueche(17, 1)
        Assert.True(Str.ErlDiffNo)
    End Sub

End Class
