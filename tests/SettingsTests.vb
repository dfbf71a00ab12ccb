Imports System.IO
Imports GalvaVik.Designer

Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' Every test in this class rewrites this one file, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly configPath As String = SharedUtils.GetDesignerPath("", "Designer.config")

    ''' <summary>Starts the settings from a config file holding only the given appSettings entries.</summary>
    Private Function Fresh(Optional ByVal entries As String = "") As DesignerSettings
        ' Creates the designer folder first so that WriteAllText does not fail when the folder is
        ' absent.
        Directory.CreateDirectory(Path.GetDirectoryName(configPath))
        File.WriteAllText(configPath, "<configuration><appSettings>" & entries & "</appSettings></configuration>")
        ' Rebuilds Current from the file just written. Without this, Current would keep values
        ' loaded by an earlier test.
        DesignerSettings.ReInitialize(Nothing)
        Return DesignerSettings.Current
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(configPath)
    End Sub

    <Fact>
    Public Sub SettersWriteThroughAndANewInstanceReadsThemBack()
        Dim settings As DesignerSettings = Fresh()
        ' No save call follows these setters. The check after ReInitialize below shows that each
        ' setter stores its value in the file straight away.
        settings.Theme = "Blue"
        settings.CodeLanguage = CodeLanguage.VB
        settings.AppWizardHeight = 700
        settings.ApplicationType = SharedUtils.ApplicationProjectType.WebApplicationForSharePoint
        settings.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v4_0
        settings.DatabaseType = DesignerSettings.WhichDatabaseTypeValue.Oracle
        settings.DefaultDeploymentFolder = "/srv/sites"
        settings.GenerateSearchForCode = True
        settings.BlankPage = True
        settings.PageWithHeaderAndMenu = True
        settings.ScrollingContentPage = True
        settings.EditRecordRowShow = False
        settings.EditRecordRowEdit = False
        settings.EditRecordRowDelete = False
        settings.ShowTablePanelHeading = False
        settings.EditTablePanelHeading = False
        Assert.False(settings.ShowTablePanelHeading)
        Assert.False(settings.EditTablePanelHeading)

        ' Reinitialising drops the instance. Every value asserted below must therefore come from
        ' the config file, not from memory.
        DesignerSettings.ReInitialize(Nothing)
        Dim reread As DesignerSettings = DesignerSettings.Current
        Assert.NotSame(settings, reread)
        Assert.Equal("Blue", reread.Theme)
        Assert.Equal(CodeLanguage.VB, reread.CodeLanguage)
        Assert.Equal(700, reread.AppWizardHeight)
        Assert.Equal(SharedUtils.ApplicationProjectType.WebApplicationForSharePoint, reread.ApplicationType)
        Assert.Equal(DesignerSettings.WhichFrameworkVersion.v4_0, reread.FrameworkVersion)
        ' Any database name but MSAccess loads as MSSQLServer.
        Assert.Equal(DesignerSettings.WhichDatabaseTypeValue.MSSQLServer, reread.DatabaseType)
        Assert.Equal("/srv/sites", reread.DefaultDeploymentFolder)
        Assert.True(reread.GenerateSearchForCode)
        Assert.True(reread.BlankPage)
        Assert.True(reread.PageWithHeaderAndMenu)
        Assert.True(reread.ScrollingContentPage)
        Assert.False(reread.EditRecordRowShow)
        Assert.False(reread.EditRecordRowEdit)
        Assert.False(reread.EditRecordRowDelete)
        ' ShowRecordRowShow was never set, yet it reads True, matching the True default that
        ' ShowTable shows in the next test.
        Assert.True(reread.ShowRecordRowShow)
        Assert.False(reread.ShowTablePanelHeading)
        Assert.False(reread.EditTablePanelHeading)
        Assert.True(reread.HasSetting(DesignerSettings.ConfigurationKey.Theme))
    End Sub

    <Fact>
    Public Sub MissingOrUnreadableValuesFallBack()
        Dim settings As DesignerSettings = Fresh()
        ' Defaults read from an empty appSettings section are Theme "", C#, height 566, ShowTable
        ' True and MSAccess.
        Assert.Equal("", settings.Theme)
        Assert.Equal(CodeLanguage.CSharp, settings.CodeLanguage)
        Assert.Equal(566, settings.AppWizardHeight)
        Assert.True(settings.ShowTable)
        Assert.Equal(DesignerSettings.WhichDatabaseTypeValue.MSAccess, settings.DatabaseType)
        ' The constructor writes the missing framework version.
        Assert.Equal(DesignerSettings.WhichFrameworkVersion.v3_5, settings.FrameworkVersion)
        ' HasSetting reports whether a key is present in the file. FrameworkVersion was written by
        ' the constructor, while Theme, although it has a default, was never stored.
        Assert.True(settings.HasSetting(DesignerSettings.ConfigurationKey.FrameworkVersion))
        Assert.False(settings.HasSetting(DesignerSettings.ConfigurationKey.Theme))

        ' Each entry holds a value that is either not a number, not a boolean or not a known name.
        settings = Fresh("<add key=""AppWizardHeight"" value=""abc""/><add key=""CodeLanguage"" value=""Cobol""/>" &
                         "<add key=""ShowTable"" value=""maybe""/><add key=""ApplicationType"" value=""Desktop""/>" &
                         "<add key=""TopRowsForChart"" value=""many""/><add key=""FrameworkVersion"" value=""v1_0""/>")
        ' A height that cannot be parsed gives 516, not the 566 used when the key is missing.
        Assert.Equal(516, settings.AppWizardHeight)
        Assert.Equal(CodeLanguage.CSharp, settings.CodeLanguage)
        Assert.True(settings.ShowTable)
        ' The settings fall back to WebSite rather than throwing, even though GetAppTypeNum throws
        ' for "Desktop".
        Assert.Equal(SharedUtils.ApplicationProjectType.WebSite, settings.ApplicationType)
        Assert.Equal(0, settings.TopRowsForChart)
        ' The unknown version "v1_0" loads as v1_1.
        Assert.Equal(DesignerSettings.WhichFrameworkVersion.v1_1, settings.FrameworkVersion)
    End Sub

    <Fact>
    Public Sub RecentApplicationsKeepFiveExistingFoldersNewestFirst()
        Using folder As New TestFolder
            Dim apps As New List(Of String)
            ' Six folders are made because the list keeps five. After six opens, apps(0), the
            ' oldest, has dropped off.
            For i As Integer = 1 To 6
                apps.Add(Path.Combine(folder.Path, "App" & i))
                Directory.CreateDirectory(apps.Last())
            Next
            Dim settings As DesignerSettings = Fresh()
            For Each app As String In apps
                settings.LastOpenApplication = app
            Next
            Assert.Equal({apps(5), apps(4), apps(3), apps(2), apps(1)}, Recent(settings))

            ' Reopening an entry already in the list moves it to the front without duplicating it.
            ' The other entries keep their relative order.
            settings.LastOpenApplication = apps(3)
            Assert.Equal({apps(3), apps(5), apps(4), apps(2), apps(1)}, Recent(settings))

            ' This folder no longer exists by the time the list is read back, so its entry is left
            ' out and apps(1) keeps the fifth place.
            Directory.Delete(apps(4))
            settings.LastOpenApplication = apps(0)
            DesignerSettings.ReInitialize(Nothing)
            Assert.Equal({apps(0), apps(3), apps(5), apps(2), apps(1)}, Recent(DesignerSettings.Current))

            ' A path whose folder does not exist does not displace the first slot, which stays
            ' apps(0).
            settings.LastOpenApplication = Path.Combine(folder.Path, "Gone")
            Assert.Equal(apps(0), settings.RecentApplication1)
        End Using
    End Sub

    ''' <summary>
    ''' Collects the five recent-application slots in order so that a test can compare them as one
    ''' array.
    ''' </summary>
    Private Shared Function Recent(ByVal settings As DesignerSettings) As String()
        Return {settings.RecentApplication1, settings.RecentApplication2, settings.RecentApplication3, settings.RecentApplication4, settings.RecentApplication5}
    End Function

End Class
