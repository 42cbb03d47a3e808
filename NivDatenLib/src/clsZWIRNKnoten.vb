''' <summary>
''' Collects up to three clsZWIRNAbschnitt sections meeting at point PKZ and sorts them into named
''' slots by APU and EPU. A section with both values 8 fills pAbschnitt8 and then pAbschnitt81. A
''' section with either value 7 fills pAbschnitt7, and all others fill pAbschnitt1 and then
''' pAbschnitt11. Accepted sections are also kept in colAbschnitte, which drives IsKomplete and
''' SetNonAkt. GetNextPKZ uses the two 8 slots to continue a walk through the node.
''' </summary>
Public Class clsZWIRNKnoten
    Public PKZ As String
    Public pAbschnitt8 As clsZWIRNAbschnitt
    Public pAbschnitt1 As clsZWIRNAbschnitt
    Public pAbschnitt7 As clsZWIRNAbschnitt
    Public pAbschnitt11 As clsZWIRNAbschnitt
    Public pAbschnitt81 As clsZWIRNAbschnitt
    Private colAbschnitte As New ArrayList
    ReadOnly Property AnzAbschnitte As Integer
        Get
            If colAbschnitte IsNot Nothing Then
                Return colAbschnitte.Count
            Else
                Return 0
            End If
        End Get
    End Property
    ReadOnly Property Abschnitte As ArrayList
        Get
            Return colAbschnitte
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when the section is added and -1 when it is rejected. It is rejected if three
    ''' sections are already held, if its slot pair is full, or if it repeats the endpoints of the
    ''' first slot in either direction (marked Stich). Any runtime error also gives -1. For example,
    ''' with pAbschnitt8 running A to B, a second 8 section running B to A is refused.
    ''' </summary>
    Public Function AddAbschnitt(pAbschnitt As clsZWIRNAbschnitt) As Long

        On Error GoTo Err_

        Dim RetVal As Boolean
        RetVal = True
        If colAbschnitte.Count = 3 Then Return -1
        If pAbschnitt.APU = 8 And pAbschnitt.EPU = 8 Then
            If pAbschnitt81 Is Nothing Then
                If pAbschnitt8 Is Nothing Then
                    pAbschnitt8 = pAbschnitt
                ElseIf (pAbschnitt.AP = pAbschnitt8.AP And pAbschnitt.EP = pAbschnitt8.EP) Or
                       (pAbschnitt.AP = pAbschnitt8.EP And pAbschnitt.EP = pAbschnitt8.AP) Then
                    'Stich
                    RetVal = False
                Else
                    pAbschnitt81 = pAbschnitt
                End If
            Else
                RetVal = False
            End If
        ElseIf pAbschnitt.APU = 7 Or pAbschnitt.EPU = 7 Then
            If pAbschnitt7 Is Nothing Then
                pAbschnitt7 = pAbschnitt
            Else
                RetVal = False
            End If
        Else
            If pAbschnitt11 Is Nothing Then
                If pAbschnitt1 Is Nothing Then
                    pAbschnitt1 = pAbschnitt
                ElseIf (pAbschnitt.AP = pAbschnitt1.AP And pAbschnitt.EP = pAbschnitt1.EP) Or
                       (pAbschnitt.AP = pAbschnitt1.EP And pAbschnitt.EP = pAbschnitt1.AP) Then
                    'Stich
                    RetVal = False
                Else
                    pAbschnitt11 = pAbschnitt
                End If
            Else
                RetVal = False
            End If
        End If

        If colAbschnitte.Count = 3 Then
            RetVal = False
        End If

        ' Only accepted sections enter the list, so its count equals the number of filled slots.
        If RetVal Then colAbschnitte.Add(pAbschnitt)

        If RetVal Then Return 0
        Return -1

Err_:
        Return -1

    End Function
    ''' <summary>
    ''' Becomes true once three sections are held, the most AddAbschnitt accepts.
    ''' </summary>
    Public Function IsKomplete() As Boolean

        If colAbschnitte.Count > 2 Then Return True
        Return False

    End Function
    Public Sub SetNonAkt()

        Dim p As clsZWIRNAbschnitt
        For Each p In colAbschnitte
            p.NonAkt = True
        Next

    End Sub
    ''' <summary>
    ''' Returns the point reached by leaving PKZ along whichever 8 section does not contain PKZOld.
    ''' Example: with PKZ = B, pAbschnitt8 = A–B and pAbschnitt81 = B–C, PKZOld = A gives C and
    ''' PKZOld = C gives A. The result is an empty string when pAbschnitt81 is Nothing or both
    ''' sections contain PKZOld.
    ''' </summary>
    Public Function GetNextPKZ(PKZOld As String) As String

        Dim PKZNext As String = ""

        If pAbschnitt81 IsNot Nothing Then

            If pAbschnitt81.AP <> PKZOld And pAbschnitt81.EP <> PKZOld Then
                If pAbschnitt81.AP = PKZ Then
                    PKZNext = pAbschnitt81.EP
                Else
                    PKZNext = pAbschnitt81.AP
                End If
            Else
                ' pAbschnitt8 is used without a check; AddAbschnitt fills pAbschnitt81 only after
                ' pAbschnitt8 is set.
                If pAbschnitt8.AP <> PKZOld And pAbschnitt8.EP <> PKZOld Then
                    If pAbschnitt8.AP = PKZ Then
                        PKZNext = pAbschnitt8.EP
                    Else
                        PKZNext = pAbschnitt8.AP
                    End If
                End If
            End If

        End If
        Return PKZNext

    End Function
End Class
