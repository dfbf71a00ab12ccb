Public Class ComponentDefinitionCache
    Public Shared Function GetComponentDefinition(ByVal cbfPath As String, ByVal writeMode As Boolean) As Cdf.ComponentDefinition
        ' writeMode is not passed on, so the result depends only on cbfPath.
        Return CacheUtilsCdf.GetComponentDefinition(cbfPath)
    End Function
End Class
