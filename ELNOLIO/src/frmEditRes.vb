''' <summary>
''' Test: prüft, ob sich ein Speicherblock der eingegebenen Größe reservieren lässt.
''' </summary>
Public Class frmEditRes
    Private Sub cmdReservieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReservieren.Click
        Dim MB As Long = CLng(Val(txtMB.Text))
        Try
            Dim Block(MB * 1024 * 1024 - 1) As Byte
            lblErgebnis.Text = MB & " MByte wurden reserviert"
        Catch ex As OutOfMemoryException
            lblErgebnis.Text = MB & " MByte konnten nicht reserviert werden"
        End Try
    End Sub
End Class
