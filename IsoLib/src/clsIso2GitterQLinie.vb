' Klasse für eine Quadratlinie einer Gitterquadratisierung
Public Class clsIso2GitterQLinie
    Public ya As Double ' Y1 Koordinate
    Public xa As Double ' X2 Koordinate
    Public ye As Double ' Y1 Koordinate
    Public xe As Double ' X2 Koordinate
    Public H As Double ' Gesuchter Wert
    ''' <summary>
    ''' The Steigung flag is stored unchanged and is not interpreted in this class.
    ''' </summary>
    Public Steigung As Integer ' True Steigende Linie von unten links nach rechts oben
    ''' <summary>
    ''' Factory that copies every argument into a new instance.
    ''' </summary>
    Public Shared Function CreateLinie(ya As Double, xa As Double, ye As Double, xe As Double, H As Double, Steigung As Integer) As clsIso2GitterQLinie
        Dim l As New clsIso2GitterQLinie
        With l
            .ya = ya
            .xa = xa
            .ye = ye
            .xe = xe
            .H = H
            .Steigung = Steigung
        End With
        Return l
    End Function
End Class
