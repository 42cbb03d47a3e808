''' <summary>
''' Loads a whole file into memory and splits it into lines kept in Saetze. InputData builds the
''' text, chooses mSatzende from its content, counts lines with GetAnzSaetze, then extracts them one
''' by one with GetDSatz. Both helpers rely on mSatzende being set first.
''' </summary>
Public Class clsRamFile
    Private mFilename As String
    Private mAnzahlSaetze As Integer
    Private mSatzende As String
    Private mSaetze As ArrayList = New ArrayList

    Public ReadOnly Property Saetze As ArrayList
        Get
            Saetze = mSaetze
        End Get
    End Property

    Public Function InputData(ByVal Filename As String) As Integer
        Dim pos1 As Long = 0
        Dim text As String = ""
        Dim FreiNr As Integer = FreeFile()
        Dim bin() As Byte = IO.File.ReadAllBytes(Filename)

        Dim Kar As Byte
        Dim j As Long
        Dim k As Long = bin.Length - 1
        For j = 0 To k
            Kar = bin(j)
            ' Each byte becomes the character with the same code, so bytes above 127 map to
            ' U+0080–U+00FF instead of being decoded by a text encoding.
            text &= ChrW(Kar)
        Next

        Dim strline As String = ""

        mFilename = Filename
        ' CRLF is chosen if it appears anywhere, otherwise a lone CR. Failing both, LF is assumed
        ' even if the text has none, which yields a single line.
        pos1 = InStr(1, text, Chr(13) & Chr(10))
        If pos1 > 0 Then
            mSatzende = Chr(13) & Chr(10)
        Else
            pos1 = InStr(1, text, Chr(13))
            If pos1 > 0 Then
                mSatzende = Chr(13)
            Else
                mSatzende = Chr(10)
            End If
        End If
        mAnzahlSaetze = GetAnzSaetze(text)
        pos1 = 1
        For j = 0 To mAnzahlSaetze - 1
            pos1 = GetDSatz(text, pos1, strline)
            mSaetze.Add(strline)
        Next
        InputData = mSaetze.Count
    End Function

     Private Function GetAnzSaetze(ByVal str As String) As Integer
        Dim lLenBlock As Integer, lLenTrenn As Integer
        Dim i As Integer

        ' Counts separators plus one, minus one when the text ends with a separator. For "a" CRLF
        ' "b" CRLF (length 6), hits at 2 and at 5 = 6-2+1 give 3, then drop back to 2.
        If str <> "" Then
            lLenBlock = Len(str)
            lLenTrenn = Len(mSatzende)
            i = 1
            GetAnzSaetze = 1
            Do
                i = InStr(i, str, mSatzende)
                If i = 0 Then
                    Exit Do
                Else
                    GetAnzSaetze = GetAnzSaetze + 1
                    If i = lLenBlock - lLenTrenn + 1 Then
                        GetAnzSaetze = GetAnzSaetze - 1
                        Exit Do
                    Else
                        i = i + lLenTrenn
                    End If
                End If
            Loop
        Else
            GetAnzSaetze = 0
        End If
    End Function

    ''' <summary>
    ''' Returns the position just after the separator, or 0 after the last line, or -1 for empty
    ''' text or an out-of-range start. For "ab" CRLF "cd" from 1, it yields "ab" and 5, then "cd"
    ''' and 0.
    ''' </summary>
    Private Function GetDSatz(ByVal TextBlock As String, ByVal pos1 As Integer, ByRef str As String) As Integer
        Dim lLenBlock As Integer
        Dim i As Integer
        Dim lPos As Integer

        str = ""
        GetDSatz = 0

        lLenBlock = Len(TextBlock)
        If lLenBlock = 0 Then
            GetDSatz = -1
            Exit Function
        ElseIf pos1 < 1 Or pos1 > lLenBlock Then
            GetDSatz = -1
            Exit Function
        End If

        lPos = InStr(pos1, TextBlock, mSatzende)
        If lPos = 0 Then
            ' Begrenzung nicht mehr vorhanden
            str = Mid(TextBlock, pos1, lLenBlock - pos1 + 1)
            GetDSatz = 0
            Exit Function
        Else
            i = lPos - pos1
            If i > 0 Then
                str = Mid(TextBlock, pos1, i)
            End If
            GetDSatz = pos1 + i + Len(mSatzende)
            If GetDSatz > lLenBlock Then GetDSatz = 0
        End If
    End Function

   
End Class
