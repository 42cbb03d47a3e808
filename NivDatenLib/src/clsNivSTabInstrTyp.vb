''' <summary>
''' Reads Kenn plus an untrimmed Bez (columns 6–37) and Bem (39–80) from a fixed-column line. A
''' non-numeric Kenn yields an error collection, not an exception.
''' </summary>
Public Class clsNivSTabInstrTyp
    Inherits clsNivSTabSatz

    Public Bem As String

    Public Overrides Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Bez = Mid(zeile, 6, 32)
            Bem = Mid(zeile, 39, 42)
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overrides Function WriteToString() As String
        WriteToString = Kenn & " " & Bez & " " & Bem
    End Function


End Class
