''' <summary>
''' Reads Kenn, Bez, Typ and Bem from fixed columns and writes them back space-separated. A CInt
''' failure is returned as an error collection rather than thrown.
''' </summary>
Public Class clsNivSTabInstrNr
    Inherits clsNivSTabSatz

    Public Typ As Integer
    Public Bem As String

    Public Overrides Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            ' Bez is not trimmed, so any padding in columns 6–13 stays in the value and appears
            ' again in WriteToString.
            Bez = Mid(zeile, 6, 8)
            Typ = CInt(Mid(zeile, 15, 2))
            Bem = Trim(Mid(zeile, 25, 40))
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overrides Function WriteToString() As String
        WriteToString = Kenn & " " & Bez & " " & Typ & " " & Bem
    End Function


End Class
