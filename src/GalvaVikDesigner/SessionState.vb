''' <summary>
''' The designer's session values, such as "AppDirectory", the folder of the open application.
''' Whoever opens an application sets them; values are shared by the whole process.
''' </summary>
Public NotInheritable Class SessionState

    Private Shared ReadOnly _items As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Private Sub New()
    End Sub

    ''' <summary>The value under key, or Nothing. Setting Nothing removes it.</summary>
    Public Shared Property Item(ByVal key As String) As Object
        Get
            Dim value As Object = Nothing
            SyncLock _items
                _items.TryGetValue(key, value)
            End SyncLock
            Return value
        End Get
        Set(ByVal value As Object)
            SyncLock _items
                If value Is Nothing Then
                    _items.Remove(key)
                Else
                    _items(key) = value
                End If
            End SyncLock
        End Set
    End Property

    ''' <summary>The value under key as text, or Nothing when there is none.</summary>
    Public Shared Function ItemAsString(ByVal key As String) As String
        Dim value As Object = Item(key)
        If value Is Nothing Then Return Nothing
        Return value.ToString()
    End Function

End Class
