' Deploys a web application's add-on resources when a SharePoint feature is activated. The
' receiver first works out the target web application from the feature's scope, then takes the
' physical folder of its first IIS zone, and deploys from "resources\<appName>" under that folder.
' Deployment does three things: it applies web.config modifications read from a config file under
' elevated privileges, copies .resx files into App_GlobalResources, and copies theme folders into
' App_Themes. The elevated delegate takes no arguments, so its inputs and its error text pass
' through shared fields that must be set before the elevated call. Errors go to a per-minute log
' file and are raised as one exception at the end.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.Xml
Imports System.Web
Imports System.IO
Imports System
Imports System.Web.UI

Imports System.Collections.Generic
Imports System.ComponentModel

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Utilities

''' <summary>
''' Only activation does any work; deactivation calls an empty routine and install and uninstall are
''' empty.
''' </summary>
Public Class FinishDesignerDeployment
    Inherits SPFeatureReceiver
    Public Overrides Sub FeatureActivated(ByVal properties As SPFeatureReceiverProperties)
        SPUpdateLib.Finish_Deployment(properties)
    End Sub

    Public Overrides Sub FeatureDeactivating(ByVal properties As SPFeatureReceiverProperties)
        SPUpdateLib.Deactivate_Deployment(properties)
    End Sub

    Public Overrides Sub FeatureInstalled(ByVal properties As SPFeatureReceiverProperties)
    End Sub

    Public Overrides Sub FeatureUninstalling(ByVal properties As SPFeatureReceiverProperties)
    End Sub
End Class

Public Class SPUpdateLib
    ''' <summary>
    ''' Default path only; each deployment that gets past the folder checks replaces it with the
    ''' result of GetLogFileName.
    ''' </summary>
    Public Shared DebugLogFile As String = "c:\temp\debug.txt"
    ''' <summary>
    ''' Error text gathered by UpdateWebConfigUsingSP. It is cleared just before the elevated call,
    ''' and any text left after the call means that step failed.
    ''' </summary>
    Public Shared DebugLogText As String = ""
    Public Shared MYappName As String = ""
    ''' <summary>
    ''' Inputs for UpdateWebConfigUsingSP, which cannot take parameters because it runs as an
    ''' elevated delegate.
    ''' </summary>
    Private Shared MYAppModFile As XmlDocument = Nothing
    Private Shared MYwebApp As SPWebApplication = Nothing


    'Deployment Methods
    Public Shared Sub Finish_Deployment(ByVal properties As SPFeatureReceiverProperties)
        ' Removes every "_Deploy" in the feature's display name, so "MyApp_Deploy" gives "MyApp".
        Dim appName As String = properties.Definition.DisplayName.Replace("_Deploy", "")

        Dim webApp As SPWebApplication = Nothing
        Dim iisSettingPath As String = ""

        ' May be Nothing. The loop below then throws, the catch clears the path, and the check at
        ' the end skips deployment.
        webApp = GetWebAppFromProperty(properties)

        'Instead of using wss_content virtual directory, we use the IIS setting to get to the physical location of the site
        Try
            Dim iisSetting As SPIisSettings
            ' Only the first zone returned is used. Any exception, including webApp being
            ' Nothing, leaves the path empty and the deployment is skipped.
            For Each urlZone As KeyValuePair(Of Microsoft.SharePoint.Administration.SPUrlZone, Microsoft.SharePoint.Administration.SPIisSettings) In webApp.IisSettings
                iisSetting = urlZone.Value
                iisSettingPath = iisSetting.Path.FullName
                Exit For
            Next
        Catch ex As Exception
            iisSettingPath = ""
        End Try

        ' Needs both a web application and an IIS path; otherwise activation succeeds without
        ' deploying anything and without logging.
        If IsNothing(webApp) OrElse String.IsNullOrEmpty(iisSettingPath) Then
            'Do nothing
        Else
            Finish_Deployment(appName, iisSettingPath, webApp)
        End If
    End Sub

    ''' <summary>
    ''' Compares display names exactly, including case, against the features activated on the web
    ''' application.
    ''' </summary>
    Private Shared Function HasFeature(ByVal webApp As SPWebApplication, ByVal featureName As String) As Boolean
        For Each f As SPFeature In webApp.Features
            If f.Definition.DisplayName = featureName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Maps the feature's parent scope to a web application. For a web service scope it takes the
    ''' first web application where a feature with the same display name is activated. Farm and
    ''' unknown scopes give Nothing.
    ''' </summary>
    Private Shared Function GetWebAppFromProperty(ByVal properties As SPFeatureReceiverProperties) As SPWebApplication
        Dim newFeaturename As String = properties.Definition.DisplayName
        Dim parent As Object
        Dim web As SPWeb = Nothing
        Dim site As SPSite = Nothing
        Dim siteCollection As SPSiteCollection = Nothing
        Dim webApp As SPWebApplication = Nothing
        Dim webService As SPWebService = Nothing

        parent = properties.Feature.Parent

        If TypeOf parent Is SPWeb Then
            web = DirectCast(parent, SPWeb)
            webApp = web.Site.WebApplication
        ElseIf TypeOf parent Is SPSite Then
            site = DirectCast(parent, SPSite)
            ' Resolves the site collection's web application from its URL.
            webApp = SPWebApplication.Lookup(New Uri(site.Url))
        ElseIf TypeOf parent Is SPSiteCollection Then
            siteCollection = DirectCast(parent, SPSiteCollection)
            webApp = siteCollection.WebApplication
        ElseIf TypeOf parent Is SPWebApplication Then
            webApp = DirectCast(parent, SPWebApplication)
        ElseIf TypeOf parent Is SPWebService Then
            webService = DirectCast(parent, SPWebService)
            For Each app As SPWebApplication In webService.WebApplications
                If HasFeature(app, newFeaturename) Then
                    webApp = app
                    Exit For
                End If
            Next
        ElseIf TypeOf parent Is SPFarm Then
            webApp = Nothing
        Else
            webApp = Nothing
        End If

        Return webApp
    End Function

    ''' <summary>
    ''' Does the real deployment. If the site folder or the resources folder is missing, it returns
    ''' without logging. Each of the three steps has its own Try, so a failure in one still lets the
    ''' later ones run. ReturnValue gathers the failures for a single exception at the end.
    ''' </summary>
    Public Shared Sub Finish_Deployment(ByVal appName As String, ByVal spSitePath As String, Optional ByVal webApp As SPWebApplication = Nothing)

        If Directory.Exists(spSitePath) = False Then

            Exit Sub
        End If

        Dim resourceFolder As String
        Dim myAppWebconfigFile As String

        ' For example, site path "D:\site" and appName "MyApp" give "D:\site\resources\MyApp".
        resourceFolder = Path.Combine(spSitePath, "resources\" + appName)

        If Directory.Exists(resourceFolder) = False Then
            Exit Sub
        End If


        MYappName = appName

        Dim ReturnValue As Boolean = True
        DebugLogFile = GetLogFileName(appName)
        Dim debugText As String = ""

        ' Apply SharePoint webconfig modification
        myAppWebconfigFile = Path.Combine(resourceFolder, "config\" + appName + "_Menu.config")
        ' The config file is "config\MyApp_Menu.config" under the resources folder. Without it the
        ' web.config step is skipped, and that does not count as an error.
        If File.Exists(myAppWebconfigFile) Then
            Try
                ' When the caller gives no web application, the web.config step is skipped
                ' silently.
                If IsNothing(webApp) = False Then

                    ' This order matters: clear the old error text, set the shared inputs, load
                    ' the modification file, and only then run the elevated delegate that reads
                    ' them.
                    DebugLogText = ""
                    MYwebApp = webApp
                    MYAppModFile = ReadXMLDocument(myAppWebconfigFile)

                    SPSecurity.RunWithElevatedPrivileges(AddressOf UpdateWebConfigUsingSP)

                    ' The delegate catches its own exceptions, so failure shows up only as text in
                    ' DebugLogText and not as a thrown exception.
                    If DebugLogText <> "" Then
                        WriteTextFile(DebugLogFile, DebugLogText + Chr(13) + Chr(10), True)
                        ReturnValue = False
                    End If

                End If
            Catch ex As Exception
                ' Reached mainly when the config file cannot be read or parsed. Any text the
                ' delegate already gathered is written before this step's own message.
                If DebugLogText <> "" Then
                    WriteTextFile(DebugLogFile, DebugLogText + Chr(13) + Chr(10), True)
                End If

                debugText = "SPForDesigner, Finish_Deployment  -----  update web.config failed"
                debugText = debugText + ":  appName=" + appName + Chr(13) + Chr(10)
                debugText = debugText + ":  exception=" + ex.Message
                ' The time-of-day prefix tells apart the entries in a log file that may be
                ' appended to more than once within its minute.
                WriteTextFile(DebugLogFile, Format(Now, "short time") + "  " + debugText + Chr(13) + Chr(10), True)

                ReturnValue = False
            End Try

        End If

        Dim myAppFolder As String = Path.Combine(resourceFolder, "App_GlobalResources")

        ' COPY RESOURCES FILES
        If Directory.Exists(myAppFolder) Then
            Dim myAppFiles As String()

            Try

                Dim spAppFolder As String = Path.Combine(spSitePath, "App_GlobalResources")
                If Not Directory.Exists(spAppFolder) Then
                    Directory.CreateDirectory(spAppFolder)
                End If

                myAppFiles = Directory.GetFiles(myAppFolder)
                For Each f As String In myAppFiles

                    ' Copies only files whose extension is exactly ".resx" and whose names do not
                    ' start with "wss" in any case. "wss.en-US.resx" is skipped and "MyApp.resx"
                    ' is copied. Files already present at the target are never overwritten.
                    If Path.GetExtension(f) = ".resx" AndAlso Not Path.GetFileName(f).StartsWith("wss", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim fCopy As String = Path.Combine(spAppFolder, Path.GetFileName(f))
                        If Not File.Exists(fCopy) Then
                            File.Copy(f, fCopy)
                        End If
                    End If
                Next
            Catch ex As Exception

                debugText = "SPForDesigner, Finish_Deployment  -----  copy .resx files failed"
                debugText = debugText + ":  appName=" + appName + Chr(13) + Chr(10)
                debugText = debugText + ":  exception=" + ex.Message
                WriteTextFile(DebugLogFile, Format(Now, "short time") + "  " + debugText + Chr(13) + Chr(10), True)

                ReturnValue = False
            End Try

        End If

        ' COPY THEME FILES
        Try
            Dim myAppThemesFolder As String = Path.Combine(resourceFolder, "App_Themes")
            ' Like the steps above, an application without App_Themes has nothing to copy here.
            If Not Directory.Exists(myAppThemesFolder) Then Exit Try
            Dim myAppThemes As String() = Directory.GetDirectories(myAppThemesFolder)

            Dim theName As String
            Dim spAppThemeFolderName As String

            Dim spAppThemesFolder As String = Path.Combine(spSitePath, "App_Themes")

            If Not Directory.Exists(spAppThemesFolder) Then
                Directory.CreateDirectory(spAppThemesFolder)
            End If

            For Each d As String In myAppThemes
                ' The theme folder's own name, so "...\App_Themes\Blue" gives "Blue".
                theName = Path.GetFileName(d)

                spAppThemeFolderName = Path.Combine(spAppThemesFolder, theName)

                ' A theme is copied only when its target folder does not yet exist. An existing
                ' theme folder is left entirely as it is, even when the source holds newer files.
                If Not Directory.Exists(spAppThemeFolderName) Then
                    Directory.CreateDirectory(spAppThemeFolderName)

                    ' Only the theme folder's top-level files are copied, and every one except
                    ' "_Core.css" in any case.
                    Dim myAppFiles As String() = Directory.GetFiles(d)
                    For Each f As String In myAppFiles

                        Dim fileName As String = Path.GetFileName(f)
                        If Not fileName.Equals("_Core.css", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim fCopy As String = Path.Combine(spAppThemeFolderName, fileName)
                            If Not File.Exists(fCopy) Then
                                File.Copy(f, fCopy)
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

            debugText = "SPForDesigner, Finish_Deployment  -----  copy .theme files failed"
            debugText = debugText + ":  appName=" + appName + Chr(13) + Chr(10)
            debugText = debugText + ":  exception=" + ex.Message
            WriteTextFile(DebugLogFile, Format(Now, "short time") + "  " + debugText + Chr(13) + Chr(10), True)

            ReturnValue = False
        End Try

        ' All three steps have run by now; the single exception points the activating caller to
        ' the log file.
        If Not ReturnValue Then
            Dim errorMessage As String = "There were errors during feature deployment."
            errorMessage = errorMessage + " Please see the log file at " + DebugLogFile
            Throw New Exception(errorMessage)
        End If


    End Sub

    ''' <summary>
    ''' Runs through RunWithElevatedPrivileges with inputs taken from the shared fields. It builds
    ''' the modification set from the loaded document: the trust level, the session and script
    ''' modules under httpModules, and the session module under system.webServer/modules. It then
    ''' applies the set to MYwebApp.
    ''' </summary>
    Private Shared Sub UpdateWebConfigUsingSP()

        Dim debugText As String = ""

        Try
            ' The document comes from the application's _Menu.config file, loaded by
            ' ReadXMLDocument.
            Dim spConfig As New SPWebConfig(MYAppModFile)
            spConfig.AddAttribute("level", "configuration/system.web/trust", "WSS_Medium")

            Dim xmlNode As String
            ' Chr(34) supplies the double quotes around attribute values.
            xmlNode = "<add name=" + Chr(34) + "Session" + Chr(34) + " type=" + Chr(34) + "System.Web.SessionState.SessionStateModule" + Chr(34) + "/>"

            ' The first argument picks out the entry by its name attribute, and the second is the
            ' parent path the node goes under.
            spConfig.AddChildNode("add [@name='Session']", "configuration/system.web/httpModules", xmlNode)

            xmlNode = "<add name=" + Chr(34) + "ScriptModule" + Chr(34) + " type=" + Chr(34) + "System.Web.Handlers.ScriptModule, System.Web.Extensions, Version=3.5.0.0, Culture=neutral, PublicKeyToken=31BF3856AD364E35" + Chr(34) + " />"
            spConfig.AddChildNode("add [@name='ScriptModule']", "configuration/system.web/httpModules", xmlNode)

            xmlNode = "<add name=" + Chr(34) + "SessionState" + Chr(34) + " type=" + Chr(34) + "System.Web.SessionState.SessionStateModule, System.Web, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a" + Chr(34) + " />"
            spConfig.AddChildNode("add [@name='SessionState']", "configuration/system.webServer/modules", xmlNode)


            spConfig.AddOrRemoveAjaxHandlerToWebConfig(MYwebApp, False)

            spConfig.Add(MYwebApp)

        Catch ex As Exception

            ' Errors are added to DebugLogText rather than thrown, so that Finish_Deployment
            ' writes them to the log and marks the deployment as failed.
            debugText = "SPForDesigner  -----  update web.config failed" & Chr(13) + Chr(10)
            debugText = debugText + ":  exception=" + ex.Message + Chr(13) + Chr(10)
            debugText = debugText + ":  If access is denied, it is very likely that in order to be able to apply the webconfig modification," + Chr(13) + Chr(10)
            debugText = debugText + "the application pool account running the update must be the farm admin account." + Chr(13) + Chr(10)
            debugText = debugText + "Please see the deployment documentation for more detail."
            DebugLogText = DebugLogText & Format(Now, "short time") & "  " & debugText & Chr(13) + Chr(10)
        End Try

    End Sub


    ''' <summary>
    ''' Empty, so deactivating the feature changes nothing.
    ''' </summary>
    Public Shared Sub Deactivate_Deployment(ByVal properties As SPFeatureReceiverProperties)

    End Sub

    Public Shared Sub Deactivate_Deployment(ByVal appName As String, ByVal spSitePath As String, Optional ByVal webApp As SPWebApplication = Nothing)

    End Sub

    ''' <summary>
    ''' Reads the file as UTF-8 and parses it with WebConfigSettings.CreateXmlDocument. The reader
    ''' is closed in Finally, and read or parse errors pass to the caller.
    ''' </summary>
    Private Shared Function ReadXMLDocument(filePath As String) As XmlDocument
        Dim objReader As StreamReader = Nothing
        Dim xmlDoc As XmlDocument = Nothing

        Try

            objReader = New StreamReader(filePath, System.Text.Encoding.UTF8)
            Dim XMLText As String
            XMLText = objReader.ReadToEnd()
            xmlDoc = WebConfigSettings.CreateXmlDocument(XMLText)
        Finally
            If Not IsNothing(objReader) Then
                Try
                    objReader.Close()
                Catch ex As Exception
                    'Do nothing.
                End Try
            End If
        End Try

        Return xmlDoc
    End Function

    Private Shared Sub WriteXmlFile(filename As String, xmlDoc As XmlDocument)

        ' Keeps everything up to and including the last backslash, so "C:\a\b.xml" gives the
        ' folder "C:\a\".
        Dim p As String = Left(filename, InStrRev(filename, "\"))

        If Not Directory.Exists(p) Then
            Directory.CreateDirectory(p)
        End If

        ' The read-only flag is cleared first so that Save can overwrite an existing file.
        SetFileReadOnly(filename, False)

        xmlDoc.Save(filename)
    End Sub

    ''' <summary>
    ''' Builds "&lt;name&gt;_yyyy_MM_dd_HH_mm.log" in "\temp" on the current drive, creating that
    ''' folder if needed. If the folder cannot be created, the result is "\&lt;name&gt;_....log" at
    ''' the drive root. Runs in the same minute share one file, which is why callers append to it.
    ''' </summary>
    Private Shared Function GetLogFileName(filename As String) As String

        Dim logFolder As String = "\temp"

        If Not Directory.Exists(logFolder) Then
            Try
                Directory.CreateDirectory(logFolder)
            Catch ex As Exception
                logFolder = ""
            End Try
        End If

        Dim nowDate As Date = Now
        Dim logFileName As String = filename & "_" & nowDate.ToString("yyyy")
        logFileName = logFileName & "_" & nowDate.ToString("MM")
        logFileName = logFileName & "_" & nowDate.ToString("dd")
        logFileName = logFileName & "_" & nowDate.ToString("HH")
        logFileName = logFileName & "_" & nowDate.ToString("mm")

        Return Path.Combine(logFolder & "\", logFileName & ".log")
    End Function

    '''===========================================================
    ''' <summary>
    ''' Set read-only status of a file
    ''' </summary>
    ''' <param name="fileName">The file to set read-only status</param>
    ''' <param name="bReadOnly">true to set the file to read-only, false to set to read/write</param>
    ''' <remarks>Usage: SetFileReadOnly("C:\Autoexec.bat", True)</remarks>
    Friend Shared Sub SetFileReadOnly(ByVal fileName As String, ByVal bReadOnly As Boolean)

        ' Get the file's existing attributes
        Dim attributes As FileAttributes
        ' Returns without error for an empty name or a path that does not exist.
        If Len(fileName) < 1 Then Exit Sub
        If Not (System.IO.File.Exists(fileName) OrElse System.IO.Directory.Exists(fileName)) Then Exit Sub

        attributes = System.IO.File.GetAttributes(fileName)

        'Set or clear the read-only flag
        If bReadOnly Then
            If ((attributes And FileAttributes.ReadOnly) = 0) Then
                System.IO.File.SetAttributes(fileName, attributes Or FileAttributes.ReadOnly)
            End If
        Else
            If ((attributes And FileAttributes.ReadOnly) > 0) Then
                ' Xor clears the flag here only because the check above confirmed that it is set.
                System.IO.File.SetAttributes(fileName, attributes Xor
               FileAttributes.ReadOnly)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes text as UTF-8, appending or overwriting, and creates the folder first. A failed
    ''' attempt is retried after one second. The eleventh consecutive failure (i reaching 10)
    ''' rethrows, so there are at most eleven attempts and ten waits.
    ''' </summary>
    Public Shared Sub WriteTextFile(filename As String, text As String, Optional append As Boolean = False, Optional canOverride As Boolean = True)

        Dim p As String = Left(filename, InStrRev(filename, "\"))
        Dim i As Integer

        If Not Directory.Exists(p) Then
            Directory.CreateDirectory(p)
        End If

        Dim b As Boolean = False
        Dim wrt As StreamWriter = Nothing
        Dim ex As Exception

        i = 0
        Do While Not b
            Try
                ' With canOverride False, a read-only file is left unchanged and the method
                ' returns without writing.
                If canOverride Then
                    SetFileReadOnly(filename, False)
                Else
                    Dim attributes As System.IO.FileAttributes = System.IO.File.GetAttributes(filename)
                    If ((attributes And FileAttributes.ReadOnly) > 0) Then
                        Exit Sub
                    End If
                End If

                wrt = New StreamWriter(filename, append, System.Text.Encoding.UTF8)

                wrt.Write(text)
                wrt.Flush()
                wrt.Close()

                b = True
            Catch ex
                If i >= 10 Then
                    Throw ex
                End If

                Try
                    ' Closes a writer that was opened but failed during Write or Flush, so that
                    ' the next attempt can open the file again.
                    If Not IsNothing(wrt) Then
                        wrt.Close()
                    End If
                Catch ex2 As Exception
                    'do nothing
                End Try

                System.Threading.Thread.Sleep(1000)
                i = i + 1
            End Try
        Loop

    End Sub

End Class
