' Builds a WMS-style image request from a map extent, an image size and a layer chosen by scale,
' downloads the answer and keeps it as a semi-transparent Bitmap. Callers set WMSLayers, the
' extent (Ya, Xa, Ye, Xe), the size and a scale, then call GetKarte. GetKarte gets its address
' from GetUrl, which picks the layer and may overwrite MassWert, and passes the response to
' ImgKarteFromStream, which decodes and dims the image. clsWMSLayer holds one layer's base URL,
' its scale number and the bounds or scale hint that GetBestMasstab uses to choose it. The Bitmap
' in ImgKarte belongs to the instance and is disposed whenever a new download starts or
' RemoveKarte runs.
Imports System.Drawing
Imports System.Net
Imports System.IO

Public Class clsWebMap

    ''' <summary>
    ''' Layers keyed by scale number; GetUrl looks a layer up by the key MassWert and otherwise
    ''' walks the list in key order, comparing each layer's MassZahl.
    ''' </summary>
    Private mWMSLayers As SortedList
 
    ''' <summary>
    ''' Assigning this to MassWert makes the setter derive the scale from Mass through
    ''' GetBestMasstab.
    ''' </summary>
    Public Const MASSWERT_AUTO As Integer = -1

    Public Const ERR_URL As Integer = -1000

    Private mBetaXXXX As ClsBeTaXXXX

    ''' <summary>
    ''' Ya/Ye are the eastings and Xa/Xe the northings of the two corners; they go into BBOX in that
    ''' order and are passed to the layer checks as minimum, then maximum.
    ''' </summary>
    Private mYa As Double
    Private mXa As Double
    Private mYe As Double
    Private mXe As Double

    ''' <summary>
    ''' Only read by the MassWert setter, which divides it by 1000 to get the requested scale number
    ''' (25000 gives 25).
    ''' </summary>
    Private mMass As Double

    ''' <summary>
    ''' Requested image size in pixels, sent as WIDTH and HEIGHT after rounding with CInt.
    ''' </summary>
    Private mBreite As Double
    Private mHoehe As Double

    Private mKarte As String

    ''' <summary>
    ''' Key of the chosen layer; it is 50 after construction, and GetUrl replaces it with the
    ''' MassZahl of any layer it falls back to.
    ''' </summary>
    Private mMassWert As Integer

    Private mImgKarte As Bitmap

    ''' <summary>
    ''' Alpha written into every pixel of a downloaded map; 255 leaves the image untouched, and
    ''' lower values make it more transparent.
    ''' </summary>
    Private mDimmwert As Integer


    'Für die Identifizierung
    Private mUserId As String

    ''' <summary>
    ''' True when the last decoded image has no pixel with a non-zero colour channel; such images
    ''' are not dimmed.
    ''' </summary>
    Private mIsAlphaByte As Boolean = False

    'unterschiedliche FileType
    Public flgFile As Boolean = False

    Public Property Dimmwert() As Integer
        Get
            Return mDimmwert
        End Get

        Set(ByVal Value As Integer)
            ' Values outside 1..255 are ignored and the old value stays; a change only affects
            ' images decoded afterwards, because ImgKarteFromStream applies it.
            If Value > 0 And Value <= 255 Then
                mDimmwert = Value
            End If
        End Set
    End Property

    Public Property WMSLayers() As SortedList
        Get
            Return mWMSLayers
        End Get

        Set(ByVal Value As SortedList)
            mWMSLayers = Value

        End Set
    End Property

    Public Property Mass() As Double
        Get
            Return mMass
        End Get

        Set(ByVal Value As Double)
            mMass = Value

        End Set
    End Property

    Public Property ImgKarte() As Bitmap
        Get
            Return mImgKarte
        End Get

        Set(ByVal Value As Bitmap)
            mImgKarte = Value

        End Set
    End Property

    ''' <summary>
    ''' Disposes the held map so its GDI+ memory is freed at once; with no map it does nothing.
    ''' </summary>
    Public Sub RemoveKarte()
        If Not mImgKarte Is Nothing Then
            mImgKarte.Dispose()
            mImgKarte = Nothing
        End If
    End Sub

    Public Property MassWert() As Integer
        Get
            Return mMassWert
        End Get
        Set(ByVal Value As Integer)
            ' Example: with Mass 25000 the setter asks GetBestMasstab for 25. If no layer fits, it
            ' stores -1, and GetUrl then uses the layer with the highest key.
            If Value = clsWebMap.MASSWERT_AUTO Then
                mMassWert = Me.GetBestMasstab(mMass / 1000)
            Else
                mMassWert = Value
            End If
        End Set
    End Property

    Public Property Hoehe() As Double
        Get
            Return mHoehe
        End Get
        Set(ByVal Value As Double)
            mHoehe = Value

        End Set
    End Property

    Public Property Breite() As Double
        Get
            Return mBreite
        End Get
        Set(ByVal Value As Double)
            mBreite = Value

        End Set
    End Property

    Public Property Ya() As Double
        Get
            Return mYa
        End Get
        Set(ByVal Value As Double)
            mYa = Value
        End Set

    End Property

    Public Property Xa() As Double
        Get
            Return mXa
        End Get
        Set(ByVal Value As Double)
            mXa = Value

        End Set
    End Property

    Public Property Ye() As Double
        Get
            Return mYe
        End Get
        Set(ByVal Value As Double)
            mYe = Value

        End Set
    End Property

    Public Property Xe() As Double
        Get
            Return mXe
        End Get
        Set(ByVal Value As Double)
            mXe = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the request URL for the current extent and size, or an empty string when no layer
    ''' can be chosen; on the fallback paths it also changes MassWert.
    ''' </summary>
    Public Function GetUrl() As String

        Dim qBBox As String = ""
        Dim qSize As String = ""
        Dim pUrl As String = ""
        Dim qSRS As String = ""

        Dim yy1 As String
        Dim xx1 As String
        Dim yy2 As String
        Dim xx2 As String
        Dim qHoehe As String
        Dim qBreite As String
        Dim pWMSLayer As clsWMSLayer


        Dim x As Integer
        Dim yOffset As Integer ' YKoordinate > als 30 mio dann Normalpunkt<10000000 einfügen (direkte GK Z>32)
        Dim flgGK As Boolean = False
        Dim flgUTM As Boolean = False


        pWMSLayer = Nothing
        Try
            ' A negative MassWert takes the last entry, the highest key. A missing key yields
            ' Nothing, while a key that cannot be compared with the stored keys throws and lands
            ' in the Catch.
            If mMassWert < 0 Then
                If mWMSLayers.Count > 0 Then
                    pWMSLayer = CType(mWMSLayers.GetByIndex(mWMSLayers.Count - 1), clsWMSLayer)
                    mMassWert = pWMSLayer.MassZahl
                End If
            Else
                pWMSLayer = CType(mWMSLayers.Item(mMassWert), clsWMSLayer)
            End If
        Catch ex As Exception
            pWMSLayer = Nothing
        End Try
        ' Fallback: the first layer in key order whose MassZahl exceeds MassWert. Example:
        ' MassZahl 10, 25, 50 and MassWert 30 (not a key) give the layer 50 and MassWert 50; if no
        ' layer is larger, the URL stays empty.
        If pWMSLayer Is Nothing Then
            Dim found As clsWMSLayer = Nothing
            For x = 0 To mWMSLayers.Count - 1
                found = CType(mWMSLayers.GetByIndex(x), clsWMSLayer)
                If found.MassZahl > mMassWert Then
                    mMassWert = found.MassZahl
                    pWMSLayer = found
                    Exit For
                End If
            Next
        End If

        If Not pWMSLayer Is Nothing Then
            ' CInt rounds halves to even, so 600.5 pixels become 600.
            qHoehe = ChangeKommaToPunkt(CInt(mHoehe).ToString)
            qBreite = ChangeKommaToPunkt(CInt(mBreite).ToString)
            ' Int floors the easting divided by a million; Ya 3 567 000 gives 3, which stays below
            ' the threshold checked next.
            yOffset = CInt(Int(mYa / 1000000))

            ' Eastings above 30 million carry a UTM zone prefix in the millions. It is cut off and
            ' reused in the SRS code. Example: Ya 32 567 000 gives yOffset 32, BBOX easting 567 000
            ' and EPSG 25832. mYa and mYe keep the prefix, so a second call gives the same request.
            Dim yaBBox As Double = mYa
            Dim yeBBox As Double = mYe
            If yOffset > 30 Then    'Zone 33 oder höher
                flgUTM = True
                yaBBox -= yOffset * 1000000
                yeBBox -= yOffset * 1000000
            End If

            ' Double.ToString uses the current culture's decimal separator, so each value passes
            ' through ChangeKommaToPunkt before it enters the query.
            yy1 = ChangeKommaToPunkt(yaBBox.ToString)
            xx1 = ChangeKommaToPunkt(mXa.ToString)
            yy2 = ChangeKommaToPunkt(yeBBox.ToString)
            xx2 = ChangeKommaToPunkt(mXe.ToString)

            qBBox = "&BBOX=" + yy1 + "," + xx1 + "," + yy2 + "," + xx2

            qSize = "&WIDTH=" + qBreite + "&HEIGHT=" + qHoehe

            If flgUTM Then
                qSRS = "258" + yOffset.ToString
            Else
                If flgGK Then
                    qSRS = "4326"
                Else
                    qSRS = "31466"
                    ' For Gauss-Krüger eastings the leading digit is the zone: 2 to 5 map to EPSG
                    ' 31466 to 31469, so 3 567 000 gives 31467. Any other first character, a minus
                    ' sign included, keeps 31466.
                    Select Case yy1.Chars(0)
                        Case "2"c
                            qSRS = "31466"
                        Case "3"c
                            qSRS = "31467"
                        Case "4"c
                            qSRS = "31468"
                        Case "5"c
                            qSRS = "31469"
                    End Select
                End If
            End If

        End If

        If Not pWMSLayer Is Nothing Then
            ' BasisUrl is joined unchanged, so it must already hold a query string that takes
            ' further &-parameters; PNG with transparency is always requested, and STYLES is left
            ' empty.
            pUrl = pWMSLayer.BasisUrl & "&SRS=EPSG:" & qSRS & "&FORMAT=image/png" & qSize & qBBox & "&TRANSPARENT=TRUE&STYLES="
        Else
            pUrl = ""
        End If

        Return pUrl

    End Function

    ''' <summary>
    ''' Stores extent and size, then downloads; MassWert is not touched, so a scale chosen earlier
    ''' stays in force.
    ''' </summary>
    Public Function GetKarte(ByVal y1 As Double, ByVal x1 As Double, ByVal y2 As Double, ByVal x2 As Double, ByVal Kartenbreite As Single, ByVal Kartenhoehe As Single) As Long

        mYa = y1
        mXa = x1
        mYe = y2
        mXe = x2
        mBreite = Kartenbreite
        mHoehe = Kartenhoehe

        Return GetKarte()

    End Function

    ''' <summary>
    ''' Every exception is swallowed, including the one an empty URL causes in WebRequest.Create,
    ''' and the result is 0 in every case, so success shows only in ImgKarte being non-Nothing.
    ''' </summary>
    Public Function GetKarte() As Long

        Try

            ' The old map is released before the request, so after a failed download ImgKarte is
            ' Nothing rather than the previous map.
            If Not mImgKarte Is Nothing Then
                mImgKarte.Dispose()
                mImgKarte = Nothing
            End If

            Dim request As WebRequest = WebRequest.Create(Me.GetUrl)
            ' The request authenticates with the process's default Windows credentials; the proxy
            ' gets a separate credential built from the Windows user name, mUserId as password and
            ' the user's domain.
            Dim ntCrd As New NetworkCredential(CStr(Environment.UserName), mUserId)
            ntCrd.Domain = Environment.UserDomainName
            request.Credentials = CredentialCache.DefaultCredentials
            request.Proxy.Credentials = ntCrd
            Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Dim pStream As System.IO.Stream = response.GetResponseStream
            ' With flgFile set, the body is not read and ImgKarte stays Nothing; only the response
            ' is closed.
            If flgFile = False Then
                Me.ImgKarteFromStream(pStream)
                pStream.Close()
            End If
            response.Close()


        Catch ex As Exception

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns -1 if decoding fails (ImgKarte is then Nothing), -2 if dimming fails and 0
    ''' otherwise; GetKarte does not look at the value.
    ''' </summary>
    Private Function ImgKarteFromStream(ByVal s As Stream) As Integer

        If Not mImgKarte Is Nothing Then
            mImgKarte.Dispose()
            mImgKarte = Nothing
        End If

        Try
            ' The body is copied because a GDI+ Bitmap needs a seekable stream that stays open as
            ' long as the image; for that reason pMem is not disposed here.
            Dim pMem As New MemoryStream()
            s.CopyTo(pMem)
            pMem.Position = 0
            mImgKarte = CType(System.Drawing.Bitmap.FromStream(pMem), Bitmap)

            ' Computed before dimming because DimmImgKarte2 skips images for which this is True.
            mIsAlphaByte = IsAlphaByteExists(mImgKarte)


        Catch ex As Exception
            Return -1
        End Try

        Try
            ' With the default Dimmwert 50, every new map gets alpha 50, about a fifth of full
            ' opacity.
            If mDimmwert < 255 Then
                DimmImgKarte2()
            End If
            Return 0

        Catch ex As Exception
            Return -2
        End Try


    End Function

    ''' <summary>
    ''' A new instance requests scale key 50 and dims to alpha 50; WMSLayers stays Nothing until it
    ''' is set.
    ''' </summary>
    Public Sub New()
        mMassWert = 50
        mDimmwert = 50
    End Sub

    ''' <summary>
    ''' DimmBmp changes a 32-bit ARGB map in place and returns the same object, but returns a new
    ''' Bitmap for other formats; only in that second case is the old one disposed. ImgKarte must
    ''' not be Nothing.
    ''' </summary>
    Public Sub DimmImgKarte2()

        If mIsAlphaByte = False Then
            Dim pOld As Bitmap = mImgKarte
            mImgKarte = DimmBmp(mImgKarte, mDimmwert)
            If Not pOld Is mImgKarte Then
                pOld.Dispose()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets every pixel's alpha to AlphaWert and keeps its colour, so earlier transparency is lost.
    ''' Example: AlphaWert 50 turns opaque red (255,255,0,0) into (50,255,0,0), and a fully
    ''' transparent pixel becomes visible with its stored RGB.
    ''' </summary>
    Private Function DimmBmp(ByVal bm As Bitmap, ByVal AlphaWert As Integer) As Bitmap

        Dim maxX As Integer = bm.Width
        Dim maxY As Integer = bm.Height
        Dim pixel As Color
        Dim mR, mG, mB As Byte
        Dim newPixel As Color
        Dim newBm As Bitmap
        Dim g As Graphics

        ' SetPixel cannot write indexed formats such as palette images, so other formats are first
        ' redrawn onto a new 32bppArgb bitmap; the input Bitmap is left to the caller.
        If bm.PixelFormat <> Imaging.PixelFormat.Format32bppArgb Then
            newBm = New Bitmap(maxX, maxY, Imaging.PixelFormat.Format32bppArgb)
            g = Graphics.FromImage(newBm)
            g.DrawImage(bm, 0, 0, maxX, maxY)
            g.Dispose()
            bm = newBm
        End If

        For y As Integer = 0 To maxY - 1
            For x As Integer = 0 To maxX - 1
                pixel = bm.GetPixel(x, y)
                mR = pixel.R
                mG = pixel.G
                mB = pixel.B
                newPixel = Color.FromArgb(AlphaWert, mR, mG, mB)
                bm.SetPixel(x, y, newPixel)
            Next
        Next
        Return bm
    End Function

    ''' <summary>
    ''' Scans ImgKarte column by column and returns False at the first pixel with a non-zero R, G or
    ''' B; an all-black or empty image gives True. Alpha is not looked at.
    ''' </summary>
    Private Function IsAlphaByteExists(ByVal rBm As Bitmap) As Boolean

        Dim pC As Color
        For x As Integer = 0 To rBm.Width - 1
            For y As Integer = 0 To rBm.Height - 1
                pC = mImgKarte.GetPixel(x, y)
                If pC.R <> 0 Or pC.G <> 0 Or pC.B <> 0 Then
                    Return False
                End If
            Next
        Next
        Return True

    End Function

    ''' <summary>
    ''' True at the first pixel of ImgKarte with a non-zero colour channel; False for an all-black
    ''' or empty image.
    ''' </summary>
    Private Function IsExistsRGB(ByVal rBm As Bitmap) As Boolean

        Dim pC As Color
        For x As Integer = 0 To rBm.Width - 1
            For y As Integer = 0 To rBm.Height - 1
                pC = mImgKarte.GetPixel(x, y)
                If pC.R <> 0 Or pC.G <> 0 Or pC.B <> 0 Then
                    Return True
                End If
            Next
        Next
        Return False

    End Function

    ''' <summary>
    ''' True as soon as any pixel of ImgKarte has non-zero alpha; False only for a fully transparent
    ''' or empty image.
    ''' </summary>
    Private Function IsExistsAlpha(ByVal rBm As Bitmap) As Boolean

        Dim pC As Color
        For x As Integer = 0 To rBm.Width - 1
            For y As Integer = 0 To rBm.Height - 1
                pC = mImgKarte.GetPixel(x, y)
                If pC.A <> 0 Then
                    Return True
                End If
            Next
        Next
        Return False

    End Function

    ''' <summary>
    ''' Writes alpha 30 (yn True) or 255 into every pixel of ImgKarte in place and keeps the
    ''' colours. It ignores Dimmwert and converts no formats, so ImgKarte must exist and be writable
    ''' by SetPixel.
    ''' </summary>
    Public Sub DimmImgKarte(ByVal yn As Boolean)
        Dim x, y As Integer
        Dim pC As Color
        Dim pR, pG, pB As Integer
        Dim p As Integer

        If yn Then
            p = 30
        Else
            p = 255
        End If


        For x = 0 To mImgKarte.Width - 1
            For y = 0 To mImgKarte.Height - 1
                pC = mImgKarte.GetPixel(x, y)
                pR = pC.R
                pG = pC.G
                pB = pC.B
                mImgKarte.SetPixel(x, y, Color.FromArgb(p, pR, pG, pB))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Floors the request and returns it when a layer is stored under that key. Otherwise it
    ''' returns the first MassZahl in key order above it, or -1. Example: 27.8 with no key 27 and
    ''' MassZahl 10, 25, 50 gives 50.
    ''' </summary>
    Private Function GetNextGEMasstab(ByVal MassWertIst As Double) As Integer

        Dim Rt As Integer
        Dim x As Integer
        Dim pWMSLayer As clsWMSLayer
        Dim mK As Integer

        mK = CInt(Math.Floor(MassWertIst))
        pWMSLayer = CType(mWMSLayers(mK), clsWMSLayer)
        If Not pWMSLayer Is Nothing Then
            Rt = mK
        Else
            For x = 0 To mWMSLayers.Count - 1
                pWMSLayer = CType(mWMSLayers.GetByIndex(x), clsWMSLayer)
                If pWMSLayer.MassZahl > mK Then
                    Return pWMSLayer.MassZahl
                End If
            Next
            Rt = -1
        End If

        Return Rt

    End Function

    ''' <summary>
    ''' Returns the MassZahl of the first layer in key order that can show the extent or whose
    ''' MassZahl exceeds the floored request, or -1 if there is none. Layers with bounds use IsAble,
    ''' the others IsAbleByMaxHint with Breite and Hoehe. Example: request 30, layer 10 unfit, layer
    ''' 25 fits: 25 wins.
    ''' </summary>
    Private Function GetBestMasstab(ByVal MassWertIst As Double) As Integer

        Dim x As Integer
        Dim pWMSLayer As clsWMSLayer
        Dim mK As Integer

        'Der höchstzulässige ist kleiner
        mK = CInt(Math.Floor(MassWertIst))
        For x = 0 To mWMSLayers.Count - 1
            pWMSLayer = CType(mWMSLayers.GetByIndex(x), clsWMSLayer)
            If pWMSLayer.IsUsedMinMaxKoord Then
                If pWMSLayer.IsAble(Ya, Xa, Ye, Xe) Then
                    Return pWMSLayer.MassZahl
                Else
                    'wenn der MassWertIst kleiner ist als der errechnete MassWertIst, dann den errechneten Masswertist nehmen.
                    If pWMSLayer.MassZahl > mK Then
                        Return pWMSLayer.MassZahl
                    End If
                End If
            Else
                If pWMSLayer.IsAbleByMaxHint(Ya, Xa, Ye, Xe, Breite, Hoehe) Then
                    Return pWMSLayer.MassZahl
                ElseIf pWMSLayer.MassZahl > mK Then
                    Return pWMSLayer.MassZahl
                End If
            End If
        Next
        Return -1

    End Function

End Class

''' <summary>
''' One selectable layer: GetUrl extends BasisUrl, selection compares MassZahl, and either the
''' bounds set by SetMinMax or MaxScaleHint decide whether the layer fits an extent.
''' </summary>
Public Class clsWMSLayer

    ''' <summary>
    ''' Only used when no bounds were set; larger values admit larger extents.
    ''' </summary>
    Public MaxScaleHint As Double

    Public MinScaleHint As Double

    Public BasisUrl As String
    Public MassZahl As Integer

    Private mMinRechts As Double
    Private mMinHoch As Double
    Private mMaxRechts As Double
    Private mMaxHoch As Double
    Private mUseMinMaxKoord As Boolean

    Public Sub New()

    End Sub

    Public ReadOnly Property IsUsedMinMaxKoord() As Boolean
        Get
            Return mUseMinMaxKoord
        End Get
    End Property

    ''' <summary>
    ''' Stores the bounds and makes GetBestMasstab test this layer with IsAble from then on; the
    ''' return value is always False.
    ''' </summary>
    Public Function SetMinMax(ByVal minRechts As Double, ByVal minHoch As Double, ByVal maxRechts As Double, ByVal maxHoch As Double) As Boolean
        Dim pRt As Boolean = False

        mMinRechts = minRechts
        mMinHoch = minHoch
        mMaxRechts = maxRechts
        mMaxHoch = maxHoch

        mUseMinMaxKoord = True

        Return pRt

    End Function

    ''' <summary>
    ''' True only if the extent lies inside the stored bounds on both axes, borders included; the
    ''' first pair must be the smaller corner.
    ''' </summary>
    Public Function IsAble(ByVal minRechts As Double, ByVal minHoch As Double, ByVal maxRechts As Double, ByVal maxHoch As Double) As Boolean
        If minRechts < mMinRechts Then
            Return False
        End If
        If maxRechts > mMaxRechts Then
            Return False
        End If

        If minHoch < mMinHoch Then
            Return False
        End If
        If maxHoch > mMaxHoch Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' True when both extent sides are shorter than the square root of MaxScaleHint times the
    ''' smaller target side. Example: hint 2 and an 800x600 target give sqrt(1200), about 34.6, so a
    ''' 30 by 20 extent passes and a 40 wide one fails.
    ''' </summary>
    Public Function IsAbleByMaxHint(ByVal YLinks As Double, ByVal XUnten As Double, ByVal YRechts As Double, ByVal XOben As Double, ByVal Zielbreite As Double, ByVal Zielhoehe As Double) As Boolean
        Dim walles As Double
        Dim h As Double
        Dim brH As Double
        Dim maxS As Double

        walles = YRechts - YLinks
        h = XOben - XUnten

        brH = Zielbreite
        If Zielhoehe < brH Then
            brH = Zielhoehe
        End If
        maxS = Math.Sqrt(MaxScaleHint * brH)

        If h < maxS And walles < maxS Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
