' Parses one fixed-column text line into three strings, Ord, Linie and Schleife, which are then
' exposed read-only.
Imports PelroRix

Public Class clsLinieSchleife

    Private mOrd As String
    Private mLinie As String
    Private mSchleife As String

    Public ReadOnly Property Ord() As String
        Get
            Return mOrd
        End Get
    End Property

    Public ReadOnly Property Linie() As String
        Get
            Return mLinie
        End Get

    End Property

    Public ReadOnly Property Schleife() As String
        Get
            Return mSchleife
        End Get
    End Property

    ''' <summary>
    ''' Reads column 7, columns 9–12 and columns 16–20 using 1-based Mid, so a short line just gives
    ''' shorter or empty fields. Returns Nothing on success, or a clsErrCol carrying the exception
    ''' message.
    ''' </summary>
    Public Function ReadZeile(ByVal zeile As String) As clsErrCol
        ReadZeile = Nothing
        Try
            mOrd = Mid(zeile, 7, 1)
            mLinie = Mid(zeile, 9, 4)
            mSchleife = Mid(zeile, 16, 5)

        Catch ex As Exception
            Return New clsErrCol(ex.Message)

        End Try
    End Function

End Class
