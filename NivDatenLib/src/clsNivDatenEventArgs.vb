''' <summary>
''' EventArgsklasse (Parameter) Daten-Layer (Event)
''' </summary>
Public Class clsNivDatenEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Values for Id. Each names what the view should show, remove or add. They run without gaps
    ''' from 1 to 12, so handlers can switch on these constants.
    ''' </summary>
    Public Const NIVDATENEVENT_SHOWAKTSCHLEIFE As Int32 = 1
    Public Const NIVDATENEVENT_SHOWAKTABSCHNITT As Int32 = 2
    Public Const NIVDATENEVENT_SHOWAKTSTRECKE As Int32 = 3
    Public Const NIVDATENEVENT_SHOWAKTPUNKT As Int32 = 4
    Public Const NIVDATENEVENT_SHOWAKTPUNKTLAGE As Int32 = 5
    Public Const NIVDATENEVENT_SHOWAKTPUNKTLAGE_A As Int32 = 6
    Public Const NIVDATENEVENT_SHOWAKTPUNKTLAGE_E As Int32 = 7
    Public Const NIVDATENEVENT_DELETEKNOTEN As Int32 = 8
    Public Const NIVDATENEVENT_UPDATEVIEW_GRAFIK As Int32 = 9
    Public Const NIVDATENEVENT_ADDKNOTEN As Int32 = 10
    Public Const NIVDATENEVENT_SHOWAKTSTRECKENLAGE As Int32 = 11
    Public Const NIVDATENEVENT_SHOWAKTKNOTENPUNKTLAGE As Int32 = 12

    ''' <summary>
    ''' ID zur Differenzierung der Events, zurzeit bereitgestellte Events siehe Konstanten in dieser Klasse
    ''' </summary>
    Public Id As Int32

End Class
