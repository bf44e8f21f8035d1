Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

''' <summary>
''' The game: loads the content and the ini files, and runs the scenes 1 (zastavka), 0 (menu) and
''' 2 (battle).
''' </summary>
Public Class Game1
    Inherits Game

    ''' <summary>
    ''' Milliseconds accumulated while scene 1 is shown; once past 2000 the logo gives way to the
    ''' menu even without a click.
    ''' </summary>
    Private tZ As Single       ' time on the zastavka
    ''' <summary>
    ''' Escape's state from the previous Kadr call, so holding the key down counts as a single
    ''' press.
    ''' </summary>
    Private kEsc As Boolean    ' Esc held on the last frame

    Public Sub New()
        graphics = New GraphicsDeviceManager(Me)
        Content.RootDirectory = "Content"
        IsMouseVisible = True
    End Sub

    ''' <summary>
    ''' The ini files must be assigned before LoadGame, which reads the language and the saved
    ''' progress from them; the game then starts on the logo.
    ''' </summary>
    Protected Overrides Sub LoadContent()
        spriteBatch = New SpriteBatch(GraphicsDevice)
        Rnd = New Random
        vallevoT = Content.Load(Of Texture2D)("vallevo")
        poleT = Content.Load(Of Texture2D)("pole")
        panelT = Content.Load(Of Texture2D)("panel")
        menuT = Content.Load(Of Texture2D)("menu")
        sFs = Content.Load(Of SpriteFont)("small")
        sFb = Content.Load(Of SpriteFont)("big")
        ShotS = Content.Load(Of SoundEffect)("shot")
        ShotvS = Content.Load(Of SoundEffect)("shotv")
        BahS = Content.Load(Of SoundEffect)("bah")
        UpS = Content.Load(Of SoundEffect)("up")
        vicS = Content.Load(Of SoundEffect)("vic")
        TankS = Content.Load(Of SoundEffect)("tank")
        ' One looping instance, so Boi's Play and Konec's Stop control a single continuous engine
        ' sound instead of overlapping one-shot plays.
        TankM = TankS.CreateInstance
        TankM.IsLooped = True
        Dim d As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Fi = New IniFile(d & "\VALLEVO\lan.ini")
        Fil = New IniFile(d & "\VALLEVO\Tank\Tank.ini")
        FilR = New IniFile(d & "\VALLEVO\Tank\Re.ini")
        LoadGame()
        Scene = 1
    End Sub

    Protected Overrides Sub Update(ByVal gameTime As GameTime)
        ' fps holds the milliseconds of this frame, not frames per second (about 16.7 at 60 Hz);
        ' the scenes and vehicles multiply their speeds and timers by it.
        fps = gameTime.ElapsedGameTime.TotalMilliseconds
        ' The states are passed in, so the same rules can be driven with made-up mouse and
        ' keyboard states.
        Kadr(Mouse.GetState, Keyboard.GetState)
        MyBase.Update(gameTime)
    End Sub

    ''' <summary>One frame of the scenes' rules: a click is a press of the left button, not a held one.</summary>
    Friend Sub Kadr(ByVal ms As MouseState, ByVal ks As KeyboardState)
        ' kM holds last frame's button, with Released as 0, so a button held for three frames
        ' gives klik only on the first.
        Dim klik As Boolean = ms.LeftButton = ButtonState.Pressed And kM = 0
        Dim esc As Boolean = ks.IsKeyDown(Keys.Escape) And Not kEsc
        tM = New Vector2(ms.X, ms.Y)
        ' kM and kEsc are updated only after klik and esc are computed; updating them first would
        ' make both always false.
        kM = ms.LeftButton
        kEsc = ks.IsKeyDown(Keys.Escape)
        Select Case Scene
            Case 1
                tZ += fps
                If tZ > 2000 Or klik Then Scene = 0
            Case 0
                ' Escape quits from the menu, but in battle (below) it only ends the battle
                ' through Konec, which also saves.
                If esc Then Me.Exit()
                If klik Then Boi()
            Case 2
                If klik Then Vistrel()
                If esc Then Konec()
        End Select
    End Sub

    ''' <summary>A new battle, going on from the saved progress while tanks are left.</summary>
    Private Sub Boi()
        ' Progress with tanks left continues, with its kills and tank count; after a defeat
        ' MyTankovR is 0, so the battle restarts with 3 tanks and no kills.
        If MyTankovR > 0 Then
            PodT = PodTr : PodS = PodSr : PodG = PodGr : MyTankov = MyTankovR
        Else
            PodT = 0 : PodS = 0 : PodG = 0 : MyTankov = 3
        End If
        ' Gran is the front to break; each kill lowers it by its vehicle's worth, and it reaching
        ' 0 is victory in Itog.
        Gran = 40 : Bonus = 0 : Vict = False
        T = New Panzer
        ' Vid 4 with the tank left of the screen is the state in which it drives in; after one
        ' frame its X has grown past -127.
        T.Vid = 4
        T.Mesto = New Vector2(-127, 442)
        T.MestoT = New Vector2(-300, 442)
        T.MestoPr = New Vector2(0, 200)
        ' Fresh pools clear the last battle's shells, effects and vehicles; the loop fills Sn and
        ' Og only while i <= SnS, so it relies on SnS not exceeding AmmoS. The 9 lanes put vehicle
        ' i at X 118 + i * 80.
        ReDim Sn(SnS), Og(SnS), SnVr(AmmoS), Rok(AmmoS), Bah(AmmoS), Nad(AmmoS), OgV(8), vTehnika(8)
        For i As Integer = 0 To AmmoS
            SnVr(i) = New SnarydVr : Rok(i) = New Roket : Bah(i) = New Blast : Nad(i) = New Nadpis
            If i <= SnS Then Sn(i) = New Snaryd : Og(i) = New OgonSt
            If i <= 8 Then OgV(i) = New OgonStVrag : vTehnika(i) = New Vragi
        Next
        TankM.Play()
        Scene = 2
    End Sub

    ''' <summary>Victory when the front is broken, defeat once the last tank's tow has left.</summary>
    Private Sub Itog()
        If Gran <= 0 Then
            Vict = True
            vicS.Play()
            Konec()
        ElseIf MyTankov = 0 And T.Vid = 4 Then
            Konec()
        End If
    End Sub

    ''' <summary>
    ''' The common end of victory, defeat and Escape: stop the engine, write the progress to Re.ini,
    ''' return to the menu.
    ''' </summary>
    Private Sub Konec()
        TankM.Stop()
        SaveGame()
        Scene = 0
    End Sub

    Protected Overrides Sub Draw(ByVal gameTime As GameTime)
        GraphicsDevice.Clear(Color.Black)
        spriteBatch.Begin()
        Select Case Scene
            Case 1
                ' Centred on the 800 x 480 screen.
                spriteBatch.Draw(vallevoT, New Vector2(400 - vallevoT.Width \ 2, 240 - vallevoT.Height \ 2), Color.White)
            Case 0
                spriteBatch.Draw(menuT, Vector2.Zero, Color.White)
                spriteBatch.DrawString(sFb, Slovo("Click to start the battle", "Щёлкните, чтобы начать бой", "Клацніть, щоб почати бій"), New Vector2(40, 60), Color.White)
                If Vict Then spriteBatch.DrawString(sFb, Slovo("Victory!", "Победа!", "Перемога!"), New Vector2(40, 120), Color.Gold)
                ' The menu shows the saved totals (the r variables), not the live counters of the
                ' battle.
                spriteBatch.DrawString(sFs, Slovo("Tanks destroyed: ", "Уничтожено танков: ", "Знищено танків: ") & PodTr & vbLf &
                                       Slovo("Self-propelled guns destroyed: ", "Уничтожено САУ: ", "Знищено САУ: ") & PodSr & vbLf &
                                       Slovo("Rocket launchers destroyed: ", "Уничтожено ракетных установок: ", "Знищено ракетних установок: ") & PodGr & vbLf &
                                       Slovo("Tanks left: ", "Осталось танков: ", "Залишилось танків: ") & MyTankovR, New Vector2(40, 200), Color.White)
            Case 2
                ' The field is the top-left 800 x 480 of the poleT atlas, which the vehicles are
                ' also cut from.
                spriteBatch.Draw(poleT, Vector2.Zero, New Rectangle(0, 0, 800, 480), Color.White)
                ' Each Draw here also moves the vehicle, fires and counts its wreck, all scaled by
                ' fps.
                For i As Integer = 0 To 8
                    vTehnika(i).Draw(i)
                Next
                ' Here, after the vehicles have counted the kills of the last frame's shells.
                Itog()
                ' Draw order is layering: the tank, then projectiles, flashes, blasts and hit
                ' labels, the marker and finally the panel on top.
                T.DrawTank()
                For Each o In SnVr : o.Draw() : Next
                For Each o In Rok : o.Draw() : Next
                For Each o In Sn : o.Draw() : Next
                For Each o In Og : o.Draw() : Next
                For Each o In OgV : o.Draw() : Next
                For Each o In Bah : o.Draw() : Next
                For Each o In Nad : o.Draw() : Next
                T.DrawPr()
                spriteBatch.Draw(panelT, New Vector2(0, 456), Color.White)
                spriteBatch.DrawString(sFs, Slovo("Tanks: ", "Танки: ", "Танки: ") & MyTankov & "   " & Slovo("Destroyed: ", "Уничтожено: ", "Знищено: ") &
                                       PodT & " / " & PodS & " / " & PodG & "   " & Slovo("Front: ", "Фронт: ", "Фронт: ") & Gran &
                                       "   " & Slovo("Bonus: ", "Бонус: ", "Бонус: ") & Bonus, New Vector2(10, 459), Color.White)
        End Select
        spriteBatch.End()
        MyBase.Draw(gameTime)
    End Sub

    ''' <summary>
    ''' L comes from LoadGame; any value other than rus or ukr, including an empty one, gives
    ''' English.
    ''' </summary>
    Private Function Slovo(ByVal eng As String, ByVal rus As String, ByVal ukr As String) As String
        If L = "rus" Then Return rus
        If L = "ukr" Then Return ukr
        Return eng
    End Function
End Class
