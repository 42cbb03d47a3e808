''' <summary>
''' Maps two groups of this control's option and check boxes to integers and back. ArtInt encodes
''' which of three radio options is checked as 1, 2 or 3. Workmodus packs two checkboxes into a bit
''' field, with 2 for chkAktLINIV and 1 for chkUebernahme. Each radio change handler passes the code
''' matching its option to SetViewModus.
''' </summary>
Public Class CtrlAblaufsteuerung

    Public Property ArtInt()

        Get

            ' Koeff is tested before Multi, and when neither is checked the getter returns 2
            ' without looking at the Natural option.
            If optArtIntKoeff.Checked = True Then

                Return 3

            ElseIf optArtIntMulti.Checked = True Then

                Return 1

            Else

                Return 2

            End If

        End Get

        Set(ByVal value)

            ' Any value other than 3 or 2, such as 0 or 7, selects Multi, so the getter then reads
            ' back 1.
            Select Case value

                Case 3

                    optArtIntKoeff.Checked = True

                Case 2

                    optArtIntNatural.Checked = True

                Case Else

                    optArtIntMulti.Checked = True

            End Select

        End Set

    End Property

    Public Property Workmodus()

        Get

            Dim Modus As Integer


            If chkAktLINIV.Checked = True Then

                Modus = Modus Or 2

            Else

                ' Setting and then toggling bit 2 clears it, e.g. 3 Or 2 = 3, then 3 Xor 2 = 1.
                Modus = Modus Or 2
                Modus = Modus Xor 2

            End If

            If chkUebernahme.Checked = True Then

                Modus = Modus Or 1

            Else

                Modus = Modus Or 1
                Modus = Modus Xor 1

            End If

            Return Modus

        End Get

        Set(ByVal value)

            ' A nonzero bitwise And counts as True, so value 3 checks both boxes and value 2
            ' checks only chkAktLINIV.
            If value And 2 Then chkAktLINIV.Checked = True _
            Else chkAktLINIV.Checked = False

            If value And 1 Then chkUebernahme.Checked = True _
            Else chkUebernahme.Checked = False

        End Set

    End Property

    Private Sub OptArtIntMulti_CheckedChanged(sender As Object, e As EventArgs) Handles optArtIntMulti.CheckedChanged

        SetViewModus(1)

    End Sub

    Private Sub OptArtIntKoeff_CheckedChanged(sender As Object, e As EventArgs) Handles optArtIntKoeff.CheckedChanged

        SetViewModus(3)

    End Sub

    Private Sub OptArtIntNatural_CheckedChanged(sender As Object, e As EventArgs) Handles optArtIntNatural.CheckedChanged

        SetViewModus(2)

    End Sub

    Private Sub SetViewModus(ByVal ArtInt As Integer)



    End Sub

End Class
