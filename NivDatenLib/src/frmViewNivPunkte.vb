' Declares the form class frmViewNivPunkte with no members or handlers of its own.
Imports PelroRix

Public Class frmViewNivPunkte

End Class
