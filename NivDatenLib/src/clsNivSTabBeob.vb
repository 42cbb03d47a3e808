''' <summary>
''' Parses a fixed-column line: Kenn from columns 1–4, Bez trimmed from 6–30 and Stelle from 32–35.
''' A non-numeric field returns an error collection instead of throwing.
''' </summary>
Public Class clsNivSTabBeob
    Inherits clsNivSTabSatz

    Public Stelle As Integer

    Public Overrides Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Bez = Trim(Mid(zeile, 6, 25))
            Stelle = CInt(Mid(zeile, 32, 4))
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overrides Function WriteToString() As String
        WriteToString = Kenn & " " & Bez & " " & Stelle
    End Function

  
End Class
