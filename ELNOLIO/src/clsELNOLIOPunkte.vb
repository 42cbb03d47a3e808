' Holds a keyed list of points that are read either from an ELNOLIO text file or through the base
' reader, and then checked so that each point has a height and coordinates before interpolation.
' Coefficient files pass through clsInterPunkte: ImportKoeffFile clears the list and rebuilds the
' points from such a file, while ExportKoeffToFile and ExportAnoToFile copy the points into a
' fresh clsInterPunkte and let it write them. Per-point arithmetic has an order:
' BerechneNormalSchwere fills NormalSchwere, and BerechneSchwereAnomalie or BerechneSchwere then
' derive Ano or SchwereNPMGal from it. Operations that can fail return a named clsErrCol, or
' Nothing when no message was collected.
Imports PelroRix
Imports NivDatenLib
Imports IsoLib
Public Class clsELNOLIOPunkte
    Inherits clsLINIVPunktdaten

    Private mIsFileELNOLIO As Boolean
    Private mIsSP As Boolean
    Private mIsSchwere As Boolean
    Private mWithKoeff As Boolean
    ''' <summary>
    ''' The three list-wide coefficients are filled by ImportKoeffFile, copied into clsInterPunkte
    ''' by ExportKoeffToFile and written as the last three lines by WriteKoeffToFile.
    ''' </summary>
    Private mKoeff1 As Double
    Private mKoeff2 As Double
    Private mKoeff3 As Double

    ''' <summary>
    ''' Selects the reader in ReadFromFile: the ELNOLIO format when True, the base class format
    ''' otherwise.
    ''' </summary>
    Property IsFileELNOLIO() As Boolean
        Get
            Return mIsFileELNOLIO
        End Get
        Set(value As Boolean)
            mIsFileELNOLIO = value
        End Set
    End Property

    Property Koeff1() As Double
        Get
            Return mKoeff1
        End Get
        Set(value As Double)
            mKoeff1 = value
        End Set
    End Property

    Property Koeff2() As Double
        Get
            Return mKoeff2
        End Get
        Set(value As Double)
            mKoeff2 = value
        End Set
    End Property

    Property Koeff3() As Double
        Get
            Return mKoeff3
        End Get
        Set(value As Double)
            mKoeff3 = value
        End Set
    End Property

    Property IsSP() As Boolean
        Get
            Return mIsSP
        End Get
        Set(value As Boolean)
            mIsSP = value
        End Set
    End Property

    Property IsSchwere() As Boolean
        Get
            Return mIsSchwere
        End Get
        Set(value As Boolean)
            mIsSchwere = value
        End Set
    End Property

    Property WithKoeff() As Boolean
        Get
            Return mWithKoeff
        End Get
        Set(value As Boolean)
            mWithKoeff = value
        End Set
    End Property

    ''' <summary>
    ''' Readers call this to create points, so every point in this list is a ClsELNOLIOPunkt.
    ''' </summary>
    Public Overrides Function CreatePunkt() As Object
        Return New ClsELNOLIOPunkt
    End Function

    ''' <summary>
    ''' The list is cleared before anything else, so even an empty filename or a failed read leaves
    ''' no points. On success the three coefficients are copied, WithKoeff is set True and IsSchwere
    ''' False, and one point is added per entry, keyed by PKZ, with InterWert going into Ano.
    ''' </summary>
    Public Function ImportKoeffFile(Filename As String) As clsErrCol
        Dim aips As New clsInterPunkte
        Dim ac As clsErrCol
        Me.Clear()
        ImportKoeffFile = New clsErrCol
        If Filename = "" Then
            ImportKoeffFile.AddString("Kein Dateiname angegeben")
        Else
            ac = aips.LiesDatei(Filename, True, True)
            If ac IsNot Nothing Then
                ImportKoeffFile.Add(ac)
            Else
                Me.Koeff1 = aips.Koeff1
                Me.Koeff2 = aips.Koeff2
                Me.Koeff3 = aips.Koeff3
                Me.WithKoeff = True
                Me.IsSchwere = False
                ' INTER_OLD files leave the current SystemLage, SystemHoehe and SystemSchwere
                ' untouched.
                If aips.FileFormat <> "INTER_OLD" Then
                    MyBase.SystemLage = aips.SystemLage
                    MyBase.SystemHoehe = aips.SystemHoehe
                    MyBase.SystemSchwere = aips.SystemSchwere
                End If
                Dim pIntp As clsInterPunkt
                Dim spkt As ClsELNOLIOPunkt
                For i = 0 To aips.Count - 1
                    pIntp = aips.GetByIndex(i)
                    spkt = New ClsELNOLIOPunkt
                    spkt.PKZ = pIntp.PKZ
                    spkt.YStr = pIntp.YStr
                    spkt.XStr = pIntp.XStr
                    spkt.Ano = pIntp.InterWert
                    spkt.Koeff = pIntp.Koeff
                    ' Unlike ReadFromELNOLIOFile, no exception from Add is caught here.
                    Add(spkt.PKZ, spkt)
                Next i
            End If
        End If
        ' An empty collection becomes Nothing, so callers test the result for Nothing rather than
        ' its Count.
        If ImportKoeffFile.Count = 0 Then
            ImportKoeffFile = Nothing
        Else
            ImportKoeffFile.Name = "Fehler beim Import der Stützpunktdatei mit Koeffizienten"
        End If
    End Function

    ''' <summary>
    ''' SetSystemLage is applied first with the current SystemLage, and if it reports errors no
    ''' point is computed. Otherwise points are processed in index order, and the first point that
    ''' returns errors stops the loop, so later points keep their old NormalSchwere.
    ''' </summary>
    Public Function BerechneNormalSchwere() As clsErrCol
        Dim p2Sch As ClsELNOLIOPunkt
        Dim ac As clsErrCol
        BerechneNormalSchwere = Nothing
        ac = SetSystemLage(MyBase.SystemLage)
        If ac Is Nothing Then
            If Me.Count > 0 Then
                For l = 0 To Me.Count - 1
                    p2Sch = GetByIndex(l)
                    ac = p2Sch.BerechneNormalSchwere
                    If ac IsNot Nothing Then Exit For
                Next
            End If
        End If
        If ac IsNot Nothing Then
            ac.Name = "Fehler bei der Berechnung der Nornmalschwere"
        End If

        BerechneNormalSchwere = ac
    End Function

    ''' <summary>
    ''' Uses each point's current NormalSchwere. For example, SchwereMilliGal 981234.5 and
    ''' NormalSchwere 981200.0 give Ano 34.5.
    ''' </summary>
    Public Sub BerechneSchwereAnomalie()
        For l = 0 To Me.Count - 1
            Dim dPoint As ClsELNOLIOPunkt
            dPoint = GetByIndex(l)
            dPoint.Ano = dPoint.SchwereMilliGal - dPoint.NormalSchwere
        Next
    End Sub

    ''' <summary>
    ''' Reverses BerechneSchwereAnomalie, writing into SchwereNPMGal: NormalSchwere 981200.0 plus
    ''' Ano 34.5 gives 981234.5.
    ''' </summary>
    Public Sub BerechneSchwere()
        For l = 0 To Me.Count - 1
            Dim dPoint As ClsELNOLIOPunkt
            dPoint = GetByIndex(l)
            dPoint.SchwereNPMGal = dPoint.NormalSchwere + dPoint.Ano
        Next
    End Sub

    ''' <summary>
    ''' Only the coordinate strings and Ano are carried into the new clsInterPunkte; PKZ and Koeff
    ''' are not copied, unlike in the export functions.
    ''' </summary>
    Public Function PunkteToInterpol() As clsInterPunkte
        PunkteToInterpol = New clsInterPunkte
        Dim dp As ClsELNOLIOPunkt
        Dim aip As clsInterPunkt
        For l = 0 To Me.Count - 1
            dp = GetByIndex(l)
            aip = New clsInterPunkt
            aip.YStr = dp.YStr
            aip.XStr = dp.XStr
            aip.InterWert = dp.Ano
            PunkteToInterpol.AddPunkt(aip)
        Next
    End Function

    ''' <summary>
    ''' Assigns the same status string to SStatus of every point.
    ''' </summary>
    Public Sub SetSchwerestatus(wert As String)
        Dim dp As ClsELNOLIOPunkt
        If Me.Count > 0 Then
            For l = 0 To Me.Count - 1
                dp = GetByIndex(l)
                dp.SStatus = wert
            Next
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        ' A new list reads through the base class format until IsFileELNOLIO is set.
        mIsFileELNOLIO = False
    End Sub

    ''' <summary>
    ''' Collects one message per missing item instead of stopping at the first, so a single point
    ''' can add two messages. A height or coordinate counts as missing when it is blank or starts
    ''' with '*'. For LINIV_OLD, coordinates longer than seven characters are cut in place to their
    ''' first seven, so '1234567.89' becomes '1234567'.
    ''' </summary>
    Function CheckDataForInt() As clsErrCol
        Dim dp As ClsELNOLIOPunkt
        CheckDataForInt = New clsErrCol
        For l = 0 To Me.Count - 1
            dp = GetByIndex(l)
            If Trim(dp.Hoehe) = "" Or Left(dp.Hoehe, 1) = "*" Then
                CheckDataForInt.AddString(dp.PKZ & "   keine Höhe")
            End If
            If dp.YStr = "" Or dp.XStr = "" Or Left(dp.YStr, 1) = "*" Or Left(dp.XStr, 1) = "*" Then
                CheckDataForInt.AddString(dp.PKZ & "   keine oder unvollständige Koordinaten")
            ElseIf LINIVFormat = "LINIV_OLD" Then
                If Len(dp.YStr) > 7 Then
                    dp.YStr = Left(dp.YStr, 7)
                End If
                If Len(dp.XStr) > 7 Then
                    dp.XStr = Left(dp.XStr, 7)
                End If
            End If
        Next
        If CheckDataForInt.Count = 0 Then CheckDataForInt = Nothing
    End Function

    ''' <summary>
    ''' Validation runs only when reading returned Nothing, so a file that produced read errors is
    ''' not also checked by CheckDataForInt.
    ''' </summary>
    Public Overrides Function ReadFromFile(Filename As String) As clsErrCol
        If mIsFileELNOLIO = True Then
            ReadFromFile = ReadFromELNOLIOFile(Filename)
        Else
            ReadFromFile = MyBase.ReadFromFile(Filename)
        End If

        If ReadFromFile Is Nothing Then
            ReadFromFile = CheckDataForInt()
            If ReadFromFile IsNot Nothing Then ReadFromFile.Name = "Die Daten erfüllen nicht die Voraussetzung für eine Interpolation"
        End If
    End Function

    ''' <summary>
    ''' Each point's Koeff and the three list coefficients go to WriteFileAs with True. With no
    ''' points, an empty clsInterPunkte carrying only the coefficients is still written.
    ''' </summary>
    Public Function ExportKoeffToFile(Filename As String) As clsErrCol
        ExportKoeffToFile = Nothing
        Dim aips As New clsInterPunkte
        aips.Koeff1 = mKoeff1
        aips.Koeff2 = mKoeff2
        aips.Koeff3 = mKoeff3
        If Me.Count > 0 Then
            Dim dPunkt As ClsELNOLIOPunkt
            Dim ipunkt As clsInterPunkt
            For l = 0 To Me.Count - 1
                dPunkt = GetByIndex(l)
                ipunkt = New clsInterPunkt
                ipunkt.PKZ = dPunkt.PKZ
                ipunkt.Key = -1
                ipunkt.YStr = dPunkt.YStr
                ipunkt.XStr = dPunkt.XStr
                ipunkt.InterWert = dPunkt.Ano
                ipunkt.Koeff = dPunkt.Koeff
                aips.AddPunkt(ipunkt)
            Next
        End If
        ExportKoeffToFile = aips.WriteFileAs(Filename, True)
        If ExportKoeffToFile IsNot Nothing Then
            ExportKoeffToFile.Name = "Fehler beim Schreiben der Koeffizientendatei"
        End If
    End Function
    ''' <summary>
    ''' Works like ExportKoeffToFile but carries neither Koeff values nor coefficients, and it calls
    ''' WriteFileAs with False.
    ''' </summary>
    Public Function ExportAnoToFile(Filename As String) As clsErrCol
        ExportAnoToFile = Nothing
        Dim aips As New clsInterPunkte
        If Me.Count > 0 Then
            Dim dPunkt As ClsELNOLIOPunkt
            Dim ipunkt As clsInterPunkt
            For l = 0 To Me.Count - 1
                dPunkt = GetByIndex(l)
                ipunkt = New clsInterPunkt
                ipunkt.PKZ = dPunkt.PKZ
                ipunkt.Key = -1
                ipunkt.YStr = dPunkt.YStr
                ipunkt.XStr = dPunkt.XStr
                ipunkt.InterWert = dPunkt.Ano
                aips.AddPunkt(ipunkt)
            Next
        End If
        ExportAnoToFile = aips.WriteFileAs(Filename, False)
        If ExportAnoToFile IsNot Nothing Then
            ExportAnoToFile.Name = "Fehler beim Schreiben der Koeffizientendatei"
        End If
    End Function

    ''' <summary>
    ''' Writes the file directly rather than through clsInterPunkte: a fixed header, then LAGE, HÖHE
    ''' and SCHWERE lines with the system settings, one MakeKoeffString line per point, and Koeff1
    ''' to Koeff3 on separate lines. With no points, no file is opened and Nothing is returned.
    ''' </summary>
    Public Function WriteKoeffToFile(Filename As String) As clsErrCol
        Dim textline As String
        Dim File1 As Integer   ' Filenummer 1
        WriteKoeffToFile = New clsErrCol
        If Me.Count > 0 Then
            File1 = FreeFile()
            Try
                FileOpen(File1, Filename, OpenMode.Output, OpenAccess.Write)
            Catch ex As Exception
                WriteKoeffToFile.AddString("Datei " & Filename & " konnte nicht geöffnet werden")
                WriteKoeffToFile.AddString(ex.Message)
                WriteKoeffToFile.Name = "Fehler beim Schreiben der Koeffizientendatei"
                ' The file was never opened, so returning here needs no FileClose.
                Exit Function
            End Try
            Try
            textline = "Interpolation-Punktdateiformat 20151110"
            PrintLine(File1, textline)
            textline = "LAGE " & MyBase.SystemLage
            PrintLine(File1, textline)
            textline = "HÖHE " & MyBase.SystemHoehe
            PrintLine(File1, textline)
            textline = "SCHWERE " & MyBase.SystemSchwere
            PrintLine(File1, textline)
            If Me.Count > 0 Then
                Dim pSch As ClsELNOLIOPunkt
                For l = 0 To Me.Count - 1
                    pSch = GetByIndex(l)
                    textline = pSch.MakeKoeffString
                    PrintLine(File1, textline)
                Next

            End If
            ' Assigning a Double to a String uses the current culture's number format, so the
            ' decimal separator follows the machine's settings.
            textline = mKoeff1
            PrintLine(File1, textline)
            textline = mKoeff2
            PrintLine(File1, textline)
            textline = mKoeff3
            PrintLine(File1, textline)

            Finally
                ' The file is closed even if a write throws. That exception is not caught here and
                ' reaches the caller.
                FileClose(File1)
            End Try
        End If
        If WriteKoeffToFile.Count = 0 Then
            WriteKoeffToFile = Nothing
        Else
            WriteKoeffToFile.Name = "Fehler beim Schreiben der Koeffizientendatei"
        End If
    End Function

    ''' <summary>
    ''' Two points count as identical when their YM and XM, multiplied by 100 and converted to
    ''' Int64, match, and the first in index order is kept. The conversion rounds to the nearest
    ''' integer, so YM 1234.567 and 1234.5651 both give 123457 and count as the same position.
    ''' </summary>
    Public Function RemoveIdentPunkte() As clsErrCol

        Dim iPunkt As ClsELNOLIOPunkt
        Dim hsl As New SortedList
        Dim duplidx As New ArrayList
        RemoveIdentPunkte = New clsErrCol
        For l = 0 To Me.Count - 1
            iPunkt = GetByIndex(l)
            Dim yl As Int64 = iPunkt.YM * 100
            Dim xl As Int64 = iPunkt.XM * 100
            Try
                ' SortedList.Add throws on an existing key, and the catch records that point's
                ' index as a duplicate.
                hsl.Add(yl.ToString & ";" & xl.ToString, iPunkt)
            Catch
                duplidx.Add(l)
            End Try
        Next
        Dim ix As Integer
        If duplidx.Count > 0 Then
            ' Indices are removed from the highest down so that each removal leaves the positions
            ' still to be removed unshifted.
            For l = duplidx.Count - 1 To 0 Step -1
                ix = duplidx(l)
                iPunkt = GetByIndex(ix)
                RemoveIdentPunkte.AddString("Stützpunkt " & iPunkt.PKZ & " aus Liste entfernt, da bereits lagemäßig vorhanden", 0)
                Me.RemoveAt(ix)
            Next
        End If

        ' Nothing means no point was removed; otherwise the collection lists each removed PKZ.
        If RemoveIdentPunkte.Count = 0 Then
            RemoveIdentPunkte = Nothing
        Else
            RemoveIdentPunkte.ErrCode = 0
        End If
    End Function

    ''' <summary>
    ''' Bounds are inclusive: ya and ye limit YM, and xa and xe limit XM. With ya 100 and ye 200, a
    ''' point at YM 200 is selected. If a lower bound exceeds its upper bound, nothing matches, and
    ''' Nothing is returned instead of an empty list.
    ''' </summary>
    Public Function SelectPunkteByArea(ya As Double, xa As Double, ye As Double, xe As Double) As ArrayList

        Dim iPunkt As ClsELNOLIOPunkt
        SelectPunkteByArea = New ArrayList
        For l = 0 To Me.Count - 1
            iPunkt = GetByIndex(l)

            If iPunkt.YM >= ya And iPunkt.YM <= ye And iPunkt.XM >= xa And iPunkt.XM <= xe Then
                SelectPunkteByArea.Add(iPunkt)
            End If

        Next

        If SelectPunkteByArea.Count = 0 Then
            SelectPunkteByArea = Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads one point per line. Blank lines and lines starting with '*' are skipped but still
    ''' counted. A line rejected by SetELNOLIOData adds its messages under 'Zeile n' and its point
    ''' is dropped, and a PKZ rejected by Add adds the exception text, so one bad line does not stop
    ''' the read.
    ''' </summary>
    Public Overridable Function ReadFromELNOLIOFile(ByVal Filename As String) As clsErrCol
        Dim File1 As Integer   ' Filenummer 1
        Dim fileline As String = ""
        Dim sSCH As ClsELNOLIOPunkt = Nothing
        Dim LineCount As Integer
        ReadFromELNOLIOFile = New clsErrCol
        Dim spRet As clsErrCol = Nothing
        Dim isvoll As Boolean = False

        If Not System.IO.File.Exists(Filename) Then
            ReadFromELNOLIOFile.AddString("Punktinformationsdatei " & Filename & " nicht gefunden")
            Exit Function
        End If

        Try
            File1 = FreeFile()
            FileOpen(File1, Filename, OpenMode.Input, OpenAccess.Read)
        Catch
            ReadFromELNOLIOFile.AddString("Fehler beim Öffnen: " & Err.Description)
            Exit Function
        End Try

        Try
            Do Until EOF(File1)
                LineCount = LineCount + 1
                fileline = LineInput(File1)
                If Not isvoll Then
                    If Not Trim(fileline) = "" Then
                        If Not Left(fileline, 1) = "*" Then
                            sSCH = CreatePunkt()
                            ' The zero-based line in the file, so the third line gets 2.
                            sSCH.IdxZeile = LineCount - 1
                            spRet = sSCH.SetELNOLIOData(fileline)
                            If spRet IsNot Nothing Then ' Fehler beim Setzen der Daten
                                spRet.Name = "Zeile " & LineCount.ToString
                                ReadFromELNOLIOFile.Add(spRet)
                                sSCH = Nothing
                            Else
                                Try
                                    Add(sSCH.PKZ, sSCH)
                                Catch ex As Exception
                                    ReadFromELNOLIOFile.AddString(ex.Message)
                                End Try
                            End If
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception
            ' This path closes the file and returns without recording Filename.
            ReadFromELNOLIOFile.AddString("Allgemeiner Fehler: " & Err.Description)
            FileClose(File1)
            Exit Function
        End Try
        ' Filename is recorded even when some lines failed.
        MyBase.Filename = Filename
        ' An import with no points is an error. When points were imported but messages exist, a
        ' line giving the number of collected entries is put first, and ErrCode is set to 0.
        If MyBase.Count = 0 Then
            ReadFromELNOLIOFile.AddString("Keine Punktdaten importiert")
        ElseIf ReadFromELNOLIOFile.Count > 0 Then
            ReadFromELNOLIOFile.InsertString(ReadFromELNOLIOFile.Count & " Datensätze mit Fehlern")
            ReadFromELNOLIOFile.ErrCode = 0
        End If

        FileClose(File1)
        If ReadFromELNOLIOFile.Count = 0 Then
            ReadFromELNOLIOFile = Nothing
        Else
            ReadFromELNOLIOFile.Name = "Fehler beim Lesen der ELNOLIO-Punktdatei " & Filename
        End If
    End Function

    ''' <summary>
    ''' Returns the PKZ of every point whose Schwere is blank, or Nothing when every point has a
    ''' value.
    ''' </summary>
    Public Function IsNPExists() As clsErrCol
        IsNPExists = New clsErrCol
        Dim spkt As ClsELNOLIOPunkt = Nothing
        For i = 0 To Me.Count - 1
            spkt = GetByIndex(i)
            If Trim(spkt.Schwere) = "" Then
                IsNPExists.AddString(spkt.PKZ)
            End If
        Next
        If IsNPExists.Count = 0 Then IsNPExists = Nothing
    End Function


End Class
