Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer

Public Class SharedUtilsTests
    Implements IDisposable

    ''' <summary>
    ''' Resets the shared static state these tests change: the session's application directory, the
    ''' three hashtables read by the feature and edition checks, and the local flag. Each test then
    ''' starts from the same defaults.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SessionState.Item("AppDirectory") = Nothing
        SharedUtils.HashData = Nothing
        SharedUtils.HashData2 = Nothing
        SharedUtils.HashData3 = Nothing
        SharedUtils.IsLocalFlag = False
    End Sub

    <Fact>
    Public Sub TypeNamesConvertBothWays()
        ' Every enum member must survive a round trip from value to string and back, so a new
        ' member needs a string that converts in both directions.
        For Each appType As SharedUtils.ApplicationProjectType In [Enum].GetValues(GetType(SharedUtils.ApplicationProjectType))
            Assert.Equal(appType, SharedUtils.GetAppTypeNum(SharedUtils.GetAppTypeString(appType)))
        Next
        For Each spType As SharedUtils.SharePointType In [Enum].GetValues(GetType(SharedUtils.SharePointType))
            Assert.Equal(spType, SharedUtils.GetSPTypeNum(SharedUtils.GetSPTypeString(spType)))
        Next
        Assert.Equal(SharedUtils.ApplicationProjectType.WebApplicationForDotNet, SharedUtils.GetAppTypeNum("Web Application"))
        ' An unknown name throws a plain Exception whose message quotes the input.
        Assert.Equal("Desktop is not a valid application type.", Assert.Throws(Of Exception)(Function() SharedUtils.GetAppTypeNum("Desktop")).Message)
        Assert.Throws(Of Exception)(Function() SharedUtils.GetSPTypeNum("sharepoint 2010"))
    End Sub

    <Fact>
    Public Sub DesignerAndApplicationPathsAndVersions()
        ' The repository root is four levels above the test binaries. GetCodePath returns that
        ' root without a trailing separator, and designer files live under "Designer".
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Assert.Equal(root.TrimEnd(Path.DirectorySeparatorChar), SharedUtils.GetCodePath())
        ' The folder argument "\XML\" is joined without doubled separators. The plain "XML" form
        ' on the next line reaches the same schema file, which must exist.
        Assert.Equal(Path.Combine(root, "Designer", "XML", "CdfSchema.xsd"), SharedUtils.GetDesignerPath("\XML\", "CdfSchema.xsd"))
        Assert.True(File.Exists(SharedUtils.GetDesignerPath("XML", "CdfSchema.xsd")))
        ' An empty file name gives the theme folder itself.
        Assert.Equal(Path.Combine(root, "Design Themes", "Blue"), SharedUtils.GetDesignThemesPath("Blue", ""))
        Assert.Equal("GalvaVikDesigner", SharedUtils.GetAssemblyName())
        Dim version As Version = SharedUtils.GetVersion()
        ' The three version strings are built from the parts of GetVersion, so they must stay
        ' consistent with it.
        Assert.Equal(version.Major & "." & version.Minor, SharedUtils.GetVersionMajorMinor())
        Assert.Equal(version.Major & "." & version.Minor & "." & version.Build, SharedUtils.GetVersionMajorMinorBuild())
        Assert.Equal(version.ToString(), SharedUtils.GetVersionFull())

        ' With no AppDirectory in the session, the path is "" and the file count is 0 rather than
        ' an exception.
        Assert.Equal("", SharedUtils.GetApplicationPath("Pages", "Orders.aspx"))
        Assert.Equal(0, SharedUtils.GetApplicationFilesCount())
        Using folder As New TestFolder
            folder.Write("a.txt", "a")
            folder.Write(Path.Combine("Pages", "b.aspx"), "b")
            SessionState.Item("AppDirectory") = folder.Path
            Assert.Equal(Path.Combine(folder.Path, "Pages", "Orders.aspx"), SharedUtils.GetApplicationPath("\Pages\", "Orders.aspx"))
            ' This path is built by concatenating with a backslash, unlike the Path.Combine
            ' results above.
            Assert.Equal(folder.Path + "\App_Themes", SharedUtils.GetApplicationThemesDirectory())
            ' GetApplicationFilesCount counts files in subfolders too, giving 2 with Pages\b.aspx,
            ' while GetFileCount counts only the top level, giving 1. A missing folder gives 0.
            Assert.Equal(2, SharedUtils.GetApplicationFilesCount())
            Assert.Equal(1, SharedUtils.GetFileCount(folder.Path))
            Assert.Equal(0, SharedUtils.GetFileCount(Path.Combine(folder.Path, "none")))
        End Using
    End Sub

    <Fact>
    Public Sub FilesAreReadAndWrittenWithTheirRules()
        Using folder As New TestFolder
            ' The file is dated two days ahead and is read-only. Reading its content also pulls
            ' its write time back to no later than now, and ReadOnly is left set.
            Dim future As String = folder.Write("future.vb", "text")
            File.SetLastWriteTime(future, DateTime.Now.AddDays(2))
            File.SetAttributes(future, FileAttributes.ReadOnly)
            Assert.Equal("text", SharedUtils.GetFileContent(future))
            Assert.True(File.GetLastWriteTime(future) <= DateTime.Now)
            Assert.True(File.GetAttributes(future).HasFlag(FileAttributes.ReadOnly))
            ' For a missing file the result is DateTime.MinValue.
            Assert.Equal(DateTime.MinValue, SharedUtils.UpdateDateIfInFuture(Path.Combine(folder.Path, "none")))

            Dim written As String = Path.Combine(folder.Path, "new", "deeper", "a.txt")
            ' The missing folders "new\deeper" are created first. The name "unicode" selects the
            ' encoding whose exact bytes are checked next.
            SharedUtils.WriteTextFile(written, "é", False, False, "unicode")
            Assert.Equal(New Byte() {&HFF, &HFE, &HE9, 0}, File.ReadAllBytes(written))
            Assert.Equal(Text.Encoding.UTF8, SharedUtils.GetEncodingFromString("utf-16"))
            Assert.Equal(Text.Encoding.UTF32, SharedUtils.GetEncodingFromString("UTF32"))

            File.SetAttributes(future, FileAttributes.ReadOnly)
            ' With both flags False the read-only file is left unchanged. The call on the next
            ' line passes True as its third argument, and its text is appended even though the
            ' file is read-only.
            SharedUtils.WriteTextFile(future, "kept", False, False)
            Assert.Equal("text", File.ReadAllText(future))
            SharedUtils.WriteTextFile(future, " more", True)
            Assert.Equal("text more", File.ReadAllText(future))

            Dim doc As New Xml.XmlDocument
            doc.LoadXml("<root>é</root>")
            Dim xmlFile As String = Path.Combine(folder.Path, "x", "doc.xml")
            ' The missing "x" folder is created. The second write, with an explicit encoding,
            ' still goes through although the file is read-only, and it starts with the same first
            ' byte as the "unicode" text file above.
            SharedUtils.WriteXmlFile(xmlFile, doc)
            File.SetAttributes(xmlFile, FileAttributes.ReadOnly)
            SharedUtils.WriteXmlFile(xmlFile, doc, Text.Encoding.Unicode)
            Assert.Equal("<root>é</root>", File.ReadAllText(xmlFile))
            Assert.Equal(&HFF, File.ReadAllBytes(xmlFile)(0))
        End Using
    End Sub

    <Fact>
    Public Sub FileCacheKeepsTextUntilTheFileChanges()
        Using folder As New TestFolder
            ' The .xml file is cached by path and last write time, while the .txt file is read
            ' fresh on every call.
            Dim cached As String = folder.Write("page.xml", "one")
            Dim plain As String = folder.Write("page.txt", "one")
            Dim stamp As New DateTime(2020, 1, 1, 12, 0, 0)
            File.SetLastWriteTime(cached, stamp)
            Assert.Equal("one", CacheUtilsCommon.GetFile(cached))
            Assert.Equal("one", CacheUtilsCommon.GetFile(plain))

            File.WriteAllText(cached, "two")
            File.WriteAllText(plain, "two")
            File.SetLastWriteTime(cached, stamp)
            ' The time stamp is unchanged, so the cached "one" is returned despite the new
            ' content. The plain file already shows "two".
            Assert.Equal("one", CacheUtilsCommon.GetFile(cached))
            Assert.Equal("two", CacheUtilsCommon.GetFile(plain))
            ' Any change to the stamp, even to an earlier time, makes the cached entry stale.
            File.SetLastWriteTime(cached, stamp.AddMinutes(-1))
            Assert.Equal("two", CacheUtilsCommon.GetFile(cached))

            ' A write through SharedUtils drops the entry even when the time stamp stays.
            stamp = stamp.AddMinutes(-1)
            SharedUtils.WriteTextFile(cached, "three")
            File.SetLastWriteTime(cached, stamp)
            Assert.Equal("three", CacheUtilsCommon.GetFile(cached))

            File.WriteAllText(cached, "four")
            File.SetLastWriteTime(cached, stamp)
            ' Flush clears every entry, so "four" is read even though the stamp equals the one
            ' cached.
            CacheUtilsCommon.Flush()
            Assert.Equal("four", CacheUtilsCommon.GetFile(cached))
            ' Given markup text and False, GetXmlDocument returns the parsed document.
            Assert.Equal("a", CacheUtilsCommon.GetXmlDocument("<r>a</r>", False).DocumentElement.InnerText)
        End Using
    End Sub

    ''' <summary>
    ''' Report carries FeatureEnable("Reports") and Plain has no attribute. Together they test the
    ''' gate through property descriptors.
    ''' </summary>
    Private Class Licensed
        <FeatureEnable("Reports")>
        Public Property Report As String
        Public Property Plain As String
    End Class

    <Fact>
    Public Sub LicenceGateFollowsItsTablesAndNoKeyIsMade()
        Dim props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(GetType(Licensed))
        ' With the tables empty, a named feature and a property tagged with it are both off. An
        ' untagged property and an empty name are both on.
        Assert.False(SharedUtils.IsFeatureEnable("Reports"))
        Assert.False(SharedUtils.IsFeatureEnable(props("Report")))
        Assert.True(SharedUtils.IsFeatureEnable(props("Plain")))
        Assert.True(SharedUtils.IsFeatureEnable(""))

        SharedUtils.HashData2 = New Hashtable From {{"REPORTS", True}, {"RUNTIME", True}}
        SharedUtils.HashData3 = New Hashtable From {{"RUNTIME", True}}
        ' HashData2 listing the feature is not enough while IsLocalFlag is False. Once the flag is
        ' set, a name listed only in HashData2 is on, a name listed in both tables is off and an
        ' unlisted name is on. Names match the upper-case keys regardless of case.
        Assert.False(SharedUtils.IsFeatureEnable("reports"))
        SharedUtils.IsLocalFlag = True
        Assert.True(SharedUtils.IsFeatureEnable("reports"))
        Assert.False(SharedUtils.IsFeatureEnable("Runtime"))
        Assert.True(SharedUtils.IsFeatureEnable("Unlisted"))

        ' "Enterprise" is returned with no table and for themes not listed. With the table, {True,
        ' False, True} gives Enterprise, {True, True, False} gives Professional and all False
        ' gives Trial, and theme names match regardless of case.
        Assert.Equal("Enterprise", SharedUtils.GetEditionForTheme("Blue"))
        SharedUtils.HashData = New Hashtable From {
            {"BLUE", New Boolean() {True, False, True}}, {"RED", New Boolean() {True, True, False}}, {"GREEN", New Boolean() {False, False, False}}}
        Assert.Equal("Enterprise", SharedUtils.GetEditionForTheme("blue"))
        Assert.Equal("Professional", SharedUtils.GetEditionForTheme("Red"))
        Assert.Equal("Trial", SharedUtils.GetEditionForTheme("Green"))
        Assert.Equal("Enterprise", SharedUtils.GetEditionForTheme("Unlisted"))
    End Sub

    <Fact>
    Public Sub VisualStudioIsFoundThroughTheRegistryAndItsFolder()
        ' The test writes under HKEY_LOCAL_MACHINE, and the Finally block deletes the key tree so
        ' a failing assertion does not leave it behind.
        Const keyPath As String = "Software\Microsoft\VisualStudio\10.0"
        Using folder As New TestFolder
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(keyPath)
            Try
                key.SetValue("InstallDir", folder.Path)
                key.Flush()
                Assert.Equal(folder.Path, SharedUtils.GetVS2010Directory())
                ' With an empty product argument, v4_0 reports installed because the VS2010 folder
                ' exists. v1_1 reports installed only when VS2010 is named explicitly.
                Assert.True(SharedUtils.IsVSforFwInstalled(DesignerSettings.WhichFrameworkVersion.v4_0, ""))
                Assert.True(SharedUtils.IsVSforFwInstalled(DesignerSettings.WhichFrameworkVersion.v1_1, SharedUtils.VS2010))
                Assert.False(SharedUtils.IsVSforFwInstalled(DesignerSettings.WhichFrameworkVersion.v1_1, ""))
                ' InstallDir now points to a folder that does not exist, and the install check
                ' then reports False, so the folder must exist.
                key.SetValue("InstallDir", Path.Combine(folder.Path, "missing"))
                key.Flush()
                Assert.False(SharedUtils.IsVS2010Installed())
            Finally
                key.Close()
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(keyPath)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ControlHelpersWorkOnRealControls()
        Dim outer As New Panel, inner As New Panel, button As New Button, label As New Label
        inner.Controls.Add(button)
        outer.Controls.Add(inner)
        outer.Controls.Add(label)
        ' Any ancestor counts as the parent, including the grandparent here. The reverse order and
        ' a control paired with itself both give False.
        Assert.True(SharedUtils.IsParentAndChild(outer, button))
        Assert.False(SharedUtils.IsParentAndChild(button, outer))
        Assert.False(SharedUtils.IsParentAndChild(outer, outer))
        ' The expected order is depth first: each child comes before its own descendants, then the
        ' next sibling. Passing Nothing gives an empty result.
        Assert.Equal(New Control() {inner, button, label}, SharedUtils.GetChildAndGrandChildControls(outer).ToArray())
        Assert.Empty(SharedUtils.GetChildAndGrandChildControls(Nothing))

        ' The Graphics comes from a real bitmap. Only a positive width and growth with text length
        ' are checked, not exact pixel values.
        Using bitmap As New Drawing.Bitmap(200, 50), graphics As Drawing.Graphics = Drawing.Graphics.FromImage(bitmap), font As New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 10)
            Dim shortWidth As Integer = SharedUtils.MeasureDisplayStringWidth(graphics, "ab", font)
            Assert.True(shortWidth > 0)
            Assert.True(SharedUtils.MeasureDisplayStringWidth(graphics, "abcdefghijkl", font) > shortWidth)
        End Using
    End Sub

    <Fact>
    Public Sub CustomErrorCarriesItsMessage()
        ' CustomError is a BaseClasses.BaseCustomError and keeps the message passed to its
        ' constructor.
        Dim err As Exception = New CustomError("Compositor missing")
        Assert.IsAssignableFrom(Of BaseClasses.BaseCustomError)(err)
        Assert.Equal("Compositor missing", err.Message)
    End Sub

End Class
