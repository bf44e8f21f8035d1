' Stand-in for the one part of Visual Basic's My.Computer that .NET on Linux lacks: the runtime's own
' SpecialDirectories.MyDocuments throws while ~/Documents is missing, so this one only names the folder.
Namespace My
    Friend Module MyProject
        Friend Class Computer
            Friend Class FileSystem
                Friend Class SpecialDirectories
                    Friend Shared ReadOnly Property MyDocuments As String
                        Get
                            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments, Environment.SpecialFolderOption.DoNotVerify)
                        End Get
                    End Property
                End Class
            End Class
        End Class
    End Module
End Namespace
