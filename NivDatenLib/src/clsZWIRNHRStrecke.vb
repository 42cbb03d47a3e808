' Combines two measured sections, Hin and an optional Rueck, into one height difference and keeps
' their end-point names and tolerance values alongside. BerechneDHmitVerb is the central step. It
' picks a usable correction state from a caller-supplied list by checking fields of each section's
' Verb object, has each section compute its dhV with that state's Kenn, and then stores the
' combined result in Dh and DiffDh. The hr value selects the mode: only hr = 2 brings Rueck into
' the calculation, and otherwise Rueck may be Nothing.
Option Explicit On

Imports KoordLib

Public Class clsZWIRNHRStrecke

    Private mWeg As Integer
    Private mDh As Double
    Private mNonAkt As Boolean
    Private mHin As clsZWIRNStrecke
    Private mRueck As clsZWIRNStrecke
    Private mhr As Integer
    Private mRichtR As Integer
    Private mDiffdH As Double
    Private mErlDiffNo As Boolean
    Private mErlDiffdHO As Double
    Private mErlDiffdHU As Double
    Private mAP As String
    Private mEP As String
    Private mIdxKorrStand As Integer

    Public ErrHaelfte As Integer = 0

    ''' <summary>
    ''' Taken from Hin, so Hin must be assigned before this is read.
    ''' </summary>
    Public ReadOnly Property Genau As Integer
        Get
            Genau = mHin.Genau
        End Get
    End Property

    Public Function Clone() As clsZWIRNHRStrecke

        Dim rObjekt As clsZWIRNHRStrecke

        ' MemberwiseClone copies value fields and object references. Hin and Rueck are then
        ' replaced by their own clones so the copy can be recomputed without changing the
        ' original's sections. Hin must not be Nothing here.
        rObjekt = CType(MemberwiseClone(), clsZWIRNHRStrecke)

        rObjekt.Hin = mHin.Clone()

        If mRueck IsNot Nothing Then rObjekt.Rueck = mRueck.Clone()

        rObjekt.AP = mAP
        rObjekt.EP = mEP

        Clone = rObjekt

    End Function

    ''' <summary>
    ''' Index into the correction-state list that the last BerechneDHmitVerb call actually used.
    ''' This can be lower than the requested index.
    ''' </summary>
    Public ReadOnly Property IdxKorrStand As Integer
        Get
            IdxKorrStand = mIdxKorrStand
        End Get
    End Property

    Public Property DiffDh As Double
        Set(ByVal value As Double)
            mDiffdH = value
        End Set
        Get
            DiffDh = mDiffdH
        End Get
    End Property

    Public Property ErlDiffdHO As Double
        Set(ByVal value As Double)
            mErlDiffdHO = value
        End Set
        Get
            ErlDiffdHO = mErlDiffdHO
        End Get
    End Property

    Public Property ErlDiffdHU As Double
        Set(ByVal value As Double)
            mErlDiffdHU = value
        End Set
        Get
            ErlDiffdHU = mErlDiffdHU
        End Get
    End Property

    Public Property ErlDiffNo As Boolean
        Set(ByVal value As Boolean)
            mErlDiffNo = value
        End Set
        Get
            ErlDiffNo = mErlDiffNo
        End Get
    End Property

    Public Property NonAkt As Boolean
        Set(ByVal value As Boolean)
            mNonAkt = value
        End Set
        Get
            NonAkt = mNonAkt
        End Get
    End Property

    Public Property hr As Integer
        Set(ByVal value As Integer)
            mhr = value
        End Set
        Get
            hr = mhr
        End Get
    End Property

    Public Property RichtR As Integer
        Set(ByVal value As Integer)
            mRichtR = value
        End Set
        Get
            RichtR = mRichtR
        End Get
    End Property

    Public Property AP As String
        Set(ByVal value As String)
            mAP = value
        End Set
        Get
            AP = mAP
        End Get
    End Property

    Public Property EP As String
        Set(ByVal value As String)
            mEP = value
        End Set
        Get
            EP = mEP
        End Get
    End Property

    ''' <summary>
    ''' Last character of AP, taken with Right.
    ''' </summary>
    Public ReadOnly Property APU As String
        Get
            APU = Right(AP, 1)
        End Get
    End Property

    Public ReadOnly Property EPU As String
        Get
            EPU = Right(EP, 1)
        End Get
    End Property

    ''' <summary>
    ''' Keeps at most the first 10 characters of AP, so a 12-character AP loses its last two.
    ''' Shorter values are returned unchanged.
    ''' </summary>
    Public ReadOnly Property APOnly As String
        Get
            If mAP.Length > 10 Then
                APOnly = mAP.Substring(0, 10)
            Else
                APOnly = mAP
            End If
        End Get
    End Property

    Public ReadOnly Property EPOnly As String
        Get
            If mEP.Length > 10 Then
                EPOnly = mEP.Substring(0, 10)
            Else
                EPOnly = mEP
            End If
        End Get
    End Property

    Public Property Dh As Double
        Set(ByVal value As Double)
            mDh = value
        End Set
        Get
            Dh = mDh
        End Get
    End Property

    Public Property Weg As Integer
        Set(ByVal value As Integer)
            mWeg = value
        End Set
        Get
            Weg = mWeg
        End Get
    End Property

    Public Property Hin As clsZWIRNStrecke
        Set(ByVal value As clsZWIRNStrecke)
            mHin = value
        End Set
        Get
            Hin = mHin
        End Get
    End Property

    Public Property Rueck As clsZWIRNStrecke
        Set(ByVal value As clsZWIRNStrecke)
            mRueck = value
        End Set
        Get
            Rueck = mRueck
        End Get
    End Property

    ''' <summary>
    ''' Expects rKorrStaende to be indexable from 0 to 11 whenever IdxKorrStandUr &gt; 0.
    ''' IdxKorrStandUr is the highest state index the caller would accept.
    ''' </summary>
    Public Sub BerechneDHmitVerb(ByVal rKorrStaende As clsNivKorrstaende, ByVal IdxKorrStandUr As Integer)

        Dim Genau As Integer = mHin.Genau

        ' Clears flags left by an earlier call. Only indices 1 to 11 are set below, so index 0
        ' always stays active.
        For Each rKorrstand In rKorrStaende
            rKorrstand.NonAkt = False
        Next

        Dim i As Integer

        'wenn nicht bei linienRR
        If IdxKorrStandUr > 0 Then
            ' zuletzt notw. Nichtverwendeter Korrekturstand ist IdxKorrStandUr

            'TempK
            If ((hr = 2 AndAlso Rueck.Verb.Temp = 9.99999999) _
            ) Or Hin.Verb.Temp = 9.99999999 Then
                ' In each test, AndAlso reads Rueck only when hr = 2. A field holding exactly
                ' 9.99999999 disables every state listed under that test.
                rKorrStaende(1).NonAkt = True
                rKorrStaende(2).NonAkt = True
                rKorrStaende(4).NonAkt = True
                rKorrStaende(5).NonAkt = True
                rKorrStaende(7).NonAkt = True
                rKorrStaende(8).NonAkt = True
                rKorrStaende(10).NonAkt = True
                rKorrStaende(11).NonAkt = True
            End If
            'Luftdruck
            If ((hr = 2 AndAlso Rueck.Verb.ArtAusKoeff = "P")
            ) Or Hin.Verb.ArtAusKoeff = "P" Then
                rKorrStaende(2).NonAkt = True
                rKorrStaende(5).NonAkt = True
                rKorrStaende(8).NonAkt = True
                rKorrStaende(11).NonAkt = True
            End If
            'Digi1Strich
            If (hr = 2 AndAlso Rueck.Verb.TStrich1 = 9.99999999) _
            Or Hin.Verb.TStrich1 = 9.99999999 Then
                rKorrStaende(9).NonAkt = True
                rKorrStaende(10).NonAkt = True
                rKorrStaende(11).NonAkt = True
            End If
            'MittlereLattenlänge
            If (hr = 2 AndAlso Rueck.Verb.MittLatte1 = 9.99999999) _
            Or Hin.Verb.MittLatte1 = 9.99999999 Then
                rKorrStaende(6).NonAkt = True
                rKorrStaende(7).NonAkt = True
                rKorrStaende(8).NonAkt = True
            End If
            'DurchschnittsLänge beide oder letztere
            If ((hr = 2 AndAlso Rueck.Verb.DurchLatte = 9.99999999 _
                )) Or Hin.Verb.DurchLatte = 9.99999999 Then
                rKorrStaende(3).NonAkt = True
                rKorrStaende(4).NonAkt = True
                rKorrStaende(5).NonAkt = True
            End If

            ' Steps down until it reaches an active state, and stops at 0 at the latest. For
            ' example, with IdxKorrStandUr = 11 and TStrich1 matching, states 9, 10 and 11 are
            ' disabled and i ends at 8. If MittLatte1 also matches, 8 is disabled too and i ends
            ' at 5.
            i = IdxKorrStandUr
            Do While rKorrStaende(i).NonAkt = True
                i = i - 1
            Loop
        End If


        ' When IdxKorrStandUr <= 0, no checks run and i keeps its initial value 0.
        Dim KorrStand As clsNivKorrStand = CType(rKorrStaende(i), clsNivKorrStand)
        mIdxKorrStand = i
        Hin.BerechneDeltaHmitVerb(KorrStand.Kenn)

        If hr = 2 Then
            Rueck.BerechneDeltaHmitVerb(KorrStand.Kenn)
        End If

        If (hr = 2) Then
            ' Sum of the two results scaled by 10000, while Dh is their half difference. For
            ' example, Hin.dhV = 1.2345 and Rueck.dhV = -1.2340 give DiffDh = 5 and Dh = 1.23425.
            DiffDh = (Me.Hin.dhV + Me.Rueck.dhV) * 10000
            mDh = (Me.Hin.dhV - Me.Rueck.dhV) / 2
        Else
            ' Without Rueck, Dh is simply Hin's result and DiffDh keeps its previous value.
            mDh = (Me.Hin.dhV)
        End If


    End Sub

    Public Sub New()
        ' ErlDiffNo starts as True for every new instance, while all other fields keep their
        ' defaults.
        mErlDiffNo = True
    End Sub
End Class
