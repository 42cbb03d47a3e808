' Reads one row of tabLattentemperatur by number into public fields on an instance bound to an
' OleDb connection from the constructor. ReadByNummer builds the query and passes it to the
' private Read helper, which opens the connection when needed, executes it and hands back an open
' reader. The first row then fills Nummer, Gradregel, Min and Max. Results are 0 for success, -1
' for an exception and -2 when no row matches, with details in fehler.
Imports System.Data.OleDb

Public Class ClsLattentemperatur
    Public con As New OleDbConnection
    Public fehler As String
    Public Nummer As Integer
    ''' <summary>
    ''' Defaults to True until a successful read overwrites it from column 50gradregel.
    ''' </summary>
    Public Gradregel As Boolean
    Public Min As Integer
    Public Max As Integer

    ''' <summary>
    ''' Mit Hilfe dieser Konstruktorfunktion wird eine bereits bestehende
    ''' Datenbankverbindung übergeben.
    ''' </summary>
    ''' <param name="connection">Vorhandene Datenbankverbindung</param>
    Sub New(ByVal connection As OleDbConnection)
        con = connection
        fehler = ""
        Nummer = 0
        Gradregel = True
        Min = 0
        Max = 0
    End Sub

    ''' <summary>
    ''' Liest eine Lattentemperatur from Datenbank.
    ''' </summary>
    ''' <returns>0=Kein Fehler;-1=Datenbankfehler;-2=Datensatz nicht gefunden</returns>
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader) As Integer
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Try
            Dim cmd As New OleDbCommand With {.Connection = con, .CommandText = sql}
            ' Takes no parameters: the SQL text must already be complete.
            dr = cmd.ExecuteReader
            cmd.Dispose()

            If dr.HasRows = False Then
                fehler = "Schlüssel/Bezeichnung nicht gefunden."
                Return -2
            End If
        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try
        Return 0
    End Function
    Function ReadByNummer(ByVal schluessel As Integer) As Integer
        Dim dr As OleDbDataReader = Nothing
        Try
            ' The Integer key is inserted as a number, e.g. 3 gives "WHERE nummer=3".
            Dim sql As String = "SELECT * FROM tabLattentemperatur WHERE nummer=" & schluessel
            Dim rc As Integer = Read(sql, dr)
            If rc = 0 Then
                dr.Read()
                Nummer = dr("nummer")
                ' The column values are converted implicitly to Boolean and Integer; a failed
                ' conversion ends in the Catch branch with -1.
                Gradregel = dr("50gradregel")
                Min = dr("minimum")
                Max = dr("maximum")
            Else
                If dr IsNot Nothing Then
                    dr.Close()
                    dr.Dispose()
                End If
                Return rc
            End If

            dr.Close()
            dr.Dispose()
        Catch ex As Exception
            fehler = ex.ToString
            ' Releases the reader if reading the row failed after Read had opened it.
            If dr IsNot Nothing Then
                dr.Close()
                dr.Dispose()
            End If
            Return -1
        End Try
        Return 0
    End Function

End Class
