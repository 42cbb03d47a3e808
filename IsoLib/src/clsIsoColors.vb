' Holds Color values in an ArrayList and moves them to and from a text block. The block has
' comment lines starting with "*", a "FARBSCALA;count" header, then one "R;G;B" line for each
' color. WriteToOpenFile produces that layout and ReadFromOpenFile parses it, appending to the
' list. CreateByArray and CloneMe copy the items one by one, and since Color is a structure the
' copies share no element with the source.
Imports PelroRix
''' <summary>
''' Klasse ist von System.Collections.Arraylist abgeleitet. Mit CloneMe kann ein unabhängiges  Objekt gebildet werden
''' </summary>
Public Class clsIsoColors : Inherits ArrayList

    'Gibt eine Datei aus. Anstoß geht von diesem (klsIsocolors)-Objekt aus.
    Public Function WriteToOpenFile(ByVal wr As System.IO.StreamWriter) As clsErrCol
        Return WriteToOpenFile(wr, Me)
    End Function

    ''' <summary>
    ''' Writes nothing and returns an error for a missing or empty list, otherwise returns Nothing.
    ''' Red and blue give "FARBSCALA;2", "255;0;0", "0;0;255"; alpha is not written.
    ''' </summary>
    Public Shared Function WriteToOpenFile(ByVal wr As System.IO.StreamWriter, ByVal rColors As ArrayList) As clsErrCol
        Dim myErr As clsErrCol = Nothing
        Dim zeile As String = ""

        If rColors Is Nothing Then
            myErr = New clsErrCol("Keine Farbliste vorhanden")
            Return myErr
        End If

        If rColors.Count <= 0 Then
            myErr = New clsErrCol("Keine Farben vorhanden")
            Return myErr
        End If

        zeile = "*Farbinformationen"
        wr.WriteLine(zeile)
        zeile = "*Schlüssel; Anzahl Farben"
        wr.WriteLine(zeile)
        zeile = "*RGB: Rotanteil; Gruenanteil; Blauanteil"
        wr.WriteLine(zeile)

        zeile = "FARBSCALA;" + rColors.Count.ToString
        wr.WriteLine(zeile)

        For i As Integer = 0 To rColors.Count - 1
            ' Each item must unbox to Color.
            Dim deineFarbe As Color = rColors.Item(i)
            zeile = deineFarbe.R.ToString + ";" + deineFarbe.G.ToString + ";" + deineFarbe.B.ToString
            wr.WriteLine(zeile)
        Next i
        Return myErr
    End Function

    Public Function ReadFromOpenFile(ByVal sr As System.IO.StreamReader) As clsErrCol
        Dim i As Integer
        Dim zeile As String
        Dim myErr As New clsErrCol
        Dim InfoArr() As String

        ' Blank lines, "*" lines and lines with any other key are skipped until the FARBSCALA
        ' header; the stream must contain that header.
        Do
            zeile = sr.ReadLine
            If zeile.Trim = "" Then
                Continue Do
            End If
            If zeile.Substring(0, 1) = "*" Then
                ' Kommentarzeile
                Continue Do
            Else
                InfoArr = Split(zeile, ";")
                If InfoArr(0) = "FARBSCALA" Then
                    Exit Do
                End If
            End If
        Loop

        ' Reads exactly the count from the header; FromArgb gives alpha 255, and a component
        ' outside 0 to 255 raises ArgumentException.
        For i = 0 To CInt(InfoArr(1)) - 1
            zeile = sr.ReadLine
            InfoArr = Split(zeile, ";")
            Dim deineFarbe As Color = New Color()
            deineFarbe = Color.FromArgb(CInt(InfoArr(0)), CInt(InfoArr(1)), CInt(InfoArr(2)))
            ' Appends without clearing, so reading into a filled list keeps the old colors.
            Me.Add(deineFarbe)
        Next i

        ' Success is reported as Nothing, the same as in WriteToOpenFile.
        If myErr.Count = 0 Then
            myErr = Nothing
        Else
            myErr.Name = "Fehler beim Lesen der Farbinformationen"
        End If
        Return myErr

    End Function

    Public Shared Function CreateByArray(ByVal rColors As System.Collections.ArrayList) As clsIsoColors
        Dim myColors As New clsIsoColors
        For i As Integer = 0 To rColors.Count - 1
            Dim acolor As Color = rColors.Item(i)
            myColors.Add(acolor)
        Next i
        Return myColors
    End Function

    Public Function CloneMe() As clsIsoColors
        Dim myColors As New clsIsoColors
        For i As Integer = 0 To Me.Count - 1
            Dim acolor As Color = Me.Item(i)
            myColors.Add(acolor)
        Next i
        Return myColors
    End Function

End Class
