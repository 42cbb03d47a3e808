' Shows the progress of an interpolation that runs on a worker thread, and closes itself when that
' work ends. Load labels the method from Prj.ArtInt, then IniThread starts a MyThreadObject whose
' Execute calls Prj.StartBerechnung and keeps the error collection it returns. When Execute
' finishes it calls back into the form, which stops the timer and closes. While the work runs,
' Timer1 polls Prj.Interpol and writes its stage into the text boxes. Prj must be set before the
' form loads, because Load and every tick read it.
Imports PelroRix
Imports System.Threading

''' <summary>
''' Threading: Die Interpolation wird in einem Thread durchgeggeführt, der Fortschritt der Interpolation wird im Formularfeld dargestellt.
'''  - Inizialisierung des Threads
'''  - Thread freigeben durch den Timer
'''  - Timer überwacht die Schritte der Interpolation durch Übernahme der Daten aus Interpol
''' </summary>
Public Class frmControlInterpol

    ''' <summary>
    ''' Late-bound, so ArtInt, Interpol and StartBerechnung are resolved only at run time.
    ''' </summary>
    Private mPrj As Object
    Private mThreadObj As MyThreadObject
    Private mThread As Thread
    Private mZaehler As Long
    ''' <summary>
    ''' Stays Nothing unless the user cancels; the worker's own result is read through GetErrObj.
    ''' </summary>
    Private mErr As clsErrCol = Nothing

    Private mIsUserBreak As Boolean = False

    Private Delegate Sub CBFromThreadDelegate()

    Public Property Prj() As Object
        Get
            Return mPrj
        End Get
        Set(ByVal value As Object)
            mPrj = value
        End Set
    End Property

    Public ReadOnly Property Err() As clsErrCol
        Get
            Return mErr
        End Get
    End Property

    ''' <summary>
    ''' Prj and the callback are assigned before Start so the worker sees them; a tick can come
    ''' before Interpol exists, which Timer1_Tick checks.
    ''' </summary>
    Private Sub IniThread()
        mThreadObj = New MyThreadObject
        mThreadObj.Prj = mPrj
        mThreadObj.CallMainMsgStatus = AddressOf CBFromThread
        mThread = New System.Threading.Thread(AddressOf mThreadObj.Execute)
        mThread.Start()
        Timer1.Start()

    End Sub

    ''' <summary>
    ''' Runs on the worker thread first, so InvokeRequired is true and the call repeats itself
    ''' through Me.Invoke on the UI thread; Invoke waits, so the worker stays blocked until this
    ''' returns.
    ''' </summary>
    Public Sub CBFromThread()
        If Me.InvokeRequired Then
            Dim d As New CBFromThreadDelegate(AddressOf CBFromThread)
            Me.Invoke(d)
        Else
            Timer1.Enabled = False
            If mIsUserBreak Then
                mErr = New clsErrCol
                mErr.AddString("Abbruch durch Anwender")
                mErr.Name = "Fehler bei Interpolation"
                ' Overwrites whatever StartBerechnung returned, so GetErrObj reports the
                ' cancellation instead.
                mThreadObj.ErrObj = mErr ' für Logik ist da schon abgebrochen
            End If

            Me.Close()
        End If
    End Sub

    Private Sub frmControlInterpol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDetails.Visible = True
        lblDetails.Visible = True

        ' Only ArtInt 1 hides the detail box, because its progress goes into txtStand alone; a
        ' value other than 0, 1 or 2 leaves txtArtInt as it was.
        If mPrj.ArtInt = 1 Then
            txtDetails.Visible = False
            lblDetails.Visible = False
            txtArtInt.Text = "Multiquadratisch"
        ElseIf mPrj.ArtInt = 2 Then
            txtArtInt.Text = "Natural Neighbour"
        ElseIf mPrj.ArtInt = 0 Then
            txtArtInt.Text = "Entfernungsabhängig"
        End If
        txtStand.Text = "Interpolation in Arbeit "

        IniThread()
    End Sub

    ''' <summary>
    ''' Valid only after Load, because mThreadObj is created in IniThread.
    ''' </summary>
    Public Function GetErrObj() As clsErrCol
        Return mThreadObj.ErrObj
    End Function

    Private Sub cmdBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBreak.Click
        Timer1.Enabled = False
        mIsUserBreak = True
        txtStand.Text = "Abbruch durch Anwender, Fenster wird automatisch geschlossen"
        ' The form does not close here; it closes when the worker returns and calls CBFromThread.
        mPrj.Interpol.KillThreadByData()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim erstertyp As Integer = 0
        Dim anzSchritt As Integer = 0
        Dim StartTypetxt As String = "Start Multiquadratische Interpolation"

        If mPrj.Interpol IsNot Nothing Then
            Dim aPXY As Integer = mPrj.Interpol.nSP
            ' The stage code and step are read from erstertyp and anzSchritt after the gKT.MQFORS
            ' call, with nSP as the total; stage 3 at step 40 of 120 shows "3 Aufbau der
            ' Streckenmatrix begonnen, Punkt 40(120)". An unknown code keeps the default text.
            If mPrj.Interpol.IsStartMQ = True Then
                gKT.MQFORS(erstertyp, anzSchritt)
                Select Case erstertyp
                    Case 0
                        StartTypetxt = "Nicht begonnen"
                    Case 1
                        StartTypetxt = "1 Berechnung der ausgleichenden Ebene begonnen"
                    Case 2
                        StartTypetxt = "2 Subtraktion der Anteile der Ebene begonnen, Punkt " + CStr(anzSchritt) + "(" + CStr(aPXY) + ")"
                    Case 3
                        StartTypetxt = "3 Aufbau der Streckenmatrix begonnen, Punkt " + CStr(anzSchritt) + "(" + CStr(aPXY) + ")"
                    Case 4
                        StartTypetxt = "4 Lösung der Streckenmatrix begonnen, Punkt " + CStr(anzSchritt) + "(" + CStr(aPXY) + ")"
                    Case 5
                        StartTypetxt = "5 Zusammenstellung der Koeffizienten begonnen, Punkt " + CStr(anzSchritt) + "(" + CStr(aPXY) + ")"
                    Case 6
                        StartTypetxt = "6 Erster Schritt der multiquadratischen Interpolation beendet"
                End Select
                txtStand.Text = StartTypetxt
                Exit Sub
            End If
            ' The total shown is anzNP while new points are being computed, and nSP otherwise.
            If (mPrj.Interpol.ArtInt = 2 Or mPrj.Interpol.ArtInt = 0) Then
                txtStand.Text = mPrj.Interpol.InfoStand
                anzSchritt = mPrj.Interpol.iSP
                If mPrj.Interpol.InfoStand = "Berechnung der Neupunkte" Then
                    txtDetails.Text = "Punkt " + CStr(anzSchritt) + "(" & mPrj.Interpol.anzNP & ")"
                Else
                    txtDetails.Text = "Punkt " + CStr(anzSchritt) + "(" + CStr(aPXY) + ")"
                End If
            End If
        End If
    End Sub
End Class

''' <summary>
''' Thread-Klasse
''' </summary>
Public Class MyThreadObject
    Public ThreadNumber As Integer
    Public Delegate Sub StatusToMainDelegate()
    ''' <summary>
    ''' Must be set before Execute starts; it is invoked on the worker thread.
    ''' </summary>
    Public CallMainMsgStatus As StatusToMainDelegate
    Public mPrj As Object

    Private mErrObj As clsErrCol

    Public Property Prj() As Object
        Get
            Return mPrj
        End Get
        Set(ByVal value As Object)
            mPrj = value
        End Set
    End Property
    ''' <summary>
    ''' Written by the worker in Execute and then by the UI thread in CBFromThread, which runs only
    ''' after that assignment.
    ''' </summary>
    Public Property ErrObj() As clsErrCol
        Get
            Return mErrObj
        End Get
        Set(ByVal value As clsErrCol)
            mErrObj = value
        End Set
    End Property

    Private Sub ReportStatus()
        CallMainMsgStatus()
    End Sub
    Public Sub Execute()
        mErrObj = mPrj.StartBerechnung
        ReportStatus()
    End Sub

End Class
