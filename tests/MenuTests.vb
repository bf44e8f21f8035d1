Imports Microsoft.Xna.Framework.Input
Imports Xunit

<Collection("Game")>
Public Class MenuTests
    Private ReadOnly G As GameFixture

    Public Sub New(ByVal g As GameFixture)
        Me.G = g
    End Sub

    <Fact>
    Public Sub LogoGivesWayToMenuAndAClickStartsTheBattle()
        ' With kM 1 the button counts as held, so leaving the logo here comes from the 2001 ms
        ' alone.
        Scene = 1 : fps = 2001 : kM = 1
        G.Kadr(True)
        Assert.Equal(0, Scene)
        fps = 16 : MyTankovR = 0
        ' A button still held from the logo does not start the battle; only release then press
        ' does.
        G.Kadr(True)
        Assert.Equal(0, Scene)
        G.Kadr(False)
        G.Kadr(True)
        Assert.Equal(2, Scene)
        Assert.Equal(3, MyTankov)
        Assert.Equal(40, Gran)
        Assert.Equal(4, T.Vid)
        Assert.Equal(9, vTehnika.Length)
        Assert.Equal(Microsoft.Xna.Framework.Audio.SoundState.Playing, TankM.State)
        G.Game.RunOneFrame()
        Assert.True(T.Mesto.X > -127)
    End Sub

    Private Sub Pishi(ByVal name As String, ByVal text As String)
        ' The fixture's IniFile objects point into G.Dir, so these files are what LoadGame reads.
        IO.File.WriteAllText(IO.Path.Combine(G.Dir, name), text)
    End Sub

    <Theory>
    <InlineData("lan=ukr", "[1049]" & vbLf & "Key=1", "ukr")>
    <InlineData("lan=deu", "[1049]" & vbLf & "Key=0" & vbLf & "[1058]" & vbLf & "Key=1" & vbLf & "[1059]" & vbLf & "Key=1", "ukr")>
    <InlineData("", "[1059]" & vbLf & "key=1", "rus")>
    <InlineData("", "", "eng")>
    Public Sub LanguageIsTheStoredOneElseTheLaunchersElseEnglish(ByVal tank As String, ByVal lan As String, ByVal expected As String)
        Pishi("Tank.ini", "[Tank]" & vbLf & tank)
        Pishi("lan.ini", lan)
        LoadGame()
        Assert.Equal(expected, L)
    End Sub

    <Fact>
    Public Sub OnlyGameTankSetsWwwRS()
        wwwRS = False
        Pishi("Tank.ini", "[Tank]" & vbLf & "game=tanks")
        LoadGame()
        Assert.False(wwwRS)
        Pishi("Tank.ini", "[Tank]" & vbLf & "game=tank")
        LoadGame()
        Assert.True(wwwRS)
    End Sub

    <Fact>
    Public Sub SavedProgressLoadsBackAndKeepsTheFilesOtherLines()
        ' The existing t and M lines in [re] are overwritten and two keys are added, since section
        ' names match without case, so 5 lines become 7 and [Other] is kept.
        Pishi("Re.ini", "[Other]" & vbLf & "T=9" & vbLf & "[re]" & vbLf & "t=1" & vbLf & "M=x")
        PodT = 5 : PodS = 2 : PodG = 1 : MyTankov = 2
        SaveGame()
        PodTr = 0 : PodSr = 0 : PodGr = 0 : MyTankovR = 0
        LoadGame()
        Assert.Equal({5, 2, 1, 2}, {PodTr, PodSr, PodGr, MyTankovR})
        Assert.Equal(9, FilR.GetInteger("Other", "T", 0))
        Assert.Equal(7, IO.File.ReadAllLines(IO.Path.Combine(G.Dir, "Re.ini")).Length)
        ' A missing file and a non-numeric value both give the default.
        Assert.Equal(7, New IniFile(IO.Path.Combine(G.Dir, "none.ini")).GetInteger("Re", "M", 7))
        Pishi("Re.ini", "[Re]" & vbLf & "M=x")
        Assert.Equal(3, FilR.GetInteger("Re", "M", 3))
    End Sub

    <Fact>
    Public Sub VictoryDefeatAndEscSaveAndReturnToTheMenu()
        G.Boi()
        ' The wreck's kill is counted in the same frame's Draw before Itog, so the save already
        ' holds PodT 5.
        MyTankov = 2 : PodT = 4 : Gran = 0
        vTehnika(0).Tip = 1 : vTehnika(0).Vid = 9 : vTehnika(0).t = 255
        G.Game.RunOneFrame()
        Assert.Equal(0, Scene)
        Assert.True(Vict)
        Assert.Equal(5, FilR.GetInteger("Re", "T", 0))
        G.Boi()
        Assert.Equal(2, MyTankov)
        Assert.Equal(5, PodT)
        Assert.False(Vict)

        ' While the tow is still on the field (Vid 3) the lost battle goes on; Vid 4 ends it,
        ' saves M 0, and the next battle starts fresh.
        MyTankov = 0 : T.Vid = 3 : T.Mesto.X = 300
        G.Game.RunOneFrame()
        Assert.Equal(2, Scene)
        T.Vid = 4 : T.Mesto.X = -100
        G.Game.RunOneFrame()
        Assert.Equal(0, Scene)
        Assert.False(Vict)
        Assert.Equal(0, FilR.GetInteger("Re", "M", 9))
        G.Boi()
        Assert.Equal(3, MyTankov)
        Assert.Equal(0, PodT)

        PodS = 6
        ' Escape newly pressed in battle saves through Konec.
        G.Kadr(False, New KeyboardState(Keys.Escape))
        Assert.Equal(0, Scene)
        Assert.Equal(6, PodSr)
    End Sub
End Class
