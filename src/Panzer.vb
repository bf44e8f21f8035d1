' Animates and draws a side-view tank that follows the mouse horizontally, together with its
' fading track marks, smoke puffs and a crosshair that trails the mouse vertically. DrawTank is
' the per-frame entry point. It runs a four-stage cycle held in Vid: a mouse-driven carousel, a
' second vehicle arriving, both leaving to the left, and a new tank driving back in. Every stage
' calls DrawSled and Dimit. DrawPr is called separately and reads Mesto.X and V, so it shows
' whatever DrawTank last left there. All motion and fading is multiplied by fps, and every sprite
' is a source rectangle of poleT.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Tank.LogicGame
Imports Tank.ResursGame




Public Class Panzer
    ''' <summary>
    ''' The code cycles 1 → 2 → 3 → 4 → 1. Stage 4 is the replacement tank driving in from the left
    ''' edge.
    ''' </summary>
    Public Vid As Integer = 1 'Номера возможных подключаемых кадров 1-Карусель 2-Подьехавший к станции танк 3-В пути 

    ''' <summary>
    ''' In DrawTank this ends as 2 after a step to the right, 1 after a step to the left, and 0
    ''' after a stop. A move opposite to the stored value first forces a stop.
    ''' </summary>
    Public Dalshe As Integer = 0 'Едим вперёд или назад? 1-вперёд, 2-назад
    ''' <summary>
    ''' DrawPr uses the same scheme on Y: 2 after moving down, 1 after moving up, 0 when stopped.
    ''' </summary>
    Public DalshePr As Integer = 0 'Едим от курсора или к курсору? 1-от, 2-к
    ''' <summary>
    ''' Only X changes in this class. Y is fixed by other code and positions every tank-relative
    ''' sprite.
    ''' </summary>
    Public Mesto As Vector2 = New Vector2
    Public MestoPr As Vector2 = New Vector2
    ''' <summary>
    ''' Current horizontal speed, in pixels per unit of fps. It also raises the smoke spawn chance
    ''' and starts each puff faster.
    ''' </summary>
    Public V As Single = 0
    Public Vpr As Single = 0
    ''' <summary>
    ''' Crosshair alpha, recomputed in every DrawPr call.
    ''' </summary>
    Private tPr As Byte = 0
    ''' <summary>
    ''' Gun tilt used while the tank is inside the dead zone, capped at 90.
    ''' </summary>
    Private aBash As Single = 0

    'Gусеничные следы
    Private Vidimost As Byte 'Вспомогательная видимость

    ''' <summary>
    ''' Ring of 51 track marks. Column 0 is X, column 1 is alpha; a value of 0 marks a free slot.
    ''' </summary>
    Private Sled(50, 1) As Single
    Private tSled As Single = 0
    'Координаты: 0-Х 1-Видимость

    Private Sub DrawSled()
        ' Marks fade by 0.12*fps per call only while V > 0, so they freeze when the tank stops.
        ' Any mark whose alpha has dropped to 12 or below is reset to 0, which frees its slot.
        Dim i As Integer
        For i = 0 To 50
            'Рисуем гусеничные следы
            If Sled(i, 1) > 12 Then
                ' The Single alpha (at most 190) narrows into the Byte alpha for drawing. All
                ' marks share the fixed screen row 421.
                Vidimost = Sled(i, 1)
                spriteBatch.Draw(poleT, New Vector2(Sled(i, 0), 421), New Rectangle(450, 500, 12, 42), Color.FromNonPremultiplied(255, 255, 255, Vidimost))
                If V > 0 Then
                    Sled(i, 1) -= 0.12 * fps
                End If
            Else
                Sled(i, 1) = 0
            End If

            If V > 0 Then
                ' Added once per slot visited while moving, so 0.51 per call. A new mark therefore
                ' appears roughly every two and a half moving calls.
                tSled += 0.01 'Пробегает сколько времени
            End If

            ' A mark is placed only in a free slot. Resetting tSled right after limits this to one
            ' mark per elapsed interval.
            If (Sled(i, 1) = 0) And (tSled > 1.25) Then
                'Создаём новый след
                If Vid = 2 Then
                    ' In stage 2 the marks follow the arriving vehicle MestoT, not the tank.
                    Sled(i, 0) = MestoT.X
                Else
                    Sled(i, 0) = Mesto.X
                End If
                Sled(i, 1) = 190
                tSled = 0

            End If

        Next
    End Sub
    'Конец



    'Курсор пента
    Public Const MertZona As Single = 81 'Мёртвая зона
    ''' <summary>
    ''' Moves the crosshair toward mouse Y with its own ramped speed Vpr, then clamps it and draws
    ''' it centred on the tank's X.
    ''' </summary>
    Public Sub DrawPr()
        'Курсор пента тоже двигаем

        'Проверка на движение для цвета
        Dim ms As MouseState = Mouse.GetState
        ' Accelerates by 0.012 per call while the mouse is more than 3 px off, up to 0.18.
        ' Otherwise it slows by 0.01 down to 0.
        If (Math.Abs(ms.Y - MestoPr.Y) > 3) Then
            Vpr += 0.012
            If Vpr > 0.18 Then
                Vpr = 0.18
            End If
        Else
            Vpr -= 0.01
            If Vpr < 0 Then
                Vpr = 0
            End If
        End If

        ms = Mouse.GetState
        ' A ±2 px band around the mouse counts as arrived. Reversing direction costs one frame
        ' with speed reset to 0 before the crosshair moves the other way.
        If ms.Y > MestoPr.Y + 2 Then
            If DalshePr = 1 Then
                Vpr = 0
                DalshePr = 0
            Else
                'Едем к курсору
                MestoPr.Y += (Vpr * fps)
                DalshePr = 2
            End If
        Else
            ms = Mouse.GetState
            If ms.Y < MestoPr.Y - 2 Then
                If DalshePr = 2 Then
                    Vpr = 0
                    DalshePr = 0
                Else
                    'Едем к курсору
                    MestoPr.Y -= (Vpr * fps)
                    DalshePr = 1
                End If
            Else
                Vpr = 0
                DalshePr = 0
            End If
        End If

        ' The crosshair dims to alpha 72 while either speed is above 0.18; otherwise it uses 180.
        If (Vpr > 0.18) Or (V > 0.18) Then
            tPr = 72
        Else
            tPr = 180
        End If

        ' Keeps the crosshair between Y 18 and 350.
        If MestoPr.Y > 350 Then MestoPr.Y = 350
        If MestoPr.Y < 18 Then MestoPr.Y = 18

        ' Once X is copied from the tank, a tank at X ≤ 81 hides the crosshair by setting alpha to
        ' 0.
        MestoPr.X = Mesto.X

        'Постоянны проверки на мёртвую зону
        If Mesto.X < MertZona Then tPr = 0

        spriteBatch.Draw(poleT, MestoPr, New Rectangle(400, 500, 28, 28), Color.FromNonPremultiplied(255, 255, 255, tPr), Radian(0), New Vector2(14, 14), New Vector2(1, 1), SpriteEffects.None, 0)
    End Sub
    'Конец

    'Само тело пантры
    Private aPushka As Single 'Наклон пушки
    'Пулемётчики
    Public Bron As Integer = 5
    ''' <summary>
    ''' Recoil timer. Any positive value dims the recoil indicator and it decays by 0.0045*fps to 0.
    ''' While it is above 2 the recoil sprite is drawn and V is zeroed, so the tank must
    ''' re-accelerate afterwards.
    ''' </summary>
    Public Otkat As Single = 0

    ''' <summary>
    ''' Second vehicle, used in stages 2 and 3.
    ''' </summary>
    Public MestoT As Vector2 = New Vector2

    Public Sub DrawTank()
        Dim i As Integer


        ' Each case both updates state and draws for this frame. A Vid change made inside a case
        ' takes effect on the next call.
        Select Case Vid
            Case 1 'Карусель
                'Двигаем
                'Проверка на движение для цвета
                Dim ms As MouseState = Mouse.GetState
                ' Same ramp as DrawPr, but on X: +0.027 per call up to 0.33, or −0.01 down to 0.
                If (Math.Abs(ms.X - Mesto.X) > 3) Then
                    V += 0.027
                    If V > 0.33 Then
                        V = 0.33
                    End If
                Else
                    V -= 0.01
                    If V < 0 Then
                        V = 0
                    End If
                End If

                ms = Mouse.GetState
                If ms.X > Mesto.X + 2 Then
                    If Dalshe = 1 Then
                        V = 0
                        Dalshe = 0
                    Else
                        'Едем к курсору
                        Mesto.X += (V * fps)
                        Dalshe = 2
                    End If
                Else
                    ms = Mouse.GetState
                    If ms.X < Mesto.X - 2 Then
                        If Dalshe = 2 Then
                            V = 0
                            Dalshe = 0
                        Else
                            'Едем к курсору
                            Mesto.X -= (V * fps)
                            Dalshe = 1
                        End If
                    Else
                        V = 0
                        Dalshe = 0
                    End If
                End If

                'Двигаем конец

                'Рисуем следы
                DrawSled()

                'Рисуем откат
                If Otkat = 0 Then
                    ' Full alpha 150 means the gun is ready (Otkat = 0). The dim version shows
                    ' while the recoil is still running.
                    spriteBatch.Draw(poleT, New Vector2(Mesto.X + 39, Mesto.Y - 13), New Rectangle(280, 600, 8, 32), Color.FromNonPremultiplied(255, 255, 255, 150))
                Else
                    spriteBatch.Draw(poleT, New Vector2(Mesto.X + 39, Mesto.Y - 13), New Rectangle(280, 600, 8, 32), Color.FromNonPremultiplied(255, 255, 255, 54))
                    'Обновляем
                    Otkat -= 0.0045 * fps
                    If Otkat < 0 Then Otkat = 0
                End If

                'Рисуем пулемётчиков
                For i = 1 To 7
                    If i <= Bron Then
                        ' Seven gunner markers spaced 9 px apart, from Mesto.X−33 to Mesto.X+21.
                        ' The first Bron of them are bright (alpha 81); the rest are faint (27).
                        spriteBatch.Draw(poleT, New Vector2((9 * i) + Mesto.X - 42, Mesto.Y + 30), New Rectangle(125, 600, 8, 4), Color.FromNonPremultiplied(255, 255, 255, 81))
                    Else
                        spriteBatch.Draw(poleT, New Vector2((9 * i) + Mesto.X - 42, Mesto.Y + 30), New Rectangle(125, 600, 8, 4), Color.FromNonPremultiplied(255, 255, 255, 27))
                    End If
                Next

                'Рисуем танк
                spriteBatch.Draw(poleT, Mesto, New Rectangle(48, 498, 87, 59), Color.White, Radian(0), New Vector2(43, 24), New Vector2(1, 1), SpriteEffects.None, 0)

                ' At X ≤ 81 the gun is drawn tilted by 81−X instead of upright. For example, X =
                ' 40 gives 41, and X = −20 gives 101, which is capped to 90.
                If Mesto.X > MertZona Then
                    'Рисуем танк

                    If Otkat > 2 Then
                        spriteBatch.Draw(poleT, Mesto, New Rectangle(0, 498, 35, 70), Color.White, Radian(0), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)
                        V = 0
                    Else
                        'Пушки гаютр
                        spriteBatch.Draw(poleT, Mesto, New Rectangle(0, 499, 35, 69), Color.White, Radian(0), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)
                    End If

                Else

                    'Пушки гаютр
                    aBash = MertZona - Mesto.X
                    If aBash > 90 Then aBash = 90
                    spriteBatch.Draw(poleT, Mesto, New Rectangle(0, 499, 35, 69), Color.White, Radian(aBash), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)
                End If

                Dimit()
                ' Losing the last gunner costs one tank from MyTankov (not below 0) and starts the
                ' departure sequence.
                If Bron < 1 Then
                    Bron = 0
                    MyTankov -= 1
                    If MyTankov < 0 Then MyTankov = 0
                    Vid = 2
                End If

            Case 2 'Подьехавший танк
                DrawSled()
                'Рисуем отъезжающий танк
                spriteBatch.Draw(poleT, Mesto, New Rectangle(48, 498, 87, 59), Color.White, Radian(3), New Vector2(43, 24), New Vector2(1, 1), SpriteEffects.None, 0)

                'Рисуем едущий танк
                spriteBatch.Draw(poleT, New Vector2(Mesto.X + 7, Mesto.Y + 5), New Rectangle(0, 498, 35, 70), Color.White, Radian(-27), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)

                ' The second vehicle approaches from the left at 0.12*fps. Once it is within 81
                ' px, it snaps to exactly 81 px behind the tank so the pair can move together.
                V = 0.12
                MestoT.X += (V * fps)

                'Рисуем подьезжающий танк
                spriteBatch.Draw(poleT, MestoT, New Rectangle(0, 630, 90, 60), Color.White, Radian(0), New Vector2(43, 24), New Vector2(1, 1), SpriteEffects.None, 0)

                If (Mesto.X - MestoT.X) < MertZona Then
                    Vid = 3
                    MestoT.X = Mesto.X - MertZona
                End If
                Dimit()

            Case 3
                DrawSled()
                'Рисуем отъезжающий танк
                V = 0.08
                ' Both move left at 0.08*fps with the tank locked 81 px ahead. Past X = −127 the
                ' tank is off screen and stage 4 begins.
                MestoT.X -= (V * fps)
                Mesto.X = MestoT.X + MertZona

                'X kr
                spriteBatch.Draw(poleT, New Vector2(MestoT.X + 21, MestoT.Y - 1), New Rectangle(10, 612, 23, 3), Color.FromNonPremultiplied(255, 255, 255, 180))

                'Рисуем едущий танк
                spriteBatch.Draw(poleT, Mesto, New Rectangle(48, 498, 87, 59), Color.White, Radian(3), New Vector2(43, 24), New Vector2(1, 1), SpriteEffects.None, 0)

                'Рисуем подьезжающий танк
                spriteBatch.Draw(poleT, New Vector2(Mesto.X + 7, Mesto.Y + 5), New Rectangle(0, 498, 35, 70), Color.White, Radian(-27), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)

                'Рисуем едущий танк
                spriteBatch.Draw(poleT, MestoT, New Rectangle(0, 630, 90, 60), Color.White, Radian(0), New Vector2(43, 24), New Vector2(1, 1), SpriteEffects.None, 0)

                If Mesto.X < -127 Then
                    Vid = 4
                End If
                Dimit()

            Case 4

                'Двигаем
                V = 0.21
                ' The new tank drives right at 0.21*fps. Once X is past 0, control returns to the
                ' mouse with all 7 gunners restored.
                Mesto.X += (V * fps)
                If Mesto.X > 0 Then
                    Vid = 1
                    Bron = 7
                End If


                'Рисуем следы
                DrawSled()


                'Рисуем откат
                If Otkat = 0 Then
                    spriteBatch.Draw(poleT, New Vector2(Mesto.X + 39, Mesto.Y - 13), New Rectangle(280, 600, 8, 32), Color.FromNonPremultiplied(255, 255, 255, 150))
                Else
                    spriteBatch.Draw(poleT, New Vector2(Mesto.X + 39, Mesto.Y - 13), New Rectangle(280, 600, 8, 32), Color.FromNonPremultiplied(255, 255, 255, 50))
                    'Обновляем
                    Otkat -= 0.0045 * fps
                    If Otkat < 0 Then Otkat = 0
                End If


                'Рисуем пулемётчиков
                For i = 1 To 7
                    If i <= Bron Then
                        spriteBatch.Draw(poleT, New Vector2((9 * i) + Mesto.X - 42, Mesto.Y + 30), New Rectangle(125, 600, 8, 4), Color.FromNonPremultiplied(255, 255, 255, 81))
                    Else
                        spriteBatch.Draw(poleT, New Vector2((9 * i) + Mesto.X - 42, Mesto.Y + 30), New Rectangle(125, 600, 8, 4), Color.FromNonPremultiplied(255, 255, 255, 27))
                    End If
                Next

                'Рисуем танк
                spriteBatch.Draw(poleT, Mesto, New Rectangle(48, 498, 87, 59), Color.White, Radian(0), New Vector2(43, 24), New Vector2(1, 1), SpriteEffects.None, 0)

                If Mesto.X > MertZona Then
                    'Рисуем гаютру

                    If Otkat > 2 Then
                        spriteBatch.Draw(poleT, Mesto, New Rectangle(0, 498, 35, 70), Color.White, Radian(0), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)
                        V = 0
                    Else
                        'Пушки гаютр
                        spriteBatch.Draw(poleT, Mesto, New Rectangle(0, 499, 35, 69), Color.White, Radian(0), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)
                    End If

                Else

                    'Пушки гаютр
                    aBash = MertZona - Mesto.X
                    If aBash > 90 Then aBash = 90
                    spriteBatch.Draw(poleT, Mesto, New Rectangle(0, 499, 35, 69), Color.White, Radian(aBash), New Vector2(16, 45), New Vector2(1, 1), SpriteEffects.None, 0)
                End If


                Dimit()
        End Select



    End Sub


    ''' <summary>
    ''' Pool of 151 smoke puffs, laid out as described in Dimit.
    ''' </summary>
    Public B(150, 6) As Single

    ''' <summary>
    ''' Draws and advances each active puff. Each free slot gets one spawn try per call, so busy
    ''' pools and faster tanks both produce denser smoke.
    ''' </summary>
    Public Sub Dimit()  'Ведём дым
        'B(0) - видимость 0=нет 1=идёт 2=ушёл
        'B(1) - x
        'B(2) - y
        'B(3) - видимость
        'B(4) - x V
        'B(5) - y V
        'B(6) - Цвет

        Dim Cvet As Byte = 255
        Dim Vd As Byte = 0
        Dim i As Integer
        For i = 0 To 150

            ' State 1 fades in by a random step up to 0.5*fps until it reaches 180. State 2 then
            ' fades out by up to about 0.33*fps until 0, which frees the slot.
            If B(i, 0) > 0 Then
                If B(i, 3) > 0 Then Vd = B(i, 3) Else Vd = 0
                Cvet = B(i, 6)

                spriteBatch.Draw(poleT, New Vector2(B(i, 1), B(i, 2)),
                                 New Rectangle(150, 500, 8, 8), Color.FromNonPremultiplied(Cvet, Cvet, Cvet, Vd))
                B(i, 1) += B(i, 4) * fps
                B(i, 2) += B(i, 5) * fps

                ' Adds 0.000001*fps per call to the leftward X speed, so puffs slow very
                ' gradually.
                B(i, 4) += 0.000001 * fps

                If B(i, 0) = 1 Then
                    B(i, 3) += (Rnd.NextDouble() / 2) * fps
                    If B(i, 3) >= 180 Then
                        B(i, 3) = 180
                        B(i, 0) = 2
                    End If
                Else

                    B(i, 3) -= (Rnd.NextDouble() / 3) * fps
                    If B(i, 3) < 0 Then
                        B(i, 3) = 0
                        B(i, 0) = 0
                    End If

                End If
            Else
                ' The spawn threshold is V*10+1. At rest it is 1; at the top carousel speed of
                ' 0.33 it is 4.3, so a moving tank smokes more.
                If Rnd.Next(0, 81) < ((V * 10) + 1) Then 'Проверка на новое поколение
                    B(i, 0) = 1
                    ' Puffs start behind the tank in stages 1 and 4, and in front of the second
                    ' vehicle in stages 2 and 3.
                    If Vid = 1 Or Vid = 4 Then
                        B(i, 1) = Mesto.X - Rnd.Next(27, 40)
                        B(i, 2) = Mesto.Y - 12 + Rnd.Next(24)
                    Else
                        B(i, 1) = MestoT.X + Rnd.Next(27, 40)
                        B(i, 2) = MestoT.Y - 12 + Rnd.Next(24)
                    End If
                    B(i, 6) = Rnd.Next(150, 210)

                    B(i, 3) = Rnd.Next(21, 50)
                    ' A random fraction r plus V, divided by 21, then negated. For example, r =
                    ' 0.5 and V = 0.33 give −0.0395, so puffs drift left. Y speed is r/54 with a
                    ' random sign.
                    B(i, 4) = (Rnd.NextDouble() + V) / 21
                    B(i, 5) = Rnd.NextDouble() / 54
                    If Rnd.Next(2) = 0 Then B(i, 5) *= -1
                    B(i, 4) *= -1


                End If
            End If

        Next


    End Sub

End Class
