' Stand-in for the maker's BaseClasses library, which no registry serves. It holds only the
' members that the designer calls: the base of CustomError and a few string and file helpers.
Namespace BaseClasses

    ''' <summary>An exception that carries the message it was made with.</summary>
    Public Class BaseCustomError
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace BaseClasses.Utils

    Public NotInheritable Class StringUtils
        Private Sub New()
        End Sub

        Public Shared Function InvariantUCase(ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.ToUpperInvariant()
        End Function

        Public Shared Function InvariantLCase(ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.ToLowerInvariant()
        End Function
    End Class

    Public NotInheritable Class FileUtils
        Private Sub New()
        End Sub

        ''' <summary>Sets or clears the read-only flag; a missing file is left alone.</summary>
        Public Shared Sub SetFileReadOnly(ByVal fileName As String, ByVal bReadOnly As Boolean)
            If String.IsNullOrEmpty(fileName) OrElse Not System.IO.File.Exists(fileName) Then Exit Sub
            Dim attributes As System.IO.FileAttributes = System.IO.File.GetAttributes(fileName)
            If bReadOnly Then
                attributes = attributes Or System.IO.FileAttributes.ReadOnly
            Else
                attributes = attributes And Not System.IO.FileAttributes.ReadOnly
            End If
            System.IO.File.SetAttributes(fileName, attributes)
        End Sub

        ''' <summary>True when the existing file has every one of the given attributes.</summary>
        Public Shared Function IsFileHasAttributes(ByVal fileName As String, ByVal attributes As System.IO.FileAttributes) As Boolean
            If String.IsNullOrEmpty(fileName) OrElse Not System.IO.File.Exists(fileName) Then Return False
            Return (System.IO.File.GetAttributes(fileName) And attributes) = attributes
        End Function
    End Class

End Namespace
