' Turns an XML fragment laid out like web.config into SharePoint web.config modifications for one
' web application. The fragment is held in three queues until it is applied. The constructor walks
' the fragment recursively. Elements with child nodes become EnsureSection entries, plus
' EnsureAttribute entries for their attributes. Elements without children become EnsureChildNode
' entries that carry their outer XML. Add registers every queue, persists the web application and
' applies the changes, while Remove deletes the stored matches of the attribute and child-node
' queues. CreateModification stamps the same owner on both paths, which is what lets Remove find
' what Add stored.
Imports System
Imports System.Web.Configuration
Imports System.Configuration
Imports System.IO
Imports System.Security
Imports System.Xml
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration


''' <summary>
''' This is to modify web.config
''' </summary>
Friend Class SPWebConfig

    ''' <summary>
    ''' One queued change. Name is the modification name (a node name or a selector such as
    ''' add[@name='x']), XPath is the parent path, and Value is the section name, the leaf's outer
    ''' XML, or the attribute value.
    ''' </summary>
    Private Structure ModificationEntry
        Dim Name As String
        Dim XPath As String
        Dim Value As String

        Sub New(ByVal nm As String, ByVal xp As String, ByVal val As String)
            Name = nm
            XPath = xp
            Value = val
        End Sub
    End Structure

    Private SectionEntries As New List(Of ModificationEntry)
    Private ChildNodeEntries As New List(Of ModificationEntry)
    Private AttributeEntries As New List(Of ModificationEntry)

    Public Sub New(ByVal xDoc As XmlDocument)
        ' FirstChild, not DocumentElement, is walked, so the fragment's root must be the
        ' document's first node. A leading XML declaration or comment has no element children and
        ' leaves every queue empty. Whatever the root is named, its children go under the path
        ' "configuration".
        For Each nd As XmlNode In xDoc.FirstChild.ChildNodes
            If nd.NodeType = XmlNodeType.Element Then Call AddModEntry(nd, "configuration")
        Next
    End Sub

    Private Sub AddModEntry(ByVal nd As XmlNode, ByVal xp As String)
        Dim nm As String = nd.Name
        ' HasChildNodes also counts text and comment nodes, so an element holding only text is
        ' queued as a section, not as a leaf.
        If nd.HasChildNodes Then
            Call AddSection(nm, xp, nm)
            ' A section's attributes are set one by one on the section's own path, while a leaf
            ' keeps its attributes inside its outer XML.
            For Each attr As XmlAttribute In nd.Attributes
                Call AddAttribute(attr.Name, xp & "/" & nm, attr.Value)
            Next
            For Each child As XmlNode In nd.ChildNodes
                If child.NodeType = XmlNodeType.Element Then Call AddModEntry(child, xp & "/" & nm)
            Next
        Else
            ' The first name or key attribute wins. The selector names the leaf's own element,
            ' with the key only when it has one.
            Dim keyNm As String = ""
            Dim keyVal As String = ""
            For Each attr As XmlAttribute In nd.Attributes
                Select Case attr.Name.ToLowerInvariant
                    Case "name", "key"
                        keyNm = attr.Name.ToLowerInvariant
                        keyVal = attr.Value
                        Exit For
                End Select
            Next
            ' Example: <add key="A" value="1"/> under appSettings gives the name add[@key='A'],
            ' the path configuration/appSettings and that element as the value. A leaf without
            ' name or key gets only its element name, so such siblings share one selector.
            Call AddChildNode(nm & If(keyNm = "", "", "[@" & keyNm & "='" & keyVal & "']"), xp, nd.OuterXml)
        End If
    End Sub

    Public Sub AddSection(ByVal nm As String, ByVal xp As String, ByVal val As String)
        If IsNothing(SectionEntries) Then SectionEntries = New List(Of ModificationEntry)
        SectionEntries.Add(New ModificationEntry(nm, xp, val))
    End Sub

    Public Sub AddChildNode(ByVal nm As String, ByVal xp As String, ByVal val As String)
        If IsNothing(ChildNodeEntries) Then ChildNodeEntries = New List(Of ModificationEntry)
        ChildNodeEntries.Add(New ModificationEntry(nm, xp, val))
    End Sub

    Public Sub AddAttribute(ByVal nm As String, ByVal xp As String, ByVal val As String)
        If IsNothing(AttributeEntries) Then AttributeEntries = New List(Of ModificationEntry)
        AttributeEntries.Add(New ModificationEntry(nm, xp, val))
    End Sub

    Public Sub Add(ByVal webApp As Administration.SPWebApplication)
        Dim sectionMod As SPWebConfigModification
        For Each WCE As ModificationEntry In SectionEntries
            sectionMod = CreateModification(WCE.Name, WCE.XPath, WCE.Value, SPWebConfigModification.SPWebConfigModificationType.EnsureSection)
            ' Modifications go to the web application looked up by webApp.Id in the content
            ' service, not to the passed object. The same lookup is used for Update and for
            ' applying.
            SPWebService.ContentService.WebApplications(webApp.Id).WebConfigModifications.Add(sectionMod)
        Next
        Dim childNodeMod As SPWebConfigModification
        For Each WCE As ModificationEntry In ChildNodeEntries
            childNodeMod = CreateModification(WCE.Name, WCE.XPath, WCE.Value, SPWebConfigModification.SPWebConfigModificationType.EnsureChildNode)
            SPWebService.ContentService.WebApplications(webApp.Id).WebConfigModifications.Add(childNodeMod)
        Next
        Dim attrMod As SPWebConfigModification
        For Each WCE As ModificationEntry In AttributeEntries
            attrMod = CreateModification(WCE.Name, WCE.XPath, WCE.Value, SPWebConfigModification.SPWebConfigModificationType.EnsureAttribute)
            SPWebService.ContentService.WebApplications(webApp.Id).WebConfigModifications.Add(attrMod)
        Next
        ' Update persists the registered modifications before the web service writes the stored
        ' modifications into the web.config files.
        SPWebService.ContentService.WebApplications(webApp.Id).Update()
        SPWebService.ContentService.WebApplications(webApp.Id).WebService.ApplyWebConfigModifications()
    End Sub

    ''' <summary>
    ''' Only attribute and child-node entries are removed; EnsureSection entries stay
    ''' registered. Each modification is rebuilt with the same fields Add used, and the stored
    ''' one that matches it is removed.
    ''' </summary>
    Public Sub Remove(ByVal webApp As Administration.SPWebApplication)
        ' Attributes are removed before child nodes, the reverse of the order in which Add
        ' registers them.
        Dim attrMod As SPWebConfigModification
        For Each WCE As ModificationEntry In AttributeEntries
            attrMod = CreateModification(WCE.Name, WCE.XPath, WCE.Value, SPWebConfigModification.SPWebConfigModificationType.EnsureAttribute)
            RemoveModification(webApp, attrMod)
        Next
        Dim childNodeMod As SPWebConfigModification
        For Each WCE As ModificationEntry In ChildNodeEntries
            childNodeMod = CreateModification(WCE.Name, WCE.XPath, WCE.Value, SPWebConfigModification.SPWebConfigModificationType.EnsureChildNode)
            RemoveModification(webApp, childNodeMod)
        Next
        ' Here the passed webApp is updated and the farm's local SPWebService applies the changes,
        ' unlike Add, which goes through the content service lookup.
        webApp.Update()
        SPFarm.Local.Services.GetValue(Of SPWebService)().ApplyWebConfigModifications()
    End Sub

    ''' <summary>
    ''' Removes the stored modifications with the same name, path, type and owner: a newly built
    ''' modification is never the stored instance itself.
    ''' </summary>
    Private Shared Sub RemoveModification(ByVal webApp As SPWebApplication, ByVal modification As SPWebConfigModification)
        ' ToList takes a snapshot, so entries can be removed from the live collection while
        ' looping. Value is not compared, so a stored entry with a different value still matches,
        ' and every matching duplicate is removed.
        For Each stored As SPWebConfigModification In webApp.WebConfigModifications.ToList()
            If stored.Name = modification.Name AndAlso stored.Path = modification.Path AndAlso stored.Type = modification.Type AndAlso stored.Owner = modification.Owner Then
                webApp.WebConfigModifications.Remove(stored)
            End If
        Next
    End Sub

    Private Function CreateModification(ByVal nm As String, ByVal xp As String, ByVal val As String, ByVal typ As SPWebConfigModification.SPWebConfigModificationType) As SPWebConfigModification
        Dim retval As New SPWebConfigModification(nm, xp)
        ' The owner comes from SPUpdateLib.MYappName, with a fixed fallback when it is empty. Add
        ' and Remove must see the same owner, or RemoveModification finds nothing to delete.
        Dim owner = SPUpdateLib.MYappName
        If owner = "" Then owner = "SPForDesigner"
        retval.Owner = owner
        retval.Sequence = 0
        retval.Type = typ
        retval.Value = val
        Return retval
    End Function


    ''' <summary>
    ''' Adds (removeFlg = false) or removes (removeFlg = true) a httphandler to webApp Config.
    ''' </summary>
    Friend Sub AddOrRemoveAjaxHandlerToWebConfig(ByVal webApp As SPWebApplication, ByVal removeFlg As Boolean)

        Const xml As String = "<add verb=""GET,HEAD"" path=""ScriptResource.axd"" " & _
                                 " type=""System.Web.Handlers.ScriptResourceHandler, System.Web.Extensions, Version=3.5.0.0, Culture=neutral, PublicKeyToken=31BF3856AD364E35""" & _
                                 "  validate=""false"" />"

        Dim HttpHandlerInWebConfig As SPWebConfigModification = CreateModification("add[@path='ScriptResource.axd']", "configuration/system.web/httpHandlers", xml, _
                                                                        SPWebConfigModification.SPWebConfigModificationType.EnsureChildNode)
        ' A Nothing webApp does nothing. Neither branch calls Update or
        ' ApplyWebConfigModifications, so the caller must persist and apply the change before it
        ' reaches the files.
        If Not IsNothing(webApp) Then
            If removeFlg Then
                RemoveModification(webApp, HttpHandlerInWebConfig)
            Else
                webApp.WebConfigModifications.Add(HttpHandlerInWebConfig)
            End If
        End If

    End Sub

End Class
