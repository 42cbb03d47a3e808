''' <summary>
''' Datumsübergang DHDN (Bessel 1841) &lt;-&gt; ETRS89 für geographische Koordinaten in Grad, über
''' die Routinen der koordtrans-DLL.
''' </summary>
Public Class ClsBeTaXXXX
    ''' <summary>
    ''' dhdnToEtrs True: DHDN nach ETRS89, False: ETRS89 nach DHDN.
    ''' </summary>
    Public Sub Transform(ByVal bre As Double, ByVal len As Double, ByRef breOut As Double, ByRef lenOut As Double, ByVal dhdnToEtrs As Boolean)
        If dhdnToEtrs Then
            gKT.DHDN_ETRS_GEO(bre, len, breOut, lenOut)
        Else
            gKT.ETRS_DHDN_GEO(bre, len, breOut, lenOut)
        End If
    End Sub
End Class
