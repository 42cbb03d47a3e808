''' <summary>
''' Uses the base record layout (Kenn in 1–4, trimmed Bez in 6–37) plus a trimmed Bem from columns
''' 39–80. Output is space-separated rather than column-aligned.
''' </summary>
Public Class clsNivSTabLattenTyp
    Inherits clsNivSTabSatz

    Public Bem As String

    Public Overrides Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Bez = Trim(Mid(zeile, 6, 32))
            Bem = Trim(Mid(zeile, 39, 42))
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overrides Function WriteToString() As String
        WriteToString = Kenn & " " & Bez & " " & Bem
    End Function


End Class
