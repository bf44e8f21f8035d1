' Moves one upward shot and resolves what it hits. While MprY is below 1, Draw does nothing.
' Otherwise it draws the shot and raises it by Gravit per unit of fps. Once the shot passes above
' MprY, Draw calls Popal, spawns an effect through LogicGame.BahNew and clears MprY. Popal maps x
' to one of nine vTehnika entries and, depending on Tip, either kills the entry or pushes it back.
Imports Microsoft.Xna.Framework

Public Class Snaryd
    Public M As New Vector2
    Public MprY As Single = 0
    Const Gravit As Single = 5 * 0.18
    Public Sub Draw()
        If MprY < 1 Then Exit Sub
        spriteBatch.Draw(ResursGame.poleT, M, New Rectangle(450, 550, 4, 6), Color.FromNonPremultiplied(255, 255, 255, 90))
        M.Y -= Gravit * fps
        ' All three statements after Then belong to the If, so a shot resolves once and then goes
        ' idle.
        If M.Y < MprY Then Popal() : LogicGame.BahNew(M.X, M.Y) : MprY = 0
        ' A shot that leaves the top without reaching MprY is dropped with no hit check.
        If M.Y < 0 Then MprY = 0
    End Sub

    Private Sub Popal()
        ' Columns are 80 px wide from x 80. For example, x 205 gives 205 \ 80 = 2, which is column
        ' 1, and that column's centre is 118 + 1 × 80 = 198.
        Dim gdePlo As Integer = M.X \ 80 - 1
        If gdePlo < 0 Then Exit Sub
        If gdePlo > 8 Then Exit Sub
        Select Case vTehnika(gdePlo).Tip
            Case 1
                ' A kill sets Vid to 9, so an entry already killed is ignored.
                If vTehnika(gdePlo).Vid < 9 Then
                    If Math.Abs(M.X + 5 - (118 + gdePlo * 80)) < 22 Then
                        If Math.Abs(M.Y - vTehnika(gdePlo).M.Y) < 35 Then
                            ' A shot within 8 px of the point 25 px above the entry always kills.
                            ' Anywhere else in the window, a kill needs Rnd.Next(7) to return 0,
                            ' one chance in 7.
                            If Math.Abs(M.Y + 25 - vTehnika(gdePlo).M.Y) < 8 Then
                                Gran -= 3
                                vTehnika(gdePlo).Vid = 9
                                ' Every statement after Then is conditional, so only an entry with
                                ' Bon set changes Bonus and T.Bron and plays UpS.
                                If vTehnika(gdePlo).Bon Then Bonus = 48 : T.Bron = 7 : UpS.Play()
                                vTehnika(gdePlo).t = 255
                                LogicGame.NadpisrNew(M.X, M.Y, 2)
                            Else
                                If Rnd.Next(7) = 0 Then
                                    Gran -= 3
                                    vTehnika(gdePlo).Vid = 9
                                    If vTehnika(gdePlo).Bon Then Bonus = 48 : T.Bron = 7 : UpS.Play()
                                    vTehnika(gdePlo).t = 255
                                    LogicGame.NadpisrNew(M.X, M.Y, 2)
                                Else
                                    ' A hit that does not kill moves the entry up 2 px and cuts v
                                    ' by Gravit (×0.9) when v is positive. Otherwise it moves the
                                    ' entry up 1 px.
                                    If vTehnika(gdePlo).v > 0 Then
                                        vTehnika(gdePlo).M.Y -= 2
                                        vTehnika(gdePlo).v *= Gravit
                                        vTehnika(gdePlo).t = -1
                                        LogicGame.NadpisrNew(M.X, M.Y, 1)
                                    Else
                                        vTehnika(gdePlo).M.Y -= 1
                                        vTehnika(gdePlo).t = -1
                                        LogicGame.NadpisrNew(M.X, M.Y, 1)
                                    End If
                                End If
                            End If
                            ' This floor stops a slowed entry from crawling: a v of 0.019 × 0.9 =
                            ' 0.0171 is raised back to 0.018. A v of zero or below is left alone.
                            If vTehnika(gdePlo).v > 0 And vTehnika(gdePlo).v < 0.018 Then vTehnika(gdePlo).v = 0.018
                        End If
                    End If
                End If
            ' Tip 2 follows the same steps with an 18 px sure-kill offset, a one-in-4 chance, Gran
            ' lowered by 2 and a floor of 0.012.
            Case 2
                If vTehnika(gdePlo).Vid < 9 Then
                    If Math.Abs(M.X + 3 - (118 + gdePlo * 80)) < 23 Then
                        If Math.Abs(M.Y - vTehnika(gdePlo).M.Y - 2) < 33 Then
                            If Math.Abs(M.Y + 18 - vTehnika(gdePlo).M.Y) < 8 Then
                                Gran -= 2
                                vTehnika(gdePlo).Vid = 9
                                If vTehnika(gdePlo).Bon Then Bonus = 48 : T.Bron = 7 : UpS.Play()
                                vTehnika(gdePlo).t = 255
                                LogicGame.NadpisrNew(M.X, M.Y, 3)
                            Else
                                If Rnd.Next(4) = 0 Then
                                    Gran -= 2
                                    vTehnika(gdePlo).Vid = 9
                                    If vTehnika(gdePlo).Bon Then Bonus = 48 : T.Bron = 7 : UpS.Play()
                                    vTehnika(gdePlo).t = 255
                                    LogicGame.NadpisrNew(M.X, M.Y, 3)
                                Else
                                    If vTehnika(gdePlo).v > 0 Then
                                        vTehnika(gdePlo).M.Y -= 2
                                        vTehnika(gdePlo).v *= Gravit
                                        vTehnika(gdePlo).t = -1
                                        LogicGame.NadpisrNew(M.X, M.Y, 1)
                                    Else
                                        vTehnika(gdePlo).M.Y -= 1
                                        vTehnika(gdePlo).t = -1
                                        LogicGame.NadpisrNew(M.X, M.Y, 1)
                                    End If
                                End If
                            End If
                            If vTehnika(gdePlo).v > 0 And vTehnika(gdePlo).v < 0.012 Then vTehnika(gdePlo).v = 0.012
                        End If
                    End If
                End If
            ' Tip 3 has no partial hit: any shot inside the window kills.
            Case 3
                If vTehnika(gdePlo).Vid < 9 Then
                    If Math.Abs(M.X + 3 - (118 + gdePlo * 80)) < 23 Then
                        If Math.Abs(M.Y - (vTehnika(gdePlo).M.Y + 7)) < 43 Then
                            Gran -= 1
                            vTehnika(gdePlo).Vid = 9
                            If vTehnika(gdePlo).Bon Then Bonus = 48 : T.Bron = 7 : UpS.Play()
                            vTehnika(gdePlo).t = 255
                            LogicGame.NadpisrNew(M.X, M.Y, 4)
                        End If
                    End If
                End If
        End Select
    End Sub
End Class
