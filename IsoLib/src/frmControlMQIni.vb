' Shows progress while a worker thread runs the interpolation's initialisation (IniInterSec) on
' the clsInterpol object the caller set. Load starts the thread, which gets the same clsInterpol
' reference, so Interpol must be assigned before the form is shown. While the thread runs, a timer
' polls progress into txtStand. When the thread finishes, its callback is moved onto the UI
' thread, stops the timer, swaps in an abort error if the user cancelled, and closes the form. The
' caller then reads the worker's error collection through GetErrObj.
Imports PelroRix

Public Class frmControlMQIni
    ''' <summary>
    ''' The same reference is handed to the worker object, so the UI thread and the worker use one
    ''' clsInterpol.
    ''' </summary>
    Private mInterpol As clsInterpol
    Private mErr As clsErrCol = Nothing
    Private mThreadObj As MyThreadObjectMQIni
    Private mThread As System.Threading.Thread
    ''' <summary>
    ''' Set by the cancel button and read in CBFromThread to replace whatever error the worker
    ''' produced.
    ''' </summary>
    Private mIsUserBreak As Boolean = False

    Public Property Interpol() As clsInterpol
        Get
            Return (mInterpol)
        End Get
        Set(ByVal myVal As clsInterpol)
            mInterpol = myVal
        End Set
    End Property

    ''' <summary>
    ''' mErr is set only when the user aborted; the worker's own result is read through GetErrObj.
    ''' </summary>
    Public ReadOnly Property Err() As clsErrCol
        Get
            Return (mErr)
        End Get
    End Property

    ''' <summary>
    ''' The callback and Interpol are assigned before Start, because Execute uses both as soon as
    ''' the thread runs.
    ''' </summary>
    Private Sub IniThread()
        mThreadObj = New MyThreadObjectMQIni
        mThreadObj.Interpol = mInterpol
        mThreadObj.CallMainMsgStatus = AddressOf Me.CBFromThread
        mThread = New System.Threading.Thread(AddressOf mThreadObj.Execute)
        mThread.Start()
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Called once from the worker thread at the end of Execute; Invoke re-enters this method on
    ''' the UI thread and blocks the worker until it returns.
    ''' </summary>
    Public Sub CBFromThread()
        ' Kontrolliert ob er selbst aufgerufen wurde, oder von einem anderen Thread gestartet wurde
        If Me.InvokeRequired Then
            Dim d As New CBFromThreadDelegate(AddressOf CBFromThread)
            Me.Invoke(d)
            Exit Sub
        End If

        ' timer ausschalten
        Timer1.Enabled = False

        ' Overwrites the worker's error object, so GetErrObj returns the abort message instead of
        ' the result of IniInterSec.
        If mIsUserBreak = True Then
            mErr = New clsErrCol
            mErr.AddString("Abbruch durch Anwender")
            mErr.Name = "Fehler bei Interpolation"
            mThreadObj.ErrObj = mErr
        End If

        Me.Close()
    End Sub

    Private Delegate Sub CBFromThreadDelegate()

    Private Sub frmControlMQIni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDetails.Visible = False
        lblDetails.Visible = False

        txtStand.Text = "Interpolation in Arbeit "

        IniThread()
    End Sub

    ''' <summary>
    ''' mThreadObj is Nothing until Load has run IniThread.
    ''' </summary>
    Function GetErrObj() As clsErrCol
        ' Eventueller Fehler kann von diesem Thread geholt werden
        GetErrObj = mThreadObj.ErrObj
    End Function

    ''' <summary>
    ''' The form does not close here; closing is left to CBFromThread when the worker reports back.
    ''' </summary>
    Private Sub cmdBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        Timer1.Enabled = False
        mIsUserBreak = True

        txtStand.Text = "Abbruch durch Anwender, Fenster wird automatisch geschlossen"
        mInterpol.KillThreadByData()
    End Sub

    ''' <summary>
    ''' Example: IsStartMQ true, Modus 3, AktI 12, nSP 40 gives "3 Aufbau der Streckenmatrix
    ''' begonnen, Punkt 12(40)". A Modus outside 0 to 6 keeps the start text, and when IsStartMQ is
    ''' false the text box is left unchanged.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Anzeige durch Zugriff auf GlobAktVariab der Nr. 56
        Dim Modus As Integer = 0
        Dim AktI As Integer = 0
        Dim AnzPt As Integer = 0

        Dim s As String = "Start Multiquadratische Interpolation"

        If mInterpol Is Nothing Then Exit Sub

        AnzPt = mInterpol.nSP

        If mInterpol.IsStartMQ = True Then
            ' Anzeige der Einzelschritte
            gKT.MQFORS(Modus, AktI)

            Select Case Modus
                Case 0
                    s = "Nicht begonnen"
                Case 1
                    s = "1 Berechnung der ausgleichenden Ebene begonnen"
                Case 2
                    s = "2 Subtraktion der Anteile der Ebene begonnen, Punkt " & AktI & "(" & AnzPt & ")"
                Case 3
                    s = "3 Aufbau der Streckenmatrix begonnen, Punkt " & AktI & "(" & AnzPt & ")"
                Case 4
                    s = "4 Lösung der Streckenmatrix begonnen, Punkt " & AktI & "(" & AnzPt & ")"
                Case 5
                    s = "5 Zusammenstellung der Koeffizienten begonnen, Punkt " & AktI & "(" & AnzPt & ")"
                Case 6
                    s = "6 Erster Schritt der multiquadratischen Interpolation beendet"
            End Select

            txtStand.Text = s
        End If
    End Sub

End Class

' *****************************************************************************
' private Thread-Klasse -------------------------------------------------------
Public Class MyThreadObjectMQIni
    Public ThreadNumber As Integer
    ''' <summary>
    ''' Invoked once on the worker thread, after the error object has been stored.
    ''' </summary>
    Public CallMainMsgStatus As StatusToMainDelegate

    Public mInterpol As clsInterpol
    Private mErrObj As clsErrCol

    Public Property Interpol() As clsInterpol
        Get
            Return (mInterpol)
        End Get
        Set(ByVal myVal As clsInterpol)
            mInterpol = myVal
        End Set
    End Property

    Public Property ErrObj() As clsErrCol
        Get
            Return (mErrObj)
        End Get
        Set(ByVal myVal As clsErrCol)
            mErrObj = myVal
        End Set
    End Property


    Private Sub ReportStatus()
        CallMainMsgStatus()
    End Sub

    Public Delegate Sub StatusToMainDelegate()

    ''' <summary>
    ''' Runs on the worker thread; mErrObj is written before ReportStatus, so the form's callback
    ''' already sees the result.
    ''' </summary>
    Sub Execute()
        '  Aufruf der Routine zur initialisierung der MQ-Interpolation
        mErrObj = mInterpol.IniInterSec
        ReportStatus()
    End Sub


End Class
