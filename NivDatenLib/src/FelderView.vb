''' <summary>
''' Id, die frmViewZWIRNStrecke an die Grafik meldet: Aufstellung beim Verschieben, Strecke beim
''' Schließen (dieselben Werte wie die anderen Formulare mit 2 und 3).
''' </summary>
Public Enum FelderView
    Aufstellung = PelroRix.clsViewGrafikEventArgs.VIEWGRAFIKEVENT_WINMOVED
    Strecke = PelroRix.clsViewGrafikEventArgs.VIEWGRAFIKEVENT_WINMOVEEND
End Enum
