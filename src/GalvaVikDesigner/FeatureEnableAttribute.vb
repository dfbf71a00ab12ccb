''' <summary>
''' Names the licensed feature a property belongs to; SharedUtils.IsFeatureEnable reads it.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class FeatureEnableAttribute
    Inherits Attribute

    Private ReadOnly _featureName As String

    Public Sub New(ByVal featureName As String)
        _featureName = featureName
    End Sub

    Public ReadOnly Property FeatureName() As String
        Get
            Return _featureName
        End Get
    End Property

End Class
