' Loads one web.config into an XmlDocument and offers get, set and remove helpers that edit that
' document in memory. Nothing reaches disk until Save writes the whole document back to the same
' path. The constructor checks that the file exists, reads and parses it, and registers the prefix
' "P" when the root is namespaced. Most helpers find the root's system.web child and then one
' named child below it, each lookup taking the first matching element.
' AppendAppSettingsInWebConfig works separately through the configuration API, copying appSettings
' keys from one web.config into another.
Imports System.IO
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Web
Imports System.Xml

Friend Class WebConfigSettings

    Friend Const WebConfigSystemSettingGlobalization As String = "globalization"
    Friend Const WebConfigurationAppSettings As String = "appSettings"
    Friend Const WebConfigurationSystemWeb As String = "system.web"
    ''' <summary>
    ''' This is the same prefix the constructor registers for a namespace-qualified root, and XPath
    ''' queries made through NamespaceManager must use it.
    ''' </summary>
    Private Const PREFIX As String = "P"

    Friend Const PARTIAL_PROVIDER_NAME As String = "ElementsProvider"
    Friend Const PARTIAL_TYPE_NAME As String = "Custom"
    Friend Const PROVIDER_CLASS_NAME As String = "MenuXmlSiteMapProvider"

    Private _filePath As String = ""

    Private _configXML As XmlDocument
    Private _namespaceManager As XmlNamespaceManager = Nothing

    Friend ReadOnly Property XMLDoc() As XmlDocument
        Get
            Return _configXML
        End Get
    End Property

    ''' <summary>
    ''' Shared members hold one value per process, read and replaced alike by every instance.
    ''' ConfigContent starts as Nothing, while the section properties start as new, empty sections.
    ''' </summary>
    Private Shared _ConfigContent As System.Configuration.Configuration

    Friend Shared Property ConfigContent() As System.Configuration.Configuration
        Get
            Return _ConfigContent
        End Get
        Set(ByVal value As System.Configuration.Configuration)
            _ConfigContent = value
        End Set
    End Property

    Private Shared _SiteMapContent As New SiteMapSection
    Friend Shared Property SiteMapContent() As SiteMapSection
        Get
            Return _SiteMapContent
        End Get
        Set(ByVal value As SiteMapSection)
            _SiteMapContent = value
        End Set
    End Property

    Private Shared _ConnectionStrings As New ConnectionStringsSection
    Friend Shared Property ConnectionStrings() As ConnectionStringsSection
        Get
            Return _ConnectionStrings
        End Get
        Set(ByVal value As ConnectionStringsSection)
            _ConnectionStrings = value
        End Set
    End Property

    Private Shared _ConnectionStringsToRemove As New ConnectionStringsSection
    Friend Shared Property ConnectionStringsToRemove() As ConnectionStringsSection
        Get
            Return _ConnectionStringsToRemove
        End Get
        Set(ByVal value As ConnectionStringsSection)
            _ConnectionStringsToRemove = value
        End Set
    End Property

    Private Shared _RoleManagerSection As New RoleManagerSection
    Friend Shared Property RoleManagerSection() As RoleManagerSection
        Get
            Return _RoleManagerSection
        End Get
        Set(ByVal value As RoleManagerSection)
            _RoleManagerSection = value
        End Set
    End Property

    Shared recoverMsg As String = "Please recover this file using editors such as Microsoft Visual Studio " & vbCrLf & _
                                                        "and then click 'Try Again'. Click 'Close All' to close the application." & vbCrLf

    ''' <summary>
    ''' The file must exist before parsing; a missing file throws a plain Exception whose message
    ''' carries the full path.
    ''' </summary>
    Friend Sub New(ByVal finfo As FileInfo)


        Dim filePathtemp As String = finfo.FullName
        Dim message As String
        If Not File.Exists(filePathtemp) Then
            message = String.Concat("The Web.Config file [", filePathtemp, "] does not exist.  Please recover the web.config.")
            Throw New Exception(message)
        End If

        Me._filePath = filePathtemp

        ' The loop body runs at most once. Success exits the loop, and a read or parse failure is
        ' rethrown as a new Exception with the original message embedded in its text.
        While True
            Try
                Me._configXML = CreateXmlDocument((GetFileContent(Me._filePath)))
                Exit While
            Catch ex As Exception
                message = String.Concat("The following error happens on web.config:" & vbCrLf & vbCrLf & "  ", ex.Message, vbCrLf & vbCrLf, "Please fix this error and then click OK.")
                Throw New Exception(message)
            End Try
        End While

        ' A root without a namespace leaves NamespaceManager Nothing, so callers building
        ' namespaced XPath must check for that first.
        If (Not Me._configXML.DocumentElement.NamespaceURI Is Nothing) AndAlso (Me._configXML.DocumentElement.NamespaceURI.Trim <> "") Then
            Me._namespaceManager = New XmlNamespaceManager(Me._configXML.NameTable)
            Me._namespaceManager.AddNamespace("P", Me._configXML.DocumentElement.NamespaceURI)
        End If
    End Sub

    Friend ReadOnly Property FilePath() As String
        Get
            Return Me._filePath
        End Get
    End Property

    Friend ReadOnly Property NamespaceManager() As XmlNamespaceManager
        Get
            Return Me._namespaceManager
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when system.web or the element is missing, but an empty string when the
    ''' element exists without the attribute. Example: with &lt;globalization culture="fr-FR"/&gt;,
    ''' GetSystemSetting("globalization", "culture") gives "fr-FR", and asking for "uiCulture" gives
    ''' "".
    ''' </summary>
    Friend Function GetSystemSetting(ByVal element As String, ByVal key As String) As String
        Dim systemWeb As XmlElement = Me._configXML.DocumentElement.Item(WebConfigurationSystemWeb)
        If IsNothing(systemWeb) Then Return Nothing

        Dim settingElement As XmlElement = systemWeb.Item(element)
        If (Not IsNothing(settingElement)) Then
            Return settingElement.GetAttribute(key)
        Else
            Return Nothing
        End If
    End Function

    Friend Function GetSystemElement(ByVal element As String) As XmlNode

        Dim systemWeb As XmlNode = Me._configXML.DocumentElement.Item(WebConfigurationSystemWeb)
        If IsNothing(systemWeb) Then Return Nothing

        Dim settingElement As XmlNode = systemWeb.Item(element)

        Return settingElement
    End Function

    ''' <summary>
    ''' The depth is set by how many names are non-empty. RemoveSystemSetting("pages", "controls")
    ''' removes the first controls element under system.web/pages and leaves pages in place. A
    ''' missing level at any depth returns without changes.
    ''' </summary>
    Friend Sub RemoveSystemSetting(ByVal element As String, Optional ByVal element2 As String = "", Optional ByVal element3 As String = "")
        Dim xnode As XmlNode = Me._configXML.DocumentElement.Item(WebConfigurationSystemWeb)
        If IsNothing(xnode) Then Return 'nothing to remove
        Dim xnode1 As XmlNode = xnode.Item(element)
        If IsNothing(xnode1) Then Return 'nothing to remove
        If element2 = "" Then
            xnode.RemoveChild(xnode1)
            Return
        End If
        Dim xnode2 As XmlNode = xnode1.Item(element2)
        If IsNothing(xnode2) Then Return  'nothing to remove
        If element3 = "" Then
            xnode1.RemoveChild(xnode2)
            Return
        End If
        Dim xnode3 As XmlNode = xnode2.Item(element3)
        If IsNothing(xnode3) Then Return 'nothing to remove
        xnode2.RemoveChild(xnode3)
        Return
    End Sub

    ''' <summary>
    ''' system.web must be present here, because it is indexed without a check. Only a missing pages
    ''' element or inner element yields Nothing, and attribute lookup then behaves as in
    ''' GetSystemSetting.
    ''' </summary>
    Friend Function GetPagesSetting(ByVal element As String, ByVal key As String) As String
        Dim systemWeb As XmlNode = Me._configXML.DocumentElement.Item(WebConfigurationSystemWeb)
        Dim xnode As XmlNode = systemWeb("pages")
        If IsNothing(xnode) Then Return Nothing

        Dim settingElement As XmlElement = xnode.Item(element)
        If (Not IsNothing(settingElement)) Then
            Return settingElement.GetAttribute(key)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' LoadXml throws on malformed text, and the constructor turns that into its error message.
    ''' </summary>
    Friend Shared Function CreateXmlDocument(ByVal xmlString As String) As XmlDocument
        Dim xMLDocument As XmlDocument = New XmlDocument
        xMLDocument.LoadXml(xmlString)
        Return xMLDocument
    End Function

    Friend Function GetConfigurationElement(ByVal element As String) As XmlNode
        Dim xnode As XmlNode = Me._configXML.DocumentElement.Item(element)
        Return xnode
    End Function

    ''' <summary>
    ''' A missing element is created empty and appended after the existing children of system.web,
    ''' and SetAttribute overwrites an existing value. False is returned only when system.web itself
    ''' is missing.
    ''' </summary>
    Friend Function SetSystemSetting(ByVal element As String, ByVal key As String, ByVal value As String) As Boolean
        Dim systemWeb As XmlElement = Me._configXML.DocumentElement.Item(WebConfigurationSystemWeb)
        If IsNothing(systemWeb) Then Return False
        Dim settingElement As XmlElement = systemWeb.Item(element)
        If IsNothing(settingElement) Then
            settingElement = Me._configXML.CreateElement(element)
            systemWeb.AppendChild(settingElement)
        End If
        settingElement.SetAttribute(key, value)
        Return True
    End Function

    ''' <summary>
    ''' ImportNode makes a deep copy owned by this document, because a node from another document
    ''' cannot be inserted directly. The lookup uses the element argument, not the node's own name.
    ''' The copy takes the old node's place, or goes last when there is none.
    ''' </summary>
    Friend Function SetSystemElement(ByVal element As String, ByVal value As XmlNode) As Boolean
        Dim systemWeb As XmlElement = Me._configXML.DocumentElement.Item(WebConfigurationSystemWeb)
        If IsNothing(systemWeb) Then Return False

        value = Me._configXML.ImportNode(value, True)
        Dim settingElement As XmlNode = systemWeb.Item(element)
        If IsNothing(settingElement) Then
            systemWeb.AppendChild(value)
        Else
            systemWeb.ReplaceChild(value, settingElement)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses the same replace-or-append logic as SetSystemElement, one level up among the root's
    ''' direct children, and returns True on every path that finishes.
    ''' </summary>
    Friend Function SetConfigurationElement(ByVal element As String, ByVal value As XmlNode) As Boolean
        value = Me._configXML.ImportNode(value, True)
        Dim xNode2 As XmlNode = Me._configXML.DocumentElement.Item(element)
        If IsNothing(xNode2) Then
            Me._configXML.DocumentElement.AppendChild(value)
        Else
            Me._configXML.DocumentElement.ReplaceChild(value, xNode2)
        End If
        Return True
    End Function

    ''' <summary>
    ''' add assembly reference to web.config. For example, adding Lightbox to web.config.
    ''' </summary>
    Friend Function AddAssemblyReference(ByVal reference As String, ByVal assemblyName As String) As Boolean
        ' A blank reference or assemblyName returns False before any change is made.
        If reference Is Nothing OrElse reference.Trim = "" OrElse assemblyName Is Nothing OrElse assemblyName.Trim = "" Then Return False
        Dim result As Boolean
        Try

            Dim comp As XmlElement = GetSystemElement("compilation")

            If comp Is Nothing Then
                Dim compDoc As XmlDocument = New XmlDocument
                compDoc.LoadXml("<compilation>" & vbCrLf & "</compilation>")
                Dim xnodeComp As XmlNode = compDoc.DocumentElement
                xnodeComp = Me._configXML.ImportNode(xnodeComp, True)
                SetSystemElement("compilation", xnodeComp)
                ' SetSystemElement inserts its own imported copy, so the element is fetched again
                ' to get the node that is actually in the document.
                comp = GetSystemElement("compilation")
            End If
            Dim assmbDone As Boolean = False
            ' Every assemblies child is checked. Both the existing XML and assemblyName are
            ' lowercased, and the test is a substring match.
            For Each assmbNode As XmlNode In DirectCast(comp, XmlElement).ChildNodes
                If assmbNode.Name.ToLowerInvariant = "assemblies" Then
                    assmbDone = True

                    ' Example: assemblyName "System.Web" counts as present when the existing XML
                    ' already lists "System.Web.Extensions", so nothing is appended. Each
                    ' assemblies element found is checked and may receive its own copy of
                    ' reference.
                    If Not assmbNode.InnerXml Is Nothing AndAlso Not assmbNode.InnerXml.ToLowerInvariant.Contains(assemblyName.ToLowerInvariant) Then
                        Dim xMLDocument As XmlDocument = New XmlDocument
                        ' reference must parse as one well-formed element; a parse error is caught
                        ' below and returns False.
                        xMLDocument.LoadXml(reference)
                        Dim xnode As XmlNode = xMLDocument.DocumentElement
                        xnode = Me._configXML.ImportNode(xnode, True)
                        assmbNode.AppendChild(xnode)
                    End If
                End If
            Next

            ' With no assemblies element, one is built around reference and appended to
            ' compilation.
            If Not assmbDone Then
                Dim assmbStr As String = "<assemblies>" & vbCrLf & reference & vbCrLf & "</assemblies>"
                Dim xMLDoc As XmlDocument = New XmlDocument
                xMLDoc.LoadXml(assmbStr)
                Dim xnode As XmlNode = xMLDoc.DocumentElement
                xnode = Me._configXML.ImportNode(xnode, True)
                comp.AppendChild(xnode)
            End If

            result = True
        Catch ex As Exception
            ' Any failure returns False, but changes made to the document before it stay in memory
            ' and are written by a later Save.
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes the whole document to the path given at construction. It returns True or throws,
    ''' wrapping the error as the inner exception.
    ''' </summary>
    Friend Function Save(Optional ByVal overwrite As Boolean = False) As Boolean
        Try
            Me._configXML.Save(Me._filePath)
            Return True
        Catch exception As Exception
            Throw New Exception(("Unable to save application settings: " & exception.Message), exception)
        End Try
    End Function

    ''' <summary>
    ''' The web.config file in the second location will be append in to the web.config file in the
    ''' original location
    ''' </summary>
    Public Shared Sub AppendAppSettingsInWebConfig(ByVal origFilePath As String, ByVal newFilePath As String)
        ' Each path is mapped as the physical directory of an application-root virtual directory
        ' and opened through the web configuration API. Only keys missing from the first file are
        ' copied, and values already there are never overwritten.
        Try
            Dim filemap1 As New Web.Configuration.WebConfigurationFileMap
            Dim filemap2 As New Web.Configuration.WebConfigurationFileMap
            Dim dirMapping1 As New Web.Configuration.VirtualDirectoryMapping(origFilePath, True)
            Dim dirMapping2 As New Web.Configuration.VirtualDirectoryMapping(newFilePath, True)
            filemap1.VirtualDirectories.Add("/oVirDir", dirMapping1)
            filemap2.VirtualDirectories.Add("/nVirDir", dirMapping2)
            Dim config1 As System.Configuration.Configuration = System.Web.Configuration.WebConfigurationManager.OpenMappedWebConfiguration(filemap1, "/oVirDir")
            Dim config2 As System.Configuration.Configuration = System.Web.Configuration.WebConfigurationManager.OpenMappedWebConfiguration(filemap2, "/nVirDir")
            If config2 Is Nothing Or config1 Is Nothing Then
                Return
            End If
            Dim appSec1 As AppSettingsSection = config1.AppSettings
            Dim appSec2 As AppSettingsSection = config2.AppSettings

            For Each key2 As KeyValueConfigurationElement In appSec2.Settings
                Dim added As Boolean = False
                For Each key1 As KeyValueConfigurationElement In appSec1.Settings
                    ' Keys are compared case-insensitively after trimming, so "Theme " in the new
                    ' file matches "theme" in the original and is skipped.
                    If key1.Key.ToLower.Trim = key2.Key.ToLower.Trim Then
                        added = True
                    End If
                Next
                If added = False Then
                    appSec1.Settings.Add(key2)
                End If

            Next
            ' The original file's read-only flag is cleared before saving, and Modified mode
            ' writes only changed settings. Any failure is replaced by an ArgumentException with a
            ' fixed message, so the original error text is not passed on.
            SPUpdateLib.SetFileReadOnly(config1.FilePath, False)
            config1.Save(ConfigurationSaveMode.Modified)
        Catch ex As Exception
            Throw (New ArgumentException("The Web.Config file could not be updated."))
        End Try

    End Sub

    Private Shared Function GetFileContent(ByVal path As String) As String
        Dim reader As StreamReader = Nothing
        Try
            ' This StreamReader constructor reads UTF-8 unless the file starts with a byte order
            ' mark that names another encoding.
            reader = New StreamReader(path, System.Text.Encoding.UTF8)
            Return reader.ReadToEnd
        Finally
            ' Close errors are swallowed so they cannot replace the content being returned or an
            ' exception already in flight.
            If Not IsNothing(reader) Then
                Try
                    reader.Close()
                Catch
                End Try
            End If
        End Try
    End Function

End Class
