' Models one falling rocket together with its smoke trail. Each frame, Draw first updates the
' trail in B and then moves the rocket by its fps-scaled speed. When the rocket passes the height
' MprY it can hit the tank T, it spawns a blast through LogicGame and it goes inactive. An MprY
' below 1 means the rocket is inactive, so a caller launches it by setting M, vX and MprY.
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
    ''' Each of the 51 rows is one smoke particle. Column 0 is its state (0 free, 1 fading in, 2
    ''' fading out), columns 1 and 2 its position, 3 its alpha, 4 and 5 its velocity and 6 its grey
    ''' shade.
    ''' </summary>
    Public B As Single(,)
    Sub New()
        M = New Vector2
        MprY = 0
        ReDim B(50, 6)
    End Sub
    Sub Draw()
        ' Dimit runs before the active check, so existing smoke keeps fading after the rocket
        ' stops. New particles only spawn while MprY is above 0.
        Dimit()
        If MprY < 1 Then Exit Sub
        spriteBatch.Draw(poleT, M, New Rectangle(440, 720, 9, 20), Color.FromNonPremultiplied(255, 255, 255, 99))
        M.Y += v * fps
        M.X += vX * fps
        If M.Y > MprY Then
            ' Only the horizontal distance is tested. For example, a tank at X 100 and a rocket at
            ' X 125 counts as a hit.
            If Math.Abs(T.Mesto.X - M.X) < 30 Then
                ' If Bonus is positive it absorbs the hit and loses 4, and armour is not reduced.
                If Bonus > 0 Then
                    LogicGame.NadpisrNew(M.X, M.Y, 5)
                    Bonus -= 4
                Else
                    T.Bron -= 1
                End If
            End If
            LogicGame.BahNew(M.X, M.Y)
            MprY = 0
        End If
        ' A rocket that leaves the screen below 480 is switched off without making a blast.
        If M.Y > 480 Then MprY = 0
    End Sub
    Private Sub Dimit()
        Dim Cvet As Byte = 255
        Dim Vd As Byte = 0
        For i = 0 To 50
            If B(i, 0) > 0 Then
                If B(i, 3) > 0 Then
                    Vd = B(i, 3)
                Else
                    Vd = 0
                End If
                Cvet = B(i, 6)
                spriteBatch.Draw(poleT, New Vector2(B(i, 1), B(i, 2)), New Rectangle(150, 500, 8, 8), Color.FromNonPremultiplied(Cvet, Cvet, Cvet, Vd))
                B(i, 1) += B(i, 4) * fps
                B(i, 2) += B(i, 5) * fps
                B(i, 4) += 0.000001F * fps
                ' Alpha rises by a random amount until it is capped at 81. After that it falls at
                ' about half that rate until it drops below 0, which frees the slot.
                If B(i, 0) = 1 Then
                    B(i, 3) += Rnd.NextDouble() * fps
                    If B(i, 3) >= 81 Then
                        B(i, 3) = 81
                        B(i, 0) = 2
                    End If
                Else
                    B(i, 3) -= (Rnd.NextDouble() / 2) * fps
                    If B(i, 3) < 0 Then B(i, 3) = 0 : B(i, 0) = 0
                End If

            Else
                ' Rnd.Next(0, 81) returns 0 to 80, so each free slot starts a particle with a
                ' chance of 8 in 81 per frame. The X speed is always made negative, and the Y
                ' speed gets a random sign.
                If Rnd.Next(0, 81) < 8 And MprY > 0 Then
                    B(i, 0) = 1
                    B(i, 1) = M.X
                    B(i, 2) = M.Y
                    B(i, 6) = Rnd.Next(81, 255)
                    B(i, 3) = Rnd.Next(21, 50)
                    B(i, 4) = Rnd.NextDouble() / 21
                    B(i, 5) = Rnd.NextDouble() / 54
                    If Rnd.Next(2) = 0 Then B(i, 5) *= -1
                    B(i, 4) *= -1
                End If
            End If
        Next
    End Sub
End Class
