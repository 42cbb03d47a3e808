' Draws a black crosshair that spans the full width and height of a Bitmap, and puts back the
' pixels it covered. SaveKreuz has to run first with the same position: it copies the row and the
' column under the crosshair into mHCol and mVCol. ZeichneKreuz paints that row and column black,
' and RestoreKreuz writes the saved colors back. The y argument selects a pixel column and x a
' pixel row, both 1-based and clamped into the bitmap.
Imports System.Drawing

Public Class clsFadenkreuz
    Private mHCol() As System.Drawing.Color
    Private mVCol() As System.Drawing.Color

    Sub RestoreKreuz(ByVal img As Bitmap, ByVal y As Integer, ByVal x As Integer, _
  ByVal Width As Integer, ByVal Height As Integer)
        Dim dx As Integer

        If y < 1 Then y = 1
        If y > img.Width Then y = img.Width
        If x < 1 Then x = 1
        If x > img.Height Then x = img.Height

        For dx = 0 To img.Width - 1
            img.SetPixel(dx, x - 1, mHCol(dx))
        Next
        For dx = 0 To img.Height - 1
            img.SetPixel(y - 1, dx, mVCol(dx))
        Next

    End Sub
    Sub ZeichneKreuz(ByVal img As Bitmap, ByVal y As Integer, ByVal x As Integer, _
    ByVal Width As Integer, ByVal Height As Integer)
        ' Zeichnet einen Cursor als Linienkreuz in der Bitmap
        Dim dx As Integer

        If y < 1 Then y = 1
        If y > img.Width Then y = img.Width
        If x < 1 Then x = 1
        If x > img.Height Then x = img.Height
        For dx = 0 To img.Width - 1
            img.SetPixel(dx, x - 1, System.Drawing.Color.Black)
        Next
        For dx = 0 To img.Height - 1
            img.SetPixel(y - 1, dx, System.Drawing.Color.Black)
        Next

    End Sub

    Sub SaveKreuz(ByVal img As Bitmap, ByVal y As Integer, ByVal x As Integer, _
            ByVal Width As Integer, ByVal Height As Integer)
        Dim dx As Integer

        ReDim mHCol(img.Width)
        ReDim mVCol(img.Height)

        ' Clamping keeps the 1-based position inside the bitmap: y=0 becomes column 0, and
        ' y=Width+5 becomes column Width-1.
        If y < 1 Then y = 1
        If y > img.Width Then y = img.Width
        If x < 1 Then x = 1
        If x > img.Height Then x = img.Height
        For dx = 0 To img.Width - 1
            mHCol(dx) = img.GetPixel(dx, (x - 1))
        Next
        For dx = 0 To img.Height - 1
            mVCol(dx) = img.GetPixel(y - 1, dx)
        Next

    End Sub
End Class
