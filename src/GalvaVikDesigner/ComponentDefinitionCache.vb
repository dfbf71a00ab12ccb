Public Class ComponentDefinitionCache
    Public Shared Function GetComponentDefinition(ByVal cdfPath As String, ByVal writeMode As Boolean) As Cdf.ComponentDefinition
        ' writeMode is not passed on, so the result depends only on cdfPath.
        Return CacheUtilsCdf.GetComponentDefinition(cdfPath)
    End Function
End Class
