''' <summary>
''' Event data whose Id holds one of the four event-type constants declared below.
''' </summary>
Public Class clsELNOLIOEventArgs
		Inherits EventArgs

		Public Const ELNOLIOEVENT_SHOWERROR As Integer = 1
		Public Const ELNOLIOEVENT_PRJ_CHANGED As Integer = 2
		Public Const ELNOLIOEVENT_SHOWAKTSPLAGE As Integer = 3
		Public Const ELNOLIOEVENT_SHOWAKTNPLAGE As Integer = 4


		Public Id As Integer

End Class
