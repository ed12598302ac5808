' Stand-in for the Scripting runtime's FileSystemObject (scrrun.dll), over System.IO.
Imports System.IO

Namespace Scripting

    Public Class FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        ' Like FSO: an existing folder or a missing parent folder is an error.
        Public Sub CreateFolder(ByVal Path As String)
            If Directory.Exists(Path) OrElse File.Exists(Path) Then Throw New IOException("File already exists")
            Dim parent As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Path))
            If Not Directory.Exists(parent) Then Throw New DirectoryNotFoundException("Path not found")
            Directory.CreateDirectory(Path)
        End Sub

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return File.Exists(FileSpec)
        End Function

        ' Like FSO: a missing file is an error; Force also deletes a read-only file.
        Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
            If Not File.Exists(FileSpec) Then Throw New FileNotFoundException("File not found", FileSpec)
            Dim readOnlyFile As Boolean = (File.GetAttributes(FileSpec) And FileAttributes.ReadOnly) <> 0
            If readOnlyFile AndAlso Not Force Then Throw New UnauthorizedAccessException("Permission denied")
            If readOnlyFile Then File.SetAttributes(FileSpec, File.GetAttributes(FileSpec) And Not FileAttributes.ReadOnly)
            File.Delete(FileSpec)
        End Sub

        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            File.Copy(Source, Destination, OverWriteFiles)
        End Sub

    End Class

    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

End Namespace
