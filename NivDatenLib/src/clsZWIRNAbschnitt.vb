''' <summary>
''' Represents a section between keys AP and EP with an ordered list of StrIdx indexes. Cat appends
''' another section, first turning this one and/or a clone of the other with ChangeStrSeq so the
''' ends meet. ChangeStrSeq swaps AP and EP and reverses the index list together. APU and EPU expose
''' the last character of each key.
''' </summary>
Public Class clsZWIRNAbschnitt
    Public AP As String
    Public EP As String
    Public StrIdx As New ArrayList
    Public NonAkt As Boolean
    Public Art_Msg As Integer
    ReadOnly Property APU As String
        Get
            APU = Right(AP, 1)
            Return APU
        End Get
    End Property
    ReadOnly Property EPU As String
        Get
            EPU = Right(EP, 1)
            Return EPU
        End Get
    End Property
    Public Sub AddStr(idx As Integer)
        StrIdx.Add(idx)
    End Sub

    ''' <summary>
    ''' The index list is copied element by element, so later changes to the clone's list do not
    ''' affect this one.
    ''' </summary>
    Public Function Clone() As clsZWIRNAbschnitt
        Dim i As Long
        Dim B0 As New clsZWIRNAbschnitt

        B0.Art_Msg = Art_Msg
        B0.AP = AP
        B0.EP = EP
        B0.NonAkt = NonAkt

        For i = 0 To StrIdx.Count - 1
            B0.AddStr(StrIdx(i))
        Next i
        Return B0
    End Function
    Public Function Cat(B0 As clsZWIRNAbschnitt) As PelroRix.clsErrCol
        Dim i As Long
        Dim Bi As clsZWIRNAbschnitt

        Try

            ' Working on a clone leaves the argument unchanged when it has to be reversed.
            Bi = B0.Clone()   'Backup des klassenglobalen Abschnittes
            If AP = Bi.AP Or AP = Bi.EP Then        'Strecken reihenfolge von EP->AP oder AP->EP ändern. Dann die strs zusammenfügen
                'Die Ausrichtung der Strecke so verändern, dass cat zusammenpasst
                Dim errs = ChangeStrSeq()
                If errs IsNot Nothing Then
                    Return errs
                End If
            End If
            ' This check runs after the possible reversal above. A-B plus C-B reverses the copy to
            ' B-C and yields A-C; B-A plus B-C reverses this section to A-B instead.
            If EP = Bi.EP Then
                'Neuen abschnitt Da_i drehen, dass es von EP de str --> AP de str geht dann zusammenfügen
                Dim errs = Bi.ChangeStrSeq()
                If errs IsNot Nothing Then
                    Return errs
                End If
            End If

            For i = 0 To Bi.StrIdx.Count - 1
                AddStr(Bi.StrIdx.Item(i))
            Next i
            EP = Bi.EP
        Catch ex As Exception
            Return New PelroRix.clsErrCol("Fehler beim Zusammenfügen zweier Abschnitte", ex.Message)
        End Try
        Return Nothing
    End Function
    Public Function ChangeStrSeq() As PelroRix.clsErrCol
        Dim aM As String, E As Integer
        Dim A As New ArrayList
        Dim lanz As Long
        Dim sAP As String, sEP As String

        sAP = AP
        sEP = EP
        Try
            lanz = StrIdx.Count
            For E = 0 To StrIdx.Count - 1
                A.Add(StrIdx(E))
            Next E
            aM = AP
            AP = EP
            EP = aM
            aM = APU
            ' A holds an unchanged copy, so reading it backwards fills StrIdx in reverse without
            ' overwriting entries still needed.
            For E = 0 To lanz - 1
                StrIdx(E) = A(lanz - 1 - E)
            Next E
        Catch ex As Exception
            Return New PelroRix.clsErrCol("Fehler beim Drehen der Reihenfolge des Abschnittes " & sAP & "-" & sEP, ex.Message)
        End Try
        Return Nothing
    End Function
End Class
