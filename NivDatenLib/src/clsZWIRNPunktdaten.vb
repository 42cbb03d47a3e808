''' <summary>
''' clsZWIRNPunkt adds the IsUsed flag and splits PKZ into its last character (PKZU) and at most its
''' first ten characters (PKZOnly), the same way sections split AP and EP. clsZWIRNPunktdaten
''' overrides CreatePunkt so that the base collection creates clsZWIRNPunkt objects. It also finds
''' points by full PKZ or by the ten-character form.
''' </summary>
Public Class clsZWIRNPunkt
    Inherits clsLINIVPunkt
    Public IsUsed As Boolean 'für Punkt korrigieren/unterdrücken

    Sub New()

        MyBase.New()

        IsUsed = False 'zu Beginn nicht verwendet

    End Sub
    ReadOnly Property PKZOnly As String
        Get

            If PKZ.Length > 10 Then
                Return PKZ.Substring(0, 10)
            Else
                Return PKZ
            End If

        End Get
    End Property
    ReadOnly Property PKZU As String
        Get

            Return Right(PKZ, 1)

        End Get
    End Property
End Class
Public Class clsZWIRNPunktdaten
    Inherits clsLINIVPunktdaten

    Sub New()

        MyBase.New()

    End Sub
    Public Overrides Function CreatePunkt() As Object

        Return New clsZWIRNPunkt

    End Function
    ''' <summary>
    ''' Any exception from the Item lookup leaves AktPunkt as Nothing instead of passing the
    ''' exception on.
    ''' </summary>
    Public Sub SetAktPunktByPKZ(PKZ As String)

        Try
            AktPunkt = Me.Item(PKZ)
        Catch ex As Exception
            AktPunkt = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Scans in index order and returns the first point whose first ten characters equal PKZ10, or
    ''' Nothing if none match. Because of Shadows, a call made through a base-class reference
    ''' reaches the base version instead.
    ''' </summary>
    Shadows Function GetByPKZOnly(PKZ10 As String) As Object

        Dim i As Integer
        Dim p As clsZWIRNPunkt

        For i = 0 To Count - 1
            p = Me.GetByIndex(i)
            If p.PKZOnly = PKZ10 Then
                Return p
            End If
        Next
        Return Nothing

    End Function


End Class
