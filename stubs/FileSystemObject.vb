' Stand-in for the FileSystemObject class of the Windows Scripting runtime (a COM library that
' Mono does not have). It holds only the members ValidaArquivoTEF calls, done over System.IO.
Namespace Global.Scripting

    Public Class FileSystemObject

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FileSpec)
        End Function

        Public Function BuildPath(ByVal Path As String, ByVal Name As String) As String
            Return System.IO.Path.Combine(Path, Name)
        End Function

        Public Function GetParentFolderName(ByVal Path As String) As String
            Return System.IO.Path.GetDirectoryName(Path)
        End Function

        Public Function GetBaseName(ByVal Path As String) As String
            Return System.IO.Path.GetFileNameWithoutExtension(Path)
        End Function

        Public Sub MoveFile(ByVal Source As String, ByVal Destination As String)
            System.IO.File.Move(Source, Destination)
        End Sub

    End Class

End Namespace
