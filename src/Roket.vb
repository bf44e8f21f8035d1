Option Explicit On
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.Media

Public Class Roket
    Public M As Vector2
    Public MprY As Single
    Private Const v As Single = 0.7F
    Public vX As Single
    ''' <summary>
    ''' Smoke puffs, 51 rows. The columns are state (0 free, 1 growing, 2 fading), x, y, alpha, x
    ''' speed, y speed and grey level.
    ''' </summary>
    Public B As Single(,)
    Sub New()
        M = New Vector2
        MprY = 0.0F
        ReDim B(50, 6)
    End Sub
    Sub Draw()
        ' The trail runs even when the rocket is inactive, so puffs left after impact still finish
        ' fading.
        Call Dimit()
        ' An MprY below 1 marks the rocket inactive; otherwise MprY is the Y where it lands.
        If MprY < 1.0F Then Exit Sub
        ResursGame.spriteBatch.Draw(ResursGame.poleT, M, New Rectangle(440, 720, 9, 20), Color.FromNonPremultiplied(255, 255, 255, 99))
        M.Y += v * ResursGame.fps
        M.X += vX * ResursGame.fps
        If M.Y > MprY Then
            ' A hit counts only within 30 px of the tank horizontally. A bonus shield absorbs it
            ' for 4 points instead of costing armour.
            If Math.Abs(ResursGame.T.Mesto.X - M.X) < 30.0F Then
                If ResursGame.Bonus > 0.0F Then
                    LogicGame.NadpisrNew(M.X, M.Y, 5)
                    ResursGame.Bonus -= 4.0F
                Else
                    ResursGame.T.Bron -= 1
                End If
            End If
            LogicGame.BahNew(M.X, M.Y)
            MprY = 0.0F
        End If
        ' Passing the 480 px screen bottom also deactivates it.
        If M.Y > 480.0F Then MprY = 0.0F
    End Sub
    Private Sub Dimit()
        Dim BA, Cir As Byte
        Cir = 255 : BA = 0
        For i = 0 To 50
            If B(i, 0) > 0.0F Then
                If B(i, 3) > 0.0F Then
                    BA = B(i, 3)
                Else
                    BA = 0
                End If
                Cir = B(i, 6)
                ResursGame.spriteBatch.Draw(ResursGame.poleT, New Vector2(B(i, 1), B(i, 2)), New Rectangle(150, 500, 8, 8), Color.FromNonPremultiplied(Cir, Cir, Cir, BA))
                B(i, 1) += B(i, 4) * ResursGame.fps
                B(i, 2) += B(i, 5) * ResursGame.fps
                B(i, 4) += 0.000001F * ResursGame.fps
                ' A growing puff gains alpha up to a cap of 81 and then fades. At zero alpha its
                ' slot is freed.
                If B(i, 0) = 1.0F Then '>>>
                    B(i, 3) += System.Convert.ToSingle(ResursGame.Rnd.NextDouble() * ResursGame.fps)
                    If B(i, 3) >= 81.0F Then
                        B(i, 3) = 81.0F
                        B(i, 0) = 2.0F
                    End If
                Else '<<<
                    B(i, 3) -= System.Convert.ToSingle(ResursGame.Rnd.NextDouble() / 2) * ResursGame.fps
                    If B(i, 3) < 0.0F Then B(i, 3) = 0.0F : B(i, 0) = 0.0F
                End If

            Else
                ' Free slots spawn puffs only while the rocket is active, with an 8 in 81 chance
                ' each frame.
                If ResursGame.Rnd.Next(0, 81) < 8 And MprY > 0.0F Then
                    B(i, 0) = 1.0F
                    B(i, 1) = M.X
                    B(i, 2) = M.Y
                    B(i, 6) = ResursGame.Rnd.Next(81, 255)
                    B(i, 3) = ResursGame.Rnd.Next(21, 50)
                    B(i, 4) = ResursGame.Rnd.NextDouble() / 21
                    B(i, 5) = ResursGame.Rnd.NextDouble() / 54
                    If ResursGame.Rnd.Next(2) = 0 Then B(i, 5) *= -1.0F
                    B(i, 4) *= -1.0F
                End If
            End If
        Next
    End Sub
End Class
