''' <summary>
''' Collects clsIso2Flaeche surfaces under one Key: AddFlaeche and AddGruppe set each surface's
''' KeyGruppe to this Key as they add it, so merged groups take this group's Key. IdxItemScala is
''' read from the first item and needs a non-empty group.
''' </summary>
Public Class clsIsoGruppe : Inherits ArrayList
    Private mKey As Integer

    Public Property Key() As Integer
        Get
            Return mKey
        End Get
        Set(ByVal value As Integer)
            mKey = value
        End Set
    End Property

    Public ReadOnly Property IdxItemScala() As Integer
        Get
            Return Me.Item(0).IdxItemScala
        End Get
    End Property

    Public Sub AddFlaeche(ByVal rFlaeche As clsIso2Flaeche)
        rFlaeche.KeyGruppe = mKey
        Me.Add(rFlaeche)
    End Sub

    Public Sub AddGruppe(ByVal Grp As clsIsoGruppe)
        Dim f As clsIso2Flaeche
        For i As Integer = 0 To Grp.Count - 1
            f = Grp.Item(i)
            f.KeyGruppe = Me.Key
            Me.Add(f)
        Next i
    End Sub

End Class
