Imports System.IO
Imports GalvaVik.Designer

''' <summary>
''' Builds a small tree of fake design themes in the constructor, then checks the theme queries
''' against it: names, editions, defaults, kinds, colors, thumbnails and right-to-left detection.
''' The default theme comes from the option tree that SetThemeOption writes. Tests needing an
''' application folder point SessionState "AppDirectory" at a TestFolder. Dispose deletes the theme
''' tree and clears each shared setting the tests touch, so no state carries into the next test.
''' </summary>
Public Class ThemeTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose deletes this whole folder, including everything MakeTheme writes.
    ''' </summary>
    Private ReadOnly themesPath As String = SharedUtils.GetDesignThemesPath("", "")
    ''' <summary>
    ''' The tests expect this text to mark Portal as a SharePoint theme but not a 2010 one; adding "
    ''' .ms-rteImage-4" for Portal2010 is what they expect to make it a 2010 theme.
    ''' </summary>
    Private Const SharePointStyle As String = "url(/_layouts/{ProjectTemplate}/a.gif) .ms-topnavselected .ms-topNavHover"

    Public Sub New()
        ' Common holds only BaseStyles.css and is expected never to appear among the available
        ' theme names.
        MakeTheme("Common", "BaseStyles.css")
        ' Alpha's thumbnail is the path expected later; Beta, lacking one, is expected to get the
        ' no-image path.
        MakeTheme("Alpha", "Images/logo.gif", "Thumbnails/PageStyle.gif")
        ' The Red and Green variation folders are what the test expects back as Beta's Cameleon
        ' colors.
        MakeTheme("Beta", "Variations/Red/BaseStyles.css", "Variations/Green/BaseStyles.css")
        MakeTheme("Portal", "_Core.css")
        ' Written after MakeTheme because MakeTheme only creates empty files.
        File.WriteAllText(Path.Combine(themesPath, "Portal", "BaseStyles.css"), SharePointStyle)
        MakeTheme("Portal2010", "_Core.css")
        File.WriteAllText(Path.Combine(themesPath, "Portal2010", "BaseStyles.css"), SharePointStyle + " .ms-rteImage-4")
    End Sub

    ''' <summary>
    ''' Each file path is relative to the theme's folder, and missing parent folders are created
    ''' first.
    ''' </summary>
    Private Sub MakeTheme(ByVal name As String, ByVal ParamArray files() As String)
        For Each file As String In files
            Dim filePath As String = Path.Combine(themesPath, name, file)
            Directory.CreateDirectory(Path.GetDirectoryName(filePath))
            IO.File.WriteAllText(filePath, "")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(themesPath, True)
        SharedUtils.HashData = Nothing
        SessionState.Item("AppDirectory") = Nothing
        AppInfoSettings.Current.Options = Nothing
    End Sub

    ''' <summary>
    ''' Builds Application &gt; Style &gt; Theme; a value naming no theme is expected to give an
    ''' empty default name.
    ''' </summary>
    Private Shared Sub SetThemeOption(ByVal theme As String)
        AppInfoSettings.Current.Options = New OptionGroup With {.name = "Application", .optiongroup = {
            New OptionGroup With {.name = "Style", .[option] = {New [Option] With {.name = "Theme", .value = theme}}}}}
    End Sub

    <Fact>
    Public Sub AvailableThemesCarryEditionEnabledAndTheDefaultChecked()
        Assert.Equal({"Alpha", "Beta", "Portal", "Portal2010"}, SharedUtils.GetAvailableThemeNames())
        ' Passing True is expected to leave out both SharePoint themes.
        Assert.Equal({"Alpha", "Beta"}, SharedUtils.GetAvailableThemeNames(True))
        Assert.Equal("", SharedUtils.GetDefaultThemeName())

        SharedUtils.HashData = New Hashtable From {{"ALPHA", New Boolean() {True, True, False}}}
        ' The lower-case value comes back unchanged as the default name, yet Beta is the theme
        ' marked checked, so the match ignores case.
        SetThemeOption("beta")
        Assert.Equal("beta", SharedUtils.GetDefaultThemeName())
        Dim themes() As ThemeProperties = SharedUtils.GetAvailableThemes(Nothing, True)
        Assert.Equal({"Alpha", "Beta"}, themes.Select(Function(t) t.Name).ToArray())
        Assert.Equal({False, True}, themes.Select(Function(t) t.Checked).ToArray())
        Assert.Equal({True, False}, themes.Select(Function(t) t.Enabled).ToArray())
        Assert.Equal({"Professional", "Enterprise"}, themes.Select(Function(t) t.Edition).ToArray())
        ' Naming a theme here is expected to check it whatever the Theme option holds.
        Assert.True(SharedUtils.GetAvailableThemes("ALPHA")(0).Checked)
        SetThemeOption("Gone")
        Assert.Equal("", SharedUtils.GetDefaultThemeName())
    End Sub

    <Fact>
    Public Sub ThemeKindsColorsFoldersAndThumbnails()
        Assert.True(SharedUtils.IsSharePointTheme("Portal"))
        Assert.False(SharedUtils.IsSharePoint2010Theme("Portal"))
        Assert.True(SharedUtils.IsSharePoint2010Theme("Portal2010"))
        Assert.False(SharedUtils.IsSharePointTheme("Alpha"))
        Assert.True(SharedUtils.IsCameleonTheme("Beta"))
        Assert.False(SharedUtils.IsCameleonTheme("Alpha"))
        Assert.Equal({"Green", "Red"}, SharedUtils.GetCameleonThemeColors("Beta").OrderBy(Function(c) c).ToArray())
        Assert.Null(SharedUtils.GetCameleonThemeColors("Alpha"))

        Assert.True(SharedUtils.IsThemeLoaded("Alpha"))
        Assert.False(SharedUtils.AreAllThemesLoaded())
        Assert.Equal(Path.Combine(themesPath, "Alpha", "Thumbnails\PageStyle.gif"), SharedUtils.GetThemeThumbnailPath("Alpha"))
        Assert.Equal(SharedUtils.GetNoImageThumbnailPath(), SharedUtils.GetThemeThumbnailPath("Beta"))

        Using app As New TestFolder
            ' " RED ", padded and upper-case, is expected to match Beta's Red color while Blue is
            ' not; Alpha, having no colors, gets both folders.
            Directory.CreateDirectory(Path.Combine(app.Path, "App_Themes", " RED "))
            Directory.CreateDirectory(Path.Combine(app.Path, "App_Themes", "Blue"))
            SessionState.Item("AppDirectory") = app.Path
            Assert.EndsWith("App_Themes/ RED ", SharedUtils.GetCameleonThemeSubDirectories("Beta").Single().Replace("\", "/"))
            Assert.Equal(2, SharedUtils.GetCameleonThemeSubDirectories("Alpha").Count)
        End Using
    End Sub

    <Fact>
    Public Sub RightToLeftIsReadFromTheApplicationsStyleSheet()
        Using app As New TestFolder
            SetThemeOption("Alpha")
            Assert.False(SharedUtils.IsAppThemeRightToLeft(app.Path))
            ' The upper-case "DIRECTION: RTL" is expected to count, so the match ignores case.
            app.Write(Path.Combine("App_Themes", "Alpha", "BaseStyles.css"), "body { DIRECTION: RTL; }")
            Assert.True(SharedUtils.IsAppThemeRightToLeft(app.Path))
            app.Write(Path.Combine("Styles", "Style.css"), "body { direction:rtl; }")
            ' Under version 5.0, Styles/Style.css is not expected to count as right-to-left; under
            ' 6.1, Styles/BaseStyles.css does.
            Assert.False(SharedUtils.IsAppThemeRightToLeft(app.Path, New Version(5, 0)))
            app.Write(Path.Combine("Styles", "BaseStyles.css"), "body { direction: rtl; }")
            Assert.True(SharedUtils.IsAppThemeRightToLeft(app.Path, New Version(6, 1)))
            Assert.False(SharedUtils.IsAppThemeRightToLeft(""))
        End Using
    End Sub

End Class
