Imports System.IO
Imports System.Reflection

''' <summary>
''' Für Aufrufe, bei denen das Programm modale Dialoge zeigt: jeder Dialog, der sich währenddessen
''' öffnet, wird mit seinem Text (bei einer Meldung dem Meldungstext) festgehalten, auf Wunsch
''' geprüft und mit Antwort geschlossen, wenn Pruefe ihn nicht selbst beantwortet hat.
''' </summary>
Friend Module Testhilfen
    Public Function MitDialogen(ByVal Aktion As Action, Optional ByVal Antwort As DialogResult = DialogResult.OK, Optional ByVal Pruefe As Action(Of Form) = Nothing) As List(Of String)
        Dim Texte As New List(Of String)
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 For Each Frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     ' Fortschrittsfenster schließen sich selbst, wenn ihre Rechnung fertig ist
                                     If Frm.Modal AndAlso Frm.Visible AndAlso Not TypeOf Frm Is IsoLib.frmControlInterpol AndAlso Not TypeOf Frm Is IsoLib.frmControlMQIni AndAlso Not TypeOf Frm Is PelroRix.frmControlWebMaps Then
                                         Dim Feld As FieldInfo = Frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         Texte.Add(If(Feld Is Nothing, Frm.Text, CStr(Feld.GetValue(Frm))))
                                         If Pruefe IsNot Nothing Then Pruefe(Frm)
                                         If Frm.DialogResult = DialogResult.None Then Frm.DialogResult = Antwort
                                     End If
                                 Next
                             End Sub
        Uhr.Start()
        Try
            Aktion()
        Finally
            Uhr.Dispose()
        End Try
        Return Texte
    End Function

    ''' <summary>Pfad einer Testdatei unter data/ neben der Testassembly.</summary>
    Public Function Daten(ByVal Name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", Name)
    End Function

    ''' <summary>Das Steuerelement Name irgendwo in Frm.</summary>
    Public Function Feld(ByVal Frm As Control, ByVal Name As String) As Control
        Return Frm.Controls.Find(Name, True)(0)
    End Function
End Module
