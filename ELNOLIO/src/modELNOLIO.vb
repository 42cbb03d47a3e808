' Holds program-wide file suffixes, number formats and shared objects, and sets the datum of the
' shared coordinate transformer gKT. SetSystemLage selects GRS80 or Bessel through DEFSYSTEM and
' turns a non-zero error code into an error collection.
#Region "Imports"
Imports System.Xml.XPath
Imports PelroRix
Imports NivDatenLib

#End Region


Public Delegate Sub ELNOLIOEventHandler(ByVal sender As Object, ByVal e As clsELNOLIOEventArgs)

Module modELNOLIO
    Public Const WORK_UEBERNAHME As Integer = 1
    Public Const WORK_LINIV As Integer = 2
    Public Const SUFFIX_FILEPRJ As String = ".ini"
    Public Const SUFFIX_FILEIN As String = ".psi"
    Public Const SUFFIX_FILEPROTOKOLL As String = ".spr"
    Public Const SUFFIX_FILELINIV As String = ".p"
    Public Const SUFFIX_FILEAFIS As String = ".sbr"
    Public Const SUFFIX_FILEOUT As String = ".npsi"
    Public Const SUFFIX_FILEEXE As String = ".exe"
    Public Const SUFFIX_FILEELNOLIO As String = ".swe"
    Public Const SUFFIX_FILETXT As String = ".txt"
    Public Const SUFFIX_FILEISO As String = ".txt"
    Public Const SUFFIX_FILEKOEFF As String = ".koeff"
    Public Const SUFFIX_FILEANO As String = ".ano"
    Public gOptPrg As ClsOptPrg
    Public STRFORMAT_NORMALSCHWERE As String = "#####0.000"
    Public STRFORMAT_SCHWEREANOMALIE As String = "####0.000"
    Public STRFORMAT_SCHWERE_SP As String = "#####0.000"
    Public STRFORMAT_SCHWERE_NP As String = "#####0"
    Public Ini As New ClsIni("Elnolio.ini")
    Public Versionen As New ClsVersionen
    ''' <summary>
    ''' This single instance is shared by all callers, so SetSystemLage changes its datum for every
    ''' later transformation.
    ''' </summary>
    Public gKT As New KoordtransLib.clsKoordtrans

    ''' <summary>
    ''' Returns Nothing on success, so callers test for Nothing; only the exact text "ETRS89"
    ''' selects GRS80, and anything else, such as "etrs89", falls back to Bessel.
    ''' </summary>
    Public Function SetSystemLage(ByVal Systemlage As String) As clsErrCol
        Dim err As Integer
        Dim retStr As String = ""
        Dim Col As clsErrCol = Nothing

        If Systemlage = "ETRS89" Then
            gKT.DEFSYSTEM(1, 4, 2, err)     '--- Deutschland, Ellipsoid GRS80
        Else
            gKT.DEFSYSTEM(1, 1, 1, err)     '--- Deutschland, Ellipsoid Bessel
        End If

        ' Codes 1 to 3 get specific messages and any other positive code the general one; zero or
        ' negative codes leave retStr unset, so no collection is built.
        If err > 0 Then
            If err = 1 Then
                retStr = "Index des Bezugssystems nicht erlaubt"
            ElseIf err = 2 Then
                retStr = "Kennung des Ellipsoides nicht erlaubt"
            ElseIf err = 3 Then
                retStr = "Kennung des Abbildungssystems nicht erlaubt"
            Else
                retStr = "allgemeiner Fehler"
            End If
        End If

        If retStr <> "" Then
            Col = New clsErrCol
            Col.AddString(retStr)
            Col.Name = "Fehler beim Aufruf der Funktion DEFSYSTEM"
        End If

        Return Col

    End Function
End Module
