''' <summary>
''' SortedList of nodes that also carries one current node, stored independently of the list's
''' entries.
''' </summary>
Public Class clsNivKnotenliste
    Inherits SortedList

    Private mAktKnoten As clsNIVKnoten

    Public Property AktKnoten() As clsNIVKnoten
        Get
            Return mAktKnoten
        End Get
        Set(ByVal value As clsNIVKnoten)
            mAktKnoten = value
        End Set
    End Property

End Class
