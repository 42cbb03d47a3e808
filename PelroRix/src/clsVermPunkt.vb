' Holds one survey point whose number and coordinates are kept as the strings they were given as.
' Y and X convert those strings on each read, and CheckY/CheckX report non-numeric text.
Option Explicit On

Public Class clsVermPunkt
    Dim mPKZ As String
    Dim mYStr As String
    Dim mXStr As String
    Public Property PKZ() As String
        Get
            Return mPKZ
        End Get
        Set(ByVal value As String)
            mPKZ = value
        End Set
    End Property
    ''' <summary>
    ''' Converted from mYStr through ChangePunktToKomma on every read; nothing is cached.
    ''' </summary>
    Public ReadOnly Property Y() As Double
        Get
            Return ChangePunktToKomma(mYStr)
        End Get
    End Property
    Public ReadOnly Property X() As Double
        Get
            Return ChangePunktToKomma(mXStr)
        End Get
    End Property
    Public Property YStr() As String
        Get
            Return mYStr
        End Get
        Set(ByVal value As String)
            mYStr = value
        End Set
    End Property
    Public Property XStr() As String
        Get
            Return mXStr
        End Get
        Set(ByVal value As String)
            mXStr = value
        End Set
    End Property
    ''' <summary>
    ''' Euclidean distance in coordinate units, e.g. offsets 3 and 4 give 5.
    ''' </summary>
    Public Function GetDistanz(ByVal yPos As Double, ByVal xPos As Double) As Double
        Dim dy As Double = Y - yPos
        Dim dx As Double = X - xPos
        Return Math.Sqrt((dy * dy) + (dx * dx))
    End Function
    Public Function CopyPunkt() As Object
        ' MemberwiseClone gives a shallow copy; as every field is a string, later Set calls on one
        ' copy do not affect the other.
        Dim c As Object = Me.MemberwiseClone
        Return c
    End Function
    Public Function CheckY() As String
        ' An empty value passes; only non-empty text that IsNumeric rejects yields the message.
        If mYStr <> "" Then
            If Not IsNumeric(mYStr) Then
                Return "Y-Wert nicht numerisch: "
            End If
        End If
        Return ""
    End Function
    Public Function CheckX() As String
        If mXStr <> "" Then
            If Not IsNumeric(mXStr) Then
                Return "X-Wert nicht numerisch: "
            End If
        End If
        Return ""
    End Function
    Public Sub New()
    End Sub
End Class
