Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

''' <summary>
''' Enemy vehicle, one per lane. Tip 0 none, 1 tank, 2 self-propelled gun, 3 rocket launcher. Vid 0
''' empty lane, 1 driving, 2 standing, 9 destroyed. t is the reload time, and the wreck's alpha.
''' </summary>
Public Class Vragi
    Public Tip As Integer = 0
    Public Vid As Integer = 0
    Public M As New Vector2
    Public v As Single = 0
    Public t As Single = 0
    Public Bon As Boolean = False

    Public Sub Draw(ByVal i As Integer)
        Select Case Vid
            Case 0
                ' About one new vehicle in 20 s a lane, so one every few seconds over the field.
                If Gran > 0 And Rnd.Next(0, 20000) < fps Then
                    Tip = Rnd.Next(1, 4)
                    Bon = Rnd.Next(0, 10) = 0
                    v = New Single() {0, 0.03, 0.02, 0.04}(Tip)
                    M = New Vector2(118 + i * 80, -40)
                    t = 0
                    Vid = 1
                End If
                Exit Sub
            Case 1
                M.Y += v * fps
                If M.Y >= 300 Then M.Y = 300 : v = 0 : Vid = 2
            Case 9
                If t = 255 Then
                    Select Case Tip
                        Case 1 : PodT += 1
                        Case 2 : PodS += 1
                        Case 3 : PodG += 1
                    End Select
                End If
                Risuem(t)
                t -= 0.12 * fps
                If t < 1 Then Vid = 0 : Tip = 0
                Exit Sub
        End Select

        If ResursGame.T.Vid = 1 Then
            t += fps
            If t > New Single() {0, 3000, 4000, 6000}(Tip) Then
                t = 0
                If Tip = 3 Then
                    For Each r As Roket In Rok
                        If r.MprY < 1 Then
                            r.M = New Vector2(M.X, M.Y + 20)
                            r.MprY = ResursGame.T.Mesto.Y
                            ' The rocket falls 0.7 a millisecond, so it reaches the tank's line in
                            ' (MprY - M.Y) / 0.7 ms.
                            r.vX = (ResursGame.T.Mesto.X - r.M.X) * 0.7 / (r.MprY - r.M.Y)
                            Exit For
                        End If
                    Next
                Else
                    For Each s As SnarydVr In SnVr
                        If s.MprY < 1 Then
                            s.M = New Vector2(M.X - 2, M.Y + 30)
                            s.MprY = ResursGame.T.Mesto.Y
                            OgV(i).Formiruem(M.X - 15, M.Y + 25)
                            ShotvS.Play()
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        Risuem(255)
    End Sub

    Private Sub Risuem(ByVal alfa As Integer)
        Dim c As Color = If(Bon, Color.Gold, Color.White)
        spriteBatch.Draw(poleT, M, New Rectangle(New Integer() {0, 680, 740, 680}(Tip), New Integer() {0, 498, 498, 580}(Tip), 56, 70),
                         Color.FromNonPremultiplied(c.R, c.G, c.B, alfa), 0, New Vector2(28, 35), 1, SpriteEffects.None, 0)
    End Sub
End Class
