''' <summary>
''' Parses a fixed-column line holding two Latte entries, each a trimmed 8-character text followed
''' by a two-digit type, plus a trimmed remark. Conversion failures are returned as an error
''' collection.
''' </summary>
Public Class clsNivSTabLattenNr
    Inherits clsNivSTabSatz

    Public Latte1 As String
    Public TypLatte1 As Integer
    Public Latte2 As String
    Public TypLatte2 As Integer
    Public Bem As String

    Public Overrides Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Latte1 = Trim(Mid(zeile, 6, 8))
            TypLatte1 = CInt(Mid(zeile, 15, 2))
            Latte2 = Trim(Mid(zeile, 26, 8))
            TypLatte2 = CInt(Mid(zeile, 35, 2))
            Bem = Trim(Mid(zeile, 46, 25))
        Catch ex As Exception
            ' Fields read before the failing conversion keep their new values, and the caller
            ' learns of the error only through the return value.
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overrides Function WriteToString() As String
        WriteToString = Kenn & " " & Latte1 & " " & TypLatte1 & " " & Latte2 & " " & TypLatte2 & " " & Bem
    End Function


End Class
