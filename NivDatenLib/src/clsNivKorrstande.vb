''' <summary>
''' Builds a fixed catalogue of twelve correction states, each a one-letter code paired with a
''' German description, when an instance is constructed. Entries are added in a fixed order starting
''' with the raw-data state R, so a given code always sits at the same index of a freshly built
''' list.
''' </summary>
Public Class clsNivKorrstaende
    Inherits ArrayList

    Private Sub InitKorrekturStand()
        ' Clearing first means a repeated call rebuilds the catalogue rather than appending
        ' duplicates.
        Me.Clear()
        ' One object per state; rKS is re-created before each Add so entries do not share an
        ' instance.
        Dim rKS As New clsNivKorrStand
        rKS.Kenn = "R"
        rKS.text = "ohne Korrektion (Rohdaten)"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "G"
        rKS.text = "Temperaturkorrektion mit pauschalem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "H"
        rKS.text = "Temperaturkorrektion mit individuellem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "D"
        rKS.text = "durchschnittliche Lattenmeterkorrektion"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "E"
        rKS.text = "durchschnittliche Lattenmeter- und Temperaturkorrektion mit pauschalem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "F"
        rKS.text = "durchschnittliche Lattenmeter- und Temperaturkorrektion mit individuellem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "M"
        rKS.text = "mittlere Lattenmeterkorrektion"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "N"
        rKS.text = "mittlere Lattenmeter- und Temperaturkorrektion mit pauschalem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "O"
        rKS.text = "mittlere Lattenmeter- und Temperaturkorrektion mit individuellem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "S"
        rKS.text = "Teilstrichkorrektion"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "T"
        rKS.text = "Teilstrich- und Temperaturkorrektion mit pauschalem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)
        rKS = New clsNivKorrStand
        rKS.Kenn = "U"
        rKS.text = "Teilstrich- und Temperaturkorrektion mit individuellem therm. Ausdehnungskoeffizienten"
        Me.Add(rKS)

    End Sub

    Public Sub New()
        Call InitKorrekturStand()
    End Sub

End Class

''' <summary>
''' One correction state: Kenn is the code, text its description, and NonAkt a flag the catalogue
''' never sets, leaving it False.
''' </summary>
Public Class clsNivKorrStand

    Public Kenn As String
    Public text As String
    Public NonAkt As Boolean

End Class
