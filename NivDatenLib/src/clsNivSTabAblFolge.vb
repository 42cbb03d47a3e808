''' <summary>
''' Parses one fixed-column line into Kenn, Bez and Liniv. On success it returns Nothing; on a
''' failed conversion it returns an error collection holding the exception message. WriteToString
''' joins the values with single spaces.
''' </summary>
Public Class clsNivSTabAblFolge
    Inherits clsNivSTabSatz

    Public Liniv As Integer

    Public Overrides Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Bez = Trim(Mid(zeile, 13, 9))
            Liniv = CInt(Mid(zeile, 28, 2))
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overrides Function WriteToString() As String
        WriteToString = Kenn & " " & Bez & " " & Liniv
    End Function


End Class
