' Reads calibration files from one folder into a list of pairs, each pair holding two
' clsZWIRNKalLatte entries. ReadFromDir clears the list and scans the folder for files with the
' given extension. For each match it builds a clsZWIRNKalPaar, whose LiesKalibrierDatei fills both
' entries through clsKalLatte.ReadKaldatei and puts them in order by KalTKl.Lattennummer.
' ReadFromDir then numbers the entries with running keys. Errors from all files are gathered into
' one clsErrCol, and Nothing stands for success at every level.
Imports System.IO
Imports PelroRix

''' <summary>
''' Klasse mit Daten eines Kalibrierfiles
''' </summary>
Public Class clsZWIRNKalLatte

    ''' <summary>
    ''' Herkunft der Kalibrierig
    ''' </summary>
    Public Const KALUSE_AUTO = 0 'durch automatische Suche
    Public Const KALUSE_MANUELL = 1 'manuell zugewiesen
    Public Const KALUSE_NO = 2 'noch keine Stichprobe getestet
    Public Const KALUSE_NOTFOUND = 3 'kein Basisfile gefunden

    ''' <summary>
    ''' Holds one of the KALUSE_ codes above, and the constructor starts it at KALUSE_AUTO.
    ''' </summary>
    Private mKalUse As Integer
    Private mTypLatte As Integer
    Private mNrLatte As Integer
    Private mKalLatte As clsKalLatte
    'Daten einer Latte

    Public Property KalUse() As Integer
        Get
            Return mKalUse
        End Get
        Set(ByVal Value As Integer)
            mKalUse = Value
        End Set
    End Property

    Public Property KalLatte() As clsKalLatte
        Get
            Return mKalLatte
        End Get
        Set(ByVal Value As clsKalLatte)
            mKalLatte = Value
        End Set
    End Property

    Public Property TypLatte() As Integer
        Get
            Return mTypLatte
        End Get
        Set(ByVal Value As Integer)
            mTypLatte = Value
        End Set
    End Property

    Public Property NrLatte() As Integer
        Get
            Return mNrLatte
        End Get
        Set(ByVal Value As Integer)
            mNrLatte = Value
        End Set
    End Property
    ''' <summary>
    ''' Creates the clsKalLatte together with its KalTKl and KalTGr parts up front, so that code
    ''' reaching into them finds objects in place. The Lattennummer comparison in clsZWIRNKalPaar is
    ''' one such use.
    ''' </summary>
    Sub New()

        mKalUse = KALUSE_AUTO

        mKalLatte = New clsKalLatte
        mKalLatte.KalTKl = New clsKalTeilung
        mKalLatte.KalTGr = New clsKalTeilung

    End Sub

End Class
''' <summary>
''' One calibration file yields one pair, and mPfad keeps the path of the last file read.
''' </summary>
Public Class clsZWIRNKalPaar
    Private mPfad As String = ""
    Public Property Key() As Integer
        'ID innerhalb Collection
        Get
            Return mKey
        End Get
        Set(ByVal Value As Integer)
            mKey = Value
        End Set
    End Property
    Public Property Latte1() As clsZWIRNKalLatte
        Get
            Return mLatte1
        End Get
        Set(ByVal Value As clsZWIRNKalLatte)
            mLatte1 = Value
        End Set
    End Property
    Public Property Latte2() As clsZWIRNKalLatte
        Get
            Return mLatte2
        End Get
        Set(ByVal Value As clsZWIRNKalLatte)
            mLatte2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes both entries' KalLatte objects and mKey to ReadKaldatei. It returns that call's error
    ''' collection, where Nothing means the read succeeded. On success it swaps the entries so that
    ''' Latte1 has the smaller KalTKl.Lattennummer: a file giving 5 and 3 ends with Latte1 = 3 and
    ''' Latte2 = 5. Equal numbers keep the order in which they were read.
    ''' </summary>
    Function LiesKalibrierDatei(datei As String) As clsErrCol
        'Betrachtete Latte

        Dim p As New clsKalLatte

        mPfad = datei

        ' Assigning to the function name sets the return value, and the If below tests that same
        ' value.
        LiesKalibrierDatei = p.ReadKaldatei(datei, mLatte1.KalLatte, mLatte2.KalLatte, mKey)
        If LiesKalibrierDatei Is Nothing Then
            'Liesung ok
            If mLatte1.KalLatte.KalTKl.Lattennummer > mLatte2.KalLatte.KalTKl.Lattennummer Then
                'Latten tauschen
                Dim Temp As clsZWIRNKalLatte
                Temp = mLatte1
                mLatte1 = mLatte2
                mLatte2 = Temp
            End If
        End If

    End Function


    Private mKey As Integer = 0
    Private mUsed As Boolean
    ''' <summary>
    ''' Both entries exist from construction, so LiesKalibrierDatei can hand their KalLatte objects
    ''' to the reader at once.
    ''' </summary>
    Private mLatte1 As New clsZWIRNKalLatte
    Private mLatte2 As New clsZWIRNKalLatte
    Sub New()

    End Sub

End Class
Public Class clsZWIRNKalsPaare

    Inherits System.Collections.ArrayList
    Public Sub New()

    End Sub
    Function ReadFromDir(Dir As String, SuffixKal As String) As clsErrCol

        Dim pKalPaar As clsZWIRNKalPaar

        Dim key As Long
        Dim ErrC, ErrCL As clsErrCol

        ErrC = New clsErrCol

        ' Clearing first makes a repeated call replace the list rather than append to it. If the
        ' folder is missing, the list is left empty.
        Me.Clear()

        If Not IO.Directory.Exists(Dir) Then

            ErrC.AddString("Ordner " & Dir & " nicht vorhanden")
            Return ErrC
        End If

        Dim dif As DirectoryInfo = New DirectoryInfo(Dir)
        Dim datif As FileSystemInfo
        Dim p() As FileSystemInfo = dif.GetFileSystemInfos

        For Each datif In p

            ' The comparison ignores case. FileSystemInfo.Extension includes the leading dot, so
            ' SuffixKal must include it too.
            If datif.Extension.ToUpper = SuffixKal.ToUpper Then
                pKalPaar = New clsZWIRNKalPaar
                ErrCL = pKalPaar.LiesKalibrierDatei(datif.FullName)
                If ErrCL Is Nothing Then
                    ' Keys run across all successful pairs, starting from 0: the first pair gets 1
                    ' and 2, the second 3 and 4. Files that fail to read use up no keys.
                    key = key + 1
                    pKalPaar.Latte1.KalLatte.Key = key
                    key = key + 1
                    pKalPaar.Latte2.KalLatte.Key = key
                    Me.Add(pKalPaar)
                Else
                    ErrC.Add(ErrCL)
                End If
            End If
        Next

        ' Returning Nothing when nothing failed matches the convention of LiesKalibrierDatei.
        If ErrC.Count = 0 Then ErrC = Nothing
        Return ErrC

    End Function

End Class
