' Moves one shot down 0.8 px per unit of fps while MprY is at least 1, and spawns an effect once
' the shot passes MprY.
Imports Microsoft.Xna.Framework

Public Class SnarydVr
    Public M As New Vector2
    Public MprY As Single = 0
    Const Gravit As Single = 4 * 0.2
    Public Sub Draw()
        If MprY < 1 Then Exit Sub
        spriteBatch.Draw(ResursGame.poleT, M, New Rectangle(450, 550, 4, 6), Color.FromNonPremultiplied(255, 255, 255, 99))
        M.Y += Gravit * fps
        If M.Y > MprY Then
            LogicGame.BahNew(M.X, M.Y)
            MprY = 0
            If Math.Abs(T.Mesto.X - M.X) < 30 Then
                ' The label and Bonus -= 4 both sit in the Then part, so a Bonus of 48 absorbs 12
                ' landings before T.Bron drops.
                If Bonus > 0 Then LogicGame.NadpisrNew(M.X, M.Y, 5) : Bonus -= 4 Else T.Bron -= 1
            End If
        End If
        If M.Y > 480 Then MprY = 0
    End Sub

End Class
