''' <summary>
''' Kennungen der Programmoptionen, mit den Werten, die ClsOptPrg in der INI-Datei führt.
''' </summary>
Public Enum enumERR
    CRITICAL = -1
End Enum
Public Enum enumInterpolationsArt
    BIBERARIAN_1984 = 1
End Enum
Public Enum enumGenauigkeitsArt
    GM = 8
End Enum
Public Enum enumOrdnung
    BF = 7
End Enum
Public Enum enumHeightSystem
    NORMALHOEHE = 130
End Enum
Public Enum enumNHN_Bezug
    NN_1992 = 170
End Enum
