' Caches ComponentDefinition objects in an Enterprise Library cache manager, keyed by a prefix
' plus the lower-cased file path. GetComponentDefinition looks the key up and treats an expired
' entry as a miss, removing it. On a miss it builds a new definition from the path and stores it
' with a file dependency, so a change to the file expires the entry. The cache manager is fetched
' lazily and shared by all callers; Flush clears every entry and RemoveComponentDefinition clears
' one.
Option Strict On
Option Explicit On
Imports System
Imports System.IO
Imports ComponentDefinition = GalvaVik.Designer.Cdf.ComponentDefinition
Imports CacheManager = Microsoft.Practices.EnterpriseLibrary.Caching.CacheManager
Imports CacheItem = Microsoft.Practices.EnterpriseLibrary.Caching.CacheItem
Imports CacheFactory = Microsoft.Practices.EnterpriseLibrary.Caching.CacheFactory
Imports BaseClasses.Utils
Imports Microsoft.Practices.EnterpriseLibrary.Caching
Imports Microsoft.Practices.EnterpriseLibrary.Caching.Expirations

Public NotInheritable Class CacheUtilsCdf
    Private Shared _CM As CacheManager

    Private Sub New()
        ' Make the constructor private to avoid instantiation
    End Sub

    Private Shared ReadOnly Lock As New Object
    Private Shared ReadOnly Property CM() As CacheManager
        Get
            ' The named cache manager is looked up once and then reused by every member through
            ' this property.
            If IsNothing(_CM) Then
                _CM = CacheFactory.GetCacheManager("Component Definition Object")
            End If
            Return _CM
        End Get
    End Property

    Private Shared Function GetItem(ByVal key As String, _
        ByVal bCheckExpirations As Boolean) As CacheItem

        Dim citem As CacheItem
        citem = CM.GetItem(key)

        ' With bCheckExpirations False an expired item is still returned, and that is the mode
        ' RemoveItem uses.
        If bCheckExpirations AndAlso IsHasExpired(citem) Then
            Return Nothing
        End If

        Return citem
    End Function

    Private Shared Function GetData(ByVal key As String, _
        ByVal bCheckExpirations As Boolean) As Object

        Dim citem As CacheItem
        citem = CM.GetItem(key)

        If bCheckExpirations AndAlso IsHasExpired(citem) Then
            ' A failed removal is swallowed; the caller still gets Nothing and treats the entry as
            ' a miss.
            Try
                CM.Remove(key)
            Catch e As Exception
                ' Ignore any error as removal of an expired object is optional.
            End Try
            Return Nothing
        End If

        If IsNothing(citem) Then
            Return Nothing
        End If

        Return citem.Value
    End Function

    Private Shared Function RemoveItem(ByVal key As String) As Boolean
        If Not IsNothing(GetItem(key, False)) Then
            CM.Remove(key)
            Return True
        End If
        Return False
    End Function

    Private Shared Function IsHasExpired(ByVal citem As CacheItem) As Boolean
        If IsNothing(citem) Then
            Return False
        End If

        If citem.HasExpired() Then
            Return True
        End If

        Return False
    End Function

    Private Shared Function CreateKeyForComponentDefinition(ByVal filePath As String) As String
        ' Lower-casing lets paths that differ only in case share an entry, e.g.
        ' "C:\Pages\Home.cdf" gives "ComponentDefinition:c:\pages\home.cdf"; the path is not made
        ' absolute here, so relative and absolute spellings of one file get separate keys.
        Return "ComponentDefinition:" & StringUtils.InvariantLCase(filePath)
    End Function

    Private Shared Function GetCachedComponentDefinition(ByVal key As String) As ComponentDefinition
        Return CType(GetData(key, True), ComponentDefinition)
    End Function

    Private Shared Sub AddCacheItem(ByVal key As String, ByVal item As ComponentDefinition, ByVal filePath As String)
        ' The dependency is built on the full path; the item gets High priority, no refresh
        ' action, and the file dependency as its only expiration.
        filePath = Path.GetFullPath(filePath)

        Dim expiration As Expirations.FileDependency = New FileDependency(filePath)
        Dim dependencies() As ICacheItemExpiration = {expiration}
        CM.Add(key, item, _
        CacheItemPriority.High, _
        Nothing, _
        dependencies)
    End Sub

    Private Shared Function CreateComponentDefinition(ByVal filePath As String) As ComponentDefinition
        Return New ComponentDefinition(filePath)
    End Function

    Public Shared Function GetComponentDefinition(ByVal filePath As String) As ComponentDefinition
        Dim definition As ComponentDefinition
        Dim keyForComponentDefinition As String = CreateKeyForComponentDefinition(filePath)
        definition = GetCachedComponentDefinition(keyForComponentDefinition)

        If IsNothing(definition) Then
            ' A miss covers entries that were never cached, have expired or were removed; the new
            ' definition is then added under the same key.
            definition = CreateComponentDefinition(filePath)
            AddCacheItem(keyForComponentDefinition, definition, filePath)
        End If

        Return definition
    End Function

    Public Shared Sub Flush()
        CM.Flush()
    End Sub

    Public Shared Sub RemoveComponentDefinition(ByVal filePath As String)
        Dim keyOfComponentDefinition As String = CreateKeyForComponentDefinition(filePath)
        RemoveItem(keyOfComponentDefinition)
        CacheUtilsCommon.RemoveFile(filePath)
    End Sub

End Class
