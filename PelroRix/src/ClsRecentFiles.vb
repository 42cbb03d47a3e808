''' <summary>
''' Keeps an ordered list of file name strings, capped at the maximum given to the constructor, with
''' the newest name at index 0. InsertFile, and AddFile through it, move an existing name to the
''' front or insert a new one there, dropping the last entry when the list is full. Add only appends
''' names that are not yet listed while there is room. FindFile supplies the duplicate lookup for
''' these methods and for RemoveFile.
''' </summary>
Public Class ClsRecentFiles
    Public Const MAXRECENTFILES As Integer = 4
    Friend mMaxFiles As Integer = 4
    ''' <summary>
    ''' Files hands out this same ArrayList, so edits made through it bypass the cap and the
    ''' duplicate checks.
    ''' </summary>
    Private mFiles As New Collections.ArrayList()

#Region "Properties"

    Public ReadOnly Property MaxFiles() As Integer
        Get
            Return mMaxFiles
        End Get

    End Property

    Public ReadOnly Property Files() As Collections.ArrayList
        Get
            Return Me.mFiles
        End Get
    End Property
#End Region


    Public Sub Clear()
        mFiles.Clear()
    End Sub
    ''' <summary>
    ''' Appends only names not yet listed, and only while below the cap; a full list ignores the
    ''' name instead of evicting one.
    ''' </summary>
    Public Sub Add(ByVal Filename As String)
        Dim pos As Integer
        pos = FindFile(Filename)

        If pos < 0 Then

            If mFiles.Count < mMaxFiles Then
                mFiles.Add(Filename)
            End If


        End If
    End Sub
    Public Sub InsertFile(ByVal Filename As String)
        Dim pos As Integer
        pos = FindFile(Filename)

        'LRUs löschen, wenn doppelt vorhanden
        If pos >= 0 Then
            mFiles.RemoveAt(pos)
        End If

        ' Evicts the oldest entry at the last index so the insert at the front keeps Count at
        ' mMaxFiles; with a cap of 4 and four names, inserting a fifth drops index 3.
        If mFiles.Count = mMaxFiles Then
            mFiles.RemoveAt(mFiles.Count - 1)
        End If

        'Aktuelle Datei an den Kopf der Liste einfügen
        mFiles.Insert(0, Filename)
    End Sub
    Public Sub AddFile(ByVal Filename As String)
        InsertFile(Filename)
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return mFiles.Count
        End Get
    End Property
    ''' <summary>
    ''' Scans the list in order with the VB = operator and returns the first matching index, or -1
    ''' if there is none.
    ''' </summary>
    Private Function FindFile(ByVal Filename As String) As Integer
        Dim p As Integer
        Dim datei As String
        For p = 0 To mFiles.Count - 1
            datei = mFiles.Item(p)
            If Filename = datei Then Return p
        Next

        Return -1
    End Function
    Public Sub RemoveFile(ByVal Filename As String)

        Dim pos As Integer
        pos = FindFile(Filename)
        If pos >= 0 Then mFiles.RemoveAt(pos)

    End Sub
    Sub New(ByVal MaxAnzFiles As Integer)
        mMaxFiles = MaxAnzFiles
    End Sub


End Class
