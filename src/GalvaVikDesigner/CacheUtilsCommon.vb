' Caches file contents through the Enterprise Library caching block, keyed by full path and
' expired when the file changes on disk. GetFile is the main path: it asks GetData for the entry,
' and GetData discards expired items. On a miss, GetFile reads the file and stores the text with a
' FileDependency through AddCacheItem and Add. Every lookup, add and removal first routes its key
' through the nested CacheManager, which picks one of two lazily created managers by the path's
' folder and extension.
Imports System.Xml
Imports Microsoft.Practices.EnterpriseLibrary.Caching
Imports Microsoft.Practices.EnterpriseLibrary.Caching.Expirations

Public NotInheritable Class CacheUtilsCommon

    Private Shared ReadOnly Lock As New Object
#Region "Constructor Functions"

    Private Sub New()
        ' This class cannot be instantiated, just like a module. It is just a wrapper over EntLib.
    End Sub

#End Region

#Region "Shared and Instance Methods"

    Class CacheManager

        ''' <summary>
        ''' Each stays Nothing until GetCacheManager first routes a path to it, so Flush skips a
        ''' manager that was never used.
        ''' </summary>
        Shared _CM, _CM2 As Microsoft.Practices.EnterpriseLibrary.Caching.CacheManager
        ''' <summary>
        ''' Looks only at the immediate parent folder, case-insensitively, and at the extension,
        ''' case-sensitively. C:\App\Data Access Layer\Orders.xml gives True. Orders.XML in the same
        ''' folder gives False, and so does Orders.xml one folder deeper.
        ''' </summary>
        Friend Shared Function IsTbfFile(ByVal filepath As String) As Boolean
            Dim fi As New System.IO.FileInfo(filepath)
            If fi.Directory.Name.ToLower = "data access layer" AndAlso fi.Extension = ".xml" Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' The factory is called once per manager, with its configured name, and later calls reuse
        ''' the stored instance. A store and a later lookup must pass the same path string to reach
        ''' the same manager and key.
        ''' </summary>
        Friend Shared Function GetCacheManager(ByVal filepath As String) As Microsoft.Practices.EnterpriseLibrary.Caching.CacheManager
            If IsTbfFile(filepath) Then
                If IsNothing(_CM) Then _CM = Microsoft.Practices.EnterpriseLibrary.Caching.CacheFactory.GetCacheManager("Table Definition File")
                Return _CM
            End If
            If IsNothing(_CM2) Then _CM2 = Microsoft.Practices.EnterpriseLibrary.Caching.CacheFactory.GetCacheManager("Default File")
            Return _CM2
        End Function
        Friend Shared Sub Flush()
            If Not _CM Is Nothing Then _CM.Flush()
            If Not _CM2 Is Nothing Then _CM2.Flush()
        End Sub
    End Class

    Friend Shared Function GetItem(ByVal filepath As String) As CacheItem
        Return CacheManager.GetCacheManager(filepath).GetItem(filepath)
    End Function
    Friend Shared Sub Remove(ByVal filepath As String)
        CacheManager.GetCacheManager(filepath).Remove(filepath)
    End Sub

    ''' <summary>
    ''' The path is used as the key exactly as given, and no refresh action is registered. Callers
    ''' that want GetFile to find the entry must pass the full path, as AddCacheItem does.
    ''' </summary>
    Public Shared Sub Add(ByVal filepath As String, ByVal value As Object, ByVal scavengingPriority As CacheItemPriority, ByVal ParamArray expirations() As ICacheItemExpiration)
        CacheManager.GetCacheManager(filepath).Add(filepath, value, scavengingPriority, Nothing, expirations)
    End Sub

    ''' <summary>
    ''' With bCheckExpirations, an expired entry is reported as Nothing but left in the cache. With
    ''' False, the entry comes back as stored.
    ''' </summary>
    Private Shared Function GetItem(ByVal filepath As String, ByVal bCheckExpirations As Boolean) As CacheItem
        Dim citem As CacheItem = CacheUtilsCommon.GetItem(filepath)

        If bCheckExpirations Then
            If IsHasExpired(citem) Then
                Return Nothing
            End If
        End If
        Return citem
    End Function

    ''' <summary>
    ''' Unlike the GetItem overload, this also removes an expired entry, and a failed removal still
    ''' yields Nothing.
    ''' </summary>
    Private Shared Function GetData(ByVal filepath As String, ByVal bCheckExpirations As Boolean) As Object
        Dim citem As CacheItem = CacheUtilsCommon.GetItem(filepath)

        If bCheckExpirations Then
            If IsHasExpired(citem) Then
                ' Need to call remove otherwise we may start storing 
                ' a whole bunch of orphaned data.
                Try
                    Remove(filepath)
                Catch ex As Exception
                    ' Ignore
                End Try
                Return Nothing
            End If
        End If

        If IsNothing(citem) Then
            Return Nothing
        End If

        Return citem.Value
    End Function

    ''' <summary>
    ''' Skips the expiration check, so an expired entry still counts as present. True means
    ''' something was stored under the key and has now been removed.
    ''' </summary>
    Private Shared Function RemoveItem(ByVal filepath As String) As Boolean
        Dim citem As CacheItem = CacheUtilsCommon.GetItem(filepath, False)

        If IsNothing(citem) Then
            Return False
        Else
            CacheUtilsCommon.Remove(filepath)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Makes sure that a cache item is truly expired.
    ''' </summary>
    Private Shared Function IsHasExpired(ByVal citem As CacheItem) As Boolean
        ' A missing item counts as not expired, which lets GetData fall through to its own Nothing
        ' check.
        If IsNothing(citem) Then
            Return False
        End If

        ' Let ent lib determine if expired.
        If citem.HasExpired Then
            Return True
        End If

        Return False
    End Function

    Public Shared Sub Flush()

        CacheManager.Flush()

    End Sub

#End Region

#Region "XmlDocument"

    Private Shared Function CreateKeyForXmlDocument(ByVal definitionString As String) As String
        Return ("XmlDocument:" & definitionString)
    End Function

    Private Shared Function GetCachedXmlDocument(ByVal filepath As String) As XmlDocument
        ' DirectCast passes Nothing through for a miss or an expired entry, but throws
        ' InvalidCastException if the stored value is not an XmlDocument.
        Return DirectCast(GetData(filepath, True), XmlDocument)
    End Function

    Private Shared Function CreateXmlDocument(ByVal xmlString As String) As XmlDocument
        Dim xdocTemp As New XmlDocument
        xdocTemp.LoadXml(xmlString)

        Return xdocTemp

    End Function

    Public Shared Function GetXmlDocument(ByVal xmlString As String, ByVal bGetClonedNode As Boolean) As XmlDocument
        Dim xdoc As XmlDocument

        ' Each call parses xmlString into a new document, so no two callers share an instance.
        ' LoadXml throws XmlException on malformed text.
        xdoc = CreateXmlDocument(xmlString)

        Return xdoc
    End Function

#End Region

#Region "File"

    Private Shared Function GetCachedFile(ByVal filepath As String) As String
        ' On a miss GetData returns Nothing and CStr keeps it Nothing, which is what GetFile tests
        ' for. A cached empty string counts as a hit.
        Return CStr(GetData(System.IO.Path.GetFullPath(filepath), True))
    End Function

    ''' <summary>
    ''' The key is the full path, under which GetFile and RemoveFile look it up. FileDependency
    ''' expires the entry once the file changes on disk, and the next GetFile then rereads it.
    ''' High priority makes scavenging evict it after lower-priority items.
    ''' </summary>
    Private Shared Sub AddCacheItem(ByVal filepath As String, ByVal item As String)
        filepath = System.IO.Path.GetFullPath(filepath)
        Dim dependency As New FileDependency(filepath)

        CacheUtilsCommon.Add(filepath, item, CacheItemPriority.High, New ICacheItemExpiration() {dependency})
    End Sub

    Private Shared Function CreateFileContent(ByVal filePath As String) As String
        Dim strRet As String
        strRet = SharedUtils.GetFileContent(filePath)
        Return strRet
    End Function

    Public Shared Function GetFile(ByVal filePath As String) As String
        Dim strRet As String
        strRet = GetCachedFile(filePath)
        ' Only Nothing triggers a reread, and the freshly read content is returned whether or not
        ' it gets cached.
        If IsNothing(strRet) Then
            strRet = CreateFileContent(filePath)
            ' The extension is lowercased here, so Page.ASPX is cached. IsTbfFile compares the
            ' extension as is, so Data Access Layer\T.XML lands in the default manager.
            Dim ext As String = System.IO.Path.GetExtension(filePath).ToLower()
            Select Case ext
                Case ".vb", ".cs", ".aspx", ".ascx", ".xml"
                    AddCacheItem(filePath, strRet)
            End Select
        End If
        Return strRet
    End Function

    Public Shared Sub RemoveFile(ByVal filePath As String)
        ' The full path matches the key AddCacheItem used, and a path with no entry is ignored.
        RemoveItem(System.IO.Path.GetFullPath(filePath))
    End Sub


#End Region

End Class
