Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Input
Imports Xunit

''' <summary>One Game1 for all tests, run one frame for its graphics device; its ini files point at a temporary folder.</summary>
Public Class GameFixture
    Implements IDisposable
    Public ReadOnly Game As New Game1
    Public ReadOnly Dir As String = IO.Directory.CreateTempSubdirectory("tank").FullName

    Public Sub New()
        Game.RunOneFrame()
        Fi = New IniFile(IO.Path.Combine(Dir, "lan.ini"))
        Fil = New IniFile(IO.Path.Combine(Dir, "Tank.ini"))
        FilR = New IniFile(IO.Path.Combine(Dir, "Re.ini"))
    End Sub

    ''' <summary>A frame of the scenes' rules with the left button held (a click when it was up) or up.</summary>
    Public Sub Kadr(ByVal knopka As Boolean, Optional ByVal ks As KeyboardState = Nothing)
        Game.Kadr(New MouseState(400, 200, 0, If(knopka, ButtonState.Pressed, ButtonState.Released), 0, 0, 0, 0), ks)
    End Sub

    ''' <summary>A new battle from the menu, with the tank in play at X 400 and the marker at Y 200.</summary>
    Public Sub Boi()
        Scene = 0 : kM = 0
        Kadr(True)
        Kadr(False)
        T.Vid = 1 : T.Mesto = New Vector2(400, 442) : T.MestoPr = New Vector2(400, 200)
    End Sub

    ''' <summary>Runs the classes' Draw calls n times, as Game1.Draw does, inside the sprite batch.</summary>
    Public Shared Sub Risuem(ByVal a As Action, Optional ByVal n As Integer = 1)
        spriteBatch.Begin()
        For i As Integer = 1 To n
            a()
        Next
        spriteBatch.End()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Game.Dispose()
        IO.Directory.Delete(Dir, True)
    End Sub
End Class

<CollectionDefinition("Game")>
Public Class GameCollection
    Implements ICollectionFixture(Of GameFixture)
End Class
