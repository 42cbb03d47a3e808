''' <summary>
''' Library-wide members: one shared KoordtransLib.clsKoordtrans instance and functions that return
''' the assembly's version text and a constant string.
''' </summary>
Public Module modIsoLib
    Private Const DLLDATUM As String = "20180424"
	Public gKT As New KoordtransLib.clsKoordtrans

    Public Function GetVersionNameIsoLib() As String
        Dim clearname As String = "(64 bit)"

        Dim myVersion As String
        Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        ' The result is the executing assembly's version string, a space, then the fixed clearname
        ' text.
        myVersion = ass.GetName.Version.ToString & " " & clearname
        Return (myVersion)

    End Function
    Public Function GetVersionDatumIsoLib() As String

        Return (DLLDATUM)

    End Function
End Module
