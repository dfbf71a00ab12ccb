' Stand-in for Microsoft.Practices.EnterpriseLibrary.Caching, which no package registry here
' serves. It holds only the members that CacheUtilsCommon and CacheUtilsCdf call: one in-memory
' cache manager per name, whose items expire through their ICacheItemExpiration list.
Namespace Microsoft.Practices.EnterpriseLibrary.Caching

    Public Enum CacheItemPriority
        High
    End Enum

    ''' <summary>Decides whether a cached item is still valid.</summary>
    Public Interface ICacheItemExpiration
        Function HasExpired() As Boolean
    End Interface

    ''' <summary>A cached value with the expirations it was added with.</summary>
    Public Class CacheItem
        Private ReadOnly _value As Object
        Private ReadOnly _expirations() As ICacheItemExpiration

        Public Sub New(ByVal value As Object, ByVal expirations() As ICacheItemExpiration)
            _value = value
            _expirations = expirations
        End Sub

        Public ReadOnly Property Value() As Object
            Get
                Return _value
            End Get
        End Property

        ''' <summary>True once any of its expirations has expired.</summary>
        Public Function HasExpired() As Boolean
            If _expirations IsNot Nothing Then
                For Each expiration As ICacheItemExpiration In _expirations
                    If expiration IsNot Nothing AndAlso expiration.HasExpired() Then Return True
                Next
            End If
            Return False
        End Function
    End Class

    ''' <summary>An in-memory cache keyed by string; safe to use from several threads.</summary>
    Public Class CacheManager
        Private ReadOnly _items As New Dictionary(Of String, CacheItem)

        ''' <summary>Adds or replaces the item under key. refreshAction is not used here.</summary>
        Public Sub Add(ByVal key As String, ByVal value As Object, ByVal scavengingPriority As CacheItemPriority, ByVal refreshAction As Object, ByVal ParamArray expirations() As ICacheItemExpiration)
            SyncLock _items
                _items(key) = New CacheItem(value, expirations)
            End SyncLock
        End Sub

        ''' <summary>The stored item, expired or not, or Nothing when there is none.</summary>
        Public Function GetItem(ByVal key As String) As CacheItem
            Dim item As CacheItem = Nothing
            SyncLock _items
                _items.TryGetValue(key, item)
            End SyncLock
            Return item
        End Function

        Public Sub Remove(ByVal key As String)
            SyncLock _items
                _items.Remove(key)
            End SyncLock
        End Sub

        Public Sub Flush()
            SyncLock _items
                _items.Clear()
            End SyncLock
        End Sub
    End Class

    Public NotInheritable Class CacheFactory
        Private Shared ReadOnly _managers As New Dictionary(Of String, CacheManager)

        Private Sub New()
        End Sub

        ''' <summary>One manager per name, made on first request.</summary>
        Public Shared Function GetCacheManager(ByVal cacheManagerName As String) As CacheManager
            SyncLock _managers
                If Not _managers.ContainsKey(cacheManagerName) Then _managers(cacheManagerName) = New CacheManager()
                Return _managers(cacheManagerName)
            End SyncLock
        End Function
    End Class

End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.Caching.Expirations

    ''' <summary>
    ''' Expires once the file's last write time differs from the one seen when it was made, or the
    ''' file is gone.
    ''' </summary>
    Public Class FileDependency
        Implements ICacheItemExpiration

        Private ReadOnly _fileName As String
        Private ReadOnly _lastModified As DateTime

        Public Sub New(ByVal fullFileName As String)
            _fileName = System.IO.Path.GetFullPath(fullFileName)
            _lastModified = System.IO.File.GetLastWriteTime(_fileName)
        End Sub

        Public Function HasExpired() As Boolean Implements ICacheItemExpiration.HasExpired
            If Not System.IO.File.Exists(_fileName) Then Return True
            Return System.IO.File.GetLastWriteTime(_fileName) <> _lastModified
        End Function
    End Class

End Namespace
