Imports System.IO

''' <summary>A fresh folder under the system temp folder, removed on Dispose.</summary>
Public Class TestFolder
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "gv-" + Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path)
    End Sub

    ''' <summary>Writes text to a file under the folder, making its folders, and returns its path.</summary>
    Public Function Write(ByVal relativePath As String, ByVal text As String) As String
        Dim file As String = IO.Path.Combine(Path, relativePath)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each file As String In Directory.GetFiles(Path, "*", SearchOption.AllDirectories)
            IO.File.SetAttributes(file, FileAttributes.Normal)
        Next
        Directory.Delete(Path, True)
    End Sub
End Class
