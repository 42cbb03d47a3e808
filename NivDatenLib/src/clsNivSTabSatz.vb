''' <summary>
''' Base for the fixed-column record types: it holds Kenn and Bez, parses them from a line and
''' formats them back. Subclasses override the one-argument parser and the writer.
''' </summary>
Public Class clsNivSTabSatz
    ''' <summary>
    ''' The backing fields are public, so writes through them and through the Kenn and Bez
    ''' properties affect the same value.
    ''' </summary>
    Public mKenn As Integer
    Public mBez As String

    Public Property Kenn As Integer
        Get
            Kenn = mKenn
        End Get
        Set(value As Integer)
            mKenn = value
        End Set
    End Property

    Public Property Bez As String
        Get
            Bez = mBez
        End Get
        Set(value As String)
            mBez = value
        End Set
    End Property

    ''' <summary>
    ''' Kenn comes from columns 1–4 and a trimmed Bez from 6–37. Mid returns fewer characters on a
    ''' short line, so only a non-numeric Kenn fails here.
    ''' </summary>
    Public Overridable Function ReadFromZeile(ByVal zeile As String) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Bez = Trim(Mid(zeile, 6, 32))
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Same parse with a caller-chosen Bez width from column 6; a negative lBez makes Mid throw,
    ''' which is returned as an error collection.
    ''' </summary>
    Public Overridable Function ReadFromZeile(ByVal zeile As String, ByVal lBez As Integer) As PelroRix.clsErrCol
        Try
            Kenn = CInt(Left(zeile, 4))
            Bez = Trim(Mid(zeile, 6, lBez))
        Catch ex As Exception
            Return New PelroRix.clsErrCol(ex.Message)
        End Try

        Return Nothing

    End Function

    Public Overridable Function WriteToString() As String
        WriteToString = Kenn & " " & Bez
    End Function


End Class
