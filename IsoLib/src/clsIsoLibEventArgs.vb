''' <summary>
''' Event arguments carrying an integer Id, with ISOLIBEVENT_WINMOVED defined as 1.
''' </summary>
Public Class clsIsoLibEventArgs
    Inherits System.EventArgs
    Public Const ISOLIBEVENT_WINMOVED As Integer = 1
    Public Id As Integer
End Class
