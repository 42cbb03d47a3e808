' Maps rows of the TabStrichVerb table onto clsKalStrichVerb objects and writes them back, with
' clsKalStrichVerbs holding a list of them. A record is filled either from a full table row by
' ReadFromRow or from a joined list row by ReadRowForListe. WriteByCmd chooses INSERT or UPDATE
' from the edit status, while AddByCmd inserts with whatever key the object already holds. The
' collection either loads the whole table ordered by key, or runs the distinct query from
' GetSQLForListe with a WHERE part built from the filter arguments. It hands its connection on to
' every item it creates. Most methods report failure as a returned clsErrCol, with Nothing meaning
' success.
Imports System.Data.OleDb
Imports PelroRix
Imports PelroRix.modFB712EngTools
''' <summary>
''' Enthält alle Daten einer Strichverbesserung zur Kalibrierung
''' </summary>
Public Class clsKalStrichVerb

    ''' <summary>
    ''' Only stored and exposed here; the write and delete methods work on the OleDbCommand passed
    ''' to them, not on this connection.
    ''' </summary>
    Private mConn As OleDbConnection

    ''' <summary>
    ''' -1 means no key assigned yet; WriteByCmd replaces a negative key on a new record before
    ''' inserting.
    ''' </summary>
    Private mKey As Integer
    Private mLfdNr As Integer
    Private mVerb As String
    Private mKeyKal As Integer
    ''' <summary>
    ''' Starts as new; it is set to old after reading a row or after a successful write, and
    ''' WriteByCmd uses it to choose between INSERT and UPDATE.
    ''' </summary>
    Private mEditStatus As Integer = EDITSTATUS_NEW

    ''' <summary>
    ''' These three fields are filled only by ReadRowForListe and are not part of any INSERT or
    ''' UPDATE built here.
    ''' </summary>
    Private mDatum As Date
    Private mLatteNr As String
    Private mLatteTyp As String


    ''' <summary>
    ''' The -1 markers matter: CheckData rejects a KeyKal of -1, and WriteByCmd allocates a new key
    ''' when mKey is below zero.
    ''' </summary>
    Public Sub New()
        mKey = -1
        mKeyKal = -1
    End Sub

    Public Property Conn As OleDbConnection
        Get
            Return mConn
        End Get
        Set(value As OleDbConnection)
            mConn = value
        End Set
    End Property

    Public ReadOnly Property Key As Integer
        Get
            Return mKey
        End Get
    End Property

    Public Property KeyKal As Integer
        Get
            Return mKeyKal
        End Get
        Set(value As Integer)
            mKeyKal = value
        End Set
    End Property

    ''' <summary>
    ''' Verb is kept as text; the number is got by passing it through ChangePunktToKomma and then
    ''' CDbl, which parses with the current culture and throws on text that is not a number.
    ''' </summary>
    Public ReadOnly Property VerbMM1000 As Double
        Get
            Return CDbl(ChangePunktToKomma(Verb))
        End Get
    End Property

    Public Property Verb As String
        Get
            Return mVerb
        End Get
        Set(value As String)
            mVerb = value
        End Set
    End Property

    Public Property LfdNr As Integer
        Get
            Return mLfdNr
        End Get
        Set(value As Integer)
            mLfdNr = value
        End Set
    End Property

    Public Property Datum As Date
        Get
            Return mDatum
        End Get
        Set(value As Date)
            mDatum = value
        End Set
    End Property

    Public Property LatteNr As String
        Get
            Return mLatteNr
        End Get
        Set(value As String)
            mLatteNr = value
        End Set
    End Property

    Public Property LatteTyp As String
        Get
            Return mLatteTyp
        End Get
        Set(value As String)
            mLatteTyp = value
        End Set
    End Property


    ''' <summary>
    ''' Writes mKey as it stands, so the caller must already have set a key; single quotes in Verb
    ''' are doubled, e.g. 0'5 becomes '0''5'.
    ''' </summary>
    Private Function MakeSqlStringAdd() As String


        MakeSqlStringAdd = "INSERT INTO TabStrichVerb" + _
        "(KeyStrichVerb,KeyKal,Strichnummer,Verb)" + _
        "values(" + _
        IntToDBIntStr(mKey) + "," + _
        IntToDBIntStr(mKeyKal) + "," + _
        IntToDBIntStr(mLfdNr) + ",'" + _
        Replace(mVerb, "'", "''") + "')"

    End Function


    ''' <summary>
    ''' Lesen Einzeldatensatz aus Datzensatz (ADO)
    ''' </summary>
    ''' <param name="rRow">ADO Datenzeile</param>
    Public Sub ReadFromRow(ByVal rRow As DataRow)
        ' Columns are read by name; a DBNull in any of them makes the cast throw.
        mKey = CType(rRow.Item("KeyStrichVerb"), Integer)
        mKeyKal = CType(rRow.Item("KeyKal"), Integer)
        mLfdNr = CType(rRow.Item("Strichnummer"), Integer)
        mVerb = CType(rRow.Item("Verb"), String)
        ' Marks the record as existing, so a later WriteByCmd issues an UPDATE instead of an
        ' INSERT.
        mEditStatus = EDITSTATUS_OLD

    End Sub


    ''' <summary>
    ''' Fügt Strichverbesserung zu Kalibrierstrich hinzu (und übereignet Key)
    ''' </summary>
    ''' <param name="rCmd">ADO Command</param>
    ''' <returns>ErrorCol oder Nothing</returns>
    Public Function AddByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim sqlstr As String
        AddByCmd = Nothing

        ' Unlike WriteByCmd, no CheckData and no key allocation happen here; the insert uses the
        ' key the object already holds.
        Try
            sqlstr = MakeSqlStringAdd()
            rCmd.CommandText = sqlstr
            rCmd.ExecuteNonQuery()
            ' Only reached when ExecuteNonQuery did not throw, so a failed insert leaves the
            ' record marked as new.
            mEditStatus = EDITSTATUS_OLD

        Catch tEx As Exception
            AddByCmd = New clsErrCol(tEx.Message)
        End Try

        ' The error name is set after the Try block so it applies to every error returned from
        ' this method.
        If AddByCmd IsNot Nothing Then
            AddByCmd.Name = "Fehler beim Eintrag einer Strichverbesserung in DB"
        End If

    End Function

    Public Function WriteByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        Dim sqlstr As String
        Dim bIsAnbau As Boolean = False
        WriteByCmd = Nothing

        Try
            ' Validation runs first; Exit Try skips the write, and the returned collection still
            ' gets its name set below.
            WriteByCmd = CheckData()
            If WriteByCmd IsNot Nothing Then Exit Try

            ' A key is allocated only for a new record whose key is negative; a new record whose
            ' caller already set a key keeps it.
            If mEditStatus = EDITSTATUS_NEW Then
                bIsAnbau = True
                If mKey < 0 Then
                    ' The new key is one above the returned value, e.g. 41 becomes 42.
                    mKey = GetMaxValueByCmd(rCmd, "TabStrichVerb", "KeyStrichVerb")
                    mKey += 1
                End If
            End If

            ' True gives an INSERT including the key; false gives an UPDATE of the row with this
            ' key.
            sqlstr = MakeSqlString(bIsAnbau)
            rCmd.CommandText = sqlstr
            rCmd.ExecuteNonQuery()
            ' After success a second call updates the same row instead of inserting it again.
            mEditStatus = EDITSTATUS_OLD

        Catch tEx As Exception
            WriteByCmd = New clsErrCol(tEx.Message)
        End Try

        If WriteByCmd IsNot Nothing Then
            WriteByCmd.Name = "Fehler beim einer Strichverbesserung in DB"
        End If

    End Function

    ''' <summary>
    ''' In both branches Verb is quoted with its single quotes doubled; LfdNr and Key are written
    ''' with CStr, KeyKal through IntToDBIntStr.
    ''' </summary>
    Private Function MakeSqlString(ByVal bAdd As Boolean) As String

        If bAdd Then
            MakeSqlString = "INSERT INTO TabStrichVerb" + _
            "(KeyKal,Verb,Strichnummer"
            MakeSqlString += ", KeyStrichVerb"
            MakeSqlString += ")" + _
            "values(" + _
            IntToDBIntStr(mKeyKal) + ",'" + _
            Replace(mVerb, "'", "''") + "'," + _
            CStr(mLfdNr)

            MakeSqlString += ", " + CStr(mKey)
            MakeSqlString += ")"
        Else

            MakeSqlString = "UPDATE TabStrichVerb SET" + _
            " KeyKal=" + IntToDBIntStr(mKeyKal) + _
            ",Verb='" + Replace(mVerb, "'", "''") + "'" + _
            ",Strichnummer=" + CStr(mLfdNr)
            ' The return value of ExecuteNonQuery is not checked, so an UPDATE whose key matches
            ' no row changes nothing and reports no error.
            MakeSqlString += " WHERE KeyStrichVerb = " + CStr(mKey)
        End If


    End Function

    ''' <summary>
    ''' Check der Daten vor dem Schreiben (z.B. Pflichtfeld)
    ''' </summary>
    ''' <returns>Fehlercollection oder Nothing</returns>
    Public Function CheckData() As clsErrCol
        ' The only rule checked is that KeyKal is not -1; other values, negative ones included,
        ' pass.
        CheckData = New clsErrCol

        If mKeyKal = -1 Then
            CheckData.AddString("Bezug zur Kalibrierung fehlt")
        End If

        ' An empty collection is turned into Nothing so callers can test IsNot Nothing.
        If CheckData.Count = 0 Then
            CheckData = Nothing
        End If
    End Function

    ''' <summary>
    ''' Löschen aller Strichverbesserungen zu  Lattekalibrierung eines Lattenkalibrierwertes
    ''' </summary>
    ''' <param name="rCmd">ADO Command</param>
    ''' <param name="KeyKalLatte">Key der Lattekalibrierung</param>
    ''' <returns>Fehlercollection</returns>
    Public Shared Function DeleteByCmd(ByVal rCmd As OleDbCommand, ByVal KeyKalLatte As Integer) As clsErrCol
        Dim sqlstr As String
        DeleteByCmd = Nothing

        Try
            ' Removes every row with this KeyKal; matching no rows is not an error.
            sqlstr = "DELETE FROM TabStrichVerb WHERE KeyKal =" & CStr(KeyKalLatte)
            rCmd.CommandText = sqlstr
            rCmd.ExecuteNonQuery()

        Catch tEx As Exception
            DeleteByCmd = New clsErrCol(tEx.Message)
            DeleteByCmd.Name = "Fehler beim Löschen der Strichverbesserungen zur Lattenkalibrierung mit der Kennung " & CStr(KeyKalLatte)
        End Try


    End Function

    ''' <summary>
    ''' gibt den Basis-SQL-Text für die Liste der Strichverbesserungen reduziert zurück (für Aufrufer von clsKalStrichVerb)
    ''' </summary>
    ''' <returns>SQL-Text</returns>
    ''' <remarks>abhängig von den Relationships der DataGrid-Darstellung in der Access-DB</remarks>
    Public Shared Function GetSQLForListe() As String
        ' Uses the parenthesised nested INNER JOIN form Access expects; TabStrichVerb appears only
        ' in the join, so only calibrations with at least one Strichverbesserung are listed, and
        ' DISTINCT folds their several rows into one.
        Dim SelTxt As String
        Dim FromTxt As String

        FromTxt = ""

        ' Column order is relied on by ReadRowForListe, which reads by index, since the last two
        ' columns are both named bezeichnung.
        SelTxt = "TabKalsLatten.KeyKallatte,TabKalsLatten.Datum"
        SelTxt += ",tabLattentyp.bezeichnung,tabLatte.bezeichnung"

        FromTxt += "tabLattentyp INNER JOIN ( "
        FromTxt += "tabLatte INNER JOIN ("
        FromTxt += "TabKalsLatten INNER JOIN ("
        FromTxt += "TabStrichVerb) ON TabKalsLatten.KeyKallatte=TabStrichVerb.KeyKal) ON TabKalsLatten.KeyLatte=tabLatte.nummer"
        FromTxt += " ) ON tabLatte.NR_Lattentyp=tabLattentyp.nummer"

        GetSQLForListe = " SELECT DISTINCT " + SelTxt + " FROM " + FromTxt
    End Function

    ''' <summary>
    ''' Auslesen eines Strichverbesserungs-Datensatzes zur Liste
    ''' </summary>
    ''' <param name="rRow">ADO Datenzeile</param>
    ''' <returns>Nothing</returns>
    ''' <remarks>Je nach Bedarf mehr Werte auswerten</remarks>
    Public Function ReadRowForListe(ByVal rRow As DataRow) As clsErrCol

        ' Positions follow GetSQLForListe: key, Datum, type name, Latte name; Key, LfdNr and Verb
        ' keep their defaults, and CDate throws on a DBNull date.
        mKeyKal = DBIntToInt(rRow.Item(0))
        mDatum = CDate(rRow.Item(1))
        mLatteTyp = DBStrToStr(rRow.Item(2))
        mLatteNr = DBStrToStr(rRow.Item(3))

        mEditStatus = modNivLattenDB.EDITSTATUS_OLD
        ReadRowForListe = Nothing
    End Function


End Class

''' <summary>
''' Collection Strichverbesserungen zur Kalibrierung
''' </summary>
Public Class clsKalStrichVerbs
    Inherits ArrayList

    ''' <summary>
    ''' Set by both read methods and passed on to every item they create.
    ''' </summary>
    Private mConn As OleDbConnection = Nothing


    ''' <summary>
    ''' Lesen der Colleciton aus Datenbank über Conneciton (ADO)
    ''' </summary>
    ''' <param name="pConn">ADO Connection</param>
    ''' <returns>Fehlercollection oder Nothing</returns>
    Public Function ReadFromConn(ByRef pConn As OleDbConnection) As clsErrCol
        Dim sqlstr As String
        Dim DaTab As OleDbDataAdapter
        Dim tStrichVerb As clsKalStrichVerb
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow

        ' Loads every row of the table, ordered by key, and appends the rows to whatever the list
        ' already holds; an exception from Fill reaches the caller.
        sqlstr = "SELECT * FROM TabStrichVerb"
        sqlstr += " ORDER BY KeyStrichVerb"
        DaTab = New OleDbDataAdapter(sqlstr, pConn)

        ds = New DataSet
        DaTab.Fill(ds, "tmpTab")

        dt = ds.Tables("tmpTab")

        For Each dr In dt.Rows
            tStrichVerb = New clsKalStrichVerb
            tStrichVerb.ReadFromRow(dr)
            Try
                Me.Add(tStrichVerb)
                tStrichVerb.Conn = pConn
            Catch
            End Try
        Next

        mConn = pConn
        ds = Nothing
        ' This method returns Nothing whenever Fill succeeds.
        ReadFromConn = Nothing
    End Function


    ''' <summary>
    ''' Schreiben der Collection über Commando
    ''' </summary>
    ''' <param name="rCmd">ADO Command</param>
    ''' <returns>Fehlercollection oder Nothing</returns>
    Public Function WriteAllByCmd(ByVal rCmd As OleDbCommand) As clsErrCol
        ' Each item goes through AddByCmd, so it is inserted with its own key and without
        ' CheckData. The loop stops at the first error: if item 2 fails, items 0 and 1 stay
        ' inserted, item 3 onward is not tried, and item 2's error is returned. An empty list
        ' returns Nothing.
        WriteAllByCmd = Nothing

        For n As Integer = 0 To Count - 1
            WriteAllByCmd = CType(Item(n), clsKalStrichVerb).AddByCmd(rCmd)
            If WriteAllByCmd IsNot Nothing Then Exit For
        Next

    End Function

    Public ReadOnly Property Conn As OleDbConnection
        Get
            Conn = mConn
        End Get
    End Property

    Public Function ReadSelForListeFromConn(ByRef rConn As OleDbConnection, _
                                    ByVal SortField As String, ByVal bSortASC As Boolean, _
                                    ByVal NrLatte As String, ByVal KeyTyp As Integer, _
                                    ByVal DatumFirst As String, ByVal DatumLast As String) As clsErrCol
        Dim DaTab As OleDbDataAdapter
        Dim ds As DataSet
        Dim sqlstr As String
        Dim WhereStr As String

        ReadSelForListeFromConn = Nothing
        ds = New DataSet

        '==============Where-Teil anfügen============================================================
        WhereStr = ""

        ' The base text ends with its FROM part, so the WHERE clause can be appended directly.
        sqlstr = clsKalStrichVerb.GetSQLForListe


        If NrLatte <> "" Then
            ' AddWHERE1 is called with the WHERE text built so far before each condition is added.
            AddWHERE1(WhereStr)
            WhereStr += "((tabLatte.bezeichnung) = '" + Replace(NrLatte, "'", "''") + "')"
        End If

        ' Only positive type keys filter; 0 or a negative value means all types.
        If KeyTyp > 0 Then
            AddWHERE1(WhereStr)
            WhereStr += "((tabLattentyp.nummer) = " + CStr(KeyTyp) + ")"
        End If

        If (DatumFirst <> "") Or (DatumLast <> "") Then
            AddWHERE1(WhereStr)

            ' Both dates give an inclusive range, and a single date gives an open bound, e.g. only
            ' DatumFirst yields Datum >= DBDatum(DatumFirst).
            If (DatumFirst <> "") And (DatumLast <> "") Then
                WhereStr += "(TabKalsLatten.Datum >= " + DBDatum(DatumFirst) + ")"
                WhereStr += " and "
                WhereStr += "(TabKalsLatten.Datum <= " + DBDatum(DatumLast) + ")"
            ElseIf DatumFirst <> "" Then
                WhereStr += "TabKalsLatten.Datum >= " + DBDatum(DatumFirst)
            Else
                WhereStr += "TabKalsLatten.Datum <= " + DBDatum(DatumLast)
            End If

        End If

        If WhereStr <> "" Then
            sqlstr += " WHERE " + WhereStr
        End If

        '==========Auslesen der gewünschten Daten=================================================================
        Try
            DaTab = New OleDbDataAdapter(sqlstr, rConn)
            DaTab.Fill(ds, "tmpTab")

            ' Set before SetDSToListe, which reads Conn to hand the connection to each new item.
            mConn = rConn

            ReadSelForListeFromConn = SetDSToListe(ds)

        Catch tEx As Exception
            ReadSelForListeFromConn = New clsErrCol(tEx.Message)
        End Try

        ds = Nothing
    End Function


    ''' <summary>
    ''' Setzt das Dataset in Eigenschaft Liste-Angaben der Liste ein
    ''' </summary>
    ''' <param name="ds">DataSet</param>
    ''' <returns>Errorcollection</returns>
    Private Function SetDSToListe(ByVal ds As DataSet) As clsErrCol
        Dim dt As DataTable = Nothing
        Dim dr As DataRow = Nothing
        Dim mKalStrichVerb As clsKalStrichVerb = Nothing

        SetDSToListe = Nothing

        ' An empty DataSet leaves the list unchanged and returns Nothing. Otherwise rows are
        ' appended in query order, and an error from ReadRowForListe stops the loop before that
        ' item is added.
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            For Each dr In dt.Rows
                mKalStrichVerb = New clsKalStrichVerb
                SetDSToListe = mKalStrichVerb.ReadRowForListe(dr)
                If SetDSToListe IsNot Nothing Then Exit For
                mKalStrichVerb.Conn = Conn
                Me.Add(mKalStrichVerb)
            Next
        End If

    End Function

End Class
