''' <summary>
''' Holds four point strings AP, EP, APU and EPU, plus an ArrayList of integer indexes that AddStr
''' appends to.
''' </summary>
Public Class clsZWIRNHPStrecke
    Public AP As String
    Public EP As String
    Public APU As String
    Public EPU As String
    Public StrIdx As ArrayList
    Public Sub New()
        StrIdx = New ArrayList
    End Sub
    Public Sub AddStr(ByVal idx As Integer)
        StrIdx.Add(idx)
    End Sub
End Class
