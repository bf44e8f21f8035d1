' Holds the game's shared state as module-wide fields: the graphics device, textures, fonts,
' sounds, projectile and enemy arrays, and progress counters that other code reads and changes
' directly. SaveGame and LoadGame keep progress in FilR. LoadGame also reads the language code L
' and the wwwRS flag from Fil and Fi. Program.Reklama reads both of these values after the game
' closes. FilR, Fil and Fi must be assigned before either routine is called.
Option Explicit On
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.Media


Module ResursGame
    Public WithEvents graphics As GraphicsDeviceManager
    Public WithEvents spriteBatch As SpriteBatch
    Public Rnd As Random
    Public fps As Single
    Public Scene As Integer       ' 0-menu 1-zastavka 
    Public tM As Vector2
    Public kM As Integer
    Public vallevoT As Texture2D
    Public poleT As Texture2D
    Public panelT As Texture2D
    Public menuT As Texture2D
    Public T As Panzer             'танк
    Public Const AmmoS = 30
    Public Bah() As Blast
    Public Vzriv As Boolean
    Public sFs As SpriteFont
    Public sFb As SpriteFont
    Public Const SnS = 18
    Public Sn() As Snaryd
    Public SnVr() As SnarydVr
    Public Og() As OgonSt
    Public OgV() As OgonStVrag
    Public Nad() As Nadpis
    Public Rok() As Roket
    'флаги
    Public Flag As Single(,)   ' 0-hod 1-x 2-y 3- идекс напрвления - флаг с одного тянятся
    Public FlR As Rectangle, Gran As Single

    Public ShotS, ShotvS, ArmorS, BahS, BahpS, UpS, vicS, TankS As SoundEffect
    Public TankM As SoundEffectInstance
    'вражеская техника
    Public Tankov As Integer
    Public vTehnika() As Vragi
    Public Const TreeC = 12
    Public Tree(,) As Single
    Public Remont() As Boolean

    Public MyTankov As Integer
    Public Bonus As Single
    Public bonT, PausaT As Boolean, PodT, PodS, PodG, PodTr, PodSr, PodGr As Integer,
    MyTankovR As Integer, FilR As IniFile
    Public Fil As IniFile, Fi As IniFile
    Public prV As Single, BallS As Integer

    Public Vict As Boolean
    Public Forma As Boolean

    Public L As String
    Public wwwRS As Boolean
    ''' <summary>
    ''' Writes the four counters to section "Re" and then copies them into the R fields, so the R
    ''' fields always match what was last written.
    ''' </summary>
    Public Sub SaveGame()
        With FilR
            .WriteInteger("Re", "T", PodT)
            .WriteInteger("Re", "S", PodS)
            .WriteInteger("Re", "G", PodG)
            .WriteInteger("Re", "M", MyTankov)
            PodTr = PodT
            PodSr = PodS
            PodGr = PodG
            MyTankovR = MyTankov
        End With
    End Sub
    ''' <summary>
    ''' Fills only the R fields, never PodT, PodS, PodG or MyTankov. A key that is missing reads as
    ''' 0.
    ''' </summary>
    Public Sub LoadGame()
        With FilR
            PodTr = .GetInteger("Re", "T", 0)
            PodSr = .GetInteger("Re", "S", 0)
            PodGr = .GetInteger("Re", "G", 0)
            MyTankovR = .GetInteger("Re", "M", 0)
        End With
        With Fil
            L = .GetString("Tank", "lan", "")
            ' A stored code is kept only if it is one of these three values. Any other value,
            ' including an empty one, falls through to the checks below.
            If L = "rus" Or L = "eng" Or L = "ukr" Then
            Else
                L = "eng"
                ' The three sections are checked in order and the first one whose Key is "1" wins.
                ' If none matches, L stays "eng".
                If Fi.GetString("1049", "Key", "0") = "1" Then
                    L = "rus"
                ElseIf Fi.GetString("1058", "Key", "0") = "1" Then
                    L = "ukr"
                ElseIf Fi.GetString("1059", "Key", "0") = "1" Then
                    L = "rus"
                End If
            End If
            ' wwwRS is only ever set to True here, and only when the value is exactly "tank". If
            ' wwwRS is True, Reklama skips its launch.
            If .GetString("Tank", "game", "") = "tank" Then wwwRS = True

        End With
    End Sub
End Module
