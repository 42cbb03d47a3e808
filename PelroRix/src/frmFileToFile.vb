' Lets the user pick an input file and an output file, with labels, default suffixes and locking
' set through properties before the form is shown. Load copies the properties into the controls,
' and the browse buttons fill the text boxes from file dialogs. Each change to the input path
' suggests an output path in the same folder with the output suffix. FileIn and FileOut are
' written back only when the form closes with OK and all checks pass, so callers should read them
' only after an OK result.
Option Strict On
Option Explicit On
Option Compare Binary
''' <summary>
''' Form zur Auswahl einer Ein- und Ausgabedatei
''' </summary>
Public Class frmFileToFile

    Private mFileIn As String
    Private mFileOut As String
    Private mSuffixFileIn As String
    Private mSuffixFileOut As String
    ''' <summary>
    ''' When True, Load hides both browse buttons.
    ''' </summary>
    Private mHideCmd As Boolean = False
    Private mBezFileIn As String = "Eingabedatei"
    Private mBezFileOut As String = "Ausgabedatei"
    ''' <summary>
    ''' When True, Load disables the input box and its browse button, so the preset FileIn cannot be
    ''' changed, and focuses the output box.
    ''' </summary>
    Private mLockFileIn As Boolean = False

    ''' <summary>
    ''' Eingabedatei kann nur gelesen umd darf nicht verändert werden
    ''' </summary>
    ''' <returns>True = Sperrung ein, False = Sperrung aus</returns>
    Public Property LockFileIn() As Boolean
        Get
            LockFileIn = mLockFileIn
        End Get
        Set(ByVal Value As Boolean)
            mLockFileIn = Value
        End Set
    End Property
    ''' <summary>
    ''' Hebt Cmd-Voreinstellungen auf
    ''' </summary>
    ''' <returns>True = Einstellung aus, False = Einstellung ein </returns>
    Public Property HideCmd() As Boolean
        Get
            HideCmd = mHideCmd
        End Get
        Set(ByVal Value As Boolean)
            mHideCmd = Value
        End Set
    End Property
    ''' <summary>
    ''' Endung der Eingabedatei
    ''' </summary>
    Public Property SuffixFileIn() As String
        Get
            SuffixFileIn = mSuffixFileIn
        End Get
        Set(ByVal Value As String)
            mSuffixFileIn = Value
        End Set
    End Property

    ''' <summary>
    ''' Eingabedateiname
    ''' </summary>
    Public Property FileIn() As String
        Get
            FileIn = mFileIn
        End Get
        Set(ByVal Value As String)
            mFileIn = Value
        End Set
    End Property
    ''' <summary>
    ''' Ausgabdateiname
    ''' </summary>
    Public Property FileOut() As String
        Get
            FileOut = mFileOut
        End Get
        Set(ByVal Value As String)
            mFileOut = Value
        End Set
    End Property
    ''' <summary>
    ''' Endung der Ausgabedatei
    ''' </summary>
    Public Property SuffixFileOut() As String
        Get
            SuffixFileOut = mSuffixFileOut
        End Get
        Set(ByVal Value As String)
            mSuffixFileOut = Value
        End Set
    End Property
    ''' <summary>
    ''' Bezeichnung für Eingabedatei
    ''' </summary>
    Public Property BezFileIn() As String
        Get
            BezFileIn = mBezFileIn
        End Get
        Set(ByVal Value As String)
            mBezFileIn = Value
        End Set
    End Property
    ''' <summary>
    ''' Bezeichnung für Ausgabedatei
    ''' </summary>
    Public Property BezFileOut() As String
        Get
            BezFileOut = mBezFileOut
        End Get
        Set(ByVal Value As String)
            mBezFileOut = Value
        End Set
    End Property

    Private Sub cmdFileIn_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdFileIn.Click
        ' Eingabedatei suchen
        FileDiaOpen.Filter = "Eingabedateien (" & mSuffixFileIn & ")|*" & _
                            mSuffixFileIn & "|Alle Dateien (*.*)|*.*"
        ' Presets the name field to the suffix itself, for example ".txt".
        FileDiaOpen.FileName = mSuffixFileIn
        FileDiaOpen.Title = "Eingabedatei auswählen"
        If FileDiaOpen.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' An empty file name from the dialog leaves the current text unchanged.
            If FileDiaOpen.FileName <> "" Then
                txtFileIn.Text = FileDiaOpen.FileName
            End If
        End If
    End Sub

    Private Sub cmdFileOut_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles cmdFileOut.Click
        ' Ausgabedatei suchen
        FileDiaSave.Filter = "Ausgabedateien (" & SuffixFileOut & ")|*" & _
                            mSuffixFileOut & "|Alle Dateien (*.*)|*.*"
        FileDiaSave.FileName = mSuffixFileOut
        FileDiaSave.Title = "Ausgabedatei auswählen"
        If FileDiaSave.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If FileDiaSave.FileName <> "" Then
                txtFileOut.Text = FileDiaSave.FileName
            End If
        End If
    End Sub

    Private Sub frmFileToFile_FormClosing(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Checks run only for an OK close; any other result closes without them and leaves mFileIn
        ' and mFileOut as they were.
        If Me.DialogResult() = System.Windows.Forms.DialogResult.OK Then
            ' Ein- und Ausgabedatei müssen angegeben sein, dürfen nicht übereinstimmen
            If txtFileIn.Text = "" Then
                MsgBox("Name der Eingabedatei fehlt")
                ' Cancelling the close keeps the dialog open so the user can correct the entry.
                e.Cancel = True
                Exit Sub
            End If
            If txtFileOut.Text = "" Then
                MsgBox("Name der Ausgabedatei fehlt")
                e.Cancel = True
                Exit Sub
            End If
            ' Compared as full paths, ignoring letter case.
            If SameFile(txtFileIn.Text, txtFileOut.Text) Then
                MsgBox("Ein- und Ausgabedatei sind identisch")
                e.Cancel = True
                Exit Sub
            End If
            ' Stored only after every check has passed.
            mFileIn = txtFileIn.Text
            mFileOut = txtFileOut.Text
        End If

    End Sub

    Private Sub frmFileToFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblFileIn.Text = mBezFileIn
        Me.lblFileOut.Text = mBezFileOut
        ' Changing txtFileIn raises TextChanged, which overwrites txtFileOut with a derived name;
        ' the next line then restores the preset FileOut, so this order matters.
        Me.txtFileIn.Text = mFileIn
        Me.txtFileOut.Text = mFileOut
        If mLockFileIn Then
            cmdFileIn.Enabled = False
            txtFileIn.Enabled = False
            txtFileOut.Focus()
        End If
        If mHideCmd Then
            ' Inside this branch mHideCmd is True, so both buttons become invisible.
            cmdFileIn.Visible = Not mHideCmd
            cmdFileOut.Visible = Not mHideCmd
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        ' Default suffixes, set before the controls are created; callers may replace them before
        ' showing the form.
        mSuffixFileIn = ".txt"
        mSuffixFileOut = ".txt"
        InitializeComponent()
    End Sub

    Private Sub txtFileIn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileIn.TextChanged
        ' A cleared input box leaves the output box as it is.
        If txtFileIn.Text = "" Then
            Exit Sub
        End If
        Try
            ' Example: "C:\data\in.csv" with output suffix ".txt" gives "C:\data\in.txt"; a
            ' Nothing directory becomes an empty string so Combine returns just the file name.
            Dim fileName = System.IO.Path.GetFileNameWithoutExtension(txtFileIn.Text)
            Dim directory As String = System.IO.Path.GetDirectoryName(txtFileIn.Text)
            Me.txtFileOut.Text = System.IO.Path.Combine(If(directory, String.Empty), fileName & mSuffixFileOut)
        Catch ex As ArgumentException
            Exit Sub
        Catch ex As System.IO.PathTooLongException
            Exit Sub
        End Try
    End Sub

    Private Sub txtFileIn_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileIn.MouseEnter
        ' Refreshed on every mouse entry, so the tooltip always shows the current full path even
        ' when it is wider than the box.
        ToolTip1.SetToolTip(Me.txtFileIn, Me.txtFileIn.Text)
    End Sub

    Private Sub txtFileOut_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileOut.MouseEnter
        ToolTip1.SetToolTip(Me.txtFileOut, Me.txtFileOut.Text)
    End Sub
End Class
