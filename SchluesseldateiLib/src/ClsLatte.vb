''' <summary>
''' Represents one row of the table tabLatte and carries its own OleDb connection, its last error
''' text (fehler) and a result list (col). Every data method opens the connection if it is closed,
''' runs SQL, and returns 0 or a negative code; the text for that code comes from the default
''' property Fehlertext. Reads go through the private helper Read, which hands back an open data
''' reader that the caller must close. Typ and Vermessungsstelle are child objects filled by number
''' during ReadByNummer and ReadByBezeichnung, and their Nummer values are validated and written by
''' Save.
''' </summary>
Public Class ClsLatte

	' ************************************************************************************************
	' Klasse:			ClsLatte
	' Tabelle:			tabLatte
	' Primärschlüssel:	Nummer
	' Beschreibung:		Latteninformationen
	' ************************************************************************************************

#Region "Properties"
	Public con As New OleDb.OleDbConnection
	''' <summary>
	''' Filled only by List, which appends without clearing, so a second call adds its rows after
	''' those of the first.
	''' </summary>
	Public col As New List(Of ClsLatte)
	''' <summary>
	''' Holds the message of the last failure: either a fixed German text or the full exception
	''' text, sometimes with the requested key appended.
	''' </summary>
	Public fehler As String
	''' <summary>
	''' Maps a return code to fixed text; any code not listed, such as a positive number, returns
	''' whatever message fehler currently holds.
	''' </summary>
	Public Default ReadOnly Property Fehlertext(ByVal nummer As Integer) As String
		Get
			Select Case nummer
				Case 0
					Fehlertext = "OK"
				Case -1
					Fehlertext = "Datenbankfehler"
				Case -2
					Fehlertext = "Schlüsselnummer nicht gefunden"
				Case -3
					Fehlertext = "Schlüsseltext nicht gefunden"
				Case -5
					Fehlertext = "Keine Schlüsselnummer frei"
				Case -701
					Fehlertext = "Schlüsselnummer falsch"
				Case -702
					Fehlertext = "Schlüsseltext fehlt"
				Case -703
					Fehlertext = "Schlüsselnummer (Lattentyp) falsch"
				Case -704
					Fehlertext = "Schlüsselnummer (Vermessungsstelle) falsch"
				Case Else
					Fehlertext = fehler
			End Select
		End Get
	End Property

	Public Nummer As Integer

	Private _bezeichnung As String
	Public Property Bezeichnung As String
		Get
			Bezeichnung = _bezeichnung
		End Get
		Set(value As String)
			_bezeichnung = Trim(value)
		End Set
	End Property

	''' <summary>
	''' Field initializers run before the constructor body, so this child first gets the class's own
	''' new, unconfigured connection; the constructor then repoints it.
	''' </summary>
	Public Typ As New ClsLattentyp(con)

	Public Vermessungsstelle As New ClsVermessungsstelle(con)

	Private _bemerkung As String
	Public Property Bemerkung As String
		Get
			Bemerkung = _bemerkung
		End Get
		Set(value As String)
			_bemerkung = Trim(value)
		End Set
	End Property

#End Region

#Region "Constructors / Destructors"
	''' <summary>
	''' Standard-Constructor
	''' </summary>
	Sub New(ByRef connection As OleDb.OleDbConnection)
		con = connection
		fehler = ""
		Nummer = 0
		Bezeichnung = ""
		Bemerkung = ""
		Typ.con = con
		Typ.Hersteller.con = con
		Typ.Merkmal.con = con
		Vermessungsstelle.con = con
		Vermessungsstelle.Bereich.con = con
	End Sub

#End Region

#Region "Functions"

	''' <summary>
	''' Liefert die nächste freie Schlüsselnummer für die Tabelle
	''' </summary>
	''' <returns>Nächste Schlüsselnummer oder negativen Fehlercode</returns>
	Public Function NextNummer() As Integer
		Dim x As Integer

		Try
			If con.State <> ConnectionState.Open Then
				con.Open()
			End If

			Dim ns As New ClsNivSchl

			' The upper bound 9999 matches the range Save accepts for Nummer; any negative result
			' from the helper is reported as -5, whatever its own code was.
			x = ns.NextNummer(con, "tabLatte", 9999, fehler)
			If x < 0 Then
				fehler = "Keine Schlüsselnummer frei."
				Return -5
			End If

			Return x

		Catch ex As Exception
			fehler = ex.ToString()
			Return -1
		End Try
	End Function

	''' <summary>
	''' Liste der Latten erstellen
	''' </summary>
	Public Function List(Optional bezeichnung As String = "", Optional nr_typ As Integer = -1, Optional nr_vermessungsstelle As Integer = -1) As Integer
		' This open happens before the Try, so a failure to open reaches the caller as an
		' exception instead of -1.
		If con.State <> ConnectionState.Open Then
			con.Open()
		End If

		Dim dr As OleDb.OleDbDataReader = Nothing
		Try
			Dim sql As String = "Select * FROM tabLatte"

			If bezeichnung.Trim.Length > 0 Then
				' Wraps the text in wildcards so that a substring anywhere in the name matches.
				bezeichnung = "%" & bezeichnung & "%"
				sql = sql & " WHERE LCASE(bezeichnung) Like ?"
				If nr_typ >= 0 Then
					sql = sql & " And NR_lattentyp=" & CInt(nr_typ)
				End If
				If nr_vermessungsstelle >= 0 Then
					sql = sql & " And NR_vermessungsstelle=" & CInt(nr_vermessungsstelle)
				End If
			Else
				If nr_typ >= 0 Then
					sql = sql & " WHERE NR_lattentyp=" & CInt(nr_typ)
					If nr_vermessungsstelle >= 0 Then
						sql = sql & " And NR_vermessungsstelle=" & CInt(nr_vermessungsstelle)
					End If
				Else
					If nr_vermessungsstelle >= 0 Then
						sql = sql & " WHERE NR_vermessungsstelle=" & CInt(nr_vermessungsstelle)
					End If
				End If
			End If

			sql = sql & " ORDER BY bezeichnung"

			Dim cmd As New OleDb.OleDbCommand With {
				.Connection = con,
				.CommandText = sql
			}
			' After the wrapping on the earlier line, this test is true exactly when a name filter
			' was added, so the single ? always has a value.
			If bezeichnung.Trim.Length > 0 Then
				cmd.Parameters.AddWithValue("@bezeichnung", bezeichnung)
			End If
			dr = cmd.ExecuteReader()

			While dr.Read
				' Only the number and the name are loaded for each list entry; type, surveying
				' office and remark stay at their defaults.
				Dim lt As New ClsLatte(con) With {
					.Nummer = CInt(dr("nummer")),
					.Bezeichnung = dr("bezeichnung").ToString()
				}
				col.Add(lt)
			End While
			dr.Close()
			dr.Dispose()
			cmd.Dispose()
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			fehler = ex.ToString()
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Löscht den Datensatz in der Tabelle tabLatte
	''' </summary>
	Public Function DeleteByNummer(ByVal schluessel As Integer) As Integer

		If con.State <> ConnectionState.Open Then
			con.Open()
		End If

		Try
			Dim sql As String = "DELETE FROM tabLatte WHERE nummer=" & CInt(schluessel)
			Dim cmd As New OleDb.OleDbCommand With {
				.Connection = con,
				.CommandText = sql
			}
			cmd.ExecuteNonQuery()
			cmd.Dispose()

		Catch ex As Exception
			fehler = ex.ToString()
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Schreibt einen Datensatz in Tabelle tabLatte
	''' </summary>
	''' <returns>0 (OK) oder negativen Fehlercode</returns>
	Public Function Save() As Integer
		If con.State <> ConnectionState.Open Then
			con.Open()
		End If

		Try
			' Ranges are checked before any database access: Nummer 0 to 9999, type 0 to 99,
			' surveying office 0 to 9999, and the name must not be empty after trimming.
			If Nummer < 0 Or Nummer > 9999 Then
				fehler = "Schlüsselnummer falsch"
				Return -701
			End If
			If Bezeichnung.Length = 0 Then
				fehler = "Schlüsseltext fehlt"
				Return -702
			End If
			If Typ.Nummer < 0 Or Typ.Nummer > 99 Then
				fehler = "Schlüsselnummer (Lattentyp) falsch"
				Return -703
			End If
			If Vermessungsstelle.Nummer < 0 Or Vermessungsstelle.Nummer > 9999 Then
				fehler = "Schlüsselnummer (Vermessungsstelle) falsch"
				Return -704
			End If

			Dim sql As String = "Select * FROM tabLatte WHERE nummer=" & CInt(Nummer)
			Dim cmd As New OleDb.OleDbCommand With {
				.Connection = con,
				.CommandText = sql
			}
			Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()

			' The existence check decides between UPDATE and INSERT, so Save works both for new
			' numbers from NextNummer and for rows already loaded.
			If dr.HasRows Then
				' Update
				sql = "UPDATE tabLatte Set"
				sql = sql & " bezeichnung=?"
				sql = sql & ",nr_lattentyp=" & CInt(Typ.Nummer)
				sql = sql & ",nr_vermessungsstelle=" & CInt(Vermessungsstelle.Nummer)
				sql = sql & ",bemerkung=?"
				sql = sql & " WHERE nummer=" & CInt(Nummer)
			Else
				' Insert
				sql = "INSERT INTO tabLatte (nummer, bezeichnung, nr_lattentyp, nr_vermessungsstelle, bemerkung) VALUES("
				sql = sql & CInt(Nummer)
				sql = sql & ",?"
				sql = sql & "," & CInt(Typ.Nummer)
				sql = sql & "," & CInt(Vermessungsstelle.Nummer)
				sql = sql & ",?)"
			End If

			' The reader is closed first so the same command object can run the write on this
			' connection.
			dr.Close()
			dr.Dispose()

			cmd.CommandText = sql
			' OleDb binds ? placeholders by position, not by name, so bezeichnung must be added
			' before bemerkung to match both SQL shapes.
			cmd.Parameters.AddWithValue("@bezeichnung", Bezeichnung)
			cmd.Parameters.AddWithValue("@bemerkung", Bemerkung)
			cmd.ExecuteNonQuery()
			cmd.Dispose()

		Catch ex As Exception
			fehler = ex.ToString()
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Returns 0 with a reader positioned before the first row, -2 with an open reader that has no
	''' rows, or -1 when an exception occurs. In the -1 case dr may still be Nothing, which is why
	''' callers test for it. The caller owns the reader and must close it.
	''' </summary>
	Private Function Read(ByVal sql As String, ByRef dr As OleDb.OleDbDataReader, Optional ByVal wert As Object = Nothing) As Integer
		If con.State <> ConnectionState.Open Then
			con.Open()
		End If

		Try
			Dim cmd As New OleDb.OleDbCommand With {
				.Connection = con,
					.CommandText = sql
				}
			If wert IsNot Nothing Then
				cmd.Parameters.AddWithValue("@wert", wert)
			End If
			dr = cmd.ExecuteReader()
			cmd.Dispose()

			If Not dr.HasRows Then
				fehler = "Schlüssel/Bezeichnung nicht gefunden."
				Return -2
			End If

		Catch ex As Exception
			fehler = ex.ToString()
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Liest aus der DB
	''' </summary>
	''' <param name="schluessel">Schlüsselnummer</param>
	''' <returns>0 oder negativen Fehlercode</returns>
	Public Function ReadByNummer(ByVal schluessel As Integer) As Integer

		Try
			Dim sql As String = "Select * FROM tabLatte WHERE nummer=" & CInt(schluessel)

			Dim dr As OleDb.OleDbDataReader = Nothing
			If Read(sql, dr) = 0 Then
				dr.Read()
				Nummer = CInt(dr("nummer"))
				Bezeichnung = dr("bezeichnung").ToString()
				Typ.ReadByNummer(CInt(dr("nr_lattentyp")))
				Vermessungsstelle.ReadByNummer(CInt(dr("nr_vermessungsstelle")))
				Bemerkung = dr("bemerkung").ToString()
			Else
				' The not-found text from Read is extended with the requested number so the caller
				' can see which key failed.
				fehler &= " (Lattennummer: """ & schluessel & """)"
				If dr Is Nothing Then Return -1
				dr.Close()
				dr.Dispose()
				Return -2
			End If
			dr.Close()
			dr.Dispose()

		Catch ex As Exception
			fehler = ex.ToString()
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Liest aus der DB
	''' </summary>
	''' <param name="bezeichnung">Schlüsselbezeichnung</param>
	''' <returns>0 oder negativen Fehlercode</returns>
	Public Function ReadByBezeichnung(bezeichnung As String, Optional typnummer As Integer = -1) As Integer

		Try
			bezeichnung = Trim(bezeichnung)

			Dim sql As String = ""
			If typnummer >= 0 Then
				sql = "SELECT * FROM tabLatte WHERE bezeichnung=? AND nr_lattentyp=" & CInt(typnummer)
			Else
				sql = "SELECT * FROM tabLatte WHERE bezeichnung=?"
			End If

			Dim dr As OleDb.OleDbDataReader = Nothing
			If Read(sql, dr, bezeichnung) = 0 Then
				dr.Read()
				Nummer = CInt(dr("nummer"))
				' Stores the trimmed search text rather than the stored column value; with an
				' exact = match the two are equal.
				_bezeichnung = bezeichnung
				Typ.ReadByNummer(CInt(dr("nr_lattentyp")))
				Vermessungsstelle.ReadByNummer(CInt(dr("nr_vermessungsstelle")))
				Bemerkung = dr("bemerkung").ToString()
			Else
				If typnummer < 0 Then
					fehler &= " (Lattenbezeichnung: """ & bezeichnung & """)"
				Else
					fehler &= " (Lattenbezeichnung: """ & bezeichnung & """, Lattentypnummer: " & typnummer & ")"
				End If

				If dr Is Nothing Then Return -1
				dr.Close()
				dr.Dispose()
				' Not-found by name returns -3, not the -2 that Read itself reports.
				Return -3
			End If
			dr.Close()
			dr.Dispose()

		Catch ex As Exception
			fehler = ex.ToString()
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Daten aus DB in print-fähige Liste übergeben
	''' </summary>
	''' <param name="schluessel">Schlüsselnummer</param>
	''' <returns>0 oder negativer Fehlercode</returns>
	Public Function Information(ByVal schluessel As Integer, ByVal liste As List(Of String)) As Integer
		Try
			liste.Clear()
			liste.Add("Latteninformationen")

			Dim sql As String = "SELECT * FROM tabLatte WHERE nummer=" & CInt(schluessel)
			Dim dr As OleDb.OleDbDataReader = Nothing

			Dim nr_typ As Integer = -1
			Dim nr_vs As Integer = -1
			If Read(sql, dr) = 0 Then
				dr.Read()
				nr_typ = CInt(dr("nr_lattentyp"))
				nr_vs = CInt(dr("nr_vermessungsstelle"))
				liste.Add("Latte: " & dr("nummer").ToString() & " = " & dr("bezeichnung").ToString())
				liste.Add("Bemerkung: " & dr("bemerkung").ToString())

				' Lattentyp
				sql = "SELECT * FROM tabLattentyp WHERE nummer=" & nr_typ
				' Each new query reuses dr, so the previous reader is closed before Read assigns a
				' new one.
				dr.Close()
				If Read(sql, dr) = 0 Then
					dr.Read()
					liste.Add("Lattentyp: " & dr("nummer").ToString() & " = " & dr("bezeichnung").ToString())
				End If

				' Vermessungsstelle
				sql = "SELECT * FROM tabVermessungsstelle WHERE nummer=" & nr_vs
				dr.Close()
				If Read(sql, dr) = 0 Then
					dr.Read()
					liste.Add("Vermessungsstelle: " & dr("nummer").ToString() & " = " & dr("bezeichnung").ToString())
				End If

				' Lattenpaare
				sql = "SELECT * FROM tabLattenpaar WHERE nr_latte1=" & CInt(schluessel) & " OR nr_latte2=" & CInt(schluessel)
				dr.Close()
				' One line per pair, none when there are no rows.
				If Read(sql, dr) = -1 Then Return -1
				Do While dr.Read()
					liste.Add("Lattenpaar: " & dr("nummer").ToString())
				Loop

				' KalsLatten
				sql = "SELECT * FROM tabKalsLatten WHERE keyLatte=" & CInt(schluessel) & " ORDER BY datum"
				dr.Close()
				If Read(sql, dr) = -1 Then Return -1
				Do While dr.Read()
					liste.Add("Kalibrierung am: " & dr("datum").ToString())
				Loop
			Else
				If dr Is Nothing Then Return -1
				fehler = "Schlüssel nicht gefunden."
				dr.Close()
				dr.Dispose()
				Return -2
			End If
			dr.Close()
			dr.Dispose()

		Catch ex As Exception
			fehler = ex.ToString
			Return -1
		End Try

		Return 0
	End Function

	''' <summary>
	''' Letztes Kalibrierdatum ermitteln
	''' </summary>
	''' <param name="txt">Liefert das letzte Kalibrierdatum oder "Ohne"</param>
	Public Function ReadLastKalDatum(ByVal schluessel As Integer, ByRef txt As String) As Integer
		Try
			Dim dr As OleDb.OleDbDataReader = Nothing
			Dim datum As String = "Ohne"

			' Sorting by date in descending order puts the latest calibration first, so only the
			' first row is read.
			Dim sql As String = "SELECT * FROM tabKalsLatten WHERE keylatte=" & CInt(schluessel) & " ORDER BY datum DESC"
			If Read(sql, dr) = 0 Then
				dr.Read()
				datum = dr("datum").ToString
				If datum.Length = 0 Then
					txt = datum
				Else
					' Keeps the first ten characters of the date's string form, dropping any time
					' part that follows.
					txt = datum.Substring(0, 10)
				End If
			Else
				' When no calibration exists, txt becomes "Ohne" and the method still returns 0;
				' on an exception txt keeps its previous value.
				txt = datum
			End If
			If dr IsNot Nothing Then
				dr.Close()
				dr.Dispose()
			End If

		Catch ex As Exception
			fehler = ex.ToString
			Return -1
		End Try

		Return 0
	End Function

#End Region
End Class
