''' <summary>
''' Declares an event delegate type whose handlers take a sender and a clsNivDatenEventArgs. It also
''' declares a Friend module that binds nine procedures exported from NivFG.dll by their decorated
''' names. Every argument is passed ByRef, so the native code gets an address for each one and can
''' write results back into the caller's variables.
''' </summary>
Public Delegate Sub NivDatenEventHandler(ByVal sender As Object, ByVal e As clsNivDatenEventArgs)

Friend Module modNivFG
    ''' <summary>
    ''' Each alias uses 32-bit stdcall decoration, where the number after @ is the byte size of the
    ''' arguments, one 4-byte pointer per ByRef argument. So _VERS@4 takes one argument, _ILAND@12
    ''' three and _ISWSTR@28 seven.
    ''' </summary>
    Public Declare Sub GetDllVersion Lib "NivFG.dll" Alias "_VERS@4" (ByRef vers As Integer)
    Public Declare Sub GetAnzahlLaender Lib "NivFG.dll" Alias "_NLAND@4" (ByRef nLand As Integer)
    Public Declare Sub GetLaenderkennungen Lib "NivFG.dll" Alias "_KLAND@4" (ByRef Laender As Integer)
    Public Declare Sub GetInfoLand Lib "NivFG.dll" Alias "_ILAND@12" (ByRef Land As Integer, ByRef Info As String, ByRef lrtn As Integer)
    Public Declare Sub ZulWiderspruchStrecke Lib "NivFG.dll" Alias "_WSTR@24" (ByRef Land As Integer, ByRef Ordnung As Integer, ByRef s As Double, ByRef zsu As Double, ByRef zso As Double, ByRef lrtn As Integer)
    Public Declare Sub ZulWiderspruchSchleife Lib "NivFG.dll" Alias "_WSCH@24" (ByRef Land As Integer, ByRef Ordnung As Integer, ByRef u As Double, ByRef fgu As Double, ByRef fgo As Double, ByRef lrtn As Integer)
    Public Declare Sub ZulWiderspruchDh Lib "NivFG.dll" Alias "_WDH@24" (ByRef Land As Integer, ByRef Ordnung As Integer, ByRef s As Double, ByRef fgu As Double, ByRef fgo As Double, ByRef lrtn As Integer)
    Public Declare Sub IsZulWiderspruchStrecke Lib "NivFG.dll" Alias "_ISWSTR@28" (ByRef ws As Double, ByRef Land As Integer, ByRef Ordnung As Integer, ByRef s As Double, ByRef zsu As Double, ByRef zso As Double, ByRef lrtn As Integer)
    Public Declare Sub IsZulWiderspruchSchleife Lib "NivFG.dll" Alias "_ISWSCH@28" (ByRef wu As Double, ByRef Land As Integer, ByRef Ordnung As Integer, ByRef u As Double, ByRef zsu As Double, ByRef zso As Double, ByRef lrtn As Integer)
End Module
