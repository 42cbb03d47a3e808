Imports PelroRix

Public Module modNIVDaten
    ''' <summary>
    ''' Stand der Datenlib (Programmdatum)
    ''' </summary>
    Private Const PRGDATUM As String = "20190426"

#Region "Konstanten"

    Public Const SUFFIX_FILEZWIRN As String = ".dat" '  0 = *.dat, *.sts
    Public Const SUFFIX_FILELINIVPUNKTE As String = ".p" '1 = *.p
    Public Const SUFFIX_FILELINIVSTRECKEN As String = ".s" '2 = *.s
    Public Const SUFFIX_FILETXT As String = ".txt"
    Public Const SUFFIX_FILEINFOS As String = ".txt"

    ''' <summary>
    ''' Kalibrierung: 1-teilig + 1-teilig
    ''' </summary>
    Public Const LABS_1_1 As Integer = 2

    ''' <summary>
    ''' Kalibrierung: 1-teilig + Keil
    ''' </summary>
    Public Const LABS_1_K As Integer = 4

    ''' <summary>
    ''' Kalibrierung: Keil + Keil
    ''' </summary>
    Public Const LABS_K_K As Integer = 6

#End Region

    ''' <summary>
    ''' Liefert die Version der Lib
    ''' </summary>
    ''' <returns>0.14.5.12  in der Form Major.Minor.Build.Revision</returns>
    Public Function GetVersionNameNIVDatenLib() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Function

    ''' <summary>
    ''' Liefert den Stand der Lib als String
    ''' </summary>
    ''' <returns> 20190426</returns>
    Public Function GetVersionDatumNIVDatenLib() As String
        Return PRGDATUM
    End Function

End Module
