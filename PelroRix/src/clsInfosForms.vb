''' <summary>
''' A SortedList that adds two integer properties, AktChildForms and AktChildForm, each a plain
''' get/set over its own field; the class adds no logic to the inherited list.
''' </summary>
Public Class clsInfosForms
    Inherits System.Collections.SortedList

    Private mAktForms As Integer 'Einstellungen für alle Kinder
    Private mAktForm As Integer 'Einstellungen für aktuelle Kind

    Public Property AktChildForms() As Integer
        Get
            Return Me.mAktForms
        End Get
        Set(ByVal Value As Integer)
            mAktForms = Value
        End Set
    End Property
    Public Property AktChildForm() As Integer
        Get
            Return Me.mAktForm
        End Get
        Set(ByVal Value As Integer)
            mAktForm = Value
        End Set
    End Property
End Class
