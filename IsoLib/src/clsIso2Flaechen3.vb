' Builds the cell list from a grid of points and stores or restores it in a line-based text
' format. IniByGitter and ReadFromOpenFileByGitter both create one cell per four neighbouring grid
' points in the same column-major order, so a file written by WriteToOpenFile is read back into
' matching positions. The first computes each cell's mean, while the second takes the means and
' scale indices from the file. Every cell object is made through CreateFlaeche.
Imports PelroRix
Imports System.IO

Partial Public Class clsIso2Flaechen
    ''' <summary>
    ''' Starts with an empty list; the grid dimensions are set later by IniByGitter or
    ''' ReadFromOpenFileByGitter.
    ''' </summary>
    Public Sub New()
        MyBase.New()


    End Sub

    ''' <summary>
    ''' Replaces all cells with those of rGitter. The dimensions are the point counts minus one, and
    ''' the cell at column i, y j uses the points gpi = j + i * AnzPunkteY (LU), gpi + 1 (RU), gpi +
    ''' AnzPunkteY (LO) and gpi + AnzPunkteY + 1 (RO). With 3 points along y, cell i = 1, j = 1 uses
    ''' points 4, 5, 7 and 8 and lands at list index 1 * 2 + 1 = 3.
    ''' </summary>
    Public Function IniByGitter(ByVal rGitter As clsIso2GitterPunkte) As clsErrCol
        Dim ErrCol As clsErrCol = Nothing
        Dim rFlaeche As clsIso2Flaeche
        Dim gpi As Integer
        Try
            ClearFlaechen()

            AnzY = CInt(rGitter.AnzPunkteY - 1)
            AnzX = CInt(rGitter.AnzPunkteX - 1)
            GiLi = rGitter.GiLi
            YMin = rGitter.YMin
            XMin = rGitter.XMin


            For i = 0 To rGitter.AnzPunkteX - 2
                For j = 0 To rGitter.AnzPunkteY - 2

                    rFlaeche = CType(CreateFlaeche(), clsIso2Flaeche)

                    gpi = CInt(j + i * rGitter.AnzPunkteY)

                    rFlaeche.GP_LU = CType(rGitter.Item(gpi), clsIso2Gitterpunkt)
                    rFlaeche.GP_RU = CType(rGitter.Item(gpi + 1), clsIso2Gitterpunkt)
                    rFlaeche.GP_LO = CType(rGitter.Item(CInt(gpi + rGitter.AnzPunkteY)), clsIso2Gitterpunkt)
                    rFlaeche.GP_RO = CType(rGitter.Item(CInt(gpi + rGitter.AnzPunkteY + 1)), clsIso2Gitterpunkt)

                    rFlaeche.BerechneMittelwert()

                    Me.Add(rFlaeche)

                Next j
            Next i
            ' The value range is refreshed for the new cells. Groups and scales are not reapplied,
            ' so a scale has to be set again before IdxItemScala means anything.
            BerechneMinMaxWert()
        Catch ex As Exception
            ' Any failure is returned as a message, and the cells added before it remain in the
            ' list.
            ErrCol = New clsErrCol("Fehler in Funktion clsIso2Flaechen.IniByGitter: " & ex.Message)
        End Try
        Return ErrCol

    End Function
    ''' <summary>
    ''' Overridable factory for the cells. An override must return a clsIso2Flaeche or a subclass of
    ''' it, because callers cast the result.
    ''' </summary>
    Public Overridable Function CreateFlaeche() As Object
        Return New clsIso2Flaeche
    End Function

    ''' <summary>
    ''' Writes comment lines starting with '*', the marker line ISOFLAECHEN; and one 'mean;scale
    ''' index' line per cell in list order. Then follow the ordinary scale with its colours and,
    ''' after SCHWELLWERTFLAECHEN;, the threshold scale with its colours. Colours are written only
    ''' when their scale exists, and the numbers use ToString in the current culture.
    ''' </summary>
    Public Function WriteToOpenFile(ByVal wr As System.IO.StreamWriter) As PelroRix.clsErrCol
        Dim ErrCol As clsErrCol = Nothing
        Dim i As Integer
        Dim Cmd As String


        Dim rIsoFl As PelroRix.clsErrCol

        rIsoFl = New PelroRix.clsErrCol

        Cmd = "*Isoflaecheninformationen"
        wr.WriteLine(Cmd)
        Cmd = "*Mittelwert;IdxItemScala"
        wr.WriteLine(Cmd)

        Cmd = "ISOFLAECHEN;"
        wr.WriteLine(Cmd)

        Dim rIsoFlaeche As clsIso2Flaeche

        For i = 0 To Count - 1

            rIsoFlaeche = CType(Me.Item(i), clsIso2Flaeche)
            Cmd = rIsoFlaeche.Mittelwert.ToString & ";" & rIsoFlaeche.IdxItemScala.ToString
            wr.WriteLine(Cmd)


        Next i

            If Not (mScala Is Nothing) Then
                ErrCol = mScala.WriteToOpenFile(wr)
                If Not (ErrCol Is Nothing) Then
                    rIsoFl.Add(ErrCol)
                End If
                If Not mColors Is Nothing Then
                    ErrCol = mColors.WriteToOpenFile(wr)
                    If Not (ErrCol Is Nothing) Then
                        rIsoFl.Add(ErrCol)
                    End If
                End If

            End If
            If Not (mScalaBBG Is Nothing) Then
                Cmd = "SCHWELLWERTFLAECHEN;"
                wr.WriteLine(Cmd)

                ErrCol = mScalaBBG.WriteToOpenFile(wr)
                If Not (ErrCol Is Nothing) Then
                    rIsoFl.Add(ErrCol)
                End If
                If Not mColorsBBG Is Nothing Then
                    ErrCol = mColorsBBG.WriteToOpenFile(wr)
                    If Not (ErrCol Is Nothing) Then
                        rIsoFl.Add(ErrCol)
                    End If
                End If

            End If

            ' Nothing signals success; otherwise the named collection of nested messages is
            ' returned.
            If rIsoFl.Count = 0 Then
                Return Nothing
            Else
                rIsoFl.Name = "Fehler beim Schreiben der Isoflächen"
                Return rIsoFl
            End If

    End Function
    ''' <summary>
    ''' Reads what WriteToOpenFile wrote, taking the grid sizes from rGitter. Cells are appended, so
    ''' the list should be empty beforehand for the index layout to hold.
    ''' </summary>
    Public Function ReadFromOpenFileByGitter(ByVal sr As StreamReader, ByVal rGitter As clsIso2GitterPunkte) As clsErrCol
        Dim ErrCol As PelroRix.clsErrCol = Nothing
        Dim ErrColIsoFl As PelroRix.clsErrCol

        Dim Cmd As String
        Dim CmdLine() As String

        Dim rFlaeche As clsIso2Flaeche
        Dim gpi As Integer

        ErrColIsoFl = New PelroRix.clsErrCol

        mAnzY = CInt(rGitter.AnzPunkteY - 1)
        mAnzX = CInt(rGitter.AnzPunkteX - 1)
        mGili = rGitter.GiLi
        mYMin = rGitter.YMin
        mXMin = rGitter.XMin


        ' Skips blank lines and '*' lines until the ISOFLAECHEN marker. At end of file, the cell
        ' lines are skipped and scale reading starts at once.
        Do
            Cmd = sr.ReadLine
            If Cmd Is Nothing Then
                GoTo lese_Scala
            End If
            If Not Cmd.Trim = "" Then
                If Not Cmd.Substring(0, 1) = "*" Then
                    CmdLine = Split(Cmd, ";")
                    If CmdLine(0) = "ISOFLAECHEN" Then
                        Exit Do
                    End If
                End If
            End If

        Loop

        Try
            ' Reads one line per cell in the order written, attaching each cell to the grid points
            ' IniByGitter would use. The mean and the scale index come from the file instead of
            ' being recomputed.
            For i = 0 To CInt(rGitter.AnzPunkteX - 2)
                For j = 0 To rGitter.AnzPunkteY - 2
                    Cmd = sr.ReadLine
                    CmdLine = Split(Cmd, ";")

                    rFlaeche = CType(CreateFlaeche(), clsIso2Flaeche)

                    gpi = CInt(j + i * rGitter.AnzPunkteY)

                    rFlaeche.GP_LU = CType(rGitter.Item(gpi), clsIso2Gitterpunkt)
                    rFlaeche.GP_RU = CType(rGitter.Item(gpi + 1), clsIso2Gitterpunkt)
                    rFlaeche.GP_LO = CType(rGitter.Item(CInt(gpi + rGitter.AnzPunkteY)), clsIso2Gitterpunkt)
                    rFlaeche.GP_RO = CType(rGitter.Item(CInt(gpi + rGitter.AnzPunkteY + 1)), clsIso2Gitterpunkt)

                    rFlaeche.Mittelwert = CDbl(CmdLine(0))
                    rFlaeche.IdxItemScala = CInt(CmdLine(1))
                    Me.Add(rFlaeche)
                Next
            Next

        Catch ex As Exception
            ' A short or malformed line ends reading: neither scale is read, and the message is
            ' returned.
            ErrColIsoFl.AddString(ex.Message)
            GoTo skip_Lesen

        End Try

lese_Scala:
        Dim rScala As New clsScala
        ' A scale or colour set replaces the current one only when it was read without error and
        ' is not empty.
        ErrCol = rScala.ReadFromOpenFile(sr)
        If Not (ErrCol Is Nothing) Then
            ErrColIsoFl.Add(ErrCol)
        ElseIf rScala.Count > 0 Then
            mScala = rScala
        End If

        Dim rCol As New clsIsoColors
        ErrCol = rCol.ReadFromOpenFile(sr)
        If Not (ErrCol Is Nothing) Then
            ErrColIsoFl.Add(ErrCol)
        ElseIf rCol.Count > 0 Then
            mColors = rCol
        End If

        ' Seeks the SCHWELLWERTFLAECHEN marker; without it, the threshold scale and its colours
        ' stay as they were.
        Do
            Cmd = sr.ReadLine
            If Cmd Is Nothing Then
                GoTo skip_Lesen
            End If
            If Not Cmd.Trim = "" Then
                If Not Cmd.Substring(0, 1) = "*" Then
                    CmdLine = Split(Cmd, ";")
                    If CmdLine(0) = "SCHWELLWERTFLAECHEN" Then
                        Exit Do
                    End If
                End If
            End If

        Loop

        rScala = New PelroRix.clsScala()
        ErrCol = rScala.ReadFromOpenFile(sr)
        If Not (ErrCol Is Nothing) Then
            ErrColIsoFl.Add(ErrCol)
        ElseIf rScala.Count > 0 Then
            mScalaBBG = rScala
        End If

        rCol = New clsIsoColors()
        ErrCol = rCol.ReadFromOpenFile(sr)
        If Not (ErrCol Is Nothing) Then
            ErrColIsoFl.Add(ErrCol)
        ElseIf rCol.Count > 0 Then
            mColorsBBG = rCol
        End If

skip_Lesen:
        If ErrColIsoFl.Count = 0 Then
            ErrColIsoFl = Nothing
        Else
            ErrColIsoFl.Name = "Fehler beim Lesen der Informationen zu Isoflächen"
        End If

        Return ErrColIsoFl
    End Function
End Class
