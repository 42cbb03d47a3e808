''' <summary>
''' Its order, gravity status and accuracy type boxes come from the designer part.
''' </summary>
Public Class ctrlVerwaltung

    ''' <summary>
    ''' True when all three boxes hold numbers; otherwise it says so and returns False.
    ''' </summary>
    Public Function WerteNumerisch() As Boolean
        If IsNumeric(txtOrdnung.Text) And IsNumeric(txtSchwerestatus.Text) And IsNumeric(txtArtGenau.Text) Then Return True
        MsgBox("Ordnung, Schwerestatus oder Genauigkeitsart nicht numerisch")
        Return False
    End Function

End Class
