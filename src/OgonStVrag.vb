' Uses the same particle scheme as OgonSt, with 28 slots. Kind 0 is picked about one time in seven
' and is thrown downward instead of up. Formiruem reseeds every slot around a point and sets vD.
' Draw moves, fades and draws live rows, and clears vD once no alpha is above 0. Kind 1 rows drift
' up-left and fade at up to 0.53 alpha per unit of fps.
Imports Microsoft.Xna.Framework

Public Class OgonStVrag
    Const nomVzrsS As Integer = 27
    Private nom(nomVzrsS, 5) As Single
    Public vD As Integer = 0
    Public M As New Vector2 'X 119 = 0, 199 = 1, 279 = 2, 359 = 3, 439 = 4, 519 = 5, 599 = 6, 679 = 7, 759 = 8
    Public Sub Draw()
        If vD = 0 Then Exit Sub

        ResursGame.Vzriv = True
        Dim pusto As Boolean = True
        For i As Integer = 0 To nomVzrsS
            If nom(i, 2) > 0 Then
                If nom(i, 5) = 0 Then
                    nom(i, 0) += nom(i, 3) * fps
                    nom(i, 1) += nom(i, 4) * fps
                    ' Rnd.Next(21, 30) gives 21 to 29, so kind 0 loses 0.84 to 1.16 alpha per unit
                    ' of fps.
                    nom(i, 2) -= Rnd.Next(21, 30) * 0.04 * fps
                    M.X = nom(i, 0) : M.Y = nom(i, 1)
                    If nom(i, 2) > 0 And nom(i, 2) < 255 Then spriteBatch.Draw(ResursGame.poleT, M, New Rectangle(100, 600, 7, 7), Color.FromNonPremultiplied(255, 255, 255, nom(i, 2)))
                Else
                    nom(i, 0) += nom(i, 3) * fps
                    nom(i, 1) += nom(i, 4) * fps
                    nom(i, 2) -= Rnd.Next(0, 54) * 0.01 * fps
                    M.X = nom(i, 0) : M.Y = nom(i, 1)
                    If nom(i, 2) > 0 And nom(i, 2) < 255 Then spriteBatch.Draw(ResursGame.poleT, M, New Rectangle(150, 550, 12, 12), Color.FromNonPremultiplied(255, 255, 255, nom(i, 2)))
                End If
                pusto = False
            End If
        Next
        If pusto Then vD = 0
    End Sub

    Public Sub Formiruem(ByVal x As Single, ByVal y As Single)
        ResursGame.Vzriv = True
        For i As Integer = 0 To nomVzrsS


            If ResursGame.Rnd.Next(0, 7) = 0 Then
                nom(i, 0) = x + Rnd.Next(13, 17)
                nom(i, 1) = y + Rnd.Next(1, 21)
                nom(i, 2) = Rnd.Next(180, 210)
                nom(i, 3) = Rnd.Next(0, 9) * 0.0036F
                ' The y speed stays positive at 45 to 62 × 0.0036 = 0.162 to 0.2232, so these
                ' sparks fall. Only x gets a random sign.
                nom(i, 4) = Rnd.Next(45, 63) * 0.0036F
                nom(i, 5) = 0
                If Rnd.Next(0, 2) < 1 Then nom(i, 3) *= -1
                M.X = nom(i, 0) : M.Y = nom(i, 1)
            Else
                ' With nomVzrsS at 27, these offsets are 0 to 26 px and the x speed below is 0.012
                ' to 0.026. Changing the slot count changes both.
                nom(i, 0) = x + Rnd.Next(0, nomVzrsS)
                nom(i, 1) = y + Rnd.Next(0, nomVzrsS)
                nom(i, 2) = Rnd.Next(127, 180)
                nom(i, 3) = Rnd.Next(12, nomVzrsS) * 0.001F
                nom(i, 4) = Rnd.Next(21, 36) * 0.001F
                nom(i, 5) = 1
                nom(i, 3) *= -1
                nom(i, 4) *= -1
                M.X = nom(i, 0) : M.Y = nom(i, 1)
            End If
        Next
        vD = 1
    End Sub
End Class
