Imports Microsoft.Xna.Framework

Module LogicGame
    Public Function Radian(ByVal deg As Single) As Single
        Return deg * Math.PI / 180
    End Function

    ''' <summary>Starts the first idle Blast around x, y.</summary>
    Public Sub BahNew(ByVal x As Single, ByVal y As Single)
        For Each b As Blast In Bah
            If b.vD = 0 Then b.Formiruem(x - 13, y - 13) : BahS.Play() : Exit Sub
        Next
    End Sub

    ''' <summary>Shows a hit label in the first faded Nadpis.</summary>
    Public Sub NadpisrNew(ByVal x As Single, ByVal y As Single, ByVal tT As Integer)
        For Each n As Nadpis In Nad
            If n.Alfa < 1 Then n.newNadpis(x, y, tT) : Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' The player's shot from the muzzle to the marker's Y: only while the tank is in play, out of the
    ''' dead zone, reloaded, and with a free shell.
    ''' </summary>
    Public Sub Vistrel()
        If T.Vid <> 1 Or T.Mesto.X <= Panzer.MertZona Or T.Otkat <> 0 Then Exit Sub
        For Each s As Snaryd In Sn
            If s.MprY < 1 Then
                s.M = New Vector2(T.Mesto.X - 2, T.Mesto.Y - 45)
                s.MprY = T.MestoPr.Y
                For Each o As OgonSt In Og
                    If o.vD = 0 Then o.Formiruem(T.Mesto.X - 15, T.Mesto.Y - 72) : Exit For
                Next
                T.Otkat = 3
                ShotS.Play()
                Exit Sub
            End If
        Next
    End Sub
End Module
