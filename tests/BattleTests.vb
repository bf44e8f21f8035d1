Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Input
Imports Xunit

''' <summary>
''' The collection shares one GameFixture and its Game1 with MenuTests, and xUnit runs the
''' collection's tests one at a time, so the global battle state is not raced.
''' </summary>
<Collection("Game")>
Public Class BattleTests
    Private ReadOnly G As GameFixture

    ''' <summary>
    ''' Each test starts a new battle, and fps 16 makes every Draw call advance 16 ms.
    ''' </summary>
    Public Sub New(ByVal g As GameFixture)
        Me.G = g
        g.Boi()
        fps = 16
    End Sub

    ''' <summary>
    ''' Shells in flight: Vistrel only takes slots with MprY below 1, so MprY &gt;= 1 marks a busy
    ''' one.
    ''' </summary>
    Private Function Aktivnyh() As Integer
        Return Sn.Count(Function(s) s.MprY >= 1)
    End Function

    <Fact>
    Public Sub TheTankFollowsTheMouseAndTheMarkerFollowsItUpAndDown()
        Mouse.SetPosition(600, 100)
        GameFixture.Risuem(Sub()
                               T.DrawTank()
                               T.DrawPr()
                           End Sub, 30)
        Assert.True(T.Mesto.X > 500)
        Assert.True(T.MestoPr.Y < 150)
        Assert.Equal(T.Mesto.X, T.MestoPr.X)
    End Sub

    <Fact>
    Public Sub AClickFiresAShellToTheMarkerUnlessReloadingInTheDeadZoneOrTowed()
        ' From the tank at (400, 442) the shell starts at (400 - 2, 442 - 45) = (398, 397) and
        ' flies to the marker's Y 200.
        G.Kadr(True)
        Assert.Equal(1, Aktivnyh())
        Dim s As Snaryd = Sn.First(Function(x) x.MprY >= 1)
        Assert.Equal(New Vector2(398, 397), s.M)
        Assert.Equal(200, s.MprY)
        Assert.Equal(3, T.Otkat)
        Assert.Contains(Og, Function(o) o.vD = 1)
        ' Release then press is a new click, but Otkat 3 still blocks the shot.
        G.Kadr(False) : G.Kadr(True)
        Assert.Equal(1, Aktivnyh())
        ' At exactly MertZona the shot is still refused, since Vistrel's check is <=.
        T.Otkat = 0 : T.Mesto.X = Panzer.MertZona
        G.Kadr(False) : G.Kadr(True)
        Assert.Equal(1, Aktivnyh())
        T.Mesto.X = 400 : T.Vid = 2
        G.Kadr(False) : G.Kadr(True)
        Assert.Equal(1, Aktivnyh())
        ' 20 frames of 16 ms bring the shell to its target, which frees its slot and starts a
        ' blast.
        GameFixture.Risuem(Sub() s.Draw(), 20)
        Assert.Equal(0, Aktivnyh())
        Assert.Contains(Bah, Function(b) b.vD = 1)
    End Sub

    ''' <summary>A vehicle of the given type in lane 3 (centre X 358), hit by a shell resolving at y.</summary>
    Private Function Popal(ByVal tip As Integer, ByVal v As Single, ByVal y As Single, Optional ByVal bon As Boolean = False) As Vragi
        ' Lane 3 is at X 118 + 3 * 80 = 358. With MprY = y + 1 the shell resolves on the next
        ' draw, and fps 0 freezes all motion, so only the hit check runs.
        Dim vr As Vragi = vTehnika(3)
        vr.Tip = tip : vr.Vid = If(v > 0, 1, 2) : vr.v = v : vr.M = New Vector2(358, 200) : vr.t = 100 : vr.Bon = bon
        Sn(0).M = New Vector2(353, y) : Sn(0).MprY = y + 1
        fps = 0
        GameFixture.Risuem(Sub() Sn(0).Draw())
        Return vr
    End Function

    <Fact>
    Public Sub ShellsKillByTypeAndNeverTwice()
        ' A tank hit 25 above its centre becomes a full-alpha wreck and lowers the front by 3,
        ' from 40 to 37.
        Dim vr As Vragi = Popal(1, 0.03, 175)
        Assert.Equal({9, 255, 37}, {vr.Vid, vr.t, Gran})
        Assert.Contains(Nad, Function(n) n.Alfa = 255 And n.R.X = 469)
        Assert.Contains(Bah, Function(b) b.vD = 1)
        ' Resolving the same shell again over the wreck leaves Gran alone, so no kill is counted
        ' twice.
        Sn(0).MprY = 176
        GameFixture.Risuem(Sub() Sn(0).Draw())
        Assert.Equal(37, Gran)
        ' A self-propelled gun is worth 2 and a rocket launcher 1; a shell at 260, 60 below the
        ' centre, misses.
        Popal(2, 0.02, 182)
        Assert.Equal(35, Gran)
        Popal(3, 0.04, 240)
        Assert.Equal(34, Gran)
        Assert.Contains(Nad, Function(n) n.R.X = 629)
        Popal(3, 0.04, 260)
        Assert.Equal(34, Gran)
        T.Bron = 2
        Popal(3, 0.04, 200, True)
        Assert.Equal({48, 7}, {Bonus, T.Bron})
    End Sub

    <Fact>
    Public Sub MissesKnockBackAndSlowDownToAFloorByType()
        ' The seeded Random makes the knock-back repeatable: a miss pushes the tank from 200 to
        ' 198 and cuts its speed 0.03 to 0.027, but never below 0.018 for tanks or 0.012 for
        ' self-propelled guns.
        Rnd = New Random(2)
        Dim vr As Vragi = Popal(1, 0.03, 190)
        Assert.Equal({1, 198, -1}, {vr.Vid, vr.M.Y, vr.t})
        Assert.Equal(0.027, vr.v, 6)
        Rnd = New Random(2)
        Popal(1, 0.019, 190)
        Assert.Equal(0.018F, vr.v)
        Rnd = New Random(2)
        Popal(1, 0, 190)
        Assert.Equal({199, 0}, {vr.M.Y, vr.v})
        Rnd = New Random(2)
        Popal(2, 0.013, 190)
        Assert.Equal(0.012F, vr.v)
        Assert.Equal(40, Gran)
    End Sub

    <Fact>
    Public Sub EnemyShellsAndRocketsCostArmourOrBonusNearTheTank()
        ' The four shots pin the reach: a shell at 410 and a rocket at 370 leave the armour alone,
        ' a rocket and a shell at 390 take 8 from Bonus in all, and a rocket at 400 with no bonus
        ' costs one armour point.
        SnVr(0).M = New Vector2(410, 430) : SnVr(0).MprY = 442
        GameFixture.Risuem(Sub() SnVr(0).Draw())
        Assert.Equal(4, T.Bron)
        Rok(0).M = New Vector2(370, 435) : Rok(0).MprY = 442
        GameFixture.Risuem(Sub() Rok(0).Draw())
        Assert.Equal(4, T.Bron)
        Rok(0).M = New Vector2(390, 435) : Rok(0).MprY = 442
        Bonus = 48
        GameFixture.Risuem(Sub() Rok(0).Draw())
        SnVr(0).M = New Vector2(390, 430) : SnVr(0).MprY = 442
        GameFixture.Risuem(Sub() SnVr(0).Draw())
        Assert.Equal({4, 40}, {T.Bron, Bonus})
        Assert.Contains(Nad, Function(n) n.R.X = 640)
        Bonus = 0
        Rok(0).M = New Vector2(400, 435) : Rok(0).MprY = 442
        GameFixture.Risuem(Sub() Rok(0).Draw())
        Assert.Equal(3, T.Bron)
    End Sub

    <Fact>
    Public Sub ALostTankIsTowedAwayAndANewOneDrivesIn()
        MyTankov = 2 : T.Bron = 0
        GameFixture.Risuem(Sub() T.DrawTank())
        Assert.Equal({1, 2}, {MyTankov, T.Vid})
        Dim vidy As New HashSet(Of Integer)
        ' The 1500-frame cap keeps a stuck tow sequence from hanging the run.
        For i As Integer = 1 To 1500
            GameFixture.Risuem(Sub() T.DrawTank())
            vidy.Add(T.Vid)
            If T.Vid = 1 Then Exit For
        Next
        Assert.Equal({2, 3, 4, 1}, vidy)
        Assert.Equal({7, 1}, {T.Bron, MyTankov})
    End Sub

    <Fact>
    Public Sub VehiclesAppearDriveStopFireAndTheirWrecksCountOnceAndClearTheLane()
        Dim vr As Vragi = vTehnika(2)
        ' With Gran 0 a lane never spawns; at 40, each 16 ms frame spawns with chance 16 / 20000,
        ' about once in 1250 frames.
        Rnd = New Random(1) : Gran = 0
        GameFixture.Risuem(Sub() vr.Draw(2), 3000)
        Assert.Equal(0, vr.Vid)
        Gran = 40
        For i As Integer = 1 To 30000
            GameFixture.Risuem(Sub() vr.Draw(2))
            If vr.Vid = 1 Then Exit For
        Next
        Assert.Equal(1, vr.Vid)
        Assert.InRange(vr.Tip, 1, 3)
        Assert.Equal(278, vr.M.X)
        T.Vid = 2
        ' At the slowest speed, 0.02, the drive from -40 to 300 takes 17000 ms, within 1200 * 16 =
        ' 19200.
        GameFixture.Risuem(Sub() vr.Draw(2), 1200)
        Assert.Equal({2, 300, 0}, {vr.Vid, vr.M.Y, vr.v})
        Assert.Equal(0, SnVr.Count(Function(s) s.MprY >= 1) + Rok.Count(Function(s) s.MprY >= 1))

        ' 2990 + 16 passes the tank's 3000 ms reload, firing from (278 - 2, 300 + 30) toward the
        ' tank's Y 442.
        T.Vid = 1 : vr.Tip = 1 : vr.t = 2990
        GameFixture.Risuem(Sub() vr.Draw(2))
        Assert.Contains(SnVr, Function(s) s.MprY = 442 And s.M = New Vector2(276, 330))
        Assert.Equal(1, OgV(2).vD)
        vr.Tip = 3 : vr.t = 5990
        GameFixture.Risuem(Sub() vr.Draw(2))
        Assert.Contains(Rok, Function(r) r.MprY = 442 And r.vX > 0)

        ' The kill counts only while t is exactly 255; the next frame's t is 253.08, and 200
        ' frames fade it below 1, which clears the lane.
        vr.Vid = 9 : vr.t = 255 : vr.Tip = 2 : PodS = 0
        GameFixture.Risuem(Sub() vr.Draw(2), 2)
        Assert.Equal(1, PodS)
        GameFixture.Risuem(Sub() vr.Draw(2), 200)
        Assert.Equal({0, 0}, {vr.Vid, vr.Tip})
        Assert.Equal(1, PodS)
    End Sub
End Class
