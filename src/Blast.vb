' Runs a burst of 82 fading sprite particles. Formiruem seeds every slot around a point and sets
' vD to 1. Draw is called each frame inside an open spriteBatch; it moves, fades and draws each
' live row of nom, and column 5 of that row chooses one of two sprites and fade rates. Once no
' alpha is left above 0, Draw sets vD back to 0 and returns at once until the next Formiruem.
Imports Microsoft.Xna.Framework

Public Class Blast
    Const nomVzrsS As Integer = 81
    ''' <summary>
    ''' Columns are x, y, alpha, x speed, y speed and kind (0 or 1). A row counts as live while its
    ''' alpha is above 0.
    ''' </summary>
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
                    ' Rnd.Next(0, 54) gives 0 to 53, so kind 0 loses up to 2.12 alpha per unit of
                    ' fps, against 0.53 for kind 1.
                    nom(i, 2) -= Rnd.Next(0, 54) * 0.04 * fps
                    M.X = nom(i, 0) : M.Y = nom(i, 1)
                    If nom(i, 2) > 0 And nom(i, 2) < 255 Then spriteBatch.Draw(ResursGame.poleT, M, New Rectangle(150, 600, 7, 7), Color.FromNonPremultiplied(255, 255, 255, nom(i, 2)))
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
        ' Any row still live keeps the burst running for the next frame.
        If pusto Then vD = 0
    End Sub

    Public Sub Formiruem(ByVal x As Single, ByVal y As Single)
        ResursGame.Vzriv = True
        For i As Integer = 0 To nomVzrsS
            ' Each slot is a coin toss between the two kinds. Kind 0 starts 4 to 21 px from the
            ' point at up to 26 × 0.0036 = 0.0936 per axis in a random direction. Kind 1 starts 0
            ' to 26 px away and always drifts up-left at 0.012 to 0.026.
            If ResursGame.Rnd.Next(0, 2) = 0 Then
                nom(i, 0) = x + Rnd.Next(4, 22)
                nom(i, 1) = y + Rnd.Next(4, 22)
                nom(i, 2) = 250
                nom(i, 3) = Rnd.Next(0, 27) * 0.0036F
                nom(i, 4) = Rnd.Next(0, 27) * 0.0036F
                nom(i, 5) = 0
                If Rnd.Next(0, 2) < 1 Then nom(i, 3) *= -1
                If Rnd.Next(0, 2) < 1 Then nom(i, 4) *= -1
                M.X = nom(i, 0) : M.Y = nom(i, 1)
            Else
                nom(i, 0) = x + Rnd.Next(0, 27)
                nom(i, 1) = y + Rnd.Next(0, 27)
                nom(i, 2) = 210
                nom(i, 3) = Rnd.Next(12, 27) * 0.001F
                nom(i, 4) = Rnd.Next(12, 27) * 0.001F
                nom(i, 5) = 1
                nom(i, 3) *= -1
                nom(i, 4) *= -1
                M.X = nom(i, 0) : M.Y = nom(i, 1)
            End If
        Next
        vD = 1
    End Sub
End Class
