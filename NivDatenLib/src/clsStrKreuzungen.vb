''' <summary>
''' An ArrayList subclass that adds no members, so any object type can be stored in it.
''' </summary>
Public Class clsStrKreuzungen
    Inherits ArrayList

End Class
