' Carries an Id for view-window events; the WhatTodo members reuse the two constants, so Move is 2
' and Close is 3.
Option Explicit On

Public Class clsViewGrafikEventArgs
    Inherits EventArgs
    Public Const VIEWGRAFIKEVENT_WINMOVED As Integer = 2
    Public Const VIEWGRAFIKEVENT_WINMOVEEND As Integer = 3
    Public Enum WhatTodo
        ViewGrafikMove = VIEWGRAFIKEVENT_WINMOVED
        ViewGrafikClose = VIEWGRAFIKEVENT_WINMOVEEND
    End Enum
    ''' <summary> Modus
    ''' </summary>
    Public Id As Integer
    Public Sub New()
    End Sub
End Class
