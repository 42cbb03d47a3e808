' Keeps a height grid, the isolines traced through it and the iso-areas built on it consistent
' with each other, and saves and loads all three as one sectioned text file. Interpol or
' SetAusmasseSoll supplies the target extent. IniGitter then builds the grid and fills each
' point's height through the interpolation. MakeIsolinien or one of the MakeIsoFlaechen methods
' derive lines or areas from that grid. mStatus is a bit set recording which products are current;
' WriteToOpenFile stores it in the header so that ReadFromFile knows which sections follow. Apart
' from MakeIsolinienAlt, which returns a Long, the producing and file methods report problems
' through a returned clsErrCol, where Nothing means nothing was collected.
Imports PelroRix

Public Class clsIso3
    'Klasse ist verantwortlich für die Absicherung der Konsitenz aller Daten

    Private Const VERSION_ISOFILE As String = "20170522"
    ''' <summary>
    ''' Height marker for grid points without a value; MakeIsolinien skips any cell that has exactly
    ''' this value at one of its four corners.
    ''' </summary>
    Private Const GCG_NOVALUE As Integer = 999999

    'Statusbits; bei einem Statuswechsel mithilfe der Properties und der entsprechenden Prozeduren z.B. Gitter
    Private Const STATUS_NO As Integer = 0
    Private Const STATUS_GITTER As Integer = 1
    Private Const STATUS_LINIEN As Integer = 2
    Private Const STATUS_FLAECHEN_ONLY As Integer = 4
    Private Const STATUS_SCALA_FLAECHEN As Integer = 8
    Private Const STATUS_SCALA_SCHWELLWERT As Integer = 16
    Private Const STATUS_SCALAFLAECHEN_TO_FLAECHE As Integer = 32
    Private Const STATUS_SCALASCHWELLWERT_TO_FLAECHE As Integer = 64
    ''' <summary>
    ''' 1 Or 4 Or 8 Or 32 = 45; the getters report complete only when all four of these bits are
    ''' present.
    ''' </summary>
    Private Const STATUS_FLAECHEN_COMPLETE As Integer = STATUS_GITTER Or STATUS_FLAECHEN_ONLY Or STATUS_SCALA_FLAECHEN Or STATUS_SCALAFLAECHEN_TO_FLAECHE
    ''' <summary>
    ''' 1 Or 4 Or 16 Or 64 = 85. Each area method clears the other mode's TO_FLAECHE bit (32 or 64)
    ''' before setting its own mask, so after such a call at most one of the two complete states
    ''' holds.
    ''' </summary>
    Private Const STATUS_SCHWELLWERT_COMPLETE As Integer = STATUS_GITTER Or STATUS_FLAECHEN_ONLY Or STATUS_SCALA_SCHWELLWERT Or STATUS_SCALASCHWELLWERT_TO_FLAECHE

    Private Const M_NO As Integer = 0
    Private Const M_UP As Integer = 1
    Private Const M_DOWN As Integer = 2

    'Fehlercodes; Dabei haben die VB-Fehlercodes Vorrang
    Private Const ERR_NORAM As Integer = -5001
    Private Const ERR_NORAM_GITTER As Integer = -5002
    Private Const ERR_NORAM_ISO As Integer = -5002

    ''' <summary>
    ''' Marker for "no reference date": ReadHeaderFromOpenFile starts mDatumBezug at this value and
    ''' reports a missing BEZUGSDATUM when it is still equal after reading.
    ''' </summary>
    Private Const ANNO_TOBAC As String = "01.01.1900"

    ''' <summary>
    ''' Bit set of STATUS_ values, changed through SetStatus, reset to STATUS_NO at the start of
    ''' ReadFromFile and replaced wholesale by the header's UMFANG value.
    ''' </summary>
    Private mStatus As Integer
    ''' <summary>
    ''' Target extent, filled by the Interpol setter through GetMinMax or by SetAusmasseSoll;
    ''' IniGitter derives the grid bounds from these four values.
    ''' </summary>
    Private mYMinSoll As Double
    Private mXMinSoll As Double
    Private mYMaxSoll As Double
    Private mXMaxSoll As Double

    ''' <summary>
    ''' Grid bounds actually chosen by IniGitter, which can lie outside the Soll extent after
    ''' snapping to the grid spacing.
    ''' </summary>
    Private mYMin As Double
    Private mXMin As Double
    Private mYMax As Double
    Private mXMax As Double
    ''' <summary>
    ''' Created empty with the instance; ReadFromFile replaces mGitter outright, but mIsoL and mIsoF
    ''' only when their section was read without error.
    ''' </summary>
    Private mGitter As New clsIso2GitterPunkte
    Private mIsoL As New clsIso2Linien
    Private mIsoF As New clsIso2Flaechen

    ''' <summary>
    ''' Both start at -1. IniGitter or ReadFromFile sets the grid spacing, and MakeIsolinien or
    ''' ReadFromFile sets the interval. The edge offsets of MakeIsolinienAlt and MakeIsolinien2 are
    ''' scaled by mDIsoGili, so they are only meaningful once it has been set.
    ''' </summary>
    Private mDIsoGili As Double = -1.0
    Private mDIsoHoeli As Double = -1.0

    Private mInterpol As clsInterpol

    'File/Backup-Variablen;
    Private mDatumBezug As Date

    Private mFileBezug As String

    ''' <summary>
    ''' Set by MakeIsolinien, MakeIsoFlaechenByMinMax and MakeIsoFlaechenByScala; cleared only when
    ''' WriteToOpenFile finishes without collecting any message.
    ''' </summary>
    Private mChangedIso As Boolean

    Public ReadOnly Property ChangedIso() As Boolean
        Get
            ChangedIso = mChangedIso
        End Get
    End Property

    Property FileBezug() As String

        Get
            FileBezug = mFileBezug
        End Get


        Set(ByVal ipStrFile As String)
            mFileBezug = ipStrFile
            ' The last write time goes through its short date string and back through CDate, which
            ' drops the time of day; both conversions follow the current culture.
            mDatumBezug = CDate(IO.File.GetLastWriteTime(mFileBezug).ToShortDateString())

        End Set
    End Property

    ReadOnly Property DatumBezug() As Date
        Get
            DatumBezug = Me.mDatumBezug
        End Get
    End Property
    'xmin, ymin, XMax, YMax ist hier nicht das Gitter, sondern die Interpolationszentren, die mResultierenden Gitterwerte können darüber hinausgehen
    ReadOnly Property YMinSoll() As Double
        Get
            Return Me.mYMinSoll
        End Get
    End Property
    ReadOnly Property XMinSoll() As Double
        Get
            Return Me.mXMinSoll
        End Get
    End Property
    ReadOnly Property YMaxSoll() As Double
        Get
            Return Me.mYMaxSoll
        End Get
    End Property
    ReadOnly Property XMaxSoll() As Double
        Get
            Return Me.mXMaxSoll
        End Get
    End Property
    ReadOnly Property IsIsolinienComplete() As Boolean
        Get
            ' Checks only the line bit, which MakeIsolinien sets and ReadFromFile clears when the
            ' line section fails to load.
            If (mStatus And STATUS_LINIEN) = STATUS_LINIEN Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Property IsIsoFlaechenComplete() As Boolean
        Get
            ' All bits of the 45 mask must be set; for example a status of 1 + 4 + 8 without 32
            ' reports False.
            If (mStatus And STATUS_FLAECHEN_COMPLETE) = STATUS_FLAECHEN_COMPLETE Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            ' The passed value is not read: any assignment clears bit 32, so the getter returns
            ' False until an area method sets the mask again.
            Call SetStatus(STATUS_SCALAFLAECHEN_TO_FLAECHE, False)
        End Set
    End Property

    Property IsSchwellFlaechenComplete() As Boolean
        Get
            If (mStatus And STATUS_SCHWELLWERT_COMPLETE) = STATUS_SCHWELLWERT_COMPLETE Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Likewise ignores the value and clears bit 64, so the threshold state reads as
            ' incomplete afterwards.
            Call SetStatus(STATUS_SCALASCHWELLWERT_TO_FLAECHE, False)
        End Set
    End Property


    Property Interpol() As clsInterpol
        Get
            Return mInterpol
        End Get
        Set(ByVal Value As clsInterpol)
            ' Value must not be Nothing, because GetMinMax is then called on it. That call hands
            ' over the four Soll fields and is how the target extent for IniGitter is obtained; a
            ' later SetAusmasseSoll overrides it.
            mInterpol = Value
            'Bereich setzen
            mInterpol.GetMinMax(mYMinSoll, mXMinSoll, mYMaxSoll, mXMaxSoll)
        End Set
    End Property
    ReadOnly Property Gitter() As clsIso2GitterPunkte
        Get
            Gitter = mGitter
        End Get
    End Property
    ReadOnly Property IsoL() As clsIso2Linien
        Get
            Return mIsoL '(ehemals eigene Property)
        End Get
    End Property
    ReadOnly Property IsoLinien() As ArrayList
        Get
            ' Reads the current mIsoL on each access, so after ReadFromFile replaces mIsoL it
            ' reflects the loaded lines; GetNearestLinie scans this list.
            Return mIsoL.colIsoL
        End Get
    End Property
    ReadOnly Property IsoFlaechen() As clsIso2Flaechen
        Get
            Return mIsoF
        End Get
    End Property

    Property DIsoHoeli() As Double
        Get
            Return mDIsoHoeli
        End Get
        Set(ByVal Value As Double)
            mDIsoHoeli = Value
        End Set
    End Property

    Property DIsoGili() As Double
        Get
            Return mDIsoGili
        End Get
        Set(ByVal Value As Double)
            mDIsoGili = Value
        End Set
    End Property

    Public Function MakeIsoFlaechenGrpBySchwellwert(ByVal Schwellwert As Double, ByVal UseSchwellwert As Integer) As clsErrCol
        ' Overload without a scale; MakeScalierungBySchwellwert then receives Nothing for rScala.
        Return MakeIsoFlaechenGrpBySchwellwert(Schwellwert, Nothing, UseSchwellwert)
    End Function
    Public Function MakeIsoFlaechenByMinMax(ByVal Abstufung As Double, ByVal rScala As clsScala) As clsErrCol
        ' Abstufung is turned into text with the current culture's ToString, so the decimal
        ' separator that the string overload receives follows that culture.
        Return MakeIsoFlaechenByMinMax(Abstufung.ToString, rScala)
    End Function
    'Rührt keine Flächenumringe an
    Public Function MakeIsoFlaechenGrpBySchwellwert(ByVal Schwellwert As Double, ByVal rScala As clsScala, ByVal UseSchwellwert As Integer) As clsErrCol
        ' Grouping and the group outline polygons are built only when the threshold scaling
        ' returned no error; otherwise that error is passed back unchanged.
        Dim e As clsErrCol = Nothing

        'Setzt IsoFlächen auf MinMax
        e = MakeIsoFlaechenBySchwellwert(Schwellwert, rScala, UseSchwellwert)
        If e Is Nothing Then
            ' UseSchwellwert picks the MakeGruppen2 arguments. Values 2 and 4 use (1, False).
            ' Value 3 runs (0, False) and then (2, True), so it makes two grouping passes before
            ' the outlines are built. Value 5 and any other value use (0, False).
            Select Case UseSchwellwert
                Case 2
                    Call IsoFlaechen.MakeGruppen2(1, False)
                Case 4
                    Call IsoFlaechen.MakeGruppen2(1, False)
                Case 5
                    Call IsoFlaechen.MakeGruppen2(0, False)
                Case 3
                    Call IsoFlaechen.MakeGruppen2(0, False)
                    Call IsoFlaechen.MakeGruppen2(2, True)
                Case Else
                    Call IsoFlaechen.MakeGruppen2(0, False)
            End Select
            ' The outlines are rebuilt after grouping, so they follow whichever grouping the mode
            ' produced.
            Call IsoFlaechen.MakeGrpUmringPolygone()
        End If

        Return e
    End Function
    'Setzt IsoFlächen auf MinMax
    Private Function MakeIsoFlaechenBySchwellwert(ByVal Schwellwert As Double, ByVal rScala As clsScala, ByVal UseSchwellwert As Integer) As clsErrCol
        Dim e As clsErrCol = Nothing

        Try
            ' Existing areas are reused, and only an empty set is initialised from the grid. If
            ' that initialisation fails, the method returns at once without touching the status.
            If mIsoF.Count = 0 Then
                e = mIsoF.IniByGitter(mGitter)
                If e IsNot Nothing Then
                    GoTo Label_Exit
                End If
                Call SetStatus(STATUS_GITTER, True)
            End If
            Call mIsoF.MakeScalierungBySchwellwert(Schwellwert, rScala, UseSchwellwert)
            ' Bit 32 is cleared before the 85 mask is set, so IsIsoFlaechenComplete turns False
            ' while IsSchwellFlaechenComplete turns True. Unlike the MinMax and Scala variants,
            ' this path leaves ChangedIso as it was.
            Call SetStatus(STATUS_SCALAFLAECHEN_TO_FLAECHE, False)
            Call SetStatus(STATUS_SCHWELLWERT_COMPLETE, True)
        Catch ex As Exception
            ' Every exception, whatever its kind, becomes a clsErrCol carrying its message; any
            ' status bits already set before the failure stay set.
            e = New clsErrCol(ex.Message) 'Speicherüberlauf
        End Try
Label_Exit:
        Return e
    End Function

    Public Function MakeIsoFlaechenByMinMax(ByVal Abstufung As String, ByVal rScala As clsScala) As clsErrCol

        ' This variant has no Try, so exceptions from the scaling reach the caller. On success bit
        ' 64 is cleared and the 45 mask set, which makes the min/max scaling the current area
        ' mode.
        Dim e As clsErrCol = Nothing
        'Setzt IsoFlächen auf MinMax
        If mIsoF.Count = 0 Then
            e = mIsoF.IniByGitter(mGitter)
            If e IsNot Nothing Then
                GoTo Label_Exit
            End If
        End If
        Call mIsoF.MakeScalierungByMinMax(Abstufung, rScala)
        Call SetStatus(STATUS_SCALASCHWELLWERT_TO_FLAECHE, False)
        Call SetStatus(STATUS_FLAECHEN_COMPLETE, True)
        'Status setzen
        mChangedIso = True
Label_Exit:
        Return e
    End Function
    'Setzt IsoFlächen auf MinMax
    Public Function MakeIsoFlaechenByScala(ByVal rScala As clsScala) As clsErrCol
        ' Only attaches the scale to the areas and calls no scaling routine, yet marks the same 45
        ' mask and ChangedIso as MakeIsoFlaechenByMinMax.
        Dim e As clsErrCol = Nothing

        If mIsoF.Count = 0 Then
            e = mIsoF.IniByGitter(mGitter)
            If e IsNot Nothing Then
                GoTo Label_Exit
            End If
        End If
        mIsoF.Scala = rScala
        'Status setzen
        mChangedIso = True
        Call SetStatus(STATUS_SCALASCHWELLWERT_TO_FLAECHE, False)
        Call SetStatus(STATUS_FLAECHEN_COMPLETE, True)
Label_Exit:
        Return e
    End Function

    Public Function MakeIsolinien(ByRef hoeli As Double) As clsErrCol
        ' Traces isolines cell by cell. Each square of four neighbouring grid points is tested
        ' against every interval multiple lying within its corner heights. BILIISO2 finds where
        ' that level crosses the cell edges, and each pair of crossings becomes one segment in a
        ' per-cell clsIso2GitterQLinien. The cells are handed to mIsoL and combined once at the
        ' end by AddIsolinien. On an exception the message is returned, and the line bit and
        ' ChangedIso stay as they were.
        Dim gl As clsIso2GitterQLinien
        Dim Idx As Long
        Dim L As Long
        Dim HWer(3) As Double
        Dim k As Integer
        Dim K4S(3) As Integer, S4S(3) As Double
        Dim NLoe As Integer

        Dim gp As clsIso2Gitterpunkt, gp2 As clsIso2Gitterpunkt, gp3 As clsIso2Gitterpunkt, gp4 As clsIso2Gitterpunkt
        Dim HWerMax As Double, HWerMin As Double
        Dim HWerMin4 As Double, HWerMax4 As Double
        Dim HWert As Double
        Dim i As Integer
        Dim m As Long, n As Long
        Dim m2 As Integer, Lo As Integer, i2 As Integer
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double, xMitte As Double, yMitte As Double

        Dim ErrCol As New clsErrCol

        Try
            'HWerMin/Max ist besser auf die Interpolationszentren
            If mInterpol IsNot Nothing Then
                HWerMax = mInterpol.SUnd(0)
                HWerMin = mInterpol.SUnd(0)
                For i = 0 To mInterpol.nSP - 1
                    If mInterpol.SUnd(i) > HWerMax Then HWerMax = mInterpol.SUnd(i)
                    If mInterpol.SUnd(i) < HWerMin Then HWerMin = mInterpol.SUnd(i)
                Next i
            Else
                HWerMax = mGitter.HMax
                HWerMin = mGitter.HMin
            End If
            ' A non-positive hoeli asks for a default: a tenth of the whole-number part of the
            ' range, but at least 0.02. For example, a range of 12.1 to 57.3 gives Int(45.2) = 45
            ' and hoeli = 4.5, while a range of 0.15 gives Int(0.15) = 0 and the floor of 0.02
            ' applies. The chosen value goes back to the caller through ByRef.
            If hoeli <= 0 Then
                hoeli = Int(HWerMax - HWerMin) / 10
                If hoeli <= 0.02 Then
                    hoeli = 0.02
                End If
            End If
            mDIsoHoeli = hoeli
            ' The old lines are cleared before any cell is processed, so a failure part way leaves
            ' mIsoL holding only what was added for the cells done so far.
            mIsoL.Clear()
            mIsoL.Abstand = hoeli
            For m = 0 To mGitter.AnzPunkteX - 2 'X-Richtung nur erster bis zum vorletzter Gitterpunkt, da jede Gitterzelle
                For n = 0 To mGitter.AnzPunkteY - 2 'Y-Richtung nur erster bis zum vorletzter Gitterpunkt, da jede Gitterzelle
                    gl = New clsIso2GitterQLinien
                    Idx = n + m * mGitter.AnzPunkteY 'Index des ersten Punktes (oben links)

                    ' Points are stored with Y running fastest (index n + m * AnzPunkteY). For
                    ' each cell, gp is the first corner, gp2 the next point in Y, gp3 the next
                    ' point in X and gp4 the diagonal corner. A grid with fewer than two points in
                    ' either direction yields no cells.
                    gp = mGitter(Idx)
                    gp2 = mGitter(Idx + 1)
                    gp3 = mGitter(Idx + mGitter.AnzPunkteY)
                    gp4 = mGitter(Idx + mGitter.AnzPunkteY + 1)
                    HWer(0) = gp.H
                    HWer(1) = gp2.H
                    HWer(2) = gp3.H
                    HWer(3) = gp4.H
                    ' A cell with any corner equal to GCG_NOVALUE gets a max of -1 below a min of
                    ' 1, so the level loop is skipped and an empty cell result is added.
                    If (HWer(0) = GCG_NOVALUE) Or (HWer(1) = GCG_NOVALUE) Or (HWer(2) = GCG_NOVALUE) Or (HWer(3) = GCG_NOVALUE) Then
                        HWerMax4 = -1
                        HWerMin4 = 1
                    Else
                        HWerMin4 = gp.H
                        HWerMax4 = gp.H
                        'Für jede Gitterzelle die Homin/Max Ermitteln' und damit die Schleife eingrenzen
                        Call modFB712EngTools.AktMinMax(gp2.H, HWerMin4, HWerMax4)
                        Call modFB712EngTools.AktMinMax(gp4.H, HWerMin4, HWerMax4)
                        Call modFB712EngTools.AktMinMax(gp3.H, HWerMin4, HWerMax4)

                        ' The corner min and max are snapped inward to multiples of the interval,
                        ' giving the first and last level inside the cell. For example, corners
                        ' 12.3, 14.9, 13.0 and 11.7 with interval 1 give 11.7 -> 12 and 14.9 ->
                        ' 14, so levels 12, 13 and 14 are traced. When no multiple lies between
                        ' them, max falls below min and the cell is skipped.
                        HWerMin4 = Math.Ceiling(HWerMin4 / DIsoHoeli) * DIsoHoeli
                        HWerMax4 = Math.Floor(HWerMax4 / DIsoHoeli) * DIsoHoeli
                    End If
                    If HWerMax4 >= HWerMin4 Then
                        'nimmt jede Isolinien-Wert der Zelle
                        For m2 = 0 To CInt(Math.Abs((HWerMax4 - HWerMin4) / DIsoHoeli) + 1) - 1
                            HWert = HWerMin4 + m2 * DIsoHoeli
                            'Wenn 3-4 überkreuzt
                            'Aufrufen der Iso-Linie für jede Gitterzelle
                            Call BILIISO2(HWer, HWert, NLoe, K4S, S4S)
                            ' With more than one segment, crossings 0-1 and 2-3 would be joined by
                            ' default. GetStreckeByLoesung measures each of these pairs in cell
                            ' units, and when both exceed sqrt(1/2), half the unit cell's
                            ' diagonal, TauscheLoesungen re-pairs them.
                            If NLoe > 1 Then
                                Dim sAll As Double = Me.GetStreckeByLoesung(0, K4S, S4S)
                                Dim sAll2 As Double = Me.GetStreckeByLoesung(2, K4S, S4S)
                                If sAll > Math.Sqrt(1 / 2) And sAll2 > Math.Sqrt(1 / 2) Then
                                    Call TauscheLoesungen(K4S, S4S)
                                End If
                            End If

                            ' Crossings are consumed in pairs: k walks through K4S and S4S, the
                            ' first of each pair becomes the segment start and the second its end.
                            ' Edge 1 lies at gp.Y along X, edge 2 at gp.X + GiLi along Y, edge 3
                            ' at gp.Y + GiLi along X and edge 4 at gp.X along Y. For example, K4S
                            ' = (1, 4) with S4S = (0.5, 1) gives a segment from (gp.X + 0.5 GiLi,
                            ' gp.Y) to (gp.X, gp.Y + GiLi).
                            k = 0
                            For Lo = 1 To NLoe
                                For i2 = 1 To 2
                                    If K4S(k) = 1 Then
                                        x1 = gp.X + S4S(k) * mGitter.GiLi
                                        y1 = gp.Y
                                    ElseIf K4S(k) = 2 Then
                                        x1 = gp.X + mGitter.GiLi
                                        y1 = gp.Y + S4S(k) * mGitter.GiLi
                                    ElseIf K4S(k) = 3 Then
                                        x1 = gp.X + S4S(k) * mGitter.GiLi
                                        y1 = gp.Y + mGitter.GiLi
                                    ElseIf K4S(k) = 4 Then
                                        x1 = gp.X
                                        y1 = gp.Y + S4S(k) * mGitter.GiLi
                                    End If
                                    If i2 = 1 Then
                                        yMitte = y1 : xMitte = x1
                                    ElseIf i2 = 2 Then
                                        y2 = y1 : x2 = x1
                                        L = CLng(L = gl.AddLinie(yMitte, xMitte, y2, x2, HWert, 0))
                                    End If
                                    k += 1
                                Next i2
                            Next Lo
                        Next m2
                    End If
                    ' The cell's segments are handed over even when the cell produced none, and a
                    ' fresh gl is created for the next cell.
                    L = mIsoL.AddGitterlinien(gl.Gitterlinien)
                    gl = Nothing

                Next n
            Next m
            ' The collected pieces are turned into isolines only after every cell has been handed
            ' over; the line bit and ChangedIso are set only when this point is reached without an
            ' exception.
            Call mIsoL.AddIsolinien()
            Call SetStatus(STATUS_LINIEN, True)
            mChangedIso = True

        Catch ex As Exception
            Call ErrCol.AddString(ex.Message)
        End Try
        ' Nothing signals success, so callers test for Nothing rather than for an empty
        ' collection.
        If ErrCol.Count = 0 Then
            ErrCol = Nothing
        End If

        Return ErrCol
    End Function

    ''' <summary>
    ''' Re-pairs the four crossings of a cell so that crossing 0 gets a different partner; both
    ''' arrays are swapped together, so each edge keeps its fraction. If crossings 0 and 3 lie on
    ''' opposite edges (numbers differing by 2), entries 1 and 2 are swapped, otherwise entries 1
    ''' and 3. For example, K4S = (1, 2, 3, 4) has |1 - 4| = 3, so entries 1 and 3 swap, giving (1,
    ''' 4, 3, 2) and the pairs 1-4 and 3-2.
    ''' </summary>
    Private Sub TauscheLoesungen(ByRef K4S() As Integer, ByRef S4S() As Double)
        Dim i1 As Integer = K4S(0)
        Dim i2 As Integer = K4S(1)
        Dim i3 As Integer = K4S(2)
        Dim i4 As Integer = K4S(3)
        'tausche Idx2 mit Idx3
        Dim s As Double = S4S(1)
        Dim k As Integer = K4S(1)
        If Math.Abs(i1 - i4) = 2 Then
            K4S(1) = K4S(2)
            S4S(1) = S4S(2)
            K4S(2) = k
            S4S(2) = s
        Else
            K4S(1) = K4S(3)
            S4S(1) = S4S(3)
            K4S(3) = k
            S4S(3) = s
        End If
    End Sub
    'Startidx = 0, oder 2
    Private Function GetStreckeByLoesung(ByVal StartIdxLoesung As Integer, ByRef K4S() As Integer, ByRef S4S() As Double) As Double
        ' Builds cell-unit coordinates x and y from crossing i = StartIdxLoesung and its partner j
        ' = i + 1, using S or 1 - S depending on the edge combination, and returns their Euclidean
        ' length. For example, K4S(i) = 1 with S = 0.3 and K4S(j) = 2 with S = 0.6 give x = 0.6
        ' and y = 1 - 0.3 = 0.7, a length of about 0.92. An edge number outside 1 to 4 leaves x
        ' and y at 0 and returns 0.
        Dim x As Double, y As Double
        Dim i As Integer
        i = StartIdxLoesung
        Dim j As Integer = i + 1
        If K4S(i) = 1 Then
            x = S4S(j)
            If K4S(j) = 2 Then
                y = 1 - S4S(i)
            Else
                y = S4S(i)
            End If
        ElseIf K4S(i) = 2 Then
            y = 1 - S4S(j)
            If K4S(j) = 3 Then
                x = 1 - S4S(i)
            Else
                x = S4S(i)
            End If
        ElseIf K4S(i) = 3 Then
            x = 1 - S4S(j)
            If K4S(j) = 4 Then
                y = S4S(i)
            Else
                y = 1 - S4S(i)
            End If
        ElseIf K4S(i) = 4 Then
            y = S4S(j)
            If K4S(j) = 1 Then
                x = S4S(i)
            Else
                x = 1 - S4S(i)
            End If
        End If
        Return Math.Sqrt(x * x + y * y)
    End Function

    ''' <summary>
    ''' Edge-walking trace that does not use BILIISO2. For each cell edge it steps through interval
    ''' multiples from the start corner towards the end corner, interpolates the crossing linearly
    ''' and pairs it with the next edge the same level crosses. Interpol must be assigned, because
    ''' its support values are read without a check. Returns the last value received from AddLinie
    ''' or AddGitterlinien, or ERR_NORAM after any exception, and leaves ChangedIso unchanged.
    ''' </summary>
    Public Function MakeIsolinienAlt(ByRef hoeli As Double) As Long
        Dim gl As clsIso2GitterQLinien
        Dim i As Long, m As Long
        Dim k As Long
        Dim L As Long
        Dim m1 As Long
        Dim f(3) As Double
        Dim x As Double, y As Double, x2 As Double, y2 As Double, HWert As Double
        Dim HWertL As Double
        Dim HWerMax As Double, HWerMin As Double
        Dim gp As clsIso2Gitterpunkt, gp2 As clsIso2Gitterpunkt, gp3 As clsIso2Gitterpunkt, gp4 As clsIso2Gitterpunkt
        Dim dH As Double
        Try
            'HWerMin/Max ist besser auf die Interpolationszentren
            HWerMax = mInterpol.SUnd(0)
            HWerMin = mInterpol.SUnd(0)
            For i = 0 To mInterpol.nSP - 1
                If mInterpol.SUnd(i) > HWerMax Then HWerMax = mInterpol.SUnd(i)
                If mInterpol.SUnd(i) < HWerMin Then HWerMin = mInterpol.SUnd(i)
            Next i
            If hoeli <= 0 Then
                hoeli = Int(HWerMax - HWerMin) / 10
                If hoeli <= 0.02 Then
                    hoeli = 0.02
                End If
            End If
            mDIsoHoeli = hoeli
            mIsoL.Clear()
            mIsoL.Abstand = hoeli
            For m = 0 To mGitter.AnzPunkteX - 2 'X-Richtung nur erster bis zum vorletzter Gitterpunkt, da jede Gitterzelle
                For k = 0 To mGitter.AnzPunkteY - 2 'Y-Richtung nur erster bis zum vorletzter Gitterpunkt, da jede Gitterzelle
                    gl = New clsIso2GitterQLinien
                    i = k + m * mGitter.AnzPunkteY 'Index des ersten Punktes (oben links)

                    ' f holds the height change along each edge going round the cell: f(0) from gp
                    ' to gp2, f(1) from gp2 to gp4, f(2) from gp4 to gp3 and f(3) from gp3 to gp.
                    ' Its sign decides whether an edge is walked upwards or downwards; a flat edge
                    ' yields no level.
                    gp = mGitter(i)
                    gp2 = mGitter(i + 1)
                    gp3 = mGitter(i + mGitter.AnzPunkteY)
                    gp4 = mGitter(i + mGitter.AnzPunkteY + 1)
                    '		-> j
                    f(0) = gp2.H - gp.H
                    '	/	  |
                    '  v		f(3)	f(1)
                    ' i		  |
                    '		<-f(2)
                    '		->j     Querrichtung
                    '	^	  |
                    '	|	f(0)	f(2)
                    ' i			  |
                    ' 		<-f(1)
                    f(1) = gp4.H - gp2.H
                    f(2) = gp3.H - gp4.H
                    f(3) = gp.H - gp3.H
                    'Richtung: y
                    If f(0) >= 0 Then
                        ' On a rising edge the walk starts at the first multiple above gp.H and
                        ' continues while the level is below gp2.H; for example, gp.H = 12.3 with
                        ' interval 1 gives Int(12.3) + 1 = 13. A level equal to gp.H itself is not
                        ' taken on a rising edge.
                        m1 = CLng(Int(gp.H / hoeli) + 1)
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert < gp2.H
                            HWertL = HWert
                            ' dH places the crossing linearly: the level's distance from the start
                            ' corner over the whole edge change, times mDIsoGili. For example,
                            ' gp.H = 12.3, gp2.H = 14.3 and level 13 give dH = mDIsoGili * 0.7 / 2
                            ' = 0.35 mDIsoGili from gp towards gp2.
                            If f(0) <> 0 Then
                                'Eben oder nach unten fallnd
                                dH = mDIsoGili * Math.Abs(HWert - gp.H) / Math.Abs(f(0))
                            Else
                                dH = 0
                            End If
                            'Neu
                            y = gp.Y + dH
                            x = gp.X
                            ' The end point goes on the first of the remaining edges whose end
                            ' heights bracket the level, checked in the order gp2-gp4 and then
                            ' gp4-gp3; otherwise it is placed on gp3-gp without testing that edge.
                            If (HWert <= gp2.H And HWert >= gp4.H) Or (HWert > gp2.H And HWert < gp4.H) Then
                                y2 = gp2.Y
                                If f(1) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                                Else
                                    dH = 0
                                End If
                                x2 = gp2.X + dH
                            ElseIf (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            Else
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            End If
                            ' HWertL keeps the level from before the step, so the segment is
                            ' stored with the level it was computed for. The last argument is 1
                            ' for levels from rising edges and 2 for falling ones.
                            HWert += hoeli
                            L = gl.AddLinie(y, x, y2, x2, HWertL, 1)
                        Loop
                    ElseIf f(0) <> 0 Then
                        ' On a falling edge the walk starts at Int(gp.H / hoeli) multiples, which
                        ' can equal gp.H itself, and steps down while the level is still above
                        ' gp2.H. For example, gp.H = 14 with interval 1 starts at 14, not 13.
                        m1 = CLng(Int(gp.H / hoeli))
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert > gp2.H
                            HWertL = HWert
                            If f(0) <> 0 Then
                                'Eben oder nach unten fallnd
                                dH = mDIsoGili * Math.Abs(HWert - gp.H) / Math.Abs(f(0))
                            Else
                                dH = 0
                            End If
                            'Neu
                            y = gp.Y + dH
                            x = gp.X
                            If (HWert <= gp2.H And HWert >= gp4.H) Or (HWert > gp2.H And HWert < gp4.H) Then
                                y2 = gp2.Y
                                If f(1) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                                Else
                                    dH = 0
                                End If
                                x2 = gp2.X + dH
                            ElseIf (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            Else
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            End If
                            HWert -= hoeli
                            L = gl.AddLinie(y, x, y2, x2, HWertL, 2)
                        Loop
                    End If
                    'Richtung: x
                    If f(1) >= 0 Then
                        m1 = CLng(Int(gp2.H / hoeli) + 1)
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert < gp4.H
                            HWertL = HWert
                            y = gp2.Y
                            If f(1) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                            Else
                                dH = 0
                            End If
                            x = gp2.X + dH
                            If (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                'Fehler; Aktueller Punkt auf Abstand entlang Strecken x2 - x1
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            ElseIf (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            Else
                                GoTo Label_Next_1
                            End If
                            L = gl.AddLinie(y, x, y2, x2, HWertL, 1)
Label_Next_1:
                            HWert += hoeli
                        Loop
                    ElseIf f(1) <> 0 Then
                        m1 = CLng(Int(gp2.H / hoeli))
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert > gp4.H
                            HWertL = HWert
                            y = gp2.Y
                            If f(1) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                            Else
                                dH = 0
                            End If
                            x = gp2.X + dH
                            If (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                'Fehler; Aktueller Punkt auf Abstand entlang Strecken x2 - x1
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            ElseIf (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            Else
                                GoTo Label_Next_2
                            End If
                            L = gl.AddLinie(y, x, y2, x2, HWertL, 2)
Label_Next_2:
                            HWert -= hoeli
                        Loop
                    End If

                    'Richtung y
                    If f(2) >= 0 Then
                        m1 = CLng(Int(gp4.H / hoeli) + 1)
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert < gp3.H
                            HWertL = HWert
                            If f(2) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                            Else
                                dH = 0
                            End If
                            y = gp4.Y - dH
                            x = gp4.X
                            If (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                                L = gl.AddLinie(y, x, y2, x2, HWertL, 1)
                            End If
                            HWert += hoeli
                        Loop
                    ElseIf f(2) <> 0 Then
                        m1 = CLng(Int(gp4.H / hoeli))
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert > gp3.H
                            HWertL = HWert
                            If f(2) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                            Else
                                dH = 0
                            End If
                            y = gp4.Y - dH
                            x = gp4.X
                            If (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                                L = gl.AddLinie(y, x, y2, x2, HWertL, 2)
                            End If
                            HWert -= hoeli
                        Loop
                    End If
                    ' Each cell's segments go to mIsoL before the next cell is processed;
                    ' AddIsolinien runs once after all cells.
                    L = mIsoL.AddGitterlinien(gl.Gitterlinien)
                    gl = Nothing
                Next k
            Next m
            Call mIsoL.AddIsolinien()
            Call SetStatus(STATUS_LINIEN, True)

        Catch ex As Exception
            ' Any exception ends the whole run with ERR_NORAM. The line bit is not set, and mIsoL
            ' keeps whatever was added before the failure.
            L = ERR_NORAM
        End Try

        Return L
    End Function

    ''' <summary>
    ''' Uses the same edge-walking trace as MakeIsolinienAlt but reports through a clsErrCol. It
    ''' collects exception messages, plus a message with code 0 for each cell whose CheckIsoLinien
    ''' count is positive. Flagged cells do not stop the run, and the line bit is set once all cells
    ''' are done. Interpol must be assigned, and ChangedIso is left unchanged.
    ''' </summary>
    Public Function MakeIsolinien2(ByRef hoeli As Double) As clsErrCol
        Dim gl As clsIso2GitterQLinien
        Dim i As Long, m As Long
        Dim k As Long
        Dim m1 As Long
        Dim f(3) As Double
        Dim x As Double, y As Double, x2 As Double, y2 As Double, HWert As Double
        Dim HWertL As Double
        Dim HWerMax As Double, HWerMin As Double
        Dim gp As clsIso2Gitterpunkt, gp2 As clsIso2Gitterpunkt, gp3 As clsIso2Gitterpunkt, gp4 As clsIso2Gitterpunkt
        Dim dH As Double

        Dim errCol As New clsErrCol

        Try
            'HWerMin/Max ist besser auf die Interpolationszentren
            HWerMax = mInterpol.SUnd(0)
            HWerMin = mInterpol.SUnd(0)
            For i = 0 To mInterpol.nSP - 1
                If mInterpol.SUnd(i) > HWerMax Then HWerMax = mInterpol.SUnd(i)
                If mInterpol.SUnd(i) < HWerMin Then HWerMin = mInterpol.SUnd(i)
            Next i
            If hoeli <= 0 Then
                hoeli = Int(HWerMax - HWerMin) / 10
                If hoeli <= 0.02 Then
                    hoeli = 0.02
                End If
            End If
            mDIsoHoeli = hoeli
            mIsoL.Clear()
            mIsoL.Abstand = hoeli
            For m = 0 To mGitter.AnzPunkteX - 2 'X-Richtung nur erster bis zum vorletzter Gitterpunkt, da jede Gitterzelle
                For k = 0 To mGitter.AnzPunkteY - 2 'Y-Richtung nur erster bis zum vorletzter Gitterpunkt, da jede Gitterzelle
                    gl = New clsIso2GitterQLinien
                    i = k + m * mGitter.AnzPunkteY 'Index des ersten Punktes (oben links)

                    gp = mGitter(i)
                    gp2 = mGitter(i + 1)
                    gp3 = mGitter(i + mGitter.AnzPunkteY)
                    gp4 = mGitter(i + mGitter.AnzPunkteY + 1)
                    '		-> j
                    f(0) = gp2.H - gp.H
                    '	/	  |
                    '  v		f(3)	f(1)
                    ' i		  |
                    '		<-f(2)
                    '		->j     Querrichtung
                    '	^	  |
                    '	|	f(0)	f(2)
                    ' i			  |
                    ' 		<-f(1)
                    f(1) = gp4.H - gp2.H
                    f(2) = gp3.H - gp4.H
                    f(3) = gp.H - gp3.H
                    'Richtung: y
                    If f(0) >= 0 Then
                        m1 = CLng(Int(gp.H / hoeli) + 1)
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert < gp2.H
                            HWertL = HWert
                            If f(0) <> 0 Then
                                'Eben oder nach unten fallnd
                                dH = mDIsoGili * Math.Abs(HWert - gp.H) / Math.Abs(f(0))
                            Else
                                dH = 0
                            End If
                            'Neu
                            y = gp.Y + dH
                            x = gp.X
                            If (HWert <= gp2.H And HWert >= gp4.H) Or (HWert > gp2.H And HWert < gp4.H) Then
                                y2 = gp2.Y
                                If f(1) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                                Else
                                    dH = 0
                                End If
                                x2 = gp2.X + dH
                            ElseIf (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            Else
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            End If
                            HWert += hoeli
                            gl.AddLinie(y, x, y2, x2, HWertL, 1)
                        Loop
                    ElseIf f(0) <> 0 Then
                        m1 = CLng(Int(gp.H / hoeli))
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert > gp2.H
                            HWertL = HWert
                            If f(0) <> 0 Then
                                'Eben oder nach unten fallnd
                                dH = mDIsoGili * Math.Abs(HWert - gp.H) / Math.Abs(f(0))
                            Else
                                dH = 0
                            End If
                            'Neu
                            y = gp.Y + dH
                            x = gp.X
                            If (HWert <= gp2.H And HWert >= gp4.H) Or (HWert > gp2.H And HWert < gp4.H) Then
                                y2 = gp2.Y
                                If f(1) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                                Else
                                    dH = 0
                                End If
                                x2 = gp2.X + dH
                            ElseIf (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            Else
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            End If
                            HWert -= hoeli
                            gl.AddLinie(y, x, y2, x2, HWertL, 2)
                        Loop
                    End If
                    'Richtung: x
                    If f(1) >= 0 Then
                        m1 = CLng(Int(gp2.H / hoeli) + 1)
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert < gp4.H
                            HWertL = HWert
                            y = gp2.Y
                            If f(1) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                            Else
                                dH = 0
                            End If
                            x = gp2.X + dH
                            If (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                'Fehler; Aktueller Punkt auf Abstand entlang Strecken x2 - x1
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            ElseIf (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            Else
                                GoTo Label_Next_1
                            End If
                            gl.AddLinie(y, x, y2, x2, HWertL, 1)
Label_Next_1:
                            HWert += hoeli
                        Loop
                    ElseIf f(1) <> 0 Then
                        m1 = CLng(Int(gp2.H / hoeli))
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert > gp4.H
                            HWertL = HWert
                            y = gp2.Y
                            If f(1) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp2.H) / Math.Abs(f(1))
                            Else
                                dH = 0
                            End If
                            x = gp2.X + dH
                            If (HWert <= gp4.H And HWert >= gp3.H) Or (HWert > gp4.H And HWert < gp3.H) Then
                                If f(2) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                                Else
                                    dH = 0
                                End If
                                'Fehler; Aktueller Punkt auf Abstand entlang Strecken x2 - x1
                                y2 = gp4.Y - dH
                                x2 = gp4.X
                            ElseIf (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                            Else
                                GoTo Label_Next_2
                            End If
                            gl.AddLinie(y, x, y2, x2, HWertL, 2)
Label_Next_2:
                            HWert -= hoeli
                        Loop
                    End If

                    'Richtung y
                    If f(2) >= 0 Then
                        m1 = CLng(Int(gp4.H / hoeli) + 1)
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert < gp3.H
                            HWertL = HWert
                            If f(2) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                            Else
                                dH = 0
                            End If
                            y = gp4.Y - dH
                            x = gp4.X
                            If (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                                gl.AddLinie(y, x, y2, x2, HWertL, 1)
                            End If
                            HWert += hoeli
                        Loop
                    ElseIf f(2) <> 0 Then
                        m1 = CLng(Int(gp4.H / hoeli))
                        HWert = CDbl(CStr(hoeli * m1))
                        Do While HWert > gp3.H
                            HWertL = HWert
                            If f(2) <> 0 Then
                                dH = mDIsoGili * Math.Abs(HWert - gp4.H) / Math.Abs(f(2))
                            Else
                                dH = 0
                            End If
                            y = gp4.Y - dH
                            x = gp4.X
                            If (HWert <= gp.H And HWert >= gp3.H) Or (HWert > gp.H And HWert < gp3.H) Then
                                y2 = gp3.Y
                                If f(3) <> 0 Then
                                    dH = mDIsoGili * Math.Abs(HWert - gp3.H) / Math.Abs(f(3))
                                Else
                                    dH = 0
                                End If
                                x2 = gp3.X - dH
                                gl.AddLinie(y, x, y2, x2, HWertL, 2)
                            End If
                            HWert -= hoeli
                        Loop
                    End If
                    mIsoL.AddGitterlinien(gl.Gitterlinien)
                    ' The check runs after the cell's lines were already handed to mIsoL, so
                    ' flagged cells still contribute their segments; the message names the cell by
                    ' the Y and X of gp and gp4.
                    If gl.CheckIsoLinien() > 0 Then
                        errCol.AddString("Das Gitterquadrat " & gp.Y & "," & gp.X & "," & gp4.Y & "," & gp4.X & " enthält mehrere Isolinien zu einem Wert", 0)
                    End If
                    gl = Nothing
                Next k
            Next m
            Call mIsoL.AddIsolinien()
            Call SetStatus(STATUS_LINIEN, True)

        Catch ex As Exception
            errCol.AddString(ex.Message)
        End Try
        If errCol.Count = 0 Then
            errCol = Nothing
        End If
        Return errCol
    End Function

    ''' <summary>
    ''' Builds a fresh grid over the Soll extent and fills every point's height from the
    ''' interpolation. Existing lines and areas are cleared first. The chosen spacing is returned
    ''' through gili and stored as DIsoGili, and HMin and HMax are recomputed from the filled
    ''' points. mStatus is not changed here. Any runtime error, such as a missing Interpol, jumps to
    ''' Label_Err and is reported with the single dimension message.
    ''' </summary>
    Public Function IniGitter(ByRef gili As Double) As clsErrCol
        Dim Idx As Long
        Dim gp As clsIso2Gitterpunkt
        Dim HWert As Double
        Dim e As clsErrCol = Nothing

        Dim errCol As New clsErrCol

        On Error GoTo Label_Err

        If mIsoL IsNot Nothing Then
            mIsoL.Clear()
        End If
        If mIsoF IsNot Nothing Then
            mIsoF.ClearFlaechen()
        End If
        mGitter.ClearGitter()
        ' With a positive gili the bounds are widened outward to multiples of it. For example,
        ' YMinSoll 103.4 and YMaxSoll 187.2 with gili 5 give 100 and 190.
        If gili > 0 Then
            'neu wegen Absturz später
            mGitter.YMin = CDbl(Math.Floor(mYMinSoll / gili)) * gili
            mGitter.XMin = CDbl(Math.Floor(mXMinSoll / gili)) * gili
            mGitter.YMax = CDbl(Math.Ceiling(mYMaxSoll / gili)) * gili
            mGitter.XMax = CDbl(Math.Ceiling(mXMaxSoll / gili)) * gili
        Else
            ' Otherwise the spacing is one twentieth of the larger extent, rounded up; for
            ' example, extents of 430 by 120 give 430 / 200 * 10 = 21.5, so gili = 22. A zero or
            ' negative result falls back to 0.5, and the Soll bounds are then used as they are,
            ' without snapping.
            Dim hDeltaY As Double = mYMaxSoll - mYMinSoll
            Dim hDeltaX As Double = mXMaxSoll - mXMinSoll

            If hDeltaY > hDeltaX Then
                gili = hDeltaY / 200 * 10
            Else
                gili = hDeltaX / 200 * 10
            End If

            gili = Math.Ceiling(gili)
            If gili <= 0 Then
                gili = 0.5
            End If

            mGitter.YMin = mYMinSoll
            mGitter.XMin = mXMinSoll
            mGitter.YMax = mYMaxSoll
            mGitter.XMax = mXMaxSoll
        End If
        mDIsoGili = gili
        mYMin = mGitter.YMin
        mXMin = mGitter.XMin
        mYMax = mGitter.YMax
        mXMax = mGitter.XMax

        Call mGitter.Ini(gili)
        For Idx = 0 To mGitter.AnzPunkte - 1
            gp = CType(mGitter(Idx), clsIso2Gitterpunkt)
            HWert = gp.H
            ' HWert starts as the point's current height and is written back after the call, so
            ' the point keeps whatever value Konvert left there. Only a returned error with
            ' ErrCode -1 stops the fill; any other returned error is ignored.
            e = mInterpol.Konvert(gp.Y, gp.X, HWert)
            If e IsNot Nothing Then
                If e.ErrCode = -1 Then
                    errCol.Add(e)
                    ' Leaving here skips the HMin and HMax pass, so only the points up to the
                    ' failing one have been filled.
                    GoTo Label_Exit
                End If
            End If
            gp.H = HWert
        Next Idx
        ' HMin and HMax are seeded from the first point and widened over all points; MakeIsolinien
        ' falls back to these values when no interpolation is attached.
        If mGitter.AnzPunkte > 0 Then
            gp = mGitter(0)
            mGitter.HMax = gp.H
            mGitter.HMin = gp.H
            For Idx = 0 To mGitter.AnzPunkte - 1
                gp = mGitter(Idx)
                HWert = gp.H
                If HWert < mGitter.HMin Then
                    mGitter.HMin = HWert
                End If
                If HWert > mGitter.HMax Then
                    mGitter.HMax = HWert
                End If
            Next Idx

        End If

        ' The normal path jumps over the error handler to the common exit.
        GoTo Label_Exit

Label_Err:
        errCol.AddString("Dimensionierung überschritten")

Label_Exit:
        ' An empty collection becomes Nothing; otherwise the collection is named as a
        ' grid-initialisation error.
        If errCol.Count > 0 Then
            errCol.Name = "Fehler bei Initialisierung des Isogitters"
        Else
            errCol = Nothing
        End If
        Return errCol

    End Function

    ''' <summary>
    ''' Starts with no status bits. The minima begin at a very large value and the maxima at zero,
    ''' until IniGitter records the real grid bounds.
    ''' </summary>
    Public Sub New()
        mStatus = STATUS_NO
        mYMax = 0
        mXMax = 0
        mYMin = 3.402823E+38
        mXMin = 3.402823E+38
    End Sub

    'Gibt naheste Isolinie zu Punkt, Streckenentfernung zurück
    'yPos: Bildpunkte
    Public Function GetNearestLinie(ByVal yPos As Double, ByVal xPos As Double, ByRef StreckeNearAll As Double) As clsIso2Linie
        ' StreckeNearAll is both the search limit and the result. The caller seeds it, each line
        ' reports its distance through GetNearestDist, and a line replaces the current best only
        ' when it is strictly closer, so on a tie the earlier line wins. When no line beats the
        ' seed, Nothing is returned.
        Dim l As clsIso2Linie = Nothing
        Dim lNear As clsIso2Linie = Nothing

        Dim SNear As Double
        Dim i As Long

        For i = 0 To IsoLinien.Count - 1
            l = CType(IsoLinien(i), clsIso2Linie)
            SNear = l.GetNearestDist(yPos, xPos, StreckeNearAll)
            If SNear < StreckeNearAll Then
                lNear = l
                StreckeNearAll = SNear
            End If
        Next

        Return lNear
    End Function

    ''' <summary>
    ''' Overrides the target extent that would otherwise be taken from Interpol. It only stores the
    ''' values, so IniGitter has to run afterwards for the grid to follow them.
    ''' </summary>
    Public Sub SetAusmasseSoll(ByVal yMin As Double, ByVal xmin As Double, ByVal ymax As Double, ByVal xmax As Double)
        mYMinSoll = yMin
        mXMinSoll = xmin
        mYMaxSoll = ymax
        mXMaxSoll = xmax
    End Sub

    'BILIISO2 gibt keine Warnungen für mehrmaliges aufrufen eines Gitterpunktes mit der selben Iso-Linie zurück
    'clsIso2 filtert diesen speziellen Fall heraus, um eine Warnung zu geben
    Private Sub BILIISO2(ByVal U4S() As Double, ByVal UWER As Double, ByRef NLOE As Integer, ByRef K4S() As Integer, ByRef S4S() As Double)
        ' Goes round the cell in the order gp, gp3, gp4, gp2 (U4S indices 0, 2, 3, 1). For each
        ' edge whose end values bracket UWER, it stores the edge number U in K4S and the fraction
        ' from the edge start in S4S. The test is half-open: a level equal to a corner counts only
        ' on the edge starting at that corner, and a flat edge never passes, so no division by
        ' zero occurs. K4S and S4S need room for four entries.
        Dim NU As Integer
        Dim UA As Double, UE As Double
        Dim n As Integer, U As Integer
        NU = 0
        For U = 1 To 4
            If U = 1 Then
                UA = U4S(0)
                UE = U4S(2)
            ElseIf U = 2 Then
                UA = U4S(2)
                UE = U4S(3)
            ElseIf U = 3 Then
                UA = U4S(3)
                UE = U4S(1)
            ElseIf U = 4 Then
                UA = U4S(1)
                UE = U4S(0)
            End If
            'Kennung Startpunkt
            'hier kommt es vor, dass beide Werte denselben Schnittwert haben, also immer doppelt aufgerufen werden; muss rausgefiltert werden
            'Abgedeckt durch clsIso2
            If (UWER >= UA And UWER < UE) Or (UWER <= UA And UWER > UE) Then
                K4S(NU) = U
                ' Example: U4S = (1, 2, 3, 5) and UWER = 2. Edge 1 runs from 1 to 3 and gives S =
                ' 0.5. Edge 4 runs from U4S(1) = 2 to U4S(0) = 1 and gives S = 0, which is later
                ' flipped to 1. The result is K4S = (1, 4), S4S = (0.5, 1) and NLOE = 1.
                S4S(NU) = (UWER - UA) / (UE - UA)
                NU += 1
            End If
        Next U
        For n = 0 To NU - 1
            ' Edges 3 and 4 run back towards gp's column or row, so their fractions are flipped to
            ' be measured from gp.X or gp.Y; the coordinate mapping in MakeIsolinien relies on
            ' this.
            If K4S(n) >= 3 Then S4S(n) = 1 - S4S(n)
        Next n
        'wegen NU (2er summiert wird, ist NLOE die Anzahl der Linien
        NLOE = CInt(NU / 2)
    End Sub

    ''' <summary>
    ''' Opens FileOut for writing, replacing any existing content, and delegates to WriteToOpenFile.
    ''' The writer is closed in Finally even if that call throws, and such an exception reaches the
    ''' caller. A file that cannot be opened yields a clsErrCol naming it.
    ''' </summary>
    Public Function WriteToFile(ByVal FileOut As String) As clsErrCol
        Dim wr As System.IO.StreamWriter
        Dim e As clsErrCol = Nothing

        Try
            wr = New System.IO.StreamWriter(FileOut)
        Catch
            wr = Nothing
        End Try
        If wr Is Nothing Then
            e = New clsErrCol("Datei " & FileOut & " konnte nicht geöffnet werden")
        Else
            Try
                e = Me.WriteToOpenFile(wr)
            Finally
                wr.Close()
            End Try
        End If
        Return e
    End Function

    Public Function WriteToOpenFile(ByVal wr As System.IO.StreamWriter) As clsErrCol
        ' Writes the sections in the order ReadFromFile reads them: header, grid, the line section
        ' only when the line bit is set, then the area section whenever mIsoF exists. Messages
        ' from all parts are merged into one collection. A write with no messages clears
        ' ChangedIso and returns Nothing; otherwise the collection is named as a warning or an
        ' error according to its ErrCode.
        Dim e As clsErrCol = Nothing
        Dim errCol As New clsErrCol(-2)

        If mGitter Is Nothing Then
            errCol.AddString("Kein Gitter vorhanden")
        Else
            ' With the line bit set but no line object, a message with code 0 is recorded and
            ' writing continues.
            If (mStatus And STATUS_LINIEN) = STATUS_LINIEN Then
                If mIsoL Is Nothing Then
                    errCol.AddString("Keine Isolinien vorhanden", 0)
                End If
            End If
            If (mStatus And STATUS_FLAECHEN_COMPLETE) = STATUS_FLAECHEN_COMPLETE Then
                If mIsoF Is Nothing Then
                    errCol.AddString("Keine Isoflaechen vorhanden", 0)
                End If
            End If
            ' The header carries mStatus as UMFANG, and ReadFromFile uses those bits to decide
            ' which sections follow the grid, so the bits must agree with what is written below.
            e = Me.WriteHeaderToOpenFile(wr)
            If e IsNot Nothing Then
                errCol.Add(e)
            End If
            e = mGitter.WriteToOpenFile(wr)
            If e IsNot Nothing Then
                errCol.Add(e)
            End If
            If (mStatus And STATUS_LINIEN) = STATUS_LINIEN Then
                If mIsoL IsNot Nothing Then
                    e = mIsoL.WriteToOpenFile(wr)
                    If e IsNot Nothing Then
                        errCol.Add(e)
                    End If
                End If
            End If
            If mIsoF IsNot Nothing Then
                e = mIsoF.WriteToOpenFile(wr)
                If e IsNot Nothing Then
                    errCol.Add(e)
                End If
            End If
        End If

        'Behandlung Fehler
        If errCol.Count = 0 Then
            mChangedIso = False
            errCol = Nothing
        ElseIf errCol.ErrCode = 0 Then
            errCol.Name = "Warnung beim Schreiben der Isowerte"
        Else
            errCol.Name = "Fehler beim Schreiben der Isowerte"
        End If
        Return errCol
    End Function

    ''' <summary>
    ''' Writes a "*FARBSCALA" marker line followed by one "R;G;B" line per colour, dropping alpha;
    ''' for example, a colour with R 255, G 128 and B 0 becomes "255;128;0". Every list element must
    ''' be a System.Drawing.Color, or the cast throws. A missing or empty list writes nothing and
    ''' returns an error.
    ''' </summary>
    Public Shared Function WriteColorsToOpenFile(ByVal wr As System.IO.StreamWriter, ByVal rColors As ArrayList) As clsErrCol
        Dim e As clsErrCol = Nothing
        Dim sLine As String = ""

        If rColors Is Nothing Then
            e = New clsErrCol("Keine Farbliste vorhanden")
        ElseIf rColors.Count <= 0 Then
            e = New clsErrCol("Keine Farben vorhanden")
        Else
            sLine = "*FARBSCALA"
            wr.WriteLine(sLine)

            Dim i As Integer
            Dim c As System.Drawing.Color
            For i = 0 To rColors.Count - 1
                c = CType(rColors(i), System.Drawing.Color)
                sLine = c.R.ToString & ";" & c.G.ToString & ";" & c.B.ToString
                wr.WriteLine(sLine)
            Next i
        End If
        Return e
    End Function

    ''' <summary>
    ''' Reads a file written by WriteToOpenFile. The grid is always replaced; the lines and areas
    ''' are replaced only when their sections load. mStatus is reset first and then taken from the
    ''' header's UMFANG, which selects the sections to read, and a section that fails to load has
    ''' its bit cleared. Header errors end the read at once. All messages are gathered into one
    ''' named collection, and Nothing means the file loaded completely.
    ''' </summary>
    Public Function ReadFromFile(ByVal FileIn As String) As clsErrCol
        Dim rd As System.IO.StreamReader = Nothing
        Dim e As New clsErrCol
        Dim e2 As clsErrCol
        Dim isoAct As clsIso2Linien
        Dim Isolf As clsIso2Flaechen
        Dim gitterAct As clsIso2GitterPunkte

        e = New clsErrCol

        ' A missing file returns before mStatus is touched, so the current data stays as it is.
        If Not System.IO.File.Exists(FileIn) Then
            e.AddString("Datei nicht gefunden")
            GoTo Label_Exit
        End If
        mStatus = STATUS_NO
        Try
            'Auslesen der Datei
            rd = New System.IO.StreamReader(FileIn, System.Text.Encoding.Default)
            'Auslesen des Headers
            e2 = Me.ReadHeaderFromOpenFile(rd)
            If e2 IsNot Nothing Then
                e.AddCol(e2)
                ' Jumping out of the Try still runs the Finally block, which closes the reader.
                GoTo Label_Exit
            End If
            'Auslesen der Gitterdaten
            gitterAct = New clsIso2GitterPunkte
            e2 = gitterAct.ReadFromOpenFile(rd)
            If e2 IsNot Nothing Then
                e.Add(e2)
            Else
                Call SetStatus(STATUS_GITTER, True)
            End If
            ' The grid and its spacing are taken even when the grid section reported an error;
            ' only the grid bit depends on success.
            mDIsoGili = gitterAct.GiLi
            mGitter = gitterAct
            ' The line section is read only when the header's UMFANG contained the line bit. On
            ' failure that bit is cleared, and the previous mIsoL and DIsoHoeli stay.
            If (mStatus And STATUS_LINIEN) = 2 Then
                'Auslesen der IsoL
                'Auslesen der Iso-Linien-Daten
                isoAct = New clsIso2Linien
                e2 = isoAct.ReadFromOpenFile(rd)
                If e2 IsNot Nothing Then
                    e.Add(e2)
                    Call SetStatus(STATUS_LINIEN, False)
                Else
                    mDIsoHoeli = isoAct.Abstand
                    mIsoL = isoAct
                End If
            End If
            ' Areas are read against the newly loaded grid, and only when bit 4 came from the
            ' header; a failure clears that bit and keeps the previous mIsoF.
            If (mStatus And STATUS_FLAECHEN_ONLY) = STATUS_FLAECHEN_ONLY Then
                'Auslesen der Iso-Flächen-Daten
                Isolf = New clsIso2Flaechen
                e2 = Isolf.ReadFromOpenFileByGitter(rd, mGitter)
                If e2 IsNot Nothing Then
                    Call SetStatus(STATUS_FLAECHEN_ONLY, False)
                    e.Add(e2)
                Else
                    mIsoF = Isolf
                End If
            End If

            rd.Close()

        Catch ex As Exception
            Call e.AddString(ex.Message)
        Finally
            If rd IsNot Nothing Then
                rd.Close()
            End If
        End Try

Label_Exit:
        If e.Count = 0 Then
            e = Nothing
        Else
            e.Name = "Fehler beim Lesen der Iso-Datei " & FileIn
        End If
        Return e
    End Function
    Public Function ReadHeaderFromOpenFile(ByVal sr As System.IO.StreamReader) As clsErrCol
        ' Skips blank lines and lines starting with "*", then expects five consecutive lines:
        ' VERSION, BEZUGSDATEI, BEZUGSDATUM, ARTINT and UMFANG, in exactly the order
        ' WriteHeaderToOpenFile writes them. A key in the wrong place leaves its default, which
        ' the checks below report. Interpol must be assigned, because the stored ARTINT is
        ' compared with it.
        Dim sLine As String
        Dim e As clsErrCol
        Dim Z() As String
        Dim sVersion As String = ""
        e = New clsErrCol

        ' The reference date and file are reset before reading, so a header without them is
        ' reported rather than keeping earlier values.
        mDatumBezug = CDate(ANNO_TOBAC)
        mFileBezug = ""
        Dim ArtInt As Integer = -1
        sLine = sr.ReadLine
        While Not sLine Is Nothing
            If (Not sLine.Trim = "") Then
                If (Not sLine.Substring(0, 1) = "*") Then 'Anchtung: Leere Felder beim Auslesen von Splitantworten auswerten
                    Z = Split(sLine, ";")
                    If Z(0) = "VERSION" Then
                        sVersion = Z(1)
                    End If
                    sLine = sr.ReadLine
                    Z = Split(sLine, ";")
                    If Z(0) = "BEZUGSDATEI" Then
                        mFileBezug = Z(1)
                    End If
                    sLine = sr.ReadLine
                    Z = Split(sLine, ";")
                    If Z(0) = "BEZUGSDATUM" Then
                        ' CDate parses the date with the current culture; it matches the CStr in
                        ' WriteHeaderToOpenFile only when both run under the same culture
                        ' settings.
                        mDatumBezug = CDate(Z(1))
                    End If
                    sLine = sr.ReadLine
                    Z = Split(sLine, ";")
                    If Z(0) = "ARTINT" Then
                        ArtInt = CInt(Z(1))
                    End If
                    sLine = sr.ReadLine
                    Z = Split(sLine, ";")
                    If Z(0) = "UMFANG" Then
                        ' Replaces every status bit, including any set before the read, with the
                        ' stored mask.
                        mStatus = CInt(Z(1)) 'Formatwechsel
                    End If
                    Exit While
                End If
            End If
            sLine = sr.ReadLine
        End While

        ' The version must match exactly. Any message here, including a mismatch between the
        ' stored and current interpolation kind, makes ReadFromFile stop after the header.
        If sVersion <> VERSION_ISOFILE Then
            e.AddString("Dateiversion wird nicht unterstützt ")
        End If
        If mDatumBezug = CDate(ANNO_TOBAC) Then
            e.AddErrString("Bezugsdatum fehlt")
        End If
        If mFileBezug = "" Then
            e.AddErrString("Name der Bezugsdatei fehlt")
        End If
        If ArtInt < 0 Then
            e.AddErrString("Kennung für Interpolationsart fehlt")
        ElseIf ArtInt <> Me.Interpol.ArtInt Then
            e.AddErrString("Aktuelle Interpolationsart stimmt nicht mit der gespeicherten überein")
        End If

        If e.Count = 0 Then
            e = Nothing
        Else
            e.Name = "Fehler beim Lesen des Headers der Iso-Datei"
        End If
        Return e
    End Function
    Public Function WriteHeaderToOpenFile(ByVal wr As System.IO.StreamWriter) As clsErrCol
        ' Writes a "*Headerdaten" marker, which the reader skips as a comment line, followed by
        ' the five key;value lines in the order ReadHeaderFromOpenFile expects. No message is ever
        ' added to e, so the method returns Nothing; writer failures and a missing Interpol
        ' surface as exceptions.
        Dim sLine As String
        Dim e As New clsErrCol

        sLine = "*Headerdaten"
        wr.WriteLine(sLine)
        sLine = "VERSION" & ";" & VERSION_ISOFILE
        wr.WriteLine(sLine)
        sLine = "BEZUGSDATEI" & ";" & mFileBezug
        wr.WriteLine(sLine)
        ' The date is written with CStr under the current culture.
        sLine = "BEZUGSDATUM" & ";" & CStr(mDatumBezug)
        wr.WriteLine(sLine)
        sLine = "ARTINT" & ";" & Me.Interpol.ArtInt.ToString
        wr.WriteLine(sLine)
        sLine = "UMFANG" & ";" & mStatus.ToString 'Formatwechsel
        wr.WriteLine(sLine)

        If e.Count = 0 Then
            e = Nothing
        Else
            e.Name = "Fehler beim Schreiben der Headerinformationen"
        End If
        Return e
    End Function
    Private Sub SetStatus(ByVal Bits As Integer, ByVal bSet As Boolean)
        ' Status changes other than the direct assignments in New, ReadFromFile and
        ' ReadHeaderFromOpenFile go through here, handing mStatus, the mask and the flag to
        ' ChangeBits; callers pass True to add a mask and False to remove it.
        Call ChangeBits(mStatus, Bits, bSet)
    End Sub
End Class
