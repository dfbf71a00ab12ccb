' Gathers module-level helpers for a WinForms designer. They build paths from two roots: the
' designer install folder, found by walking up from the running assembly in GetCodePath, and the
' open application's folder, read from SessionState. Around these sit file reading and writing
' with read-only handling, retries and cache removal, plus theme discovery and classification,
' registry checks for installed VS versions, licence lookups over three shared Hashtables and
' small drawing and control helpers. Most path methods go through GetCodePath, which caches its
' first result, or through GetApplicationDirectory, so both roots must resolve before theme or
' file methods are called. HashData, HashData2, HashData3 and IsLocalFlag are shared state
' assigned from outside and read by the theme and feature checks.
Imports System.IO
Imports System.Xml
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports BaseClasses.Utils
Imports Scripting

Public Module SharedUtils

#Region " Constants "
	''' <summary>
	''' DEFAULT_STYLE is the file whose presence GetApplicationCurrentStyleDirectory tests and whose
	''' text the two SharePoint theme checks scan.
	''' </summary>
	Public Const LEFT_TO_RIGHT_STYLE As String = "BaseStyles.LeftToRight.css"
	Public Const RIGHT_TO_LEFT_STYLE As String = "BaseStyles.RightToLeft.css"
	Public Const DEFAULT_STYLE As String = "BaseStyles.css"
       Public Const SHAREPOINT_THEME As String = "Inherited"
       Public Const SHAREPOINT2010_THEME As String = "Inherited2010"
       ''' <summary>
       ''' SHAREPOINT_CORE must sit beside BaseStyles.css in a theme folder for either SharePoint
       ''' theme check to return True.
       ''' </summary>
       Public Const SHAREPOINT_CORE As String = "_Core.css"
	Public Const IMAGES_FOLDER As String = "Images"
       Public Const THEME_DIR_NAME As String = "ApplicationThemes"
       Public Const APPLICATION_BIN As String = "Bin"
       Public Const APPLICATION_DOCUMENTATION As String = "doc"
       Public Const APPLICATION_STORED_PROCEDURES As String = "StoredProcedures"
       Public Const APPLICATION_WEB_REFERENCES As String = "Web References"
       Public Const APPLICATION_FRONT_PAGE_EXTENSIONS As String = "_vti_cnf"
       Public Const APPLICATION_TEMP As String = "Temp"
       Public Const IMPORTHELPER_TEMP_FILE As String = "ImportHelper.aspx"
       Public Const APPLICATION_TEST_CONFUGURATION As String = "TestConfiguration"
       Public Const APPLICATION_TROUBLESHOOTING As String = "Troubleshooting"
       Public Const APPLICATION_APP_CODE As String = "App_Code"
       Public Const APPLICATION_APP_THEMES As String = "App_Themes"
       Public Const APPLICATION_REPORT As String = "Reports"
       Public Const APPLICATION_DATA_ACCESS_LAYER_2003 As String = "DataAccess"
       Public Const APPLICATION_DATA_ACCESS_LAYER_2005 As String = "Data Access Layer"
       Public Const APPLICATION_BUSINESS_LAYER As String = "Business Layer"
       Public Const CODE_PARSER As String = "CodeParser"
       Public Const CODE_PARSER_DATA As String = "LanguageGrammar"
       Public Const DESIGNER_STYLES As String = "Styles"
       Public Const DESIGNER_IMAGES As String = "Images"
       Public Const DESIGNER_HEADER_FOOTER As String = "Header and Footer"
       Public Const DESIGNER_SHARED As String = "Shared"
       Public Const DESINGER_PAGES As String = "Pages"
       Public Const DESIGNER_MENUS As String = "Menu Panels"
       Public Const DESIGNER_SECURITY As String = "Security"
       Public Const DESIGNER_LANGUAGE As String = "Language"
       Public Const DESIGN_THEMES As String = "Design Themes"
       Public Const DESIGN_THEMES_COMMON As String = "Common"
       Public Const DESIGN_THEMES_THUMNAILS As String = "Thumbnails"
       Public Const CODE_CUSTOMIZATIONS As String = "Code Customizations"
       Public Const TOOLBOX_CONTROLS As String = "Toolbox Controls"
       Public Const APPLICATION_FCKEDITOR As String = "FCKeditor"
       Public Const APPLICATION_CKEDITOR As String = "CKEditor"
       Public Const APPLICATION_CUTEEDITOR As String = "CuteSoft_Client"
       Public Const APPLICATION_AZMANDEMOSTORE As String = "AzManDemoStore"
       ''' <summary>
       ''' Extensions are stored without dots, each wrapped in square brackets with no separator
       ''' between them.
       ''' </summary>
       Public Const INVALID_PROJECT_FILES As String = "[sln][vbproj][csproj][vdproj][webinfo][vsdisco][msi][bat][rsp][scc][old][back]"

	<System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ApplicationProjectType
		WebSite
		WebApplicationForDotNet
		WebApplicationForSharePoint
       End Enum

       <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum SharePointType
           SP2007
           SP2010
       End Enum

       ''' <summary>
       ''' Returns display text that GetAppTypeNum accepts back, because that method strips spaces
       ''' before comparing; "Web Application for SharePoint" becomes "WebApplicationforSharePoint".
       ''' </summary>
       Public Function GetAppTypeString(ByVal appNum As ApplicationProjectType) As String
           Select Case appNum
               Case ApplicationProjectType.WebApplicationForDotNet
                   Return "Web Application Project"
               Case ApplicationProjectType.WebApplicationForSharePoint
                   Return "Web Application for SharePoint"
               Case ApplicationProjectType.WebSite
                   Return "Web Site"
               ' Reached only for numeric values outside the enum, which a cast from Integer can
               ' produce.
               Case Else
                   Return ""
           End Select
       End Function

       ''' <summary>
       ''' Inverse of GetSPTypeNum: "SharePoint 2010" round-trips because GetSPTypeNum removes the
       ''' spaces first.
       ''' </summary>
       Public Function GetSPTypeString(ByVal spNum As SharePointType) As String
           Select Case spNum
               Case SharePointType.SP2007
                   Return "SharePoint 2007"
               Case SharePointType.SP2010
                   Return "SharePoint 2010"
               Case Else
                   Return ""
           End Select
       End Function

       ''' <summary>
       ''' Spaces are removed but case is kept, so "Share Point 2007" maps to SP2007 while
       ''' "sharepoint2007" throws; a Nothing argument fails on Replace before any check.
       ''' </summary>
       Public Function GetSPTypeNum(ByVal spTypeStr As String) As SharePointType
           Dim str As String = spTypeStr.Replace(" ", "")

           If str = "SharePoint2007" Then
               Return SharePointType.SP2007
           ElseIf str = "SharePoint2010" Then
               Return SharePointType.SP2010
           Else
               Dim ex As New System.Exception(spTypeStr + " is not a valid SharePoint type.")
               Throw ex
           End If
       End Function

       ''' <summary>
       ''' Both "Web Application Project" and the shorter "Web Application" map to
       ''' WebApplicationForDotNet; the comparison is case-sensitive, so the lower-case "for" in
       ''' "WebApplicationforSharePoint" is required.
       ''' </summary>
       Public Function GetAppTypeNum(ByVal appTypeStr As String) As ApplicationProjectType
           Dim str As String = appTypeStr.Replace(" ", "")

           If str = "WebApplicationProject" OrElse str = "WebApplication" Then
               Return ApplicationProjectType.WebApplicationForDotNet
           ElseIf str = "WebSite" Then
               Return ApplicationProjectType.WebSite
           ElseIf str = "WebApplicationforSharePoint" Then
               Return ApplicationProjectType.WebApplicationForSharePoint
           Else
               Dim ex As New System.Exception(appTypeStr + " is not a valid application type.")
               Throw ex
           End If
       End Function

	''' <summary>
	''' Given a filename try to find its long name. Each directory
	''' in path must exist.
	''' </summary>
	''' <param name="sShortName">Filename to find the long name for</param>
	''' <returns>The long name or "" if any directory does not exist in the path</returns>
	Public Function GetLongFilename(ByVal sShortName As String) As String
		Dim sLongName As String = ""
		If IsNothing(sShortName) OrElse sShortName.Trim.Length < 1 Then
			Return ""
		End If

		sShortName = sShortName.Trim

		' Trailing backslashes are stripped and exactly one is added back, so every component, the
		' last included, is followed by a backslash the loop can find.
		While sShortName.EndsWith("\") AndAlso sShortName.Length > 1
			sShortName = sShortName.Substring(0, sShortName.Length - 1)
		End While

		sShortName = sShortName & "\"

		' The search starts at position 4 to skip the backslash of the drive root, as in "C:\",
		' which has no long name to look up.
		Dim iPosition As Integer = InStr(4, sShortName, "\")

		While iPosition > 0
			' Dir on a partial path returns only the long name of its last component, and with the
			' Directory attribute it matches files too, so each pass appends one component;
			' "C:\LONGNA~1\X\" looks up "C:\LONGNA~1", then "C:\LONGNA~1\X".
			Dim sFolder As String = Dir(Left(sShortName, iPosition - 1), FileAttribute.Directory Or FileAttribute.Hidden Or FileAttribute.System)

			' Any component that cannot be found makes the whole result empty rather than a
			' partial path.
			If sFolder = "" Then
				Return ""
			End If

			sLongName = sLongName & "\" & sFolder
			iPosition = InStr(iPosition + 1, sShortName, "\")
		End While

		' The first two characters, the drive letter and colon, are put in front of the rebuilt
		' long components.
		Return Left(sShortName, 2) & sLongName
	End Function

       ''' <summary>
       ''' Calls UpdateDateIfInFuture first, which may rewrite the file's timestamp before the read;
       ''' UTF-8 is the fallback encoding, as StreamReader still honours a byte-order mark.
       ''' </summary>
       Public Function GetFileContent(ByVal path As String) As String
           Dim reader As StreamReader = Nothing

           Try
               UpdateDateIfInFuture(path)
               reader = New StreamReader(path, System.Text.Encoding.UTF8)
               Return reader.ReadToEnd()
           Finally
               ' Close errors are swallowed so they cannot replace a read exception already
               ' propagating or a result already returned.
               If Not IsNothing(reader) Then
                   Try
                       reader.Close()
                   Catch
                   End Try
               End If
           End Try
       End Function

       ''' <summary>
       ''' Clamps a last-write time that lies ahead of the local clock back to now and returns the
       ''' resulting time; DateTime.MinValue signals an empty or missing path.
       ''' </summary>
       Public Function UpdateDateIfInFuture(ByVal path As String) As DateTime
           If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then
               Return DateTime.MinValue
           End If

           Dim fileDate As DateTime = File.GetLastWriteTime(path)

           If DateTime.Now < fileDate Then
               ' For a read-only file the attribute is cleared, the time set and the attribute
               ' restored in that order, leaving the file read-only as before.
               If BaseClasses.Utils.FileUtils.IsFileHasAttributes(path, FileAttributes.ReadOnly) Then
                   BaseClasses.Utils.FileUtils.SetFileReadOnly(path, False)
                   File.SetLastWriteTime(path, DateTime.Now)
                   BaseClasses.Utils.FileUtils.SetFileReadOnly(path, True)
               Else
                   File.SetLastWriteTime(path, DateTime.Now)
               End If
           End If
           Return File.GetLastWriteTime(path)
       End Function

       ''' <summary>
       ''' Case-insensitive lookup; Nothing, empty or unknown names give UTF8, so "utf-8" with a
       ''' hyphen and "utf-16" both end up as UTF8, while "Unicode" gives Encoding.Unicode.
       ''' </summary>
       Public Function GetEncodingFromString(ByVal encodingName As String) As System.Text.Encoding
           If String.IsNullOrEmpty(encodingName) Then
               Return System.Text.Encoding.UTF8
           End If

           Dim lowerCaseEncoding As String = encodingName.ToLowerInvariant()

           If lowerCaseEncoding = "utf8" Then
               Return System.Text.Encoding.UTF8
           ElseIf lowerCaseEncoding = "utf32" Then
               Return System.Text.Encoding.UTF32
           ElseIf lowerCaseEncoding = "utf7" Then
               Return System.Text.Encoding.UTF7
           ElseIf lowerCaseEncoding = "ascii" Then
               Return System.Text.Encoding.ASCII
           ElseIf lowerCaseEncoding = "unicode" Then
               Return System.Text.Encoding.Unicode
           Else
               Return System.Text.Encoding.UTF8
           End If

       End Function

       ''' <summary>
       '''     Write the text to a file
       ''' </summary>
       ''' <param name="filename">The name of the file</param>
       ''' <param name="text">The text to write</param>
       ''' <param name="append">Append to the content. Default is False.</param>
       ''' <param name="canOverride">Option to clear the read-only attribute before writing.</param>
       ''' <param name="encodingString">Option to define the string encoding of the file.</param>
       ''' <remarks>By default, the file is readonly and the XML and CSS should not be read-only.</remarks>
       Public Sub WriteTextFile(ByVal filename As String, ByVal text As String, Optional ByVal append As Boolean = False, Optional ByVal canOverride As Boolean = True, Optional ByVal encodingString As String = "UTF8")
           ' The folder is everything up to the last separator, "\" or "/".
           Dim folder As String = Left(filename, Math.Max(InStrRev(filename, "\"), InStrRev(filename, "/")))

           ' A bare file name without a separator yields an empty folder string, which
           ' CreateDirectory rejects with an exception, so callers pass a path that includes a
           ' folder.
           If Not Directory.Exists(folder) Then
               Directory.CreateDirectory(folder)
           End If

           Dim success As Boolean = False
           Dim writer As StreamWriter = Nothing
           Dim loopCount As Integer = 0
           ' Up to eleven attempts are made, one second apart: failures seen with loopCount 0
           ' through 9 sleep and retry, and the eleventh failure, with loopCount 10, is rethrown,
           ' so a file locked for about ten seconds still ends in an exception.
           While Not success
               Try
                   ' With canOverride the read-only flag is cleared on every attempt; without it a
                   ' read-only file is left untouched and the method returns silently, skipping
                   ' the cache removal as well.
                   If canOverride Then
                       BaseClasses.Utils.FileUtils.SetFileReadOnly(filename, False)
                   Else
                       If File.Exists(filename) AndAlso (File.GetAttributes(filename) And FileAttributes.ReadOnly) > 0 Then
                           Return
                       End If
                   End If

                   ' append False creates or truncates the file; write, flush and close all sit
                   ' inside the Try so a failure at any of them triggers a retry.
                   writer = New StreamWriter(filename, append, GetEncodingFromString(encodingString))
                   writer.Write(text)
                   writer.Flush()
                   writer.Close()
                   success = True
               Catch ex As Exception
                   If loopCount >= 10 Then
                       Throw ex
                   End If
                   Try
                       ' The partly used writer is closed before sleeping so the next attempt is
                       ' not blocked by this process's own handle; errors from closing are
                       ' ignored.
                       If Not IsNothing(writer) Then writer.Close()
                   Catch
                   End Try
                   System.Threading.Thread.Sleep(1000)
                   loopCount += 1
               End Try
           End While

           Try
               ' Only reached after a successful write; removes the file's entry from
               ' CacheUtilsCommon, the cache IsAppThemeRightToLeft reads style files through, and
               ' ignores failures since the file itself is already written.
               CacheUtilsCommon.RemoveFile(filename)
           Catch ex As Exception
           End Try
       End Sub

	''' <summary>
	''' XmlDocument.Save writes the encoding named in the document's XML declaration; unlike
	''' WriteTextFile there is no retry and no choice to leave a read-only file alone.
	''' </summary>
	Public Sub WriteXmlFile(ByVal filename As String, ByVal xmlDoc As XmlDocument)
		Dim folder As String = Left(filename, Math.Max(InStrRev(filename, "\"), InStrRev(filename, "/")))

		If Not Directory.Exists(folder) Then
			Directory.CreateDirectory(folder)
		End If

		BaseClasses.Utils.FileUtils.SetFileReadOnly(filename, False)

		xmlDoc.Save(filename)

		Try
			CacheUtilsCommon.RemoveFile(filename)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Counts every file under the application directory recursively; a missing directory or any
	''' exception, such as an access error in a subfolder, returns 0, so 0 cannot tell empty from
	''' unreadable.
	''' </summary>
	Public Function GetApplicationFilesCount() As Integer
		Try
			Dim appdirPath As String = GetApplicationDirectory()

			If IsNothing(appdirPath) OrElse appdirPath = "" OrElse Not Directory.Exists(appdirPath) Then
				Return 0
			End If

			Return Directory.GetFiles(appdirPath, "*", SearchOption.AllDirectories).Length
		Catch ex As Exception
			Return 0
		End Try
	End Function

	''' <summary>
	''' Overload that forces the given encoding through an XmlTextWriter instead of the
	''' declaration-driven Save; FileMode.Create truncates any existing file first.
	''' </summary>
	Public Sub WriteXmlFile(ByVal filename As String, ByVal xmlDoc As XmlDocument, ByVal enc As System.Text.Encoding)
		Dim folder As String = Left(filename, Math.Max(InStrRev(filename, "\"), InStrRev(filename, "/")))

		If Not Directory.Exists(folder) Then
			Directory.CreateDirectory(folder)
		End If

		BaseClasses.Utils.FileUtils.SetFileReadOnly(filename, False)

		Dim fs As Stream
		Dim xmlWriter As XmlTextWriter = Nothing
		Try
			fs = New FileStream(filename, FileMode.Create)
			xmlWriter = New XmlTextWriter(fs, enc)
			xmlDoc.WriteTo(xmlWriter)
			xmlWriter.Flush()
		Finally
			' Closing the XmlTextWriter also closes the FileStream beneath it, which is why fs is
			' not closed separately.
			If Not IsNothing(xmlWriter) Then xmlWriter.Close()
		End Try

		Try
			CacheUtilsCommon.RemoveFile(filename)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Counts only the files directly inside the folder, not in subfolders, through the Scripting
	''' FileSystemObject; a missing folder or a failure while reading it returns 0.
	''' </summary>
	Public Function GetFileCount(ByVal PathName As String) As Long
		Dim FSO As New FileSystemObject
		If FSO.FolderExists(PathName) Then
			Try
				Dim objFolder As Folder = FSO.GetFolder(PathName)
				Return objFolder.Files.Count
			Catch ex As Exception
				Return 0
			End Try
		End If

		Return 0
	End Function

	''' <summary>
	''' The application folder comes from session state, not from the designer install;
	''' GetApplicationPath, GetApplicationThemesDirectory, GetApplicationFilesCount and the other
	''' App_Themes helpers all build on it.
	''' </summary>
	Public Function GetApplicationDirectory() As String
		Return SessionState.ItemAsString("AppDirectory")
	End Function

       Public Function GetImportHelperFullName() As String
           ' Plain concatenation with no emptiness check: an unset application directory yields
           ' "\Temp\ImportHelper.aspx".
           Return GetApplicationDirectory() + "\" + "Temp\" + IMPORTHELPER_TEMP_FILE
       End Function

       Public Function GetApplicationPath(ByVal directoryName As String, ByVal fileName As String) As String
           Dim appDirectory As String = GetApplicationDirectory()

           Dim directoryPath As String = ""
           ' Backslashes are trimmed because Path.Combine returns its second argument alone when
           ' it is rooted; fileName is used as given, so a leading backslash there would replace
           ' everything before it. Under "C:\App", ("\Bin\", "a.dll") gives "C:\App\Bin\a.dll".
           If Not directoryName Is Nothing AndAlso directoryName.Trim <> "" Then
               directoryPath = directoryName.Trim("\"c)
           End If

           Dim filePath As String = ""
           If Not fileName Is Nothing AndAlso fileName.Trim <> "" Then
               filePath = fileName
           End If

           ' An unset application directory returns "" rather than a relative path built from the
           ' other parts.
           If Not IsNothing(appDirectory) AndAlso appDirectory.Trim <> "" Then
               Return IO.Path.Combine(IO.Path.Combine(appDirectory, directoryPath), filePath)
           Else
               Return ""
           End If
       End Function

       ''' <summary>
       ''' For a theme that has Variations, only the first colour GetCameleonThemeColors lists is
       ''' tried, and its folder wins only if it holds BaseStyles.css; otherwise the themes folder
       ''' plus the theme name is returned. Theme "Aqua" with colours Blue and Red gives
       ''' ...\App_Themes\Blue when Blue\BaseStyles.css exists, else ...\App_Themes\Aqua.
       ''' </summary>
       Public Function GetApplicationCurrentStyleDirectory(ByVal apptheme As String) As String
           Dim applicationThemes As String = ""
           Dim colors As New List(Of String)()

           If IsCameleonTheme(apptheme) Then
               ' GetCameleonThemeColors returns Nothing when there are no colours; If keeps the
               ' empty list then, so the loop is skipped and the fallback path is returned.
               colors = If(GetCameleonThemeColors(apptheme), colors)
           Else
               colors.Add(apptheme)
           End If

           For Each color As String In colors
               applicationThemes = GetApplicationDirectory() + "\App_Themes\" + color
               ' Exit For after the first miss means later colours are never tried; their order is
               ' whatever Directory.GetDirectories returns.
               If Not File.Exists(applicationThemes + "\" + DEFAULT_STYLE) Then
                   Exit For
               End If
               Return applicationThemes
           Next

           Return GetApplicationThemesDirectory() & "\" & apptheme
       End Function

       Public Function GetApplicationThemesDirectory() As String
           Return GetApplicationDirectory() + "\App_Themes"
       End Function

       Private _codePath As String = Nothing
	''' <summary>
	''' Cached after the first successful call; the result is the folder two levels above the
	''' nearest folder, starting with the assembly's own, whose name ends in "bin" in any case. An
	''' assembly in C:\X\Designer\Bin gives C:\X, so GetDesignerPath resolves to C:\X\Designer.
	''' </summary>
	Public Function GetCodePath() As String
		If Not IsNothing(_codePath) Then Return _codePath

		'Get the path to the currently executing assembly
		Dim executingAssemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location

		Dim dirInfo As DirectoryInfo = Directory.GetParent(executingAssemblyPath)

		' EndsWith matches any name ending in those three letters, such as "Cabin", not just a
		' folder named bin.
		While Not IsNothing(dirInfo) AndAlso Not dirInfo.FullName.ToLower.EndsWith("bin")
			dirInfo = dirInfo.Parent
		End While

		' Every missing level throws instead of returning a shallower path, so nothing is cached
		' on failure and the next call walks the tree again.
		If IsNothing(dirInfo) Then
			Throw New Exception(executingAssemblyPath + " Invalid Code Path in Designer")
		Else
			dirInfo = dirInfo.Parent
			If IsNothing(dirInfo) Then
				Throw New Exception(executingAssemblyPath + " Invalid Code Path in Designer")
			Else
				dirInfo = dirInfo.Parent
				If IsNothing(dirInfo) Then
					Throw New Exception(executingAssemblyPath + " Invalid Code Path in Designer")
				End If
			End If
		End If

		_codePath = dirInfo.FullName
		Return _codePath
	End Function

	''' <summary>
	''' Joins the code path with up to three optional parts, skipping Nothing or empty ones and
	''' trimming backslashes so Path.Combine never treats one as rooted; ("Design Themes", "Aqua",
	''' "Images") gives &lt;code path&gt;\Design Themes\Aqua\Images. Directory names are not trimmed
	''' of spaces before the emptiness test, unlike fileName.
	''' </summary>
	Public Function GetCombinedPath(ByVal mainDirectoryName As String, ByVal subDirectoryName As String, ByVal fileName As String) As String
		Dim designerPath As String = GetCodePath()

		If Not IsNothing(mainDirectoryName) AndAlso Not mainDirectoryName = "" Then
			designerPath = Path.Combine(designerPath, mainDirectoryName.Trim("\"c))
		End If

		If Not IsNothing(subDirectoryName) AndAlso Not subDirectoryName = "" Then
			designerPath = Path.Combine(designerPath, subDirectoryName.Trim("\"c))
		End If

		If Not fileName Is Nothing AndAlso fileName.Trim <> "" Then
			designerPath = Path.Combine(designerPath, fileName.Trim("\"c))
		End If

		Return designerPath
	End Function

	Public Function GetDesignerPath(ByVal directoryName As String, ByVal fileName As String) As String
		Return SharedUtils.GetCombinedPath("Designer", directoryName, fileName)
	End Function

       Public Function GetDesignThemesPath(ByVal directoryName As String, ByVal fileName As String) As String
           Return SharedUtils.GetCombinedPath(SharedUtils.DESIGN_THEMES, directoryName, fileName)
       End Function

       ''' <summary>
       ''' A theme counts as SharePoint only when its folder has both _Core.css and BaseStyles.css
       ''' and the style text holds all four markers; IndexOf is case-sensitive here, so
       ''' "ms-topnavhover" would not match "ms-topNavHover".
       ''' </summary>
       Public Function IsSharePointTheme(ByVal themeName As String) As Boolean
           Dim themePath As String = GetDesignThemesPath(themeName, "")

           If Directory.Exists(themePath) Then
               Dim corePath As String = Path.Combine(themePath, SHAREPOINT_CORE)
               If Not File.Exists(corePath) Then
                   Return False
               End If

               Dim stylePath As String = Path.Combine(themePath, DEFAULT_STYLE)
               If Not File.Exists(stylePath) Then
                   Return False
               End If

               Dim content As String = File.ReadAllText(stylePath)
               If String.IsNullOrEmpty(content) OrElse content.IndexOf("/_layouts/") < 0 OrElse content.IndexOf("{ProjectTemplate}") < 0 OrElse content.IndexOf("ms-topnavselected") < 0 OrElse content.IndexOf("ms-topNavHover") < 0 Then
                   Return False
               End If

               Return True
           End If

           Return False
       End Function

       ''' <summary>
       ''' Same test as IsSharePointTheme plus the "ms-rteImage-4" marker, so any theme passing this
       ''' check also passes IsSharePointTheme.
       ''' </summary>
       Public Function IsSharePoint2010Theme(ByVal ThemeName As String) As Boolean
           Dim themePath As String = GetDesignThemesPath(ThemeName, "")

           If Directory.Exists(themePath) Then
               Dim corePath As String = Path.Combine(themePath, SHAREPOINT_CORE)
               If Not File.Exists(corePath) Then
                   Return False
               End If

               Dim stylePath As String = Path.Combine(themePath, DEFAULT_STYLE)
               If Not File.Exists(stylePath) Then
                   Return False
               End If

               Dim content As String = File.ReadAllText(stylePath)
               If String.IsNullOrEmpty(content) OrElse content.IndexOf("/_layouts/") < 0 OrElse content.IndexOf("{ProjectTemplate}") < 0 OrElse content.IndexOf("ms-topnavselected") < 0 OrElse content.IndexOf("ms-topNavHover") < 0 OrElse content.IndexOf("ms-rteImage-4") < 0 Then
                   Return False
               End If

               Return True
           End If

           Return False
       End Function

       ''' <summary>
       ''' True when the theme folder has a direct subfolder named Variations; a pattern with no
       ''' wildcards matches that exact name, case-insensitively on Windows file systems.
       ''' </summary>
       Public Function IsCameleonTheme(ByVal themeName As String) As Boolean
           Dim themePath As String = GetDesignThemesPath(themeName, "")

           If Directory.Exists(themePath) Then
               Dim variations As String() = Directory.GetDirectories(themePath, "Variations", SearchOption.TopDirectoryOnly)
               If Not variations Is Nothing AndAlso variations.Length = 1 Then
                   Return True
               End If
           End If

           Return False
       End Function

       ''' <summary>
       ''' Returns the application's App_Themes subfolders whose names equal one of the theme's
       ''' colours, compared trimmed and case-insensitively, or every subfolder when the theme has
       ''' no colours. Nothing comes back for an empty theme name, a missing App_Themes folder or
       ''' one with no subfolders.
       ''' </summary>
       Public Function GetCameleonThemeSubDirectories(ByVal themeName As String) As List(Of String)
           If String.IsNullOrEmpty(themeName) Then
               Return Nothing
           End If

           Dim subDirectories As New List(Of String)()
           Dim colors As List(Of String) = GetCameleonThemeColors(themeName)
           Dim themesDirectory As String = GetApplicationThemesDirectory()

           If Directory.Exists(themesDirectory) Then
               Dim directories As String() = Directory.GetDirectories(themesDirectory, "*", SearchOption.TopDirectoryOnly)
               If Not directories Is Nothing AndAlso directories.Length > 0 Then
                   For Each directoryPath As String In directories
                       If colors Is Nothing OrElse colors.Count = 0 Then
                           subDirectories.Add(directoryPath)
                       Else
                           Dim dirInfo As New DirectoryInfo(directoryPath)
                           If Not dirInfo Is Nothing AndAlso Not String.IsNullOrEmpty(dirInfo.Name) Then
                               For Each color As String In colors
                                   If color.ToLowerInvariant().Trim() = dirInfo.Name.ToLowerInvariant().Trim() Then
                                       subDirectories.Add(directoryPath)
                                   End If
                               Next
                           End If
                       End If
                   Next
                   Return subDirectories
               End If
           End If

           Return Nothing
       End Function

       ''' <summary>
       ''' Lists the subfolder names of the theme's Variations folder in GetDirectories order; a
       ''' list comes back only when at least one such subfolder exists, otherwise Nothing, never an
       ''' empty list.
       ''' </summary>
       Public Function GetCameleonThemeColors(ByVal themeName As String) As List(Of String)
           If String.IsNullOrEmpty(themeName) Then
               Return Nothing
           End If

           Dim colors As New List(Of String)()
           Dim themePath As String = GetDesignThemesPath(themeName, "")

           If Directory.Exists(themePath) Then
               Dim variations As String() = Directory.GetDirectories(themePath, "Variations", SearchOption.TopDirectoryOnly)
               If Not variations Is Nothing AndAlso variations.Length = 1 Then
                   Dim colorDirectories As String() = Directory.GetDirectories(variations(0), "*", SearchOption.TopDirectoryOnly)
                   If Not colorDirectories Is Nothing AndAlso colorDirectories.Length > 0 Then
                       For Each colorDirectory As String In colorDirectories
                           Dim dirInfo As New DirectoryInfo(colorDirectory)
                           If Not dirInfo Is Nothing AndAlso Not String.IsNullOrEmpty(dirInfo.Name) Then
                               colors.Add(dirInfo.Name)
                           End If
                       Next
                       Return colors
                   End If
               End If
           End If

           Return Nothing
       End Function

	''' <summary>
	''' Same joining rules as GetCombinedPath, but rooted at Designer\DesignerUI\Images under the
	''' code path.
	''' </summary>
	Public Function GetDesignerImages(ByVal directoryName As String, ByVal fileName As String) As String
		Dim designerPath As String = GetCodePath()

		designerPath = Path.Combine(designerPath, "Designer\DesignerUI\Images")

		If Not IsNothing(directoryName) AndAlso Not directoryName = "" Then
			designerPath = Path.Combine(designerPath, directoryName.Trim("\"c))
		End If

		If Not fileName Is Nothing AndAlso fileName.Trim <> "" Then
			designerPath = Path.Combine(designerPath, fileName.Trim("\"c))
		End If

		Return designerPath
	End Function

	''' <summary>
	''' Read once from the executing assembly and reused by later calls.
	''' </summary>
	Private _assemblyName As String = Nothing
	Public Function GetAssemblyName() As String
		If IsNothing(_assemblyName) Then
			_assemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
		End If
		Return _assemblyName
	End Function

	Private _version As Version = Nothing
	Public Function GetVersion() As Version
		If IsNothing(_version) Then
			_version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
		End If
		Return _version
	End Function

	''' <example>1.2</example>
	Public Function GetVersionMajorMinor() As String
		' GetVersion fills _version as a side effect; its return value is not needed here.
		If IsNothing(_version) Then
			GetVersion()
		End If

		Return _version.Major.ToString & "." & _version.Minor.ToString
	End Function

	''' <example>1.2.3699</example>
	Public Function GetVersionMajorMinorBuild() As String
		If IsNothing(_version) Then
			GetVersion()
		End If

		Return _version.Major.ToString & "." & _version.Minor.ToString & "." & _version.Build.ToString
	End Function

	''' <summary>
	''' Version.ToString gives every defined part, for example "1.2.3699.0" when all four are set.
	''' </summary>
	Public Function GetVersionFull() As String
		If IsNothing(_version) Then
			GetVersion()
		End If
		Return _version.ToString()
	End Function

	Public Function IsVS2002Installed() As Boolean
		' Each IsVS check only tests whether the matching directory lookup found an install folder
		' that exists.
		Return Not IsNothing(GetVS2002Directory())
	End Function

	Public Function IsVS2003Installed() As Boolean
		Return Not IsNothing(GetVS2003Directory())
	End Function

	Public Function IsVS2005Installed() As Boolean
		Return Not IsNothing(GetVS2005Directory())
	End Function

       Public Function IsVS2008Installed() As Boolean
           Return Not IsNothing(GetVS2008Directory())
       End Function

       Public Function IsVS2010Installed() As Boolean
           Return Not IsNothing(GetVS2010Directory())
       End Function

       ''' <summary>
       ''' A vsVersion equal to VS2005, VS2008 or VS2010 decides on its own; any other non-empty
       ''' value, such as "VS2003", falls through to the framework mapping. (v3_5, "VS2010") checks
       ''' VS2010, (v3_5, "") checks VS2008, and an unmapped framework value returns False.
       ''' </summary>
       Public Function IsVSforFwInstalled(ByVal fw As DesignerSettings.WhichFrameworkVersion, ByVal vsVersion As String) As Boolean
           If Not String.IsNullOrEmpty(vsVersion) Then
               Select Case vsVersion
                   Case SharedUtils.VS2010
                       Return SharedUtils.IsVS2010Installed()
                   Case SharedUtils.VS2008
                       Return SharedUtils.IsVS2008Installed()
                   Case SharedUtils.VS2005
                       Return SharedUtils.IsVS2005Installed()
               End Select
           End If

           Select Case fw
               Case DesignerSettings.WhichFrameworkVersion.v2_0
                   Return SharedUtils.IsVS2005Installed()
               Case DesignerSettings.WhichFrameworkVersion.v3_5
                   Return SharedUtils.IsVS2008Installed()
               Case DesignerSettings.WhichFrameworkVersion.v4_0
                   Return SharedUtils.IsVS2010Installed()
           End Select
           Return False
       End Function

	''' <summary>
	''' Reads InstallDir from the 7.0 key under HKLM and returns it only if that folder exists; a
	''' missing key, value or folder gives Nothing, and Using closes the key on every return path.
	''' </summary>
	Public Function GetVS2002Directory() As String
		Dim regKeyPath As String = "Software\Microsoft\VisualStudio\7.0"
		Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyPath, False)
			If Not IsNothing(regKey) AndAlso Not IsNothing(regKey.GetValue("InstallDir")) Then
				Dim installDir As String = regKey.GetValue("InstallDir").ToString()
				If Directory.Exists(installDir) Then
					Return installDir
				End If
			End If
		End Using

		Return Nothing
	End Function

	''' <summary>
	''' Same lookup as GetVS2002Directory against the 7.1 key.
	''' </summary>
	Public Function GetVS2003Directory() As String
		Dim regKeyPath As String = "Software\Microsoft\VisualStudio\7.1"
		Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyPath, False)
			If Not IsNothing(regKey) AndAlso Not IsNothing(regKey.GetValue("InstallDir")) Then
				Dim installDir As String = regKey.GetValue("InstallDir").ToString()
				If Directory.Exists(installDir) Then
					Return installDir
				End If
			End If
		End Using

		Return Nothing
	End Function

	''' <summary>
	''' Same lookup as GetVS2002Directory against the 8.0 key.
	''' </summary>
	Public Function GetVS2005Directory() As String
		Dim regKeyPath As String = "Software\Microsoft\VisualStudio\8.0"
		Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyPath, False)
			If Not IsNothing(regKey) AndAlso Not IsNothing(regKey.GetValue("InstallDir")) Then
				Dim installDir As String = regKey.GetValue("InstallDir").ToString()
				If Directory.Exists(installDir) Then
					Return installDir
				End If
			End If
		End Using

		Return Nothing
	End Function

       ''' <summary>
       ''' Same lookup as GetVS2002Directory against the 9.0 key.
       ''' </summary>
       Public Function GetVS2008Directory() As String
           Dim regKeyPath As String = "Software\Microsoft\VisualStudio\9.0"
           Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyPath, False)
               If Not IsNothing(regKey) AndAlso Not IsNothing(regKey.GetValue("InstallDir")) Then
                   Dim installDir As String = regKey.GetValue("InstallDir").ToString()
                   If Directory.Exists(installDir) Then
                       Return installDir
                   End If
               End If
           End Using

           Return Nothing
       End Function

       ''' <summary>
       ''' Same lookup as GetVS2002Directory against the 10.0 key.
       ''' </summary>
       Public Function GetVS2010Directory() As String
           Dim regKeyPath As String = "Software\Microsoft\VisualStudio\10.0"
           Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyPath, False)
               If Not IsNothing(regKey) AndAlso Not IsNothing(regKey.GetValue("InstallDir")) Then
                   Dim installDir As String = regKey.GetValue("InstallDir").ToString()
                   If Directory.Exists(installDir) Then
                       Return installDir
                   End If
               End If
           End Using

           Return Nothing
       End Function

       Public Const AddOneRecord As String = "Add One Record"
       Public Const EditOneRecord As String = "Edit One Record"
       Public Const ViewOneRecord As String = "Show One Record"
       Public Const InformationDisplay As String = "Information Display"
       Public Const EditMultipleRecords As String = "Edit Multiple Records"
       Public Const ViewMultipleRecords As String = "Show Multiple Records"
       Public Const ShowTableRecord As String = "Show Table Record"
       Public Const EditTableRecord As String = "Edit Table Record"
       Public Const ShowDetailDetail As String = "Show Detail Detail"
       Public Const InitializeWhenInsertingRecord As String = "InitializeInsertingRecordFormulaPanel"
       Public Const InitializeWhenReadingRecord As String = "InitializeReadingRecordFormulaPanel"
       Public Const InitializeWhenUpdatingRecord As String = "InitializeUpdatingRecordFormulaPanel"
       Public Const ValidateWhenInsertingRecord As String = "ValidateInsertingRecordFormulaPanel"
       Public Const ValidateWhenUpdatingRecord As String = "ValidateUpdatingRecordFormulaPanel"
       Public Const DefaultValueFormulaPanel As String = "DefaultValueFormulaPanel"
       Public Const DFKAFormulaPanel As String = "DFKAFormulaPanel"
       Public Const BlankPanel As String = "Blank Panel"
       Public Const SignIn As String = "Sign In"
       Public Const SignOut As String = "Sign Out"
       ''' <summary>
       ''' Constants without an As clause, such as Page, still take the String type of their literal
       ''' initialiser.
       ''' </summary>
       Public Const Page = "Page"
	Public Const Header = "Header"
	Public Const Footer = "Footer"
	Public Const Generic = "Generic"
	Public Const MultipleTemplates = "Multiple Templates"
       Public Const BlankPage = "Blank Page"
       Public Const HeaderPage = "Page with Header and Menu"
	Public Const ShowTablePage As String = "Show Table Page"
	Public Const EditTablePage As String = "Edit Table Page"
	Public Const ShowTableScrolling = "Show Table - scrolling"
	Public Const Enhanced = "Enhanced"
	Public Const ShowTable As String = "Show Table"
	Public Const MobileReport As String = "Report Mobile"
	Public Const Basic As String = "Basic"
	Public Const ShowTablePlain = "Show Table - plain"
	Public Const EnhancedWithDetailBelow = "Enhanced with Detail below"
	Public Const ShowTableLabelonSide = "Show Table - detail table below"
	Public Const ShowSearchTable = "Search and Show"
	Public Const EditTableScrolling = "Edit Table - scrolling"
	Public Const EditTable As String = "Edit Table"
	Public Const AddRecord As String = "Add Record"
	Public Const EditRecord As String = "Edit Record"
	Public Const ShowRecord As String = "Record"
	Public Const AddRecordLabelonSide As String = "Add Record - detail table below"
	Public Const EditRecordLabelonSide As String = "Edit Record - detail table below"
	Public Const ShowRecordLabelonSide As String = "Show Record - detail table below"
	Public Const AddRecordDetailonSide As String = "Add Record - detail table on side"
	Public Const EditRecordDetailonSide As String = "Edit Record - detail table on side"
	Public Const ShowRecordDetailonSide As String = "Show Record - detail table on side"
	Public Const WebReport As String = "Web Report"
	Public Const TableInTable As String = "Table in Table - detail in same row"
       Public Const GroupBy As String = "Group By"
       Public Const TableInTableOnSeperateRow As String = "Table in Table - detail in separate row"
	Public Const RecordInsideTableRecordOnSameRow As String = "Record in Table - record in same row"
	Public Const RecordInsideTableRecordInColumn As String = "Record in Table - record in separate column"
	Public Const RecordInsideTableRecordOnSeperateRow As String = "Record in Table - record in separate row"
	Public Const ShowSelectRecord = "Select and Show Record"
	Public Const EditSelectRecord = "Select and Edit Record"
	Public Const ShowSearchRecord = "Search and Show Record"
	Public Const EditSearchRecord = "Search and Edit Record"
	Public Const ShowSelectRecordRecord = "Select and Show Record - detail record on side"
	Public Const EditSelectRecordRecord = "Select and Show Record - editable detail record on side"
	Public Const EmailableRecord = "Emailable Record"
	Public Const EmailableTable = "Emailable"
	Public Const PrintableRecord = "Printable Record"
	Public Const PrintableTable = "Printable"
	Public Const SelectRec = "SelectRecord"
	Public Const SearchRec = "SearchRecord"
	Public Const XML As String = "XML"
	Public Const PanelStyleFILE_NAME As String = "PanelStyles"

       Public Const NoImageFile As String = "NoImageAvailable.gif"
       Public Const SmallNoImageFile As String = "NoImageAvailable.small.gif"

       ''' <summary>
       ''' IsVSforFwInstalled compares its vsVersion argument against these three values.
       ''' </summary>
       Public Const VS2008 = "VS2008"
       Public Const VS2010 = "VS2010"
       Public Const VS2005 = "VS2005"
#End Region

#Region " MENU "
       ''' <summary>
       ''' See if a key is pressed
       ''' </summary>
       ''' <param name="nVirtKey">virtual key, like ctrl</param>
       Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer

       ''' <summary>
       ''' DirectorySeparatorChar is a Char, converted here to a one-character String.
       ''' </summary>
       Public PATHSEPR As String = System.IO.Path.DirectorySeparatorChar

	''' <summary>
	''' Returned by IsFeatureEnable for a feature found in HashData2 but not in HashData3.
	''' </summary>
	Public IsLocalFlag As Boolean = False

	Public MustVerifyFUSD As Boolean = False
#End Region

#Region " License Service "
       ''' <summary>
       ''' Keyed by upper-case theme name; each value is read as a Boolean array where element 0
       ''' means enabled, element 1 Professional and element 2 Enterprise, and a value of any other
       ''' type makes the readers' CType throw.
       ''' </summary>
       Private _myHashData As Hashtable
	Public Property HashData() As Hashtable
		Get
			Return _myHashData
		End Get
		Set(ByVal Value As Hashtable)
			_myHashData = Value
		End Set
	End Property

	''' <summary>
	''' A missing table and a missing entry both read as disabled; the name is upper-cased to match
	''' the keys.
	''' </summary>
	Private Function IsThemeEnabled(ByVal name As String) As Boolean
           Dim hash As Hashtable = HashData
           If IsNothing(hash) Then
			Return False
		End If
           Dim flags As Boolean() = CType(hash(name.ToUpperInvariant), Boolean())
           If IsNothing(flags) Then
               Return False
           Else
               Return flags(0)
           End If
	End Function

	''' <summary>
	''' Falls back to "Enterprise" when there is no table or no entry; element 2 is checked before
	''' element 1, so {True, True, True} gives "Enterprise" and {True, True, False} gives
	''' "Professional". An entry needs at least three elements or the indexing throws.
	''' </summary>
	Public Function GetEditionForTheme(ByVal name As String) As String
           Dim hash As Hashtable = HashData
		If IsNothing(hash) Then
			Return "Enterprise"
           End If

           Dim value As Boolean() = CType(hash(StringUtils.InvariantUCase(name)), Boolean())
           If IsNothing(value) Then
               Return "Enterprise"
		End If

           If (value(2)) Then
               Return "Enterprise"
           ElseIf (value(1)) Then
               Return "Professional"
           Else
			Return "Trial"
		End If
	End Function

	''' <summary>
	''' Builds one ThemeProperties per non-blank name, checking the one that equals the selection
	''' case-insensitively; an empty selection falls back to GetDefaultThemeName, so if the
	''' configured theme is not installed no entry is checked.
	''' </summary>
	Public Function GetAvailableThemes(ByVal selectedTheme As String, Optional ByVal excludeSharePoint As Boolean = False) As ThemeProperties()
           Dim themes As New ArrayList(7)
           Dim themeNames As String() = SharedUtils.GetAvailableThemeNames(excludeSharePoint)

           Dim defaultName As String = GetDefaultThemeName()
           Dim selected As String = selectedTheme
		If selected Is Nothing OrElse selected.Trim = "" Then
			selected = defaultName
		End If

           For Each name As String In themeNames
               If Not name Is Nothing AndAlso name.Trim <> "" Then
                   Dim enabled As Boolean = IsThemeEnabled(name.ToUpperInvariant)
                   Dim edition As String = GetEditionForTheme(name.ToUpperInvariant)

                   Dim theme As New ThemeProperties(False, name, enabled, edition)

                   If StringUtils.InvariantUCase(name).Equals(StringUtils.InvariantUCase(selected)) Then
                       theme.Checked = True
                   End If

                   themes.Add(theme)
               End If
           Next

           Return CType(themes.ToArray(GetType(ThemeProperties)), ThemeProperties())
       End Function

       ''' <summary>
       ''' Returns the configured Theme option only when it names an installed theme, compared
       ''' case-insensitively and kept in the configuration's casing; otherwise "". SharePoint
       ''' themes count as installed here because no exclusion is requested.
       ''' </summary>
       Public Function GetDefaultThemeName() As String
           Dim availThemes As String() = GetAvailableThemeNames()
           Dim defaultTheme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing, False))
           If (defaultTheme Is Nothing) OrElse (defaultTheme.Trim = "") Then
               defaultTheme = ""
           End If
           Dim res As String = ""
           For Each availTheme As String In availThemes
               If StringUtils.InvariantUCase(availTheme).Equals(StringUtils.InvariantUCase(defaultTheme)) Then
                   res = defaultTheme
                   Exit For
               End If
           Next

           Return res
       End Function

	''' <summary>
	''' Lists subfolders of Design Themes except Common in any case; with exludeSharePoint, themes
	''' passing either SharePoint check are dropped. The result uses Array.Sort's culture-aware
	''' string order, and a missing Design Themes folder makes GetDirectories throw.
	''' </summary>
	Public Function GetAvailableThemeNames(Optional ByVal exludeSharePoint As Boolean = False) As String()
		Dim designThemesPath As String = SharedUtils.GetDesignThemesPath("", "")
		Dim availableThemes As String() = Directory.GetDirectories(designThemesPath)

		Dim themes As New ArrayList(10)

		For Each themePath As String In availableThemes
			Dim name As String = System.IO.Path.GetFileName(themePath)
               If Not StringUtils.InvariantUCase(name).Equals(StringUtils.InvariantUCase(SharedUtils.DESIGN_THEMES_COMMON)) Then
                   If Not exludeSharePoint OrElse (Not SharedUtils.IsSharePointTheme(name) AndAlso Not SharedUtils.IsSharePoint2010Theme(name)) Then
                       themes.Add(name)
                   End If
			End If
		Next

		Dim res As String() = CType(themes.ToArray(GetType(String)), String())
		Array.Sort(res)
		Return res
	End Function

       ''' <summary>
       ''' True for an empty theme list; stops at the first theme without an Images folder.
       ''' </summary>
       Public Function AreAllThemesLoaded() As Boolean
           Dim themeNames As String() = GetAvailableThemeNames()

           For Each themeName As String In themeNames
               If Not IsThemeLoaded(themeName) Then
                   Return False
               End If
           Next

           Return True
       End Function

       Public Function IsThemeLoaded(ByVal themeName As String) As Boolean
           Dim imagesPath As String = GetCombinedPath(DESIGN_THEMES, themeName, IMAGES_FOLDER)
           If Not Directory.Exists(imagesPath) Then
               Return False
           End If
           Return True
       End Function

       ''' <summary>
       ''' Falls back to NoImageAvailable.gif in the Design Themes root when the theme has no
       ''' Thumbnails\PageStyle.gif; the fallback file's existence is not checked.
       ''' </summary>
       Public Function GetThemeThumbnailPath(ByVal themeName As String) As String
           Dim thumbnailPath As String = GetDesignThemesPath(themeName, "Thumbnails\PageStyle.gif")
           If Not File.Exists(thumbnailPath) Then
               thumbnailPath = GetNoImageThumbnailPath()
           End If
           Return thumbnailPath
       End Function

       Public Function GetNoImageThumbnailPath() As String
           Return GetDesignThemesPath("", NoImageFile)
       End Function

       Public Function GetNoImageSmallThumbnailPath() As String
           Return GetDesignThemesPath("", SmallNoImageFile)
       End Function

       ''' <summary>
       ''' The application's version picks the style sheet: below 5.2 Styles\Style.css, below 6.2
       ''' Styles\BaseStyles.css, otherwise the theme's BaseStyles.css under App_Themes. A Nothing
       ''' version counts as 6.2 or later, and version 6.0 reads appDir\Styles\BaseStyles.css.
       ''' </summary>
       Public Function IsAppThemeRightToLeft(ByVal appDir As String, Optional ByVal appVer As Version = Nothing) As Boolean
           If appDir Is Nothing OrElse appDir.Trim = "" Then
               Return False
           End If

           Dim isBefore52 As Boolean = True
           Dim isBefore62 As Boolean = True
           Dim version52 As New Version(5, 2, 0)
           Dim version62 As New Version(6, 2, 0)

           If IsNothing(appVer) OrElse appVer.CompareTo(version52) >= 0 Then
               isBefore52 = False
           End If

           If IsNothing(appVer) OrElse appVer.CompareTo(version62) >= 0 Then
               isBefore62 = False
           End If

           Dim styleFile As String = ""
           If isBefore52 Then
               styleFile = appDir + "\Styles\Style.css"
           ElseIf isBefore62 Then
               styleFile = appDir + "\Styles\BaseStyles.css"
           Else
               ' From 6.2 on the theme name comes from the current AppInfoSettings, not from
               ' appDir; a plain theme contributes its own name as the single colour.
               Dim theme As String = AppInfoSettings.Current.GetOptionString("Theme", Nothing, "", False)
               Dim colors As New List(Of String)()
               Dim isCameleon As Boolean = IsCameleonTheme(theme)
               If isCameleon Then
                   colors = If(GetCameleonThemeColors(theme), colors)
               Else
                   colors.Add(theme)
               End If
               ' A Cameleon theme without colors has no style file to read.
               If colors.Count = 0 Then Return False

               ' Only the first colour is tried: if its BaseStyles.css is missing the method
               ' returns False without looking at the others.
               For Each color As String In colors
                   styleFile = appDir + "\App_Themes\" + color + "\BaseStyles.css"
                   If File.Exists(styleFile) Then
                       Exit For
                   End If
                   Return False
               Next
           End If

           ' Read through CacheUtilsCommon, whose entry for a file WriteTextFile and WriteXmlFile
           ' remove after writing it.
           Dim content As String = CacheUtilsCommon.GetFile(styleFile)
           If content Is Nothing OrElse content.Trim = "" Then
               Return False
           End If

           ' Both sides are upper-cased, so case does not matter, but spacing does:
           ' "direction:rtl;" without the space is not detected.
           If StringUtils.InvariantUCase(content).IndexOf(StringUtils.InvariantUCase("direction: rtl;"), StringComparison.InvariantCulture) >= 0 Then
               Return True
           End If

           Return False
       End Function

       ''' <summary>
       ''' HashData2 holds licensed feature names and HashData3 names blocked at run time, both
       ''' keyed by upper-case name and consulted by IsFeatureEnable.
       ''' </summary>
       Private _myHashData2 As Hashtable
       Public Property HashData2() As Hashtable
           Get
               Return _myHashData2
           End Get
           Set(ByVal Value As Hashtable)
               _myHashData2 = Value
           End Set
       End Property

       Private _myHashData3 As Hashtable
       Public Property HashData3() As Hashtable
           Get
               Return _myHashData3
           End Get
           Set(ByVal Value As Hashtable)
               _myHashData3 = Value
           End Set
       End Property

       ''' <summary>
       ''' A property without a FeatureEnableAttribute is always enabled; otherwise the attribute's
       ''' FeatureName text decides through the string overload.
       ''' </summary>
       Friend Function IsFeatureEnable(ByVal pd As System.ComponentModel.PropertyDescriptor) As Boolean
           Dim att As Attribute = pd.Attributes(GetType(FeatureEnableAttribute))
           If Not IsNothing(att) Then
               Dim featureAttr As FeatureEnableAttribute = CType(att, FeatureEnableAttribute)
               Dim name As String = featureAttr.FeatureName.ToString()
               Return IsFeatureEnable(name)
           End If
           Return True
       End Function
       ''' <summary>
       ''' A blank name is always enabled, while a licensed name comes out False when listed in
       ''' HashData3 and IsLocalFlag otherwise.
       ''' </summary>
       Friend Function IsFeatureEnable(ByVal name As String) As Boolean
           If IsNothing(name) OrElse name = "" Then
               Return True
           End If
           'If we do not have a licensing key then bail out
           Dim hash As Hashtable = HashData2
           If IsNothing(hash) Then
               Return False
           End If

           'First we check to see that the feature in question is licensed
           If hash.Contains(name.ToUpperInvariant) Then
               ' HashData3 must be assigned whenever a licensed name is checked, or Contains is
               ' called on Nothing.
               Dim runtimeNames As Hashtable = HashData3

               If runtimeNames.Contains(name.ToUpperInvariant) Then
                   Return False
               End If

               Return IsLocalFlag
           End If
           'The feature is not a licensed feature so we should allow it
           Return True
       End Function

#End Region

#Region " Measure String "
       ''' <summary>
       ''' Given a string, calculate the width (in pixels) needed to
       ''' display the string on the screen in the specified font.
       ''' </summary>
       ''' <param name="graphics">graphics object created from the control
       '''     this string is going to be displayed on</param>
       ''' <param name="text">The text to be measured</param>
       ''' <param name="font">The font to be used</param>
       ''' <returns>The width of the string in pixels</returns>
       Public Function MeasureDisplayStringWidth(ByVal graphics As System.Drawing.Graphics, ByVal text As String, ByVal font As System.Drawing.Font) As Integer
           ' The text plus a trailing "|" is drawn right-aligned into a 32 by 1 bitmap, offset up
           ' by half the font height so row 0 crosses the glyphs; scanning from the right edge,
           ' one is taken off the measured width per column up to and including the bar's first
           ' dark pixel. Measured width 20 with the first dark pixel at x 29 gives 20 - 3 = 17.
           Dim bitmap_width As Integer = 32.0 'Assume maximum string width is 32 (could be less/more)
           Dim bitmap As System.Drawing.Bitmap
           bitmap = New System.Drawing.Bitmap(bitmap_width, 1, graphics)
           Dim g As System.Drawing.Graphics

           Dim string_size As SizeF = graphics.MeasureString(text, font)

           g = System.Drawing.Graphics.FromImage(bitmap)

           Dim Var_Width As Integer = Convert.ToInt32(string_size.Width)
           If Not (g Is Nothing) Then
               g.Clear(Color.White)
               ' Text wider than the bitmap starts at a negative x, so only its right end,
               ' including the bar, lands in the 32 pixels.
               g.DrawString(text & "|", font, Brushes.Black, bitmap_width - Var_Width, (-font.Height) / 2)

               Dim x As Integer
               For x = bitmap_width - 1 To 0 Step -1
                   Var_Width -= 1
                   If bitmap.GetPixel(x, 0).R <> Color.White.R Then Exit For
               Next
               g.Dispose()
           End If
           bitmap.Dispose()

           Return Var_Width
       End Function
#End Region

#Region " MISC. "

       ''' <summary>
       ''' Recurses up child.Parent, so any ancestor, not just the direct parent, gives True; a
       ''' control is not its own ancestor, and Nothing on either side gives False.
       ''' </summary>
       Public Function IsParentAndChild(ByVal parent As System.Windows.Forms.Control, ByVal child As System.Windows.Forms.Control) As Boolean
           If IsNothing(parent) OrElse IsNothing(child) Then Return False
           If Not IsNothing(child.Parent) Then
               If child.Parent.Equals(parent) Then
                   Return True
               End If
               Return IsParentAndChild(parent, child.Parent)
           Else
               Return False
           End If
       End Function

       ''' <summary>
       ''' Depth-first with each control placed before its descendants, returning every nested
       ''' control; Nothing gives an empty list.
       ''' </summary>
       Public Function GetChildAndGrandChildControls(ByVal parent As System.Windows.Forms.Control) As List(Of System.Windows.Forms.Control)
           Dim controls As New List(Of System.Windows.Forms.Control)()
           If parent Is Nothing OrElse parent.Controls Is Nothing Then
               Return controls
           End If

           For Each ctrl As System.Windows.Forms.Control In parent.Controls
               controls.Add(ctrl)
               controls.AddRange(GetChildAndGrandChildControls(ctrl))
           Next

           Return controls
       End Function

       ''' <summary>
       ''' GetKeyState returns a negative value while a key is down because its high-order bit is
       ''' set; either of the two key codes being down yields True.
       ''' </summary>
       Public Function IsCtrlKeyDown() As Boolean
           If GetKeyState(&HA2) < 0 OrElse GetKeyState(&HA3) < 0 Then
               Return True
           Else
               Return False
           End If
       End Function

#End Region

End Module
