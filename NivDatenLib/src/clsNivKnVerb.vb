''' <summary>
''' A directed connection from Aktknoten to Zielknoten along one section, carrying three directions:
''' RichtKnoten between the node points, RichtStrecke along the first leg leaving Aktknoten, and
''' RichtSort, the key clsNivKnVerbs orders by. Name and PKZZiel read through the section and the
''' target node, so both must be set before use.
''' </summary>
Public Class clsNivKnVerb
    Private mAktknoten As clsNIVKnoten
    Private mZielknoten As clsNIVKnoten
    Private mAbschnitt As clsLinienabschnitt
    Private mRichtKnoten, mRichtStrecke, mRichtSort As Double
    Private mAkt As Boolean

    Public ReadOnly Property Name() As String
        Get
            Return Me.mAbschnitt.Name
        End Get
    End Property

    Public Property Abschnitt() As clsLinienabschnitt
        Get
            Return mAbschnitt
        End Get
        Set(ByVal value As clsLinienabschnitt)
            mAbschnitt = value
        End Set
    End Property

    Public Property Akt() As Boolean
        Get
            Return mAkt
        End Get
        Set(ByVal value As Boolean)
            mAkt = value
        End Set
    End Property

    Public Property Aktknoten() As clsNIVKnoten
        Get
            Return mAktknoten
        End Get
        Set(ByVal value As clsNIVKnoten)
            mAktknoten = value
        End Set
    End Property

    Public Property Zielknoten() As clsNIVKnoten
        Get
            Return mZielknoten
        End Get
        Set(ByVal value As clsNIVKnoten)
            mZielknoten = value
        End Set
    End Property

    Public ReadOnly Property PKZZiel() As String
        Get
            Return Me.mZielknoten.PKZ
        End Get
    End Property

    Public Property RichtKnoten() As Double
        Get
            Return mRichtKnoten
        End Get
        Set(ByVal value As Double)
            mRichtKnoten = value
            ' Assigning RichtKnoten resets RichtSort to it, so a sort key adjusted by AddKnVerb
            ' must be written after the direction.
            mRichtSort = value
        End Set
    End Property

    Public Property RichtStrecke() As Double
        Get
            Return mRichtStrecke
        End Get
        Set(ByVal value As Double)
            mRichtStrecke = value
        End Set
    End Property

    Public Property RichtSort() As Double
        Get
            Return mRichtSort
        End Get
        Set(ByVal value As Double)
            mRichtSort = value
        End Set
    End Property

    ''' <summary>
    ''' Swaps the two nodes only; the stored directions still describe the old orientation.
    ''' </summary>
    Public Sub ChangeDir()
        Dim rKn As clsNIVKnoten = mZielknoten
        mZielknoten = mAktknoten
        mAktknoten = rKn
    End Sub

    Public Sub New()
        ' New connections start active, so the neighbour searches consider them.
        mAkt = True
    End Sub

End Class
