''' <summary>
''' A SortedList used as a set of strings, each stored with the same text as key and value, so
''' entries come back in sorted key order. The plain add methods skip duplicates quietly, while the
''' Strict variants report them with -1. The file methods write one entry per line, or read lines
''' back through AddPKZ.
''' </summary>
Public Class clsPunktliste
    Inherits System.Collections.SortedList

    Sub New()
        MyBase.New()
    End Sub
    Sub AddPKZ(ByVal PKZ As String)

        ' The SortedList indexer returns Nothing for a missing key, which is how a duplicate is
        ' detected.
        If Me(PKZ) Is Nothing Then Add(PKZ, PKZ) Else Return
    End Sub
    Function AddPKZStrict(ByVal PKZ As String) As Integer

        If Me(PKZ) Is Nothing Then
            Add(PKZ, PKZ) : Return 0
        Else
            Return -1
        End If
    End Function
    Function AddPunktliste(ByVal Liste As clsPunktliste) As Long
        AddPunktliste = 0
        ' The result stays 0 whether or not entries were skipped.
        If Liste.Count <= 0 Then Exit Function

        Dim index As Long
        Dim lpkz As String
        For index = 0 To Liste.Count - 1
            lpkz = Liste.GetByIndex(index)
            AddPKZ(lpkz)
        Next
    End Function
    Function AddPunktlisteStrict(ByVal Liste As clsPunktliste) As Integer
        Dim index As Long
        Dim lpkz As String
        If Liste.Count <= 0 Then Exit Function

        For index = 0 To Liste.Count - 1
            lpkz = Liste.GetByIndex(index)

            ' A duplicate only marks the result as -1, and the loop goes on adding the remaining
            ' entries; without duplicates the result stays 0.
            If AddPKZStrict(lpkz) < 0 Then AddPunktlisteStrict = -1

        Next

    End Function
    Function WriteListeAs(ByVal Filename As String) As Long
        Dim i As Integer
        Dim pkz As String

        Dim iDat As Integer = FreeFile()
        On Error GoTo Err_WriteFile
        FileOpen(iDat, Filename, OpenMode.Output, OpenAccess.Write)
        On Error GoTo Err_WriteFile
        For i = 0 To Me.Count - 1
            pkz = Me.GetByIndex(i).ToString
            PrintLine(iDat, pkz)
        Next
        FileClose(iDat)

        Exit Function

Err_WriteFile:
        FileClose(iDat)
        WriteListeAs = -1
    End Function
    Function ReadFromFile(ByVal Filename As String) As Long
        Dim lpkz As String
        Dim iDat As Integer = FreeFile()
        On Error GoTo Err_ReadFile
        FileOpen(iDat, Filename, OpenMode.Input, OpenAccess.Read)
        On Error GoTo Err_ReadFile
        Do While Not EOF(iDat)
            ' Lines are trimmed before adding, and existing entries are kept, so reading merges
            ' the file into the list.
            lpkz = Trim(LineInput(iDat))
            Me.AddPKZ(lpkz)
        Loop
        FileClose(iDat)

        Exit Function

Err_ReadFile:
        FileClose(iDat)
        ReadFromFile = -1
    End Function


End Class
