' Manages rows of tabLattenpaar, each pairing two ClsLatte keys and a ClsVermessungsstelle key
' under its own number. The constructor pushes one shared OleDbConnection into both latte objects,
' their nested objects and Vermessungsstelle. ReadByNummer and ReadByBezeichnung then load those
' referenced objects through their own ReadByNummer calls. List, FindPaarungenByNummer and
' FindPaarungenByBezeichnung append new instances to col; the last of these searches tabLatte and
' delegates to FindPaarungenByNummer for each latte it finds. Save writes the current keys back as
' an insert or update, and results are 0 or negative codes with details in fehler.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class ClsLattenpaar

    Public con As New OleDbConnection
    Public col As New List(Of ClsLattenpaar)
    Public fehler As String
    Public Nummer As Integer
    ''' <summary>
    ''' These objects are built during field initialization with the new OleDbConnection from the
    ''' field above, before the constructor receives the caller's connection. The constructor
    ''' therefore reassigns con on them and on their nested objects.
    ''' </summary>
    Public Latte1 As New ClsLatte(con)
    Public Latte2 As New ClsLatte(con)
    Public Vermessungsstelle As New ClsVermessungsstelle(con)

    ''' <summary>
    ''' Codes not listed, including a positive key from NextNummer, return the last text stored in
    ''' fehler.
    ''' </summary>
    Public ReadOnly Property Fehlertext(ByVal nummer As Integer) As String
        Get
            Select Case nummer
                Case 0
                    Return "OK"
                '---------------------------------------------------------------------
                Case -1
                    Return "Datenbankfehler"
                Case -2
                    Return "Schlüsselnummer nicht gefunden"
                '---------------------------------------------------------------------
                Case -3
                    Return "Schlüsseltext nicht gefunden"
                '---------------------------------------------------------------------
                Case -5
                    Return "Keine Schlüsselnummer frei"
                '---------------------------------------------------------------------
                Case -601
                    Return "Schlüsselnummer (Vermessungsstelle) falsch"
                Case Else
                    Return fehler
            End Select
        End Get
    End Property

    'Konstruktor
    Public Sub New(ByRef connection As OleDbConnection)
        ' Every nested object gets this same connection, so the reads done during ReadByNummer run
        ' on the connection this instance opened.
        con = connection
        fehler = ""
        Nummer = 0
        Latte1.con = con
        Latte1.Typ.con = con
        Latte1.Typ.Hersteller.con = con
        Latte1.Typ.Merkmal.con = con
        Latte1.Vermessungsstelle.con = con
        Latte1.Vermessungsstelle.Bereich.con = con
        Latte2.con = con
        Latte2.Typ.con = con
        Latte2.Typ.Hersteller.con = con
        Latte2.Typ.Merkmal.con = con
        Latte2.Vermessungsstelle.con = con
        Latte2.Vermessungsstelle.Bereich.con = con

        Vermessungsstelle.con = con
    End Sub

    'Nächste freie Schlüsselnummer bereitstellen
    Public Function NextNummer() As Integer
        Dim n As Integer

        Try
            'Datanbank öffnen
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If

            Dim nivSchl As New ClsNivSchl
            ' 9999 bounds the key here; Save does not check Nummer against it.
            n = nivSchl.NextNummer(con, "tabLattenpaar", 9999, fehler)
            If n < 0 Then
                fehler = "Keine Schlüsselnummer frei."
                Return -5
            Else
                Return n
            End If

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

    End Function

    'Lattenpaare auflisten
    Public Function List(Optional ByVal NR_latte1 As Integer = -1, Optional ByVal NR_latte2 As Integer = -1, Optional ByVal NR_vermessungsstelle As Integer = -1) As Integer

        Dim dr As OleDbDataReader = Nothing
        Try

            'Datenbank öffnen
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If

            'SELECT-Anweisung zusammenstellen
            Dim sql As String = "Select * FROM tabLattenpaar"

            ' Filters of 0 or below are ignored, and the first one present starts the WHERE
            ' clause. For example, List(0, 5, 3) gives Select * FROM tabLattenpaar WHERE
            ' NR_vermessungsstelle=3 And NR_latte2=5 ORDER BY nr_latte1,nr_latte2.
            If NR_vermessungsstelle > 0 Then
                sql &= " WHERE NR_vermessungsstelle=" & NR_vermessungsstelle
                If NR_latte1 > 0 Then
                    sql &= " And NR_latte1=" & NR_latte1
                End If
                If NR_latte2 > 0 Then
                    sql &= " And NR_latte2=" & NR_latte2
                End If
            ElseIf NR_latte1 > 0 Then
                sql &= " WHERE NR_latte1=" & NR_latte1
                If NR_latte2 > 0 Then
                    sql &= " And NR_latte2=" & NR_latte2
                End If
            ElseIf NR_latte2 > 0 Then
                sql &= " WHERE NR_latte2=" & NR_latte2
            End If

            sql &= " ORDER BY nr_latte1,nr_latte2"

            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql

            dr = cmd.ExecuteReader
            While dr.Read
                ' Only Nummer and the two latte keys are filled, and the latte objects are not
                ' loaded. Results accumulate in col across calls.
                Dim bor As New ClsLattenpaar(con)
                bor.Nummer = CInt(dr("nummer"))
                bor.Latte1.Nummer = CInt(dr("NR_latte1"))
                bor.Latte2.Nummer = CInt(dr("NR_latte2"))
                col.Add(bor)
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'suche Lattenpaarungen
    Public Function FindPaarungenByNummer(ByVal lattenschluessel As Integer) As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Dim dr As OleDbDataReader = Nothing
        Try

            'SELECT-Anweisung zusammenstellen
            Dim sql As String = "Select * FROM tabLattenpaar WHERE nr_latte1=" & lattenschluessel & " Or nr_latte2=" & lattenschluessel

            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql

            dr = cmd.ExecuteReader
            While dr.Read
                Dim bor As New ClsLattenpaar(con)
                bor.Nummer = CInt(dr("nummer"))
                bor.Latte1.Nummer = CInt(dr("nr_Latte1"))
                bor.Latte2.Nummer = CInt(dr("nr_Latte2"))
                bor.Vermessungsstelle.Nummer = CInt(dr("nr_vermessungsstelle"))
                col.Add(bor)
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'suche Lattenpaarungen
    Public Function FindPaarungenByBezeichnung(ByVal bezeichnung As String) As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Dim dr As OleDbDataReader = Nothing
        Try

            'SELECT-Anweisung zusammenstellen
            Dim sql As String
            ' An empty text selects every latte. Otherwise the text is wrapped in % and lowercased
            ' to match anywhere in the lowercased column, so "Inv" becomes "%inv%".
            If bezeichnung.Length = 0 Then
                sql = "Select * FROM tabLatte ORDER BY bezeichnung"
            Else
                bezeichnung = "%" & bezeichnung & "%"
                sql = "Select * FROM tabLatte WHERE LCASE(bezeichnung) Like ? ORDER BY bezeichnung"

            End If

            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            If bezeichnung.Length > 0 Then
                cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung.ToLower)
            End If

            dr = cmd.ExecuteReader
            While dr.Read
                ' Each latte found adds its pairs to col through FindPaarungenByNummer, so a pair
                ' whose two lattes both match is added twice. If one lookup fails, its error text
                ' stays in fehler and -1 is returned.
                If FindPaarungenByNummer(CInt(dr("nummer"))) < 0 Then
                    dr.Close()
                    Return -1
                End If
            End While
            dr.Close()
            dr.Dispose()
            cmd.Dispose()

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lösche Lattenpaar nach Nummer
    Public Function DeleteByNummer(ByVal schluessel As Integer) As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Try
            ' Returns 0 even when no row had that number.
            Dim sql As String = "DELETE FROM tabLattenpaar WHERE nummer=" & schluessel

            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Schreibe Daten
    Public Function Save() As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Try

            'Check
            If Vermessungsstelle.Nummer < 0 Or Vermessungsstelle.Nummer > 9999 Then
                fehler = "Schlüsselnummer (Vermessungsstelle) falsch"
                Return -601
            End If


            'SELECT-Anweisung zusammenstellen
            Dim sql As String = "Select * FROM tabLattenpaar WHERE nummer=" & Nummer

            'SELECT-Command instanzieren
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql

            'SELECT-Kommando ausführen
            Dim dr As OleDbDataReader
            dr = cmd.ExecuteReader

            ' With Nummer 12, latte keys 3 and 4 and Vermessungsstelle 1, a missing row gives
            ' INSERT INTO tabLattenpaar (...) VALUES (12,3,4,1). An existing row gets the same
            ' values through UPDATE ... WHERE nummer=12.
            If dr.HasRows Then
                sql = "UPDATE tabLattenpaar Set"
                sql &= " nr_latte1=" & Latte1.Nummer
                sql &= ",nr_latte2=" & Latte2.Nummer
                sql &= ",nr_vermessungsstelle=" & Vermessungsstelle.Nummer
                sql &= " WHERE nummer=" & Nummer
            Else
                sql = "INSERT INTO tabLattenpaar (nummer, nr_latte1, nr_latte2, nr_vermessungsstelle) VALUES ("
                sql &= Nummer
                sql &= "," & Latte1.Nummer
                sql &= "," & Latte2.Nummer
                sql &= "," & Vermessungsstelle.Nummer
                sql &= ")"
            End If
            ' Closing the reader first frees the connection for the write run by the same command.
            dr.Close()
            dr.Dispose()

            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lese Daten
    Private Function Read(ByVal sql As String, ByRef dr As OleDbDataReader) As Integer

        'Datenbank öffnen
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        ' The open reader is returned through dr for the caller to read and close. 0 means rows
        ' exist, -2 means none with the reader still open, and -1 means an error stored in fehler.
        Try
            'Command instanzieren
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sql

            'Kommando ausführen
            dr = cmd.ExecuteReader
            cmd.Dispose()

            If dr.HasRows = False Then Return -2

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    'Lese Daten nach Nummer
    Public Function ReadByNummer(ByVal schluessel As Integer) As Integer

        Try
            'SELECT String zusammensetzen
            Dim sql = "Select * FROM tabLattenpaar WHERE nummer=" & schluessel

            'Daten lesen
            Dim dr As OleDbDataReader = Nothing
            ' On a hit only the first row is used. Each referenced object is loaded by its own
            ' ReadByNummer, whose result code is not checked, so this method returns 0 whatever
            ' those loads report.
            Dim res As Integer = Read(sql, dr)
            Select Case res
                Case 0
                    'Daten wurden gefunden
                    dr.Read()
                    Nummer = CInt(dr("nummer"))
                    Latte1.ReadByNummer(CInt(dr("nr_latte1")))
                    Latte2.ReadByNummer(CInt(dr("nr_latte2")))
                    Vermessungsstelle.ReadByNummer(CInt(dr("nr_vermessungsstelle")))
                Case -2
                    'Daten wurden nicht gefunden
                    dr.Close()
                    dr.Dispose()
                    ' += appends the message to any text already in fehler instead of replacing
                    ' it.
                    fehler += "Schlüsselnummer nicht gefunden."
                    Return -2
                Case -1
                    Return -1
            End Select
            dr.Close()
            dr.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Looks up the pair by the two latte keys in the order given, so (3,4) does not find a row
    ''' stored as (4,3). Only the first match is loaded, and no match returns -3.
    ''' </summary>
    Public Function ReadByBezeichnung(ByVal lattenschluessel1 As Integer, ByVal lattenschluessel2 As Integer) As Integer

        Try
            'SELECT String zusammensetzen
            Dim sql = "Select * FROM tabLattenpaar WHERE nr_latte1=" & lattenschluessel1 & " And nr_latte2=" & lattenschluessel2

            'Daten lesen
            Dim dr As OleDbDataReader = Nothing
            Select Case Read(sql, dr)
                Case 0
                    'Daten wurden gefunden
                    dr.Read()
                    Nummer = CInt(dr("nummer"))
                    Latte1.ReadByNummer(CInt(dr("nr_latte1")))
                    Latte2.ReadByNummer(CInt(dr("nr_latte2")))
                    Vermessungsstelle.ReadByNummer(CInt(dr("nr_vermessungsstelle")))
                Case -2
                    'Daten wurden nicht gefunden
                    dr.Close()
                    dr.Dispose()
                    fehler += "Schlüsseltext nicht gefunden."
                    Return -3
                Case -1
                    Return -1
            End Select
            dr.Close()
            dr.Dispose()

        Catch ex As Exception
            fehler = ex.ToString
            Return -1
        End Try

        Return 0

    End Function

End Class
