' Stand-in for the SharePoint host, which cannot be had here. It holds only the members that
' SPForDesigner calls, plus the constructors a host uses to build a farm. It rebuilds nothing of
' SharePoint's own behaviour: it records what the feature receiver registers, updates and
' applies, and web.config itself is never written.
Imports System.Collections.ObjectModel
Imports Microsoft.SharePoint.Administration

Namespace Microsoft.SharePoint

    Public MustInherit Class SPFeatureReceiver
        Public MustOverride Sub FeatureActivated(ByVal properties As SPFeatureReceiverProperties)
        Public MustOverride Sub FeatureDeactivating(ByVal properties As SPFeatureReceiverProperties)
        Public MustOverride Sub FeatureInstalled(ByVal properties As SPFeatureReceiverProperties)
        Public MustOverride Sub FeatureUninstalling(ByVal properties As SPFeatureReceiverProperties)
    End Class

    Public Class SPFeatureDefinition
        Public Sub New(ByVal displayName As String)
            Me.DisplayName = displayName
        End Sub

        Public ReadOnly Property DisplayName As String
    End Class

    ''' <summary>A feature activated on its parent: a web, site, site collection, web application, web service or farm.</summary>
    Public Class SPFeature
        Public Sub New(ByVal definition As SPFeatureDefinition, ByVal parent As Object)
            Me.Definition = definition
            Me.Parent = parent
        End Sub

        Public ReadOnly Property Definition As SPFeatureDefinition
        Public ReadOnly Property Parent As Object
    End Class

    Public Class SPFeatureReceiverProperties
        Public Sub New(ByVal feature As SPFeature)
            Me.Feature = feature
        End Sub

        Public ReadOnly Property Feature As SPFeature

        Public ReadOnly Property Definition As SPFeatureDefinition
            Get
                Return Feature.Definition
            End Get
        End Property
    End Class

    Public Class SPSite
        Public Sub New(ByVal url As String, ByVal webApplication As SPWebApplication)
            Me.Url = url
            Me.WebApplication = webApplication
        End Sub

        Public ReadOnly Property Url As String
        Public ReadOnly Property WebApplication As SPWebApplication
    End Class

    Public Class SPWeb
        Public Sub New(ByVal site As SPSite)
            Me.Site = site
        End Sub

        Public ReadOnly Property Site As SPSite
    End Class

    Public NotInheritable Class SPSecurity
        Public Delegate Sub CodeToRunElevated()

        Private Sub New()
        End Sub

        ''' <summary>Runs the code at once, on the caller's account.</summary>
        Public Shared Sub RunWithElevatedPrivileges(ByVal secureCode As CodeToRunElevated)
            secureCode()
        End Sub
    End Class

End Namespace

Namespace Microsoft.SharePoint.Administration

    Public Enum SPUrlZone
        [Default]
    End Enum

    Public Class SPIisSettings
        Public Sub New(ByVal path As String)
            Me.Path = New System.IO.DirectoryInfo(path)
        End Sub

        ''' <summary>The physical folder of the site.</summary>
        Public ReadOnly Property Path As System.IO.DirectoryInfo
    End Class

    Public Class SPWebConfigModification
        Public Enum SPWebConfigModificationType
            EnsureChildNode
            EnsureAttribute
            EnsureSection
        End Enum

        Public Sub New(ByVal name As String, ByVal xpath As String)
            Me.Name = name
            Me.Path = xpath
        End Sub

        Public Property Name As String
        Public Property Path As String
        Public Property Owner As String
        Public Property Sequence As UInteger
        Public Property Type As SPWebConfigModificationType
        Public Property Value As String
    End Class

    Public Class SPWebApplication
        ''' <param name="url">The address its sites are reached at, which Lookup matches.</param>
        ''' <param name="iisPath">The site's physical folder, set for the Default zone.</param>
        Public Sub New(ByVal url As Uri, ByVal iisPath As String)
            Me.Url = url
            IisSettings.Add(SPUrlZone.Default, New SPIisSettings(iisPath))
        End Sub

        Public ReadOnly Property Id As Guid = Guid.NewGuid()
        Public ReadOnly Property Url As Uri
        Public ReadOnly Property IisSettings As New Dictionary(Of SPUrlZone, SPIisSettings)
        Public ReadOnly Property Features As New List(Of SPFeature)
        Public ReadOnly Property WebConfigModifications As New Collection(Of SPWebConfigModification)
        Public Property WebService As SPWebService

        ''' <summary>How many times Update has stored the modifications.</summary>
        Public Property UpdateCount As Integer

        Public Sub Update()
            UpdateCount += 1
        End Sub

        ''' <summary>The content service's web application that serves the address's host and port.</summary>
        Public Shared Function Lookup(ByVal requestUri As Uri) As SPWebApplication
            For Each app As SPWebApplication In SPWebService.ContentService.WebApplications
                If Uri.Compare(app.Url, requestUri, UriComponents.SchemeAndServer, UriFormat.Unescaped, StringComparison.OrdinalIgnoreCase) = 0 Then Return app
            Next
            Return Nothing
        End Function
    End Class

    Public Class SPSiteCollection
        Public Sub New(ByVal webApplication As SPWebApplication)
            Me.WebApplication = webApplication
        End Sub

        Public ReadOnly Property WebApplication As SPWebApplication
    End Class

    Public Class SPWebApplicationCollection
        Inherits KeyedCollection(Of Guid, SPWebApplication)

        Protected Overrides Function GetKeyForItem(ByVal item As SPWebApplication) As Guid
            Return item.Id
        End Function
    End Class

    Public Class SPWebService
        Private Shared ReadOnly _contentService As New SPWebService

        Public Shared ReadOnly Property ContentService As SPWebService
            Get
                Return _contentService
            End Get
        End Property

        Public ReadOnly Property WebApplications As New SPWebApplicationCollection

        ''' <summary>How many times the modifications have been applied.</summary>
        Public Property ApplyCount As Integer

        ''' <summary>Adds a web application to this service.</summary>
        Public Sub Add(ByVal webApplication As SPWebApplication)
            webApplication.WebService = Me
            WebApplications.Add(webApplication)
        End Sub

        Public Sub ApplyWebConfigModifications()
            ApplyCount += 1
        End Sub
    End Class

    Public Class SPServiceCollection
        Private ReadOnly _services As New List(Of Object)

        Public Sub Add(ByVal service As Object)
            _services.Add(service)
        End Sub

        Public Function GetValue(Of T)() As T
            Return _services.OfType(Of T)().FirstOrDefault()
        End Function
    End Class

    Public Class SPFarm
        Private Shared ReadOnly _local As New SPFarm

        Private Sub New()
            Services.Add(SPWebService.ContentService)
        End Sub

        Public Shared ReadOnly Property Local As SPFarm
            Get
                Return _local
            End Get
        End Property

        Public ReadOnly Property Services As New SPServiceCollection
    End Class

End Namespace
