' Klasse für ein Isogitter
' Hinzufügen weiterer Gitterpunkte 
Public Class clsIso2GitterQLinien

    ''' <summary>
    ''' Stored lines in insertion order, also exposed directly through Gitterlinien.
    ''' </summary>
    Private mColLinien As ArrayList ' Alle Gitterlinien
    ReadOnly Property Gitterlinien() As ArrayList
        Get
            Return mColLinien
        End Get
    End Property
    ''' <summary>
    ''' An out-of-range index throws.
    ''' </summary>
    Default ReadOnly Property GetLinie(ByVal idx As Long) As clsIso2GitterQLinie
        Get
            Return mColLinien.Item(idx)
        End Get
    End Property
    Sub New()
        mColLinien = New ArrayList()
    End Sub
    ''' <summary>
    ''' Rejects a line whose start exactly equals the end of any stored line, returning -1.
    ''' Otherwise it appends the line and returns 0, because Nothing converts to 0 for Long.
    ''' Coordinates are compared exactly, with no tolerance.
    ''' </summary>
    Public Function AddLinie(rNeueLinie As clsIso2GitterQLinie) As Long
        ' Gibt eine Fehlerkennung zurück
        ' Nichts hinzufügen wenn es bereits einen Endpunkt gibt
        On Error GoTo Fehler
        If mColLinien.Count > 0 Then
            Dim rL As clsIso2GitterQLinie
            For Each rL In mColLinien
                If (((rL.ye = rNeueLinie.ya)) And ((rL.xe = rNeueLinie.xa))) Then
                    Return -1
                End If
            Next
        End If
        mColLinien.Add(rNeueLinie)
        Return Nothing
Fehler:
        Return -1
    End Function
    Public Function AddLinie(ya As Double, xa As Double, ye As Double, xe As Double, H As Double, Steigung As Integer) As Long
        Dim rL As New clsIso2GitterQLinie
        With rL
            .ya = ya
            .xa = xa

            .ye = ye
            .xe = xe

            .H = H

            .Steigung = Steigung
        End With
        Return AddLinie(rL)
    End Function
    ''' <summary>
    ''' Counts lines whose H repeats an earlier line's H, because SortedList.Add throws on a
    ''' duplicate key and each throw is counted. Example: H values 5, 7, 5, 5 give 2.
    ''' </summary>
    Public Function CheckIsoLinien() As Integer
        Dim AnzDbl As Integer = 0
        Dim allH As New SortedList
        Dim l As clsIso2GitterQLinie
        Dim i As Integer
        For i = 0 To mColLinien.Count - 1
            l = mColLinien(i)
            Try
                allH.Add(l.H, l)
            Catch
                AnzDbl = AnzDbl + 1
            End Try
        Next
        Return AnzDbl
    End Function
End Class
