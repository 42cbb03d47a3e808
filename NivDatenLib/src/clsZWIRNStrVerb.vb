''' <summary>
''' Record of public Double fields and a String, plus the constant KEINEVERBESSERUNG; Clone returns
''' a MemberwiseClone copy, so every field is copied by value or reference.
''' </summary>
Public Class clsZWIRNStrVerb

    Public Const KEINEVERBESSERUNG As Double = 9.99999999
    Public Temp As Double
    Public DurchLatte As Double
    Public MittLatte1 As Double
    Public MittLatte2 As Double
    Public MittLatte12 As Double
    Public TStrich1 As Double
    Public TStrich2 As Double
    Public TStrich12 As Double
    Public ArtAusKoeff As String

    Public Sub New()

    End Sub
    Public Function Clone() As clsZWIRNStrVerb
        Return DirectCast(Me.MemberwiseClone, clsZWIRNStrVerb)
    End Function
End Class
