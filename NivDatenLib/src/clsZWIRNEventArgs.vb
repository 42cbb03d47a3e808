''' <summary>
''' Event data carrying an Id that holds one of ten integer event codes declared as constants on the
''' class, so handlers can tell events apart by comparing Id with them.
''' </summary>
Public Class clsZWIRNEventArgs : Inherits EventArgs
    Public const ZWIRNEVENT_PRJCHANGED as Integer = 1
    Public const ZWIRNEVENT_SHOWAKTPUNKTLAGE_A as  Integer = 2
    Public const ZWIRNEVENT_SHOWAKTPUNKTLAGE_E as Integer = 3
    Public const ZWIRNEVENT_SHOWAKTPUNKTLAGE_HR_A as Integer = 4
    Public const ZWIRNEVENT_SHOWAKTPUNKTLAGE_HR_E as Integer = 5
    Public const ZWIRNEVENT_SHOWAKTPUNKTLAGE_LSHR_A as Integer = 6
    Public const ZWIRNEVENT_SHOWAKTPUNKTLAGE_LSHR_E as Integer = 7
    Public const ZWIRNEVENT_PUNKTDATEN_LOAD as Integer = 8
    Public const ZWIRNEVENT_PUNKTDATEN_REMOVE as Integer = 9
    Public const ZWIRNEVENT_SHOWAKTLAGE_HR  as Integer = 10
    Public Id as Integer
End Class
