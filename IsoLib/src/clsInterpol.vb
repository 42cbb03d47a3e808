' Interpolates a value at arbitrary positions from a set of support points, either by
' inverse-distance weighting computed here in InterStrecke or by multiquadric or natural-neighbour
' routines called on gKT. Points are loaded either at once by IniInterFirst with a clsInterPunkte
' collection, or by IniInterFirst with a count, then one AddSP per point, then IniInterSec. Both
' paths size the shared arrays through DimSP, which must run after mArtInt is set because what it
' allocates depends on the method. Konvert then answers queries from that state, and setting
' ToBreak aborts loading and the distance loop.
Option Explicit

Imports System.Math
Imports System.Exception
Imports KoordtransLib
Imports PelroRix

Public Class clsInterpol
    ''' <summary>
    ''' Method codes tested in DimSP, IniInterSec and Konvert; in Konvert any value other than 1, 2
    ''' or 3 falls through to InterStrecke.
    ''' </summary>
    Public Const ARTINT_DISTANZ As Integer = 0
    Public Const ARTINT_MULTI As Integer = 1
    Public Const ARTINT_NATURAL As Integer = 2
    Public Const ARTINT_MULTIKOEFF As Integer = 3

    ''' <summary>
    ''' Display labels used to name the error collection in the collection overload of
    ''' IniInterFirst.
    ''' </summary>
    Public Const STRARTINT_DISTANZ As String = "Entfernungsabhängig"
    Public Const STRARTINT_MULTI As String = "Multiquadratisch"
    Public Const STRARTINT_NATURAL As String = "Natural Neighbour"
    Public Const STRARTINT_MULTIKOEFF As String = "Multiquadratisch mit Koeffizienten"

    ''' <summary>
    ''' Progress labels exposed through InfoStand; this class itself only sets INIFIRST and INISEC.
    ''' </summary>
    Public Const INFOSTAND_START As String = "Auswertestart"
    Public Const INFOSTAND_INIFIRST As String = "Initialisierung"
    Public Const INFOSTAND_INISEC As String = "Initialisierung Teil2"
    Public Const INFOSTAND_ENDEINI As String = "Initialisierung beendet"
    Public Const INFOSTAND_BERNP As String = "Berechnung der Neupunkte"
    Public Const INFOSTAND_PROT As String = "Protokollierung"
    Public Const INFOSTAND_SAVE As String = "Ergebnisse speichern"
    Public Const INFOSTAND_ENDE As String = "Auswertung beendet"

    Private Const ERR_KOEFF_IRE1 As Integer = -4001
    Private Const ERR_KOEFF_IRE2 As Integer = -4002
    Private Const ERR_KOEFF_IRE3 As Integer = -4003
    Public Const ERR_INT_MULTI_MQ2PUD As Integer = -6003
    Public Const ERR_INT_NAT_INTPPU1 As Integer = -6004
    Public Const ERR_INT_NOSPINRADIUS As Integer = -6001
    Public Const ERR_INT_PRGINTERSTRECKE As Integer = -6002
    Public Const MINDIFFPUNKTABSTAND As Double = 0.001
    ''' <summary>
    ''' Large sentinel that starts the minimum-distance search and serves as the weight of a support
    ''' point that coincides with the query point.
    ''' </summary>
    Private Const MAXDOUBLE As Double = 1.79769313428623E+15
    ''' <summary>
    ''' Select the weight in InterStrecke: 0 gives 1/d², 1 gives 1/d.
    ''' </summary>
    Public Const MODELL_DIST_SHOCH2 As Integer = 0
    Public Const MODELL_DIST_S As Integer = 1
    '************************************************************************************
    Friend mXSP() As Double
    Friend mYSP() As Double
    Friend mSUnd() As Double ' Werte an den Stützpunkten
    ''' <summary>
    ''' Layout: entries 0 to mnSP-1 belong to the points, entries mnSP to mnSP+2 are the three
    ''' global coefficients; with 4 points the array has upper bound 7 and the globals sit at 4, 5
    ''' and 6.
    ''' </summary>
    Friend mUSK() As Double ' Überlagerungskoeffizienten
    ''' <summary>
    ''' Stored as Long, so a fractional radius set through Radius is rounded to a whole number; 0 or
    ''' less switches the radius limit off.
    ''' </summary>
    Private mRadiusMax As Long = 0
    Private mModellDist As Integer = MODELL_DIST_SHOCH2
    ''' <summary>
    ''' Natural-neighbour tables, all allocated with upper bound four times the point count and
    ''' handed to gKT through their first elements together with mMaxAnzVMS and mAnzVMS.
    ''' </summary>
    Private mKST() As Integer
    Private mKSS() As Integer
    Private mMaxAnzVMS As Integer
    Private mAnzVMS As Integer
    Private mKTJ() As Integer
    Private mKTI() As Integer
    Private mSTH() As Double
    Private mATH() As Double
    Private mBTH() As Double
    '*****************************************************************************
    Private mHMX() As Single
    ''' <summary>
    ''' Next free slot for AddSP; reset only by the count overload of IniInterFirst.
    ''' </summary>
    Private miSP As Integer = 0
    Friend mnSP As Integer
    Private mArtInt As Integer = ARTINT_MULTI
    Private mKoeff1 As Double
    Private mKoeff2 As Double
    Private mKoeff3 As Double
    ''' <summary>
    ''' Indices of the support points that took part in the last InterStrecke call, rebuilt on each
    ''' call.
    ''' </summary>
    Private mUsedSP As ArrayList
    ''' <summary>
    ''' Set just before MQ2IN1 runs and left True even when it reports an error; IniInterFirst
    ''' resets it.
    ''' </summary>
    Private mIsStartMQ As Boolean
    Private mToBreak As Boolean = False
    Private mInfoStand As String
    Private mAnzNP As Integer = -1

    Public Property ToBreak() As Boolean
        Get
            Return mToBreak
        End Get
        Set(ByVal Value As Boolean)
            mToBreak = Value
        End Set
    End Property
    Public Property AnzNP() As Integer
        Get
            Return mAnzNP
        End Get
        Set(ByVal Value As Integer)
            mAnzNP = Value
        End Set
    End Property
    Public Property InfoStand() As String
        Get
            Return mInfoStand
        End Get
        Set(ByVal Value As String)
            mInfoStand = Value
        End Set
    End Property
    Public ReadOnly Property IsStartMQ() As Boolean
        Get
            Return mIsStartMQ
        End Get
    End Property
    Public ReadOnly Property YSP() As Double()
        Get
            Return mYSP
        End Get
    End Property
    Public ReadOnly Property XSP() As Double()
        Get
            Return mXSP
        End Get
    End Property
    Public ReadOnly Property SUnd() As Double()
        Get
            Return mSUnd
        End Get
    End Property
    Public ReadOnly Property UsedSP() As ArrayList
        Get
            Return mUsedSP
        End Get
    End Property
    Public ReadOnly Property Koeff1() As Double
        Get
            Return mKoeff1
        End Get
    End Property
    Public ReadOnly Property Koeff2() As Double
        Get
            Return mKoeff2
        End Get
    End Property
    Public ReadOnly Property Koeff3() As Double
        Get
            Return mKoeff3
        End Get
    End Property
    Public ReadOnly Property ArtInt() As Integer
        Get
            Return mArtInt
        End Get
    End Property
    Public ReadOnly Property nSP() As Integer
        Get
            Return mnSP
        End Get
    End Property
    Public Property iSP() As Integer
        Get
            Return miSP
        End Get
        Set(ByVal Value As Integer)
            miSP = Value
        End Set
    End Property
    Public Property Radius() As Double
        Get
            Return mRadiusMax
        End Get
        Set(ByVal Value As Double)
            mRadiusMax = Value
        End Set
    End Property
    ''' <summary>
    ''' Loads every point of rPunkte in collection order and runs the second initialisation step as
    ''' well; returns Nothing on success, otherwise a named collection of all collected errors.
    ''' </summary>
    Public Function IniInterFirst(ByVal ArtInt As Integer, ByVal rPunkte As clsInterPunkte) As clsErrCol
        Dim IPunkt As clsInterPunkt
        Dim Err As clsErrCol
        Dim ErrTemp As clsErrCol
        Dim i As Integer
        Dim WertText As String

        Err = New clsErrCol
        mInfoStand = INFOSTAND_INIFIRST
        mIsStartMQ = False
        ' mArtInt must be set before DimSP, because DimSP decides from it which arrays to
        ' allocate.
        mArtInt = ArtInt

        ' Too few points is recorded but loading continues; the recorded error later blocks the
        ' coefficient write-back.
        If rPunkte.Count < 3 Then
            Err.AddString("Weniger als 3 Stützpunkte vorhanden")
        End If

        DimSP(rPunkte.Count)

        For i = 0 To rPunkte.Count - 1
            If mToBreak Then
                GoTo Ende
            End If
            IPunkt = CType(rPunkte.GetByIndex(i), clsInterPunkt)
            mYSP(i) = IPunkt.Y
            mXSP(i) = IPunkt.X
            mSUnd(i) = IPunkt.InterWert
            ' A point that fails natural-neighbour insertion is reported and skipped in the
            ' tables, but its coordinates and value stay in the arrays.
            If mArtInt = ARTINT_NATURAL Then
                ErrTemp = IniNaturalPunkt(i)
                If Not ErrTemp Is Nothing Then
                    ErrTemp.Name = "Fehler beim Eintrag des Punktes " & IPunkt.PKZ
                    Err.Add(ErrTemp)
                    ErrTemp = Nothing
                    GoTo nextSP
                End If
            End If
            If mArtInt = ARTINT_MULTIKOEFF Then
                mUSK(i) = IPunkt.Koeff
            End If
nextSP:
        Next

        ' The three global coefficients are written only after the loop, into the slots DimSP
        ' reserved behind the per-point ones.
        If mArtInt = ARTINT_MULTIKOEFF Then
            SetKoeff(rPunkte.Koeff1, rPunkte.Koeff2, rPunkte.Koeff3)
        End If

        ErrTemp = IniInterSec()
        If Not ErrTemp Is Nothing Then
            Err.Add(ErrTemp)
        End If

        If Err.Count = 0 Then
            ' On success with plain multiquadric, the solved coefficients are copied back into
            ' each point and the collection, so a later run can use them as ARTINT_MULTIKOEFF
            ' input.
            If mArtInt = ARTINT_MULTI Then
                For i = 0 To rPunkte.Count - 1
                    IPunkt = CType(rPunkte.GetByIndex(i), clsInterPunkt)
                    IPunkt.Koeff = mUSK(i)
                Next
                rPunkte.Koeff1 = mUSK(mnSP + 0)
                rPunkte.Koeff2 = mUSK(mnSP + 1)
                rPunkte.Koeff3 = mUSK(mnSP + 2)
                rPunkte.WithKoeff = True
            End If
        End If

' An abort jumps here from the loop, skipping the coefficient and second-step work.
Ende:
        If mToBreak Then
            Err.AddString("Abbruch durch Anwender")
        End If
        If Err.Count = 0 Then
            Err = Nothing
        Else
            WertText = ""
            ' ARTINT_MULTIKOEFF has no label here, so its error name ends with empty parentheses.
            If mArtInt = ARTINT_MULTI Then
                WertText = STRARTINT_MULTI
            ElseIf mArtInt = ARTINT_NATURAL Then
                WertText = STRARTINT_NATURAL
            ElseIf mArtInt = ARTINT_DISTANZ Then
                WertText = STRARTINT_DISTANZ
            End If
            Err.Name = "Fehler beim Initialisieren der Interpolation (" & WertText & ")"
        End If
        Return Err
    End Function
    ''' <summary>
    ''' First step of the incremental path: sizes the arrays for anzSP points and resets the AddSP
    ''' slot; with fewer than 3 points it returns before DimSP, leaving mArtInt and the arrays from
    ''' any earlier run unchanged.
    ''' </summary>
    Public Function IniInterFirst(ByVal ArtInt As Integer, ByVal anzSP As Integer) As clsErrCol
        Dim Err As clsErrCol

        Err = New clsErrCol
        mIsStartMQ = False


        mInfoStand = INFOSTAND_INIFIRST
        If anzSP < 3 Then
            Err.AddString("Weniger als 3 Stützpunkte vorhanden")
            GoTo Ende
        Else
            miSP = 0
            mArtInt = ArtInt
            DimSP(anzSP)
        End If
Ende:
        If Err.Count = 0 Then
            Err = Nothing
        Else
            Err.Name = "Fehler beim Initialisieren der Interpolation"
        End If
        Return Err
    End Function
    ''' <summary>
    ''' Requires mUSK from DimSP with ARTINT_MULTI or ARTINT_MULTIKOEFF, since it writes behind the
    ''' per-point coefficients at mnSP, mnSP+1 and mnSP+2.
    ''' </summary>
    Public Sub SetKoeff(ByVal Koeff1 As Double, ByVal Koeff2 As Double, ByVal Koeff3 As Double)
        mUSK(mnSP + 0) = Koeff1
        mUSK(mnSP + 1) = Koeff2
        mUSK(mnSP + 2) = Koeff3
    End Sub
    ''' <summary>
    ''' Sets the point count and allocates the method-specific arrays; ReDim drops earlier contents,
    ''' so it must run before any point is stored.
    ''' </summary>
    Private Sub DimSP(ByVal anzSP As Integer)
        mnSP = anzSP
        ReDim mXSP(anzSP)
        ReDim mYSP(anzSP)
        ReDim mSUnd(anzSP)
        If mArtInt = ARTINT_MULTI Or mArtInt = ARTINT_MULTIKOEFF Then
            ReDim mUSK(anzSP + 3)
        ElseIf mArtInt = ARTINT_NATURAL Then
            mMaxAnzVMS = anzSP * 4
            ReDim mKST(mMaxAnzVMS)
            ReDim mKSS(mMaxAnzVMS)
            ReDim mKTJ(mMaxAnzVMS)
            ReDim mKTI(mMaxAnzVMS)
            ReDim mSTH(mMaxAnzVMS)
            ReDim mATH(mMaxAnzVMS)
            ReDim mBTH(mMaxAnzVMS)
        End If
        ' Drops the used-point list of a previous run so UsedSP never refers to old indices.
        If Not mUsedSP Is Nothing Then
            mUsedSP.Clear()
            mUsedSP = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Second step of the incremental path, to be called after all points are added; only
    ''' ARTINT_MULTI has work here, all other methods return Nothing.
    ''' </summary>
    Public Function IniInterSec() As clsErrCol
        Dim Err As clsErrCol

        Err = Nothing
        mInfoStand = INFOSTAND_INISEC

        If mArtInt = ARTINT_MULTI Then
            Err = IniMulti()
        End If

        Return Err
    End Function
    ''' <summary>
    ''' Stores one point in slot miSP; needs the count overload of IniInterFirst first, and
    ''' KoeffWert is used only for ARTINT_MULTIKOEFF.
    ''' </summary>
    Public Function AddSP(ByVal Y As Double, ByVal X As Double, ByVal wert As Double, ByVal KoeffWert As Double) As clsErrCol
        Dim Err As clsErrCol = Nothing
        Dim ErrTemp As clsErrCol


        If mToBreak Then
            Err = New clsErrCol("Abbruch durch Anwender")
        Else
            mYSP(miSP) = Y
            mXSP(miSP) = X
            mSUnd(miSP) = wert

            'Stützpunkte eintragen
            If mArtInt = ARTINT_NATURAL Then
                ErrTemp = IniNaturalPunkt(miSP)
                If Not ErrTemp Is Nothing Then
                    Err = ErrTemp
                    ErrTemp = Nothing
                End If
            ElseIf mArtInt = ARTINT_MULTIKOEFF Then
                mUSK(miSP) = KoeffWert
            End If
            ' The slot advances even when natural-neighbour insertion failed, so later points keep
            ' the positions the caller expects.
            miSP += 1

        End If

        Return Err
    End Function
    ''' <summary>
    ''' Stops running loops through mToBreak; for multiquadric it also shrinks the arrays, releasing
    ''' the mnSP² work matrix, and sets the count to 0.
    ''' </summary>
    Public Sub KillThreadByData()
        mToBreak = True
        If mArtInt = ARTINT_MULTI Then
            ReDim mHMX(0)
            ReDim mUSK(0)
            ReDim mSUnd(0)
            mnSP = 0
        End If
    End Sub
    ''' <summary>
    ''' Allocates the work matrix, lets MQ2IN1 solve the multiquadric system and caches the three
    ''' global coefficients; error codes 1 to 3 are turned into readable messages.
    ''' </summary>
    Private Function IniMulti() As clsErrCol
        Dim Err As Integer
        Dim Err1 As clsErrCol
        Dim MaxField As Long
        Dim ex As Exception

        Err1 = Nothing
        ' CLng makes the product a Long, so e.g. 50000 points give 2 500 000 000 without
        ' overflowing Integer.
        MaxField = CLng(mnSP) * mnSP
        Try
            ReDim mHMX(MaxField)
        Catch ex
            ' Allocation failure is returned as an error rather than thrown, since the matrix
            ' grows with the square of the count.
            Return New clsErrCol("Fehler beim Allokieren von " & MaxField & _
                                    " Speichereinheiten des Typ Single. " & ex.Message)
        End Try

        mIsStartMQ = True
        gKT.MQ2IN1(mnSP, mYSP(0), mXSP(0), mSUnd(0), mUSK(0), mHMX(0), Err)
        If Err Then
            Err1 = New clsErrCol
            Err1.Name = "Fehler bei der Initialisierung der Multiqudratischen Interpolation"
            If Err = 1 Then
                Err1.AddString("Fehlerkennung " & Err & ": Weniger als 3 Stützpunkte")
            ElseIf Err = 2 Then
                Err1.AddString("Fehlerkennung " & Err & ": Keine Lösung bei Berechnung der ausgleichenden Ebene (singuläre Matrix). Möglicherweise identische Punkte")
            ElseIf Err = 3 Then
                Err1.AddString("Fehlerkennung " & Err & ": Keine Lösung bei Inversion der Streckenmatrix (singulaere Matrix). Möglicherweise identische Punkte")
            Else
                Err1.AddString("Fehlerkennung " & Err & ": unbekannter Fehler")
            End If

        Else
            Try
                ' The three global coefficients sit behind the point coefficients in mUSK, as
                ' reserved by DimSP.
                mKoeff3 = mUSK(mnSP + 2)
                mKoeff2 = mUSK(mnSP + 1)
                mKoeff1 = mUSK(mnSP + 0)
            Catch ex
                Err1 = New clsErrCol("Zuweisung der Koeffizienten fehlgeschlagen: " & ex.Message)
            End Try
        End If
        Return Err1
    End Function
    Private Function IniNaturalPunkt(ByVal idxPunkt As Integer) As clsErrCol
        Dim Err As Integer
        Dim StrVM As Integer
        Dim Err1 As clsErrCol

        Err1 = Nothing
        ' Passes a one-based point number, so array slot i is sent as i + 1.
        gKT.NATNPEIN(idxPunkt + 1, mYSP(0), mXSP(0), mKST(0), mMaxAnzVMS, mAnzVMS, mKTJ(0), mKTI(0), mSTH(0), mATH(0), mBTH(0), Err, StrVM)
        If Err <> 0 Then
            If Err = 1 Then
                Err1 = New clsErrCol("Fehlerkennung " & Err & ": Überlauf der Tabelle der Mittelsenkrechten")
            ElseIf Err = 2 Then
                Err1 = New clsErrCol("Fehlerkennung " & Err & ":  ein Punkt mit gleicher Lage bereits vorhanden")
            Else
                Err1 = New clsErrCol("Fehlerkennung " & Err & ": unbekannter Fehler")
            End If
        End If
        Return Err1
    End Function
    ''' <summary>
    ''' Interpolates the value at (Y, X) into wert with the method chosen at initialisation; returns
    ''' Nothing on success, otherwise an error collection.
    ''' </summary>
    Public Function Konvert(ByVal Y As Double, ByVal X As Double, ByRef wert As Double) As clsErrCol
        Dim ex As Exception
        Dim Err1 As clsErrCol
        Dim Err As Integer

        Err1 = Nothing
        ' Both multiquadric variants evaluate with mUSK, whether it was solved in IniMulti or
        ' filled from given coefficients.
        If mArtInt = ARTINT_MULTI Or mArtInt = ARTINT_MULTIKOEFF Then
            Try
                gKT.MQ2PU1(mnSP, mYSP(0), mXSP(0), mUSK(0), Y, X, wert)
            Catch ex
                Err1 = New clsErrCol
                Err1.AddString("Fehler beim Aufruf der Funktion MQPU1: " & ex.Message)
            End Try
        ElseIf mArtInt = ARTINT_NATURAL Then
            Try
                gKT.NATNINT1(mnSP, mYSP(0), mXSP(0), mSUnd(0), mKST(0), mKSS(0), _
                                mAnzVMS, mKTJ(0), mKTI(0), mSTH(0), mATH(0), mBTH(0), _
                                Y, X, wert, Err)
                ' Only positive codes are mapped; code 4, a point outside the outline of the
                ' support points, is built with an extra 0 argument, unlike the other cases.
                If Err > 0 Then
                    If Err = 3 Then
                        Err1 = New clsErrCol("Fehler beim Aufruf der Funktion NATNINT1: Nicht genügend Mittelsenkrechte")
                    ElseIf Err = 4 Then
                        Err1 = New clsErrCol("Warnung beim Aufruf der Funktion NATNINT1: zu interpolierender Punkt liegt ausserhalb des Umringpolygons der Stützpunkte", 0)
                    Else
                        Err1 = New clsErrCol("unbekannter Fehler beim Aufruf der Funktion NATNINT1: " & Err.ToString)
                    End If
                End If
            Catch ex
                Err1 = New clsErrCol("allgemeiner Fehler beim Aufruf der Funktion NATNINT1: " & ex.Message)
            End Try
        Else
            Err1 = InterStrecke(Y, X, wert)
        End If
        Return Err1
    End Function
    ''' <summary>
    ''' Inverse-distance weighting over all points within the radius: wert is the weighted mean of
    ''' their values. E.g. points 1000 and 2000 away with values 10 and 40 and the squared model
    ''' give d = 1 and 2, weights 1 and 0.25, so wert = (10 + 10) / 1.25 = 16; with 1/d it is (10 +
    ''' 20) / 1.5 = 20.
    ''' </summary>
    Private Function InterStrecke(ByVal yn As Double, ByVal xn As Double, ByRef wert As Double) As clsErrCol

        Dim dist As Double
        Dim Gewicht As Double
        Dim SumGew As Double
        Dim SumGewerw As Double
        Dim minLge As Double
        Dim nFehlDist0 As Long
        Dim nErstDist0 As Long
        Dim iSP As Long
        Dim sumUsedSP As Long
        Dim Err1 As clsErrCol

        Err1 = Nothing
        If Not mUsedSP Is Nothing Then
            mUsedSP.Clear()
            mUsedSP = Nothing
        End If
        mUsedSP = New ArrayList

        Try

            minLge = MAXDOUBLE
            SumGewerw = 0
            sumUsedSP = 0
            wert = 0
            For iSP = 0 To mnSP - 1
                If mToBreak Then
                    Err1 = New clsErrCol("Abbruch durch Anwender")
                    GoTo Ende
                End If

                dist = (((mYSP(iSP) - yn) * (mYSP(iSP) - yn)) + ((mXSP(iSP) - xn) * (mXSP(iSP) - xn))) ^ 0.5
                If dist < minLge Then
                    minLge = dist
                End If
                ' The radius test uses the unscaled distance, so Radius is in coordinate units.
                If mRadiusMax > 0 Then
                    If dist > mRadiusMax Then
                        GoTo nextSP
                    End If
                End If
                ' Distances are divided by 1000 before weighting; as every weight gets the same
                ' scale factor, the mean stays the same.
                dist /= 1000
                ' A coincident point gets the sentinel weight, which makes the result practically
                ' equal to its value and avoids division by zero.
                If dist = 0 Then
                    Gewicht = MAXDOUBLE
                Else
                    If mModellDist = MODELL_DIST_S Then
                        Gewicht = 1 / (dist)
                    Else
                        Gewicht = 1 / (dist ^ 2)
                    End If
                End If
                SumGewerw += Gewicht
                sumUsedSP += 1
                wert += Gewicht * mSUnd(iSP)
                mUsedSP.Add(iSP)

nextSP:
            Next iSP

            ' If no point lies within the radius, the sum stays 0 and wert stays 0, which the
            ' error below reports.
            If SumGewerw > 0 Then wert = wert / SumGewerw

            If sumUsedSP = 0 Then nFehlDist0 += 1
            If sumUsedSP = 1 Then nErstDist0 += 1

            If nFehlDist0 > 0 Then
                Err1 = New clsErrCol
                Err1.AddString("Nicht genügend Stützpunkte innerhalb vorgegeben Radius gefunden")
            End If

        Catch ex As Exception
            Err1 = New clsErrCol
            Err1.AddString("allgemeiner Fehler: " & ex.Message)
        End Try

        If Not Err1 Is Nothing Then
            Err1.Name = "Fehler in Funktion InterStrecke"
        End If

' The abort path jumps here past the naming step, so that error collection keeps no name.
Ende:
        Return Err1
    End Function
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Indices 0 to mnSP-1 give point coefficients, mnSP to mnSP+2 the global ones.
    ''' </summary>
    Public Function GetKoeffByIndex(ByVal idx As Integer) As Double
        Return mUSK(idx)
    End Function
    ''' <summary>
    ''' Copies the per-point coefficients by collection index and the cached globals into rPunkte;
    ''' the globals are cached only by IniMulti, and the collection must list the points in the
    ''' order they were loaded.
    ''' </summary>
    Public Function GetKoeffizenten(ByRef rPunkte As clsInterPunkte) As clsErrCol

        Dim i As Long
        Dim IPunkt As clsInterPunkt

        For i = 0 To rPunkte.Count - 1
            IPunkt = CType(rPunkte.GetByIndex(i), clsInterPunkt)
            IPunkt.Koeff = mUSK(i)
        Next
        rPunkte.Koeff1 = mKoeff1
        rPunkte.Koeff2 = mKoeff2
        rPunkte.Koeff3 = mKoeff3
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the bounding box of the support points through the ByRef arguments and the point
    ''' count as result; with no points the arguments are left unchanged.
    ''' </summary>
    Public Function GetMinMax(ByRef YMin As Double, ByRef XMin As Double, ByRef YMax As Double, ByRef XMax As Double) As Integer
        Dim i As Integer

        If mnSP > 0 Then
            YMin = mYSP(0)
            XMin = mXSP(0)
            YMax = mYSP(0)
            XMax = mXSP(0)


            For i = 0 To mnSP - 1
                If mYSP(i) > YMax Then
                    YMax = mYSP(i)
                End If
                If mXSP(i) > XMax Then
                    XMax = mXSP(i)
                End If
                If mYSP(i) < YMin Then
                    YMin = mYSP(i)
                End If
                If mXSP(i) < XMin Then
                    XMin = mXSP(i)
                End If
            Next
        End If
        Return mnSP
    End Function

End Class
