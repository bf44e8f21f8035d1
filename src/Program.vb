''' <summary>
''' Starts one instance of the game: Main quits if another process has the same name, makes a folder
''' under My Documents and runs Game1 until it closes. It may then launch an executable from the
''' current directory.
''' </summary>
Module Program
    <STAThread()>
    Public Sub Main(args As String())
        If PrevInstance() = True Then Exit Sub
        NewDirGame()
        Using game As New Game1
            game.Run()
        End Using
        Reklama()
    End Sub
    Private Sub NewDirGame()
        Try
            System.IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\VALLEVO\Tank")
        Catch ex As Exception
        End Try
    End Sub
    Private Function PrevInstance() As Boolean
        ' UBound is the process count minus one, so this process alone gives 0 and False, and one
        ' more instance gives 1 and True.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub Reklama()
        ' L is set by ResursGame.LoadGame.
        If L = "eng" Then Exit Sub
        Dim st As String = CurDir() & "\vallevo.exe"
        Try
            If wwwRS = False Then Process.Start(st)
        Catch ex As Exception
        End Try
    End Sub
End Module
