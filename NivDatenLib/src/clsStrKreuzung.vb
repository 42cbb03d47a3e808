''' <summary>
''' Holds a crossing position (YM, XM) and the two sections meeting there. GetNewKnoten finds which
''' section has the endpoint nearest that position. It then walks the point sequence of the other
''' section and returns the first point for which Geradenschnitt gives St other than 1. The test
''' line runs from that point to the walked section's PunktE, checked against the nearer section's
''' PunktA–PunktE line.
''' </summary>
Public Class clsStrKreuzung
    Public YM As Double
    Public XM As Double
    Public Abschnitt1 As clsLinienabschnitt
    Public Abschnitt2 As clsLinienabschnitt

    Public Sub New()

    End Sub

    Public Function GetNewKnoten() As clsLINIVPunkt
        Dim p As clsLINIVPunkt
        Dim Pa As clsLINIVPunkt
        Dim Pe As clsLINIVPunkt
        Dim pgeo As clsLINIVPunkt
        Dim d As Double
        Dim YS As Double
        Dim XS As Double
        Dim lies As Integer
        Dim St As Integer
        Dim Ab As Integer
        Dim bostart As Boolean = False
        'Suche des dichtesten Punktes am Abschnitt 1 zum Kreuzungspunkt
        p = Abschnitt1.PunktA
        d = Math.Sqrt((p.YM - Me.YM) * (p.YM - Me.YM) + (p.XM - Me.XM) * (p.XM - Me.XM))
        Dim dmin As Double = d
        p = Abschnitt1.PunktE
        d = Math.Sqrt((p.YM - Me.YM) * (p.YM - Me.YM) + (p.XM - Me.XM) * (p.XM - Me.XM))
        If d < dmin Then
            dmin = d
        End If
        ' Suche des dichtesten Punktes am Abschnitt 2 zum Kreuzungspunkt
        p = Abschnitt2.PunktA
        d = Math.Sqrt((p.YM - Me.YM) * (p.YM - Me.YM) + (p.XM - Me.XM) * (p.XM - Me.XM))
        ' Ties leave bostart False: Abschnitt2 counts as nearer only if one of its endpoints is
        ' strictly closer than both of Abschnitt1's.
        If d < dmin Then
            dmin = d
            bostart = True
        End If
        p = Abschnitt2.PunktE
        d = Math.Sqrt((p.YM - Me.YM) * (p.YM - Me.YM) + (p.XM - Me.XM) * (p.XM - Me.XM))
        If d < dmin Then
            dmin = d
            bostart = True
        End If
        'Kreuzungspunkt am Strassenknoten suchen und neu geometrisieren
        Dim AbschnittR As clsLinienabschnitt
        Dim AbschnittZ As clsLinienabschnitt
        If bostart Then
            AbschnittR = Abschnitt1
            AbschnittZ = Abschnitt2
        Else
            AbschnittR = Abschnitt2
            AbschnittZ = Abschnitt1
        End If
        Pa = AbschnittZ.PunktA
        Pe = AbschnittZ.PunktE
        Dim Pstart As clsLINIVPunkt
        Pstart = AbschnittR.PunktE
        Dim Pf As ArrayList = AbschnittR.GetPunktfolge()
        ' Points are tested in sequence order. Nothing is returned if the sequence is empty or
        ' every point yields St = 1.
        For lies = 0 To Pf.Count - 1
            pgeo = Pf(lies)
            PelroRix.modFB712EngTools.Geradenschnitt(pgeo.YM, pgeo.XM, Pstart.YM, Pstart.XM, Pa.YM, Pa.XM, Pe.YM, Pe.XM,
                            YS, XS, St, Ab)
            If St = 1 Then
                Continue For
            Else
                Return pgeo
            End If
        Next
        Return Nothing
    End Function
End Class
