' Stand-in for the Scripting runtime's FileSystemObject, a Windows COM library. It holds only
' what SharedUtils.GetFileCount calls, over the real file system.
Namespace Scripting

    Public Class FileSystemObject
        Public Function FolderExists(ByVal folderSpec As String) As Boolean
            Return System.IO.Directory.Exists(folderSpec)
        End Function

        Public Function GetFolder(ByVal folderPath As String) As Folder
            Return New Folder(folderPath)
        End Function
    End Class

    Public Class Folder
        Private ReadOnly _path As String

        Public Sub New(ByVal path As String)
            If Not System.IO.Directory.Exists(path) Then Throw New System.IO.DirectoryNotFoundException(path)
            _path = path
        End Sub

        ''' <summary>The files directly in this folder, not in its sub-folders.</summary>
        Public ReadOnly Property Files() As ICollection
            Get
                Return System.IO.Directory.GetFiles(_path)
            End Get
        End Property
    End Class

End Namespace
