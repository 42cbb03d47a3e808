''' <summary>
''' Holds a PKZ and a count, AnzahlVerb, and combines the count with three flags into
''' IsAbschnittendeX. Setting AnzahlVerb recomputes the Beob flag. AddVerb and ReduzVerb change only
''' the count, so the flag keeps whatever the last assignment gave it.
''' </summary>
Public Class clsPunktVerb
    Private mPKZ As String
    Private mAnzahlVerb As Long
    Private mIsAbschnittendeBeob As Boolean
    Private mIsAbschnittendeTemp As Boolean
    Private mIsAbschnittendeStatic As Boolean

    Public Sub New()
        mIsAbschnittendeBeob = False
        mIsAbschnittendeTemp = False
        mIsAbschnittendeStatic = False
    End Sub

    Public Property PKZ As String
        Get
            PKZ = mPKZ
        End Get
        Set(ByVal value As String)
            mPKZ = value
        End Set
    End Property

    Public Property AnzahlVerb As Long
        Get
            AnzahlVerb = mAnzahlVerb
        End Get
        Set(ByVal value As Long)
            mAnzahlVerb = value
            ' Counts 0 and 2 clear the Beob flag; any other value, including 1, 3 or a negative
            ' count, sets it.
            If value = 0 Or value = 2 Then
                mIsAbschnittendeBeob = False
            Else
                mIsAbschnittendeBeob = True
            End If

        End Set
    End Property

    Public Property IsAbschnittendeX As Boolean
        Get
            ' True only when the count is positive and at least one flag is set. For example,
            ' count 2 with Temp set gives True, while count 0 gives False whatever the flags.
            If mAnzahlVerb > 0 And (mIsAbschnittendeBeob Or mIsAbschnittendeStatic Or mIsAbschnittendeTemp) Then
                IsAbschnittendeX = True
            Else
                IsAbschnittendeX = False
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Writing sets only the Beob flag, and reading still requires a positive count, so
            ' setting True at count 0 reads back False.
            mIsAbschnittendeBeob = value
        End Set
    End Property

    Public Property IsAbschnittendeTemp As Boolean
        Get
            IsAbschnittendeTemp = mIsAbschnittendeTemp
        End Get
        Set(ByVal value As Boolean)
            mIsAbschnittendeTemp = value
        End Set
    End Property

    Public Property IsAbschnittendeStatic As Boolean
        Get
            IsAbschnittendeStatic = mIsAbschnittendeStatic
        End Get
        Set(ByVal value As Boolean)
            mIsAbschnittendeStatic = value
        End Set
    End Property

    Public Sub AddVerb()
        mAnzahlVerb += 1
    End Sub
    Public Sub ReduzVerb()
        mAnzahlVerb -= 1
    End Sub

End Class
