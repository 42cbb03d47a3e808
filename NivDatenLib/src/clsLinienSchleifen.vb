' Loads a line-loop table file into this list, one clsLinieSchleife per data line, and reports
' problems as a clsErrCol. LiesLiSchlDatei collects per-line parse errors instead of stopping, and
' returns Nothing when no message was collected.
Imports PelroRix

Public Class clsLinienSchleifen
    Inherits System.Collections.ArrayList

    Private mFileLiSchlTab As String

    Public ReadOnly Property FileLiSchlTab() As String
        Get
            Return mFileLiSchlTab
        End Get

    End Property

    ''' <summary>
    ''' An empty name or a missing file only adds a message. The list is appended to, not cleared,
    ''' so reading twice accumulates entries.
    ''' </summary>
    Public Function LiesLiSchlDatei(ByVal FileIn As String) As clsErrCol

        Dim fnr As Integer
        Dim zeile As String
        Dim LiSchl As clsLinieSchleife
        Dim ErrCol As clsErrCol
        Dim Zeilcount As Integer = 0

        LiesLiSchlDatei = New clsErrCol

        If FileIn = "" Then
            LiesLiSchlDatei.AddString("Es wurde keine LinienSchleifentabelle ausgewählt")
        Else
            If Not System.IO.File.Exists(FileIn) Then
                LiesLiSchlDatei.AddString("LinienSchleifentabelle nicht gefunden")
            Else
                'Datei ist vorhanden
                Try
                    fnr = FreeFile()
                    FileOpen(fnr, FileIn, OpenMode.Input, OpenAccess.Read)

                Catch ex As Exception
                    LiesLiSchlDatei.AddString("Fehler beim Öffnen: " & Err.Description)
                    GoTo exit_
                End Try

                ' Lines starting with * are skipped but still counted, so each error's name
                ' carries the file's own line number.
                Do While Not EOF(fnr)
                    zeile = LineInput(fnr)
                    Zeilcount = Zeilcount + 1


                    If Left(zeile, 1) <> "*" Then
                        'Datenzeile

                        LiSchl = New clsLinieSchleife
                        ErrCol = LiSchl.ReadZeile(zeile)
                        If ErrCol IsNot Nothing Then
                            ErrCol.Name = "Fehler in Zeile " & CStr(Zeilcount)
                            LiesLiSchlDatei.Add(ErrCol)
                        Else
                            Me.Add(LiSchl)
                        End If

                    End If
                    'Datei ist fertig gelesen

                Loop
            End If
        End If

' Reached after the read loop and after an open failure alike, so the handle from FreeFile is
' closed in both cases.
exit_:
        FileClose(fnr)

        ' FileLiSchlTab records the requested name even when reading failed.
        mFileLiSchlTab = FileIn

        ' Nothing means success; otherwise the collected messages are named after the file.
        If LiesLiSchlDatei.Count > 0 Then
            LiesLiSchlDatei.Name = "Fehler beim Lesen der LinienSchleifentabelle " & FileIn
        Else
            LiesLiSchlDatei = Nothing
        End If

    End Function


End Class
