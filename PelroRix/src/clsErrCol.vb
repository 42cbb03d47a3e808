Imports System.IO
Imports System.Text

''' <summary>
''' Meldungsbaum: jeder Eintrag ist wieder ein clsErrCol, dessen Name den Text trägt; Texte werden
''' als Knoten ohne Unterebenen angelegt. ErrCode: -1 Fehler (Standard), 0 Warnung, andere Codes
''' setzen die Aufrufer. Ein Eintrag mit Fehler (-1) macht auch die Sammlung zum Fehler.
''' </summary>
Public Class clsErrCol
    Inherits ArrayList

    Private mName As String = ""
    Private mErrCode As Integer = -1
    Private mIsSaveWithTree As Boolean = True

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Name As String)
        mName = Name
    End Sub
    Public Sub New(ByVal ErrCode As Integer)
        mErrCode = ErrCode
    End Sub
    Public Sub New(ByVal Name As String, ByVal ErrCode As Integer)
        mName = Name
        mErrCode = ErrCode
    End Sub
    ''' <summary>
    ''' Überschrift mit einer Meldung darunter, z.B. dem Text einer Ausnahme.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Text As String)
        mName = Name
        AddString(Text)
    End Sub

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Public Property ErrCode() As Integer
        Get
            Return mErrCode
        End Get
        Set(ByVal Value As Integer)
            mErrCode = Value
        End Set
    End Property
    ''' <summary>
    ''' True: SaveTo schreibt den Baum mit Tabulator-Einzug, sonst den Text der Textansicht.
    ''' </summary>
    Public Property IsSaveWithTree() As Boolean
        Get
            Return mIsSaveWithTree
        End Get
        Set(ByVal Value As Boolean)
            mIsSaveWithTree = Value
        End Set
    End Property

    Public Overloads Function Add(ByVal Col As clsErrCol) As Integer
        If Col.ErrCode = -1 Then mErrCode = -1
        Return MyBase.Add(Col)
    End Function
    Public Overloads Function Add(ByVal Text As String) As Integer
        Return AddString(Text)
    End Function
    Public Function AddString(ByVal Text As String) As Integer
        Return AddString(Text, -1)
    End Function
    Public Function AddString(ByVal Text As String, ByVal ErrCode As Integer) As Integer
        Return Add(New clsErrCol(Text, ErrCode))
    End Function
    Public Function AddErrString(ByVal Text As String) As Integer
        Return AddString(Text, -1)
    End Function
    Public Function AddWarnString(ByVal Text As String) As Integer
        Return AddString(Text, 0)
    End Function
    ''' <summary>
    ''' Nimmt nur einen nicht leeren Text auf (Ergebnis einer Prüfung, leer wenn in Ordnung).
    ''' </summary>
    Public Sub AddStrEx(ByVal Text As String)
        If Text <> "" Then AddString(Text)
    End Sub
    ''' <summary>
    ''' Hängt die Einträge von Col an diese Sammlung an.
    ''' </summary>
    Public Sub AddCol(ByVal Col As clsErrCol)
        If Col.ErrCode = -1 Then mErrCode = -1
        MyBase.AddRange(Col)
    End Sub
    ''' <summary>
    ''' Stellt einen Text (z.B. eine Überschrift) an den Anfang, ohne den ErrCode zu ändern.
    ''' </summary>
    Public Sub InsertString(ByVal Text As String)
        MyBase.Insert(0, New clsErrCol(Text))
    End Sub

    ''' <summary>
    ''' Anzahl der Ebenen unter diesem Knoten (0 ohne Einträge).
    ''' </summary>
    Public Function GetAnzahlEbenen() As Integer
        Dim n As Integer = 0
        For Each rCol As clsErrCol In Me
            n = Math.Max(n, rCol.GetAnzahlEbenen() + 1)
        Next
        Return n
    End Function
    ''' <summary>
    ''' Alle Texte unter diesem Knoten, eine Zeile je Eintrag.
    ''' </summary>
    Public Function GetStringAll() As String
        Dim sb As New StringBuilder
        AppendStrings(sb, "", 0)
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Name und alle Texte darunter, je Ebene um 4 Leerzeichen eingerückt.
    ''' </summary>
    Public Function GetStringAll4() As String
        Dim sb As New StringBuilder
        sb.AppendLine(mName)
        AppendStrings(sb, Space(4), 1)
        Return sb.ToString()
    End Function
    Private Sub AppendStrings(ByVal sb As StringBuilder, ByVal Einzug As String, ByVal Ebene As Integer)
        For Each rCol As clsErrCol In Me
            For i As Integer = 1 To Ebene
                sb.Append(Einzug)
            Next
            sb.AppendLine(rCol.Name)
            rCol.AppendStrings(sb, Einzug, Ebene + 1)
        Next
    End Sub

    Public Sub SaveTo(ByVal Filename As String)
        If mIsSaveWithTree Then
            Dim sb As New StringBuilder
            sb.AppendLine(mName)
            AppendStrings(sb, ControlChars.Tab, 1)
            File.WriteAllText(Filename, sb.ToString(), Encoding.Default)
        Else
            File.WriteAllText(Filename, GetStringAll4(), Encoding.Default)
        End If
    End Sub
    ''' <summary>
    ''' Liest einen mit SaveTo geschriebenen Baum: die Anzahl der führenden Einzug-Zeichen ist die
    ''' Ebene, die erste Zeile ohne Einzug der Name. Gibt Nothing zurück, wenn der Baum gelesen
    ''' wurde, sonst eine Fehlermeldung.
    ''' </summary>
    Public Function LoadFromFileByEinzug(ByVal Filename As String, ByVal Einzug As Char) As clsErrCol
        Dim Pfad As New ArrayList
        Dim Ebene As Integer
        Try
            Pfad.Add(Me)
            For Each Zeile As String In File.ReadAllLines(Filename, Encoding.Default)
                Ebene = Zeile.Length - Zeile.TrimStart(Einzug).Length
                If Ebene = 0 AndAlso Pfad.Count = 1 AndAlso Count = 0 AndAlso mName = "" Then
                    mName = Zeile
                ElseIf Zeile <> "" Then
                    Ebene = Math.Min(Math.Max(Ebene, 1), Pfad.Count)
                    Pfad.RemoveRange(Ebene, Pfad.Count - Ebene)
                    Dim rCol As New clsErrCol(Zeile.TrimStart(Einzug))
                    CType(Pfad(Ebene - 1), clsErrCol).Add(rCol)
                    Pfad.Add(rCol)
                End If
            Next
        Catch ex As Exception
            Return New clsErrCol("Fehler beim Lesen der Datei " & Filename, ex.Message)
        End Try
        Return Nothing
    End Function

End Class
