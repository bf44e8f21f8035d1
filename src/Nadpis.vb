' Shows one floating label cut from ResursGame.poleT. newNadpis picks the source rectangle and
' centre by type and sets full opacity, and each Draw fades the label and lifts it until alpha
' falls below 1.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Public Class Nadpis
    Public M, C As New Vector2
    Public R As Rectangle
    Public Alfa As Single
    Public Al As Byte

    Public Sub Draw()
        If Alfa < 1 Then Alfa = 0 : Exit Sub
        ' Alfa starts at 255 and only falls, so the Byte conversion stays in range. At fps 1 it
        ' drops 0.12 per call, about 2100 calls from 255 to below 1.
        Al = Alfa
        spriteBatch.Draw(ResursGame.poleT, M, R, Color.FromNonPremultiplied(255, 255, 255, Al), LogicGame.Radian(0), C, New Vector2(1), SpriteEffects.None, 0)
        Alfa -= 0.12 * fps
        M.Y -= 0.018 * fps
    End Sub

    Sub newNadpis(ByVal xM As Single, ByVal yM As Single, ByVal tT As Integer)
        M.X = xM : M.Y = yM : Alfa = 255
        ' Each origin C is about half the rectangle, which centres the label on M. A type outside
        ' 1 to 5 keeps the previous rectangle.
        Select Case tT
            Case 1
                R.X = 389 : R.Y = 629 : R.Width = 61 : R.Height = 32
                C.X = 30 : C.Y = 16
            Case 2
                R.X = 469 : R.Y = 629 : R.Width = 47 : R.Height = 35
                C.X = 23 : C.Y = 17
            Case 3
                R.X = 549 : R.Y = 629 : R.Width = 48 : R.Height = 33
                C.X = 24 : C.Y = 16
            Case 4
                R.X = 629 : R.Y = 629 : R.Width = 42 : R.Height = 32
                C.X = 21 : C.Y = 16
            Case 5
                R.X = 640 : R.Y = 680 : R.Width = 21 : R.Height = 25
                C.X = 10 : C.Y = 12
        End Select
    End Sub
End Class
