' Draws a one-pixel black rectangle outline into a Bitmap and restores the pixels beneath it.
' SaveRechteck copies the four edges into mHCol, mVCol, mH2Col and mV2Col, ZeichneRechteck paints
' them black, and RestoreRechteck writes the copies back. Save therefore has to run before
' Restore, with the same corners. Corners are 1-based, with y as the pixel column and x as the
' pixel row.
Imports System.Drawing

Public Class clsRectAuswahl


    Private mHCol() As System.Drawing.Color
    Private mVCol() As System.Drawing.Color
    Private mH2Col() As System.Drawing.Color
    Private mV2Col() As System.Drawing.Color

    Public Sub SaveRechteck(ByRef img As Bitmap, ByVal y As Integer, ByVal x As Integer, _
           ByVal y2 As Integer, ByVal x2 As Integer)
        Dim dx As Integer

        ' Swapping puts the smaller coordinate first, so corners may be given in any order;
        ' RestoreRechteck and ZeichneRechteck normalize the same way.
        If y2 < y Then
            Dim yy As Integer
            yy = y2
            y2 = y
            y = yy
        End If
        If x2 < x Then
            Dim xx As Integer
            xx = x2
            x2 = x
            x = xx
        End If

        ' Clamping brings y and x up to at least 1 and y2 and x2 down to the bitmap size, after
        ' which every pixel index is the 1-based value minus 1.
        If y < 1 Then y = 1
        If y2 > img.Width Then y2 = img.Width
        If x < 1 Then x = 1
        If x2 > img.Height Then x2 = img.Height

        ' Each array holds one entry per pixel on its edge, starting at index 0: y 3 to y2 5 fills
        ' mHCol(0) to mHCol(2) from columns 2 to 4.
        ReDim mHCol(y2 - y + 1)
        ReDim mVCol(x2 - x + 1)
        ReDim mH2Col(y2 - y + 1)
        ReDim mV2Col(x2 - x + 1)
        dx = 0
        For i As Integer = y - 1 To y2 - 1
            mHCol(dx) = img.GetPixel(i, x - 1)
            dx = dx + 1
        Next
        dx = 0
        For i As Integer = x - 1 To x2 - 1
            mVCol(dx) = img.GetPixel(y - 1, i)
            dx = dx + 1
        Next
        dx = 0
        For i As Integer = y - 1 To y2 - 1
            ' mH2Col is the row at x2 and mV2Col the column at y2, the far edges of the rectangle.
            mH2Col(dx) = img.GetPixel(i, x2 - 1)
            dx = dx + 1
        Next
        dx = 0
        For i As Integer = x - 1 To x2 - 1
            mV2Col(dx) = img.GetPixel(y2 - 1, i)
            dx = dx + 1
        Next

    End Sub
    Sub RestoreRechteck(ByRef img As Bitmap, ByVal y As Integer, ByVal x As Integer, _
       ByVal y2 As Integer, ByVal x2 As Integer)
        Dim dx As Integer

        If y2 < y Then
            Dim yy As Integer
            yy = y2
            y2 = y
            y = yy
        End If
        If x2 < x Then
            Dim xx As Integer
            xx = x2
            x2 = x
            x = xx
        End If

        If y < 1 Then y = 1
        If y2 > img.Width Then y2 = img.Width
        If x < 1 Then x = 1
        If x2 > img.Height Then x2 = img.Height

        ' Restores by offset from the low corner, so the corners must match those passed to
        ' SaveRechteck.
        For dx = 0 To y2 - y
            img.SetPixel(y - 1 + dx, x - 1, mHCol(dx))
        Next
        For dx = 0 To x2 - x
            img.SetPixel(y - 1, x - 1 + dx, mVCol(dx))
        Next
        For dx = 0 To y2 - y
            img.SetPixel(y - 1 + dx, x2 - 1, mH2Col(dx))
        Next
        For dx = 0 To x2 - x
            img.SetPixel(y2 - 1, x - 1 + dx, mV2Col(dx))
        Next

    End Sub
    Sub ZeichneRechteck(ByRef img As Bitmap, ByVal y As Integer, ByVal x As Integer, _
   ByVal y2 As Integer, ByVal x2 As Integer)
        Dim dx As Integer

        If y2 < y Then
            Dim yy As Integer
            yy = y2
            y2 = y
            y = yy
        End If
        If x2 < x Then
            Dim xx As Integer
            xx = x2
            x2 = x
            x = xx
        End If

        If y < 1 Then y = 1
        If y2 > img.Width Then y2 = img.Width
        If x < 1 Then x = 1
        If x2 > img.Height Then x2 = img.Height

        For dx = 0 To y2 - y
            img.SetPixel(y - 1 + dx, x - 1, System.Drawing.Color.Black)
        Next
        For dx = 0 To x2 - x
            img.SetPixel(y - 1, x - 1 + dx, System.Drawing.Color.Black)
        Next
        For dx = 0 To y2 - y
            img.SetPixel(y - 1 + dx, x2 - 1, System.Drawing.Color.Black)
        Next
        For dx = 0 To x2 - x
            img.SetPixel(y2 - 1, x - 1 + dx, System.Drawing.Color.Black)
        Next
    End Sub




End Class
