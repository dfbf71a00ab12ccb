Imports System.IO
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports SPForDesigner

Public Class FeatureActivationTests

    ''' <summary>
    ''' The menu config that activation reads; its sections, child nodes and the siteMap default
    ''' provider become web.config modifications, while the XML comment produces none.
    ''' </summary>
    Private Const MenuConfig As String =
        "<configuration>" &
        "<system.web><siteMap defaultProvider=""Menu""><!-- menu providers --><providers><add name=""Menu"" type=""MenuProvider"" /></providers></siteMap><customErrors mode=""Off"" /></system.web>" &
        "<appSettings><add key=""Theme"" value=""Blue"" /></appSettings>" &
        "</configuration>"

    ''' <summary>A site folder holding the Shop application's resources, and a web application serving it.</summary>
    Private Shared Function MakeSite(ByVal folder As TestFolder, Optional ByVal withThemes As Boolean = True) As SPWebApplication
        ' Existing.resx sits in both the source and the site with different text, and the Red
        ' theme folder already exists in the site, so the fact can check what happens to what is
        ' already there.
        Dim resources As String = Path.Combine("site", "resources", "Shop")
        folder.Write(Path.Combine(resources, "config", "Shop_Menu.config"), MenuConfig)
        folder.Write(Path.Combine(resources, "App_GlobalResources", "Strings.resx"), "strings")
        folder.Write(Path.Combine(resources, "App_GlobalResources", "wssStrings.resx"), "wss")
        folder.Write(Path.Combine(resources, "App_GlobalResources", "Existing.resx"), "new")
        folder.Write(Path.Combine("site", "App_GlobalResources", "Existing.resx"), "old")
        If withThemes Then
            folder.Write(Path.Combine(resources, "App_Themes", "Blue", "_Core.css"), "core")
            folder.Write(Path.Combine(resources, "App_Themes", "Blue", "Blue.css"), "blue")
            folder.Write(Path.Combine(resources, "App_Themes", "Red", "Red.css"), "red")
            folder.Write(Path.Combine("site", "App_Themes", "Red", "Old.css"), "old")
        End If
        ' A fresh host name per call keeps each web application distinct in the content service,
        ' which is shared across facts.
        Dim webApp As New SPWebApplication(New Uri("http://shop-" & Guid.NewGuid().ToString("N") & ".test"), Path.Combine(folder.Path, "site"))
        SPWebService.ContentService.Add(webApp)
        Return webApp
    End Function

    Private Shared Sub Activate(ByVal parent As Object)
        Dim feature As New SPFeature(New SPFeatureDefinition("Shop_Deploy"), parent)
        ' With the content service as parent, the feature is also added to the application
        ' registered last, the one MakeSite just added.
        If TypeOf parent Is SPWebService Then SPWebService.ContentService.WebApplications.Last().Features.Add(feature)
        Call New FinishDesignerDeployment().FeatureActivated(New SPFeatureReceiverProperties(feature))
    End Sub

    <Fact>
    Public Sub ActivationRegistersTheWebConfigAndCopiesResourcesAndThemes()
        Using folder As New TestFolder
            Dim webApp As SPWebApplication = MakeSite(folder)
            ' The content service keeps its count across facts, so the fact compares against a
            ' snapshot; one activation adds one apply.
            Dim applied As Integer = SPWebService.ContentService.ApplyCount
            Activate(webApp)

            ' Each modification is reduced to type, path and name; the expected list fixes the
            ' order: Ajax handler, sections, the config's child nodes, modules, then the default
            ' provider and trust level attributes.
            Dim mods = webApp.WebConfigModifications.Select(Function(m) m.Type.ToString() & " " & m.Path & " " & m.Name).ToArray()
            Assert.Equal({
                "EnsureChildNode configuration/system.web/httpHandlers add[@path='ScriptResource.axd']",
                "EnsureSection configuration system.web",
                "EnsureSection configuration/system.web siteMap",
                "EnsureSection configuration/system.web/siteMap providers",
                "EnsureSection configuration appSettings",
                "EnsureChildNode configuration/system.web/siteMap/providers add[@name='Menu']",
                "EnsureChildNode configuration/system.web customErrors",
                "EnsureChildNode configuration/appSettings add[@key='Theme']",
                "EnsureChildNode configuration/system.web/httpModules add [@name='Session']",
                "EnsureChildNode configuration/system.web/httpModules add [@name='ScriptModule']",
                "EnsureChildNode configuration/system.webServer/modules add [@name='SessionState']",
                "EnsureAttribute configuration/system.web/siteMap defaultProvider",
                "EnsureAttribute configuration/system.web/trust level"}, mods)
            Assert.All(webApp.WebConfigModifications, Sub(m) Assert.Equal("Shop", m.Owner))
            ' Trust level comes last, with WSS_Medium as its value.
            Assert.Equal("WSS_Medium", webApp.WebConfigModifications.Last().Value)
            ' The eighth modification is the appSettings entry, and its value is the element's XML
            ' text.
            Assert.Equal("<add key=""Theme"" value=""Blue"" />", webApp.WebConfigModifications(7).Value)
            Assert.Equal(1, webApp.UpdateCount)
            Assert.Equal(applied + 1, SPWebService.ContentService.ApplyCount)

            Dim site As String = Path.Combine(folder.Path, "site")
            ' wssStrings.resx is not copied, and Existing.resx keeps its old text, so a file
            ' already in the site is not overwritten.
            Assert.Equal({"Existing.resx", "Strings.resx"}, Directory.GetFiles(Path.Combine(site, "App_GlobalResources")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
            Assert.Equal("old", File.ReadAllText(Path.Combine(site, "App_GlobalResources", "Existing.resx")))
            ' _Core.css is left out of the Blue copy, and the Red folder, already present, gets no
            ' Red.css.
            Assert.Equal({"Blue.css"}, Directory.GetFiles(Path.Combine(site, "App_Themes", "Blue")).Select(Function(f) Path.GetFileName(f)).ToArray())
            Assert.Equal({"Old.css"}, Directory.GetFiles(Path.Combine(site, "App_Themes", "Red")).Select(Function(f) Path.GetFileName(f)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TheWebApplicationIsFoundFromEachKindOfParent()
        Using folder As New TestFolder
            For Each kind As Integer In Enumerable.Range(0, 4)
                Dim webApp As SPWebApplication = MakeSite(folder)
                ' The SPSite gets a URL under the new application but no application object, so it
                ' is resolved by URL; each kind of parent leads to the same 13 modifications.
                Dim parents() As Object = {New SPWeb(New SPSite(webApp.Url.ToString(), webApp)), New SPSite(webApp.Url.ToString() & "sites/shop", Nothing),
                                           New SPSiteCollection(webApp), SPWebService.ContentService}
                Activate(parents(kind))
                Assert.Equal(13, webApp.WebConfigModifications.Count)
                ' Removing the site folder lets the next pass write and check its files from
                ' scratch.
                Directory.Delete(Path.Combine(folder.Path, "site"), True)
            Next

            Dim farmApp As SPWebApplication = MakeSite(folder)
            ' A farm parent and an unregistered application are passed over without an exception;
            ' the registered application gets no modifications and no theme folder.
            Activate(SPFarm.Local)
            Activate(New SPWebApplication(New Uri("http://nowhere.test"), Path.Combine(folder.Path, "missing")))
            Assert.Empty(farmApp.WebConfigModifications)
            Assert.False(Directory.Exists(Path.Combine(folder.Path, "site", "App_Themes", "Blue")))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedStepIsLoggedAndThrown()
        Using folder As New TestFolder
            ' A site without App_Themes has no themes to copy, which is no failure.
            Activate(MakeSite(folder, False))
            Directory.Delete(Path.Combine(folder.Path, "site"), True)

            ' A file where the site's App_Themes folder belongs makes the theme step fail.
            Dim webApp As SPWebApplication = MakeSite(folder)
            Directory.Delete(Path.Combine(folder.Path, "site", "App_Themes"), True)
            ' A file named App_Themes stands where the theme folder must be created.
            folder.Write(Path.Combine("site", "App_Themes"), "not a folder")
            ' The failure surfaces as a plain Exception whose message points to the debug log,
            ' where the step and the application name are written.
            Dim thrown As Exception = Assert.Throws(Of Exception)(Sub() Activate(webApp))
            Try
                Assert.EndsWith("Please see the log file at " & SPUpdateLib.DebugLogFile, thrown.Message)
                Assert.Contains("copy .theme files failed:  appName=Shop", File.ReadAllText(SPUpdateLib.DebugLogFile))
                ' The modifications and resource copy made before the theme step stay in place;
                ' nothing is rolled back.
                Assert.Equal(13, webApp.WebConfigModifications.Count)
                Assert.True(File.Exists(Path.Combine(folder.Path, "site", "App_GlobalResources", "Strings.resx")))
            Finally
                ' The log file is shared, so it is removed even when an assertion above fails.
                File.Delete(SPUpdateLib.DebugLogFile)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesBackTheEntriesAndTheHandlerThatAddRegistered()
        Dim webApp As New SPWebApplication(New Uri("http://remove-" & Guid.NewGuid().ToString("N") & ".test"), Path.GetTempPath())
        SPWebService.ContentService.Add(webApp)
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(MenuConfig)
        Dim config As New SPWebConfig(doc)
        ' Here False adds the Ajax handler and True, below, removes it; no handler is left
        ' afterwards.
        config.AddOrRemoveAjaxHandlerToWebConfig(webApp, False)
        config.Add(webApp)

        config.AddOrRemoveAjaxHandlerToWebConfig(webApp, True)
        config.Remove(webApp)
        ' Sections stay registered; every child node and attribute is gone, and the removal is stored.
        Assert.Equal({"system.web", "siteMap", "providers", "appSettings"}, webApp.WebConfigModifications.Select(Function(m) m.Name).ToArray())
        ' Adding and removing are stored with two updates in all.
        Assert.Equal(2, webApp.UpdateCount)
    End Sub

    <Fact>
    Public Sub AnAssemblyReferenceIsAddedOnlyOnce()
        Using folder As New TestFolder
            ' The config has a compilation element but no assemblies element, yet the query finds
            ' the added entry under assemblies.
            Dim settings As New WebConfigSettings(New FileInfo(folder.Write("web.config", "<configuration><system.web><compilation /></system.web></configuration>")))
            For i As Integer = 1 To 2
                ' A second call with the same name reports True without adding a duplicate.
                Assert.True(settings.AddAssemblyReference("<add assembly=""Lightbox, Version=1.0.0.0"" />", "Lightbox"))
            Next
            Assert.Equal(1, settings.XMLDoc.SelectNodes("//assemblies/add").Count)
        End Using
    End Sub

End Class
