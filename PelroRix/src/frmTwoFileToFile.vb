''' <summary>
''' Dialog that collects two input file names and one output file name. Names are read back through
''' FileIn, FileIn2 and FileOut after it closes.
''' </summary>
Public Class frmTwoFileToFile
#Region "Properties"
    ''' <summary>
    ''' this string will be shown as label before input grid.
    ''' This need to declare before call showdialog.
    ''' default is "Eingabedatei 1"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>example: "Datei C3-Mengen"</remarks>
    Public Property BezFileIn As String
        Get
            Return mBezFileIn
        End Get
        Set(ByVal value As String)
            mBezFileIn = value
        End Set
    End Property
    Dim mBezFileIn As String = "Eingabedatei 1"

    ''' <summary>
    ''' this string will be shown as label before output grid.
    ''' This need to declare before call showdialog.
    ''' default is "Eingabedatei 2"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>example: "Datei C3-Mengen"</remarks>
    Public Property BezFileIn2 As String
        Get
            Return mBezFileIn2
        End Get
        Set(ByVal value As String)
            mBezFileIn2 = value
        End Set
    End Property
    Dim mBezFileIn2 As String = "Eingabedatei 2"

    ''' <summary>
    ''' this string will be shown as label before input grid.
    ''' This need to declare before call showdialog.
    ''' default is "Ausgabedatei"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>example: "Datei C3-Mengen"</remarks>
    Public Property BezFileOut As String
        Get
            Return mBezFileOut
        End Get
        Set(ByVal value As String)
            mBezFileOut = value
        End Set
    End Property
    Dim mBezFileOut As String = "Ausgabedatei"

    ''' <summary>
    ''' this file extension indicate the ftp file type
    ''' default is ".txt"
    ''' to accept all file types, use *.* only
    ''' This need to declare before call showdialog.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This value is applied to SuffixFileIn2 too,
    ''' if use separate file type, than setup explicitly</remarks>
    Public Property SuffixFileIn As String
        Get
            Return mSuffixFileIn
        End Get
        Set(ByVal value As String)
            mSuffixFileIn = value
            ' Setting SuffixFileIn also overwrites SuffixFileIn2, so a separate second suffix must
            ' be set after this one.
            mSuffixFileIn2 = value
        End Set
    End Property
    Dim mSuffixFileIn As String = ".txt"

    ''' <summary>
    ''' this file extension indicate the ftp file type
    ''' default is ".txt"
    ''' to accept all file types, use *.* only
    ''' This need to declare before call showdialog.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SuffixFileIn2 As String
        Get
            Return mSuffixFileIn2
        End Get
        Set(ByVal value As String)
            mSuffixFileIn2 = value
        End Set
    End Property
    Dim mSuffixFileIn2 As String = ".txt"

    ''' <summary>
    ''' this file extension indicate the ftp file type
    ''' default is ".txt"
    ''' to accept all file types, use *.* only
    ''' This need to declare before call showdialog.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SuffixFileOut As String
        Get
            Return mSuffixFileOut
        End Get
        Set(ByVal value As String)
            mSuffixFileOut = value
        End Set
    End Property
    Dim mSuffixFileOut As String = ".txt"

    ''' <summary>
    ''' this need to declare before call showdialog.
    ''' it will be used this constant as default file name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>The same file name is applied by default to FileIn2</remarks>
    Public Property FileIn As String
        Get
            Return mFileIn
        End Get
        Set(ByVal value As String)
            mFileIn = value
            ' Setting FileIn also overwrites FileIn2, so FileIn2 must be assigned after FileIn or
            ' its value is lost.
            mFileIn2 = value
        End Set
    End Property
    Dim mFileIn As String

    ''' <summary>
    '''  this need to declare before call showdialog.
    ''' it will be used this constant as default file name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileIn2 As String
        Get
            Return mFileIn2
        End Get
        Set(ByVal value As String)
            mFileIn2 = value
        End Set
    End Property
    Dim mFileIn2 As String

    ''' <summary>
    ''' this need to declare before call showdialog.
    ''' it will be used this constant as default file name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileOut As String
        Get
            Return mFileOut
        End Get
        Set(ByVal value As String)
            mFileOut = value
        End Set
    End Property
    Dim mFileOut As String
#End Region

#Region "Sub"
    Private Sub cmdFileIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileIn.Click
        'Eingabedatei
        Me.FileDiaOpen.Filter = "Eingabedateien (" & Me.mSuffixFileIn & ")|*" & Me.mSuffixFileIn & "|Alle Dateien (*.*)|*.*"
        ' The suffix is used as the suggested file name, e.g. ".txt", which replaces any earlier
        ' pick shown in the dialog.
        Me.FileDiaOpen.FileName = Me.mSuffixFileIn
        Me.FileDiaOpen.Title = Me.mBezFileIn & " auswählen"

        If Me.FileDiaOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An empty name leaves the text box unchanged.
            If Not Me.FileDiaOpen.FileName = "" Then txtFileIn.Text = Me.FileDiaOpen.FileName
        End If
    End Sub

    Private Sub cmdFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileOut.Click
        'Ausgabedatei
        Me.FileDiaSave.Filter = "Ausgabedateien (" & Me.mSuffixFileOut & ")|*" & Me.mSuffixFileOut & "|Alle Dateien (*.*)|*.*"
        ' The suffix is used as the suggested output name, e.g. ".txt".
        Me.FileDiaSave.FileName = Me.mSuffixFileOut
        Me.FileDiaSave.Title = Me.mBezFileOut & " auswählen"

        If Me.FileDiaSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An empty name leaves the text box unchanged.
            If Not Me.FileDiaSave.FileName = "" Then txtFileOut.Text = Me.FileDiaSave.FileName
        End If
    End Sub

    Private Sub frmFileToFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only cmdOK_Click sets mbOK to True, so the checks run only after OK. Any other close
        ' skips them and leaves the properties as they were.
        If Me.mbOK = True Then
            Me.mbOK = False
            ' The three empty checks come before the pair checks, so each message names the first
            ' field that fails.
            If Not Me.txtFileIn.Text <> "" Then
                MsgBox("Name " & Me.mBezFileIn & " fehlt")
                e.Cancel = True
                Exit Sub
            End If
            If Not Me.txtFileIn2.Text <> "" Then
                MsgBox("Name " & Me.mBezFileIn2 & " fehlt")
                e.Cancel = True
                Exit Sub
            End If
            If Not Me.txtFileOut.Text <> "" Then
                MsgBox("Name " & Me.mBezFileOut & " fehlt")
                e.Cancel = True
                Exit Sub
            End If
            '
            If SameFile(Me.txtFileIn.Text, Me.txtFileOut.Text) Then
                MsgBox(Me.mBezFileIn & " und " & Me.mBezFileOut & " sind identisch")
                e.Cancel = True
                Exit Sub
            End If
            If SameFile(Me.txtFileIn2.Text, Me.txtFileOut.Text) Then
                MsgBox(Me.mBezFileIn2 & " und " & Me.mBezFileOut & " sind identisch")
                e.Cancel = True
                Exit Sub
            End If
            If SameFile(Me.txtFileIn.Text, Me.txtFileIn2.Text) Then
                MsgBox(Me.mBezFileIn & " und " & Me.mBezFileIn2 & " sind identisch")
                e.Cancel = True
                Exit Sub
            End If

            ' The properties are written only once every check has passed. After a cancelled or
            ' rejected close they still hold the values set before ShowDialog.
            Me.mFileIn = Me.txtFileIn.Text
            Me.mFileIn2 = Me.txtFileIn2.Text
            Me.mFileOut = Me.txtFileOut.Text
        End If
    End Sub

    ''' <summary>
    ''' Properties are copied into the controls only here, so they must be set before ShowDialog;
    ''' later changes are not shown.
    ''' </summary>
    Private Sub frmFileToFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtFileIn.Text = Me.mFileIn
        Me.txtFileIn2.Text = Me.mFileIn2
        Me.txtFileOut.Text = Me.mFileOut

        Me.lblFileIn.Text = Me.mBezFileIn
        Me.lblFileIn2.Text = Me.mBezFileIn2
        Me.lblFileOut.Text = Me.mBezFileOut
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Close raises FormClosing, which validates because mbOK is now True; a failed check keeps
        ' the form open.
        Me.mbOK = True
        Me.Close()
    End Sub

    Private Sub cmdBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        ' Resetting mbOK here skips validation even after an earlier OK attempt failed.
        Me.mbOK = False
        Me.Close()
    End Sub

#End Region

#Region "New"
    ''' <summary>
    ''' True between a click on OK and the close; it selects whether FormClosing validates.
    ''' </summary>
    Private mbOK As Boolean
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
#End Region

    Private Sub txtFileIn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileIn.TextChanged

    End Sub

    Private Sub cmdFileIn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileIn2.Click
        'Eingabedatei 2
        Me.FileDiaOpen.Filter = "Eingabedateien (" & Me.mSuffixFileIn2 & ")|*" & Me.mSuffixFileIn2 & "|Alle Dateien (*.*)|*.*"
        Me.FileDiaOpen.FileName = Me.mSuffixFileIn2
        Me.FileDiaOpen.Title = Me.mBezFileIn2 & " auswählen"

        If Me.FileDiaOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An empty name leaves the second text box unchanged.
            If Not Me.FileDiaOpen.FileName = "" Then txtFileIn2.Text = Me.FileDiaOpen.FileName
        End If
    End Sub
End Class
