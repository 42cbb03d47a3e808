' Represents a levelling point with gravity data. SetELNOLIOData parses a semicolon-separated
' record into the inherited identifier, coordinate, height and gravity fields and checks each one.
' BerechneNormalSchwere turns the point's coordinates into a latitude with gKT.GKOGEG, then passes
' it to Reduk, which writes the normal gravity into mNormalschwere. Both public methods gather
' messages in a clsErrCol and return Nothing when there are none. MakeKoeffString writes the
' identifier, coordinates, Ano and Koeff as one space-separated line.
Imports PelroRix.modFB712EngTools
Imports System.Math

Public Class ClsELNOLIOPunkt
    Inherits NivDatenLib.clsLINIVPunkt

    ''' <summary>
    ''' Required length of the trimmed point identifier in SetELNOLIOData.
    ''' </summary>
    Const LAENGE_PKZ As Integer = 10
    Private mAno As Double
    Private mNormalschwere As Double
    Private mKoeff As Double
    Private mNonAkt As Boolean

#Region "Public Properties"


    ''' <summary>
    ''' Reads the same backing field as Ano.
    ''' </summary>
    Public ReadOnly Property InterWert As Double
      Get
        Return mAno
      End Get
    End Property

    Public Property NonAkt As Boolean
      Get
        Return mNonAkt
      End Get
      Set(value As Boolean)
        mNonAkt = value
      End Set
    End Property

    Public Property SchwereNPMGal() As Double
      Get
        Return MyBase.SchwereMilliGal()
      End Get
      Set(ByVal Value As Double)
        ' The value is stored as a string formatted with STRFORMAT_SCHWERE_NP, so the getter
        ' returns the rounded value through the base class's SchwereMilliGal.
        mSchwere = Format2(Value, STRFORMAT_SCHWERE_NP)
      End Set
    End Property

    Public Sub SetNPMGal(ByVal wert As Double, strFormat As String)
      mSchwere = Format2(wert, strFormat)
    End Sub


    Public Property Koeff() As Double
        Get
            Return mKoeff
        End Get
        Set(ByVal Value As Double)
            mKoeff = Value
        End Set
    End Property

    Public Property NormalSchwere() As Double
        Get
            Return mNormalschwere
        End Get
        Set(ByVal Value As Double)
            mNormalschwere = Value
        End Set
    End Property


    Public Property Ano() As Double
        Get
            Return mAno
        End Get
        Set(ByVal Value As Double)
            mAno = Value
        End Set
    End Property

#End Region

    Public Function BerechneNormalSchwere() As PelroRix.clsErrCol

        Dim code, LBGNORM As Long
        Dim bheim, lheim As Double
        Dim err As New PelroRix.clsErrCol

        Try
            gKT.GKOGEG(1, MyBase.YM, MyBase.XM, bheim, lheim, code)

            ' A positive code marks a conversion failure, and in that case Reduk is not called.
            If code > 0 Then
					err.AddString("Fehler in Funktion GKOGEG: " & code)
				Else
                ' Reduk returns -1 when it fails. With KOP 0 it writes the full normal gravity at
                ' height HM, in mGal, into mNormalschwere.
                LBGNORM = Reduk(bheim, MyBase.HM, mNormalschwere, 0)
                If LBGNORM < 0 Then
                    err.AddString("Fehler in Funktion Reduk: " & LBGNORM)
                End If

            End If

        Catch ex As Exception
            err.AddString("Allgemeiner Fehler in Funktion clsELNOLIOPunkt.BerechneNormalSchwere: ")
            err.AddString(ex.Message)
        End Try

        If err.Count = 0 Then err = Nothing

        Return err


    End Function


    ''' <summary>
    ''' No return type is declared, so success returns Nothing, which becomes 0 in the caller's
    ''' Long. Any runtime error returns -1.
    ''' </summary>
    Private Function Reduk(ByVal GB As Double, _
                     ByVal HHOE As Double, _
                     ByRef SCHWN As Double, _
                        ByVal KOP As Integer)
        On Error GoTo FEHLER
        ' KONSTANTEN:
        Dim A As Double ' = GROSSE HALBACHSE AUS ERDELLIPSOID
        Dim F As Double ' = EXZENTRITAET
        Dim GAM0 As Double ' =  NORMALSCHWERE AM AEQUATOR
        Dim K2 As Double

		'   Winkelgeschwindigkeit der Erdrotation
		Dim OME As Double

        F = 0.00669438002290
        GAM0 = 9.7803267715
        K2 = 0.0019318513530
        A = 6378137
        OME = 0.00007292115

        ' Converts degrees to radians because Atan(1) is pi/4. For example, GB 45 gives pi/4.
        Dim GBRAD As Double = GB / 45 * Atan(1)
        ' Normal gravity on the ellipsoid in m/s². At the equator the sine is 0, so SCHWN equals
        ' GAM0, which is 9.7803267715.
        SCHWN = GAM0 * (1 + K2 * Sin(GBRAD) * Sin(GBRAD)) / ((1 - F * Sin(GBRAD) * Sin(GBRAD)) ^ 0.5)

        Dim R0, MROQOO, GRUEV, NREVQO As Double
        ' Meridian and prime-vertical radii of curvature. GRUEV is the mean of their reciprocals.
        MROQOO = (A * (1 - F)) / ((1 - F * Sin(GBRAD) * Sin(GBRAD)) ^ 1.5)
        NREVQO = A / ((1 - F * Sin(GBRAD) * Sin(GBRAD)) ^ 0.5)
        GRUEV = 0.5 * ((1 / MROQOO) + (1 / NREVQO))
        ' Height term using the mean curvature and the rotation rate. It is negative for positive
        ' HHOE, so gravity falls with height.
        R0 = ((-2 * SCHWN * GRUEV) - (2 * OME * OME)) * HHOE
        Dim KOR As Double
        KOR = 0.1118730 * HHOE * 0.00001
        If KOP = 0 Then
            ' Multiplying by 100000 converts m/s² to mGal. At the equator with HHOE 0 the result
            ' is 978032.67715.
            SCHWN = (SCHWN + R0 + KOR) * 100000
        Else
            SCHWN = R0 * 100000
        End If

        Exit Function
FEHLER:
        Reduk = -1
    End Function


    Public Function MakeKoeffString() As String
        Dim sString As String

        ' On any runtime error the function returns an empty string.
        On Error GoTo FEHLER

        sString = PKZ & " " & YStr & " " & XStr & " " & mAno & " " & mKoeff
        Return sString

FEHLER:
        Return ""
    End Function



    Public Function SetELNOLIOData(ByVal zeile As String) As PelroRix.clsErrCol

        Dim liste As ArrayList
        Dim errCol As New PelroRix.clsErrCol

        On Error GoTo FEHLER
        ' Fields are cleared first, so a record with too few fields leaves them empty.
        mHoehe = ""
        mArtHoehe = ""
        PKZ = ""
        YStr = ""
        XStr = ""
        mSchwere = ""

        ' At least five fields are needed: identifier, Y, X, height and gravity.
        liste = TokensToArrayList2(zeile, ";")

        If liste.Count < 5 Then
            errCol.AddString("nicht genügend Punktinformationen vorhanden")
            GoTo NORMAL_EXIT
        End If

        PKZ = CStr(liste(0))
        YStr = CStr(liste(1))
        XStr = CStr(liste(2))
        mHoehe = CStr(liste(3))
        mSchwere = CStr(liste(4))

        If Not IsNumeric(PKZ) Then
            errCol.AddString("Punktkennzeichen nicht numerisch: " & PKZ)
        Else
            ' An identifier of -99 ends checking without adding an error, so the method returns
            ' Nothing.
            If Trim(PKZ) = -99 Then
                GoTo NORMAL_EXIT
            End If
            If Len(Trim(PKZ)) <> LAENGE_PKZ Then
                errCol.AddString("Länge des Punktkennzeichen ungültig: " & PKZ)
            Else
                If CLng(PKZ) < 0 Then
                    errCol.AddString("Ungültiges Punktkennzeichen: " & PKZ)
                End If
            End If
        End If


        If mPST <> "*" Then
            If Trim(mPST) <> "" Then
                If Not IsNumeric(mPST) Then errCol.AddString(" ungültiger Punktstatus")
            Else
                mPST = ""
            End If
        End If

        If Trim(mAP) <> "" Then
            If Not IsNumeric(mAP) Then errCol.AddString(" ungültige Anschlußpunktinformation")
        Else
            mAP = ""
        End If

        If mArtHoehe <> "*" Then
            If Trim(mArtHoehe) <> "" Then
                If Not IsNumeric(mArtHoehe) Then errCol.AddString(" ungültige Art der Höhe")
            Else
                mArtHoehe = ""
            End If
        End If

        ' A leading "*" skips validation of that field.
        If Left(mHoehe, 1) <> "*" Then
            If Trim(mHoehe) <> "" Then
                If Not IsNumeric(mHoehe) Then errCol.AddString(" ungültige Höhe")
            Else
                ' mArtHoehe was cleared above and is not read from the record, so an empty height
                ' is always reported as missing.
                If mArtHoehe <> "8" Then
                    errCol.AddString(" Höhe fehlt")
                Else
                    mHoehe = ""
                End If
            End If
        End If

        If Left(YStr, 1) <> "*" Then
            If Trim(YStr) <> "" Then
                If Not IsNumeric(YStr) Then
                    errCol.AddString(" ungültiger Rechtswert")

                End If
            Else
                YStr = ""
            End If
        End If

        If Left(XStr, 1) <> "*" Then
            If Trim(XStr) <> "" Then
                If Not IsNumeric(XStr) Then
                    errCol.AddString(" ungültiger Hochwert")
                End If
            Else
                XStr = ""
            End If
        End If

        If Left(mSchwere, 1) <> "*" Then
            If Trim(mSchwere) <> "" Then
                Dim sFehler As String
                ' CheckSchwere returns an error message, or an empty string when the gravity value
                ' passes.
                sFehler = CheckSchwere()
                If sFehler <> "" Then
                    errCol.AddString(sFehler)

                End If
            Else
                mSchwere = ""
            End If
        End If

        GoTo NORMAL_EXIT

FEHLER:
        ' Any runtime error in the parse lands here, and the method still returns the collection.
        errCol.AddString("allgemeiner Fehler: " & Err.Description)

NORMAL_EXIT:


        If errCol.Count = 0 Then errCol = Nothing


        Return errCol

    End Function
End Class
