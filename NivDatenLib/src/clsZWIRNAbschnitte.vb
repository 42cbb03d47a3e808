''' <summary>
''' Groups the sections into chains. GetLinienabschnitte repeatedly picks an active start and lets
''' GetHauptlinie grow a chain in both directions through SucheNextAbschnitt. Every section consumed
''' is marked NonAkt, which is what ends the loop. Sections with a key ending in 7 are then emitted
''' as one-element groups. Since all sections end up marked, ResetAkt must run before another pass,
''' or only the 7 groups come back.
''' </summary>
Public Class clsZWIRNAbschnitte
    Inherits ArrayList
    Public Function GetLinienabschnitte() As ArrayList
        Dim rAbschnittFirst As clsZWIRNAbschnitt = Nothing
        Dim rAbschnitt As clsZWIRNAbschnitt
        Dim rZWIRNLInienabschnitte As clsZWIRNLinienabschnitte
        Dim i As Integer
        GetLinienabschnitte = New ArrayList
        If Count = 0 Then Exit Function
        Do
            rAbschnittFirst = Nothing
            ' Start choice: the first active section whose keys both end in 8, otherwise the last
            ' active section in the list.
            For i = 0 To Count - 1
                rAbschnitt = Me(i)
                If rAbschnitt.NonAkt = False Then
                    rAbschnittFirst = rAbschnitt
                    If rAbschnitt.APU = 8 And rAbschnitt.EPU = 8 Then
                        rAbschnittFirst = rAbschnitt
                        Exit For
                    End If
                End If
            Next
            If rAbschnittFirst Is Nothing Then Exit Do
            rZWIRNLInienabschnitte = GetHauptlinie(rAbschnittFirst)
            GetLinienabschnitte.Add(rZWIRNLInienabschnitte)
        Loop Until 1 = 0

        ' This pass ignores NonAkt, so every section with a 7 ending at either key gets its own
        ' group carrying that section's AP and EP.
        For i = 0 To Count - 1
            rAbschnitt = Item(i)
            If rAbschnitt.APU = 7 Or rAbschnitt.EPU = 7 Then
                rZWIRNLInienabschnitte = New clsZWIRNLinienabschnitte
                rZWIRNLInienabschnitte.AP = rAbschnitt.AP
                rZWIRNLInienabschnitte.EP = rAbschnitt.EP
                rZWIRNLInienabschnitte.Add(rAbschnitt)
                GetLinienabschnitte.Add(rZWIRNLInienabschnitte)
            End If
        Next


    End Function
    Private Function GetHauptlinie(rAbschnittFirst As clsZWIRNAbschnitt) As clsZWIRNLinienabschnitte
        Dim rAbschnitt As clsZWIRNAbschnitt
        Dim AP As String
        Dim EP As String
        Dim APU As String
        Dim EPU As String
        Dim rLinieAbschnitte As clsZWIRNLinienabschnitte

        rAbschnittFirst.NonAkt = True
        AP = rAbschnittFirst.AP
        EP = rAbschnittFirst.EP
        APU = rAbschnittFirst.APU
        EPU = rAbschnittFirst.EPU
        rLinieAbschnitte = New clsZWIRNLinienabschnitte
        rLinieAbschnitte.Add(rAbschnittFirst)
        rLinieAbschnitte.AP = AP
        rLinieAbschnitte.EP = EP
        ' Forward pass from EP. A found section with a 7 ending is marked and skipped; any other
        ' is appended unturned, and its far key becomes the chain's EP. The chain stops after the
        ' first section that does not end in 8 at both keys.
        If EPU = 8 Then
            Do
                rAbschnitt = SucheNextAbschnitt(EP, AP)
                If rAbschnitt IsNot Nothing Then
                    If rAbschnitt.APU <> 7 And rAbschnitt.EPU <> 7 Then
                        rAbschnitt.NonAkt = True
                        rLinieAbschnitte.Add(rAbschnitt)
                        If rAbschnitt.AP = EP Then
                            EP = rAbschnitt.EP
                            AP = rAbschnitt.AP
                        Else
                            EP = rAbschnitt.AP
                            AP = rAbschnitt.EP
                        End If
                        rLinieAbschnitte.EP = EP
                        If Not (rAbschnitt.APU = 8 And rAbschnitt.EPU = 8) Then
                            Exit Do
                        End If
                    Else
                        rAbschnitt.NonAkt = True
                    End If
                End If
            Loop Until rAbschnitt Is Nothing
        End If
        ' The backward pass mirrors the forward one from the start's AP, inserting at the front
        ' and moving the chain's AP. For example, X8-Y8 with Y8-Z1 and W1-X8 gives W1-X8, X8-Y8,
        ' Y8-Z1 with AP W1 and EP Z1.
        If APU = 8 Then
            AP = rAbschnittFirst.EP
            EP = rAbschnittFirst.AP
            Do
                rAbschnitt = SucheNextAbschnitt(EP, AP)
                If rAbschnitt IsNot Nothing Then
                    If rAbschnitt.APU <> 7 And rAbschnitt.EPU <> 7 Then
                        rAbschnitt.NonAkt = True
                        rLinieAbschnitte.Insert(0, rAbschnitt)
                        If rAbschnitt.AP = EP Then
                            EP = rAbschnitt.EP
                            AP = rAbschnitt.AP
                        Else
                            EP = rAbschnitt.AP
                            AP = rAbschnitt.EP
                        End If
                        rLinieAbschnitte.AP = EP
                        If Not (rAbschnitt.APU = 8 And rAbschnitt.EPU = 8) Then
                            Exit Do
                        End If
                    Else
                        rAbschnitt.NonAkt = True
                    End If
                End If
            Loop Until rAbschnitt Is Nothing
        End If
        Return rLinieAbschnitte
    End Function

    Private Function SucheNextAbschnitt(A As String, E As String) As clsZWIRNAbschnitt
        Dim i As Integer
        Dim ra As clsZWIRNAbschnitt = Nothing
        Dim bFound As Boolean = False
        For i = 0 To Count - 1
            ra = Item(i)
            ' Returns the first active section that has A as either key and does not touch E, or
            ' Nothing. A section joining A back to E is therefore never picked.
            If (ra.AP = A Or ra.EP = A) And ra.NonAkt = False Then
                If ra.AP <> E And ra.EP <> E Then
                    bFound = True
                    Exit For
                End If
            End If
        Next
        If bFound = False Then
            ra = Nothing
        End If
        Return ra
    End Function

    Public Sub ResetAkt()
        Dim i As Integer
 
        For i = 0 To Count - 1
            Dim ra As clsZWIRNAbschnitt = Item(i)
            ra.NonAkt = False
        Next
    End Sub

End Class
