Imports System.IO
Imports System.Management
Imports GalvaVik.SharedUtils


''' <summary>
''' Holds every designer preference in memory and writes each change to Designer.config at once.
''' The single shared instance is reached through Current. Setters write through UpdateSetting,
''' so a write error can surface as an exception from a plain property assignment.
''' </summary>
Public Class DesignerSettings


#Region "configuration keys"
    'Do not change the order of the items in this enum.
    'Additions should be at the end.
    <Serializable()>
    Public Enum ConfigurationKey
        ''' <summary>
        ''' The name of each member, taken through ToString, is the key text in the appSettings
        ''' file. Renaming a member leaves values saved under the old name unread, and the new
        ''' name starts from its default.
        ''' </summary>
        ActivateURL
        ActivateOfflineURL
        ActivateTrialURL
        AllowRemoteBrowsers

        ''' <summary>
        ''' Holds the text produced by SharedUtils.GetAppTypeString. On load, an absent, empty or
        ''' unreadable value gives WebSite, so the constructor always sets the application type when
        ''' a file exists.
        ''' </summary>
        ApplicationType
        ''' <summary>
        ''' Holds the text produced by SharedUtils.GetSPTypeString. It follows the same load rule as
        ''' ApplicationType, with SP2007 as the value for an absent, empty or unreadable entry.
        ''' </summary>
        SharePointType
        ''' <summary>
        ''' Like every Boolean key here, this is written as the text True or False. Boolean.Parse
        ''' reads it back in any letter case, and other text keeps the field initializer, True for
        ''' this key.
        ''' </summary>
        AutoTypeAhead
        ''' <summary>
        ''' The AutoTypeAhead keys from here on are kept as strings. The class never parses them, so
        ''' "abc" stored here reaches callers unchanged; only a missing key gets the getter's
        ''' default.
        ''' </summary>
        AutoTypeAheadMinChars
        AutoTypeAheadDelay
        AutoTypeAheadListSize
        AutoTypeAheadSearch
        AutoTypeAheadDisplayFoundText
        ''' <summary>
        ''' Holds a regular expression pattern. An empty stored value is returned as empty text,
        ''' because the getter replaces only Nothing with its default character class.
        ''' </summary>
        AutoTypeAheadWordSeparators
        ShowCategoryFilter
        EditCategoryFilter
        ''' <summary>
        ''' Stores a CodeLanguage member name such as VB or CSharp, written by the property setter
        ''' through ToString and read back by the constructor with Enum.Parse.
        ''' </summary>
        CodeLanguage
        ''' <summary>
        ''' Stores a WhichCompilerValue member name. The CompilerValue property writes it through
        ''' ToString, which gives the same text as GetCompilerString for both members.
        ''' </summary>
        CompilerValue
        CreateStdPagesOnLink
        ''' <summary>
        ''' Stores a WhichDatabaseTypeValue member name. When an existing file lacks this key,
        ''' loading calls DeleteSetting for it instead of writing a default, so the key stays absent
        ''' until the property is set.
        ''' </summary>
        DatabaseType
        ''' <summary>
        ''' Read with the current field as default, unlike most string keys, so a missing entry
        ''' keeps the empty initializer rather than becoming Nothing.
        ''' </summary>
        DefaultDeploymentFolder
        DefaultDirectory
        ImagePercentSize
        DefaultImageWidth
        DefaultMenuLocation
        PopupThreshold
        FieldMaxLength
        DefaultSearchAndOneToMany
        DocumentationLevel
        EnablePopupForImageFields
        EnablePopupForStringFields
        SmoothPanelUpdate
        ShowDropDownFilter
        EditDropDownFilter
        ''' <summary>
        ''' If an existing file lacks this key, loading writes v3_5 under it, so this is one of the
        ''' keys that can change the file during construction.
        ''' </summary>
        FrameworkVersion
        GenerateDateSelector
        GenerateMSIInstaller
        GenerateLargeListSelector
        GenerateOnCreate
        GenerateOnRun
        RunAfterBuild
        OverrideReadOnly
        GenerateStoredProcedures
        GenerateSearchForCode
        GenerateEntityFramework
        GenerateIncrementDecrementButtons
        ''' <summary>
        ''' Assigning this through the LastOpenApplication property writes the key and then may
        ''' rewrite all five RecentApplication keys, one file save for each.
        ''' </summary>
        LastOpenApplication
        LastTabIndex
        LastTreeNode
        SQLServerSPCompatibility
        LayoutFileLocation
        MachineKey
        MaxGenItem
        MinListItems
        MenuType
        MenuStyle
        MenuItems
        AddRecordDropDown
        AddRecord
        EditEditRecord
        ShowEditRecord
        NewRecord
        CopyRecord
        ResetFilters
        EditPanelResetFilters
        EditDeleteRecord
        ShowDeleteRecord
        SaveRecord
        SaveButton
        EditRefreshRecord
        ShowRefreshRecord
        ExportToPDF
        ExportToWord
        ExportToExcel
        ExportToCSV
        EditRecordRowEdit
        ShowRecordRowEdit
        EditRecordRowShow
        ShowRecordRowShow
        EditRecordRowDelete
        ShowRecordRowDelete
        ShowRecordRowCopy
        ForeignKeyLinks
        ShowRecordForeignKeyLinks
        ShowRecordEditButton
        AddRecordSaveNNewButton
        SkipNavigationLink
        SetLanguageButton
        SelectTheme
        PrintButton
        MultiLingual
        ProjectFileFormat
        FirstApplication
        ''' <summary>
        ''' The five RecentApplication keys form one ordered list, most recent first.
        ''' UpdateRecentApplications writes all five together, while the RecentApplicationN property
        ''' setters change memory only and never write these keys.
        ''' </summary>
        RecentApplication1
        RecentApplication2
        RecentApplication3
        RecentApplication4
        RecentApplication5
        RegenerateAll
        RegenerateFilesOlderThan
        RolesTable
        ShowTableSearchable
        EditTableSearchable
        ShowLineNumbers
        EnableColumnSortEdit
        EnableColumnSortShow
        StdPages
        StoredProcedurePrefix
        Theme
        TraceEnabled
        TraceGenerations
        TraceURL
        TrialVersion
        ShowTableSize
        EditTableSize
        ShowTablePanelStyle
        EditTablePanelStyle
        AddRecordDetailTablesNum
        EditRecordDetailTablesNum
        ShowRecordDetailTablesNum
        AddRecordPanelStyle
        EditRecordPanelStyle
        ShowRecordPanelStyle
        ViewAppExplorer
        ViewLayoutSource
        ViewSeeAlso
        ViewToolbox
        ViewProperty
        AlwaysUseDotNETCompiler
        ViewConfigurator
        ViewLivePreview
        SortFieldsAlphabetically
        WebServicesForSPSelected
        ViewBuildDialog
        ''' <summary>
        ''' The window keys are plain text. When nothing is loaded, the getters give "maximized" for
        ''' the state and empty text for the width, height and location, and none of them parse the
        ''' text as a number.
        ''' </summary>
        WindowState
        WindowWidth
        WindowHeight
        WindowLocationX
        WindowLocationY
        UsePreCompilation
        RunUsingIIS
        ''' <summary>
        ''' Stored and returned as text with no check that it is a port number; the field starts at
        ''' "-1" only for an instance built without a file.
        ''' </summary>
        DevelopmentServerPort
        RTEThreshold
        RTEHTMLThreshold
        EncryptURL
        RTEType
        RTEHTMLEncode
        RTERecordWidth
        RTERecordHeight
        RTETableWidth
        RTETableHeight
        RTERecordShowToolbar
        RTETableShowToolbar
        ConnectionStringFromAD
        ShowSignInStatus
        ShowAutoSignInCheckBox
        ShowRememberUserCheckBox
        ShowRememberPasswordCheckBox


        'New Design options settings for Banana'
        ShowRecordLabelOnSide
        ShowRecordLabelOnTop
        ShowSelectRecord
        ShowTable
        ShowTableScrolling
        TableInsideTable
        AddRecordLabelOnSide
        AddRecordLabelOnTop
        EditRecordLabelOnSide
        EditRecordLabelOnTop
        EditTableScrolling
        EditTable
        BlankPage
        PageWithHeaderAndMenu
        ScrollingContentPage
        WebReport
        Import
        ShowTableRowSelectionCheckBox
        EditTableRowSelectionCheckBox
        ShowTablePanelHeading
        ShowTableColumnHeadings
        ShowTablePaginationControl
        EditTablePanelHeading
        EditTableColumnHeadings
        EditTablePaginationControl
        PageHeader
        PageFooter
        MenuControl
        EditSelectRecord
        ShowSearchPage
        EditSearchPage

        'Added for Deek
        SplitterDistance1
        SplitterDistance2
        SplitterDistance3
        ''' <summary>
        ''' The three directives-editor keys change their fields only when the stored text parses as
        ''' an integer; otherwise the initializers 263, 632 and 684 remain.
        ''' </summary>
        DirectivesEditorSplitterDistance
        DirectivesEditorPanelHeight
        DirectivesEditorPanelWidth

        ''' <summary>
        ''' Any text, including empty text, is written for this key. A file that lacks it loads the
        ''' property as Nothing.
        ''' </summary>
        SecurityRolesSearchPattern
        ''' <summary>
        ''' The property setter writes this key only for text that Integer.TryParse accepts, yet the
        ''' value is kept as the original string, spaces included.
        ''' </summary>
        SecurityRolesQty
        SecuritySelectedRolesOnly

        'Added for Deek
        AppWizardHeight
        AppWizardWidth
        AutoPopulateADConnectionStrings
        BuildDialogAutoClose

        SharePointServerAndDatabases

        ''' <summary>
        ''' An empty or missing color makes the property getter choose one from the installed theme
        ''' folders, and that choice is held in memory without being written here.
        ''' </summary>
        CameleonSelectedColor


        'Chart settings
        ChartType
        ''' <summary>
        ''' The numeric chart keys are parsed with Integer.TryParse straight into their fields, so a
        ''' present but unreadable value loads as 0 while a missing key keeps the initializer.
        ''' </summary>
        TopRowsForChart
        ShowAsPercentage
        IncludeOthers
        ChartXSizeOnPage
        ChartXSizeInRepeater
        ChartYSizeOnPage
        ChartYSizeInRepeater
        ChartBarThickness
        ChartShowXAxisTitle
        ChartShowYAxisTitle
        ChartShowTitle

        ''' <summary>
        ''' Unlike the other keys, ConnectionType and ConnectionState are written only when the
        ''' assigned value differs from the current one, so repeated equal assignments cost no file
        ''' save.
        ''' </summary>
        ConnectionType
        ConnectionState

        ShowRecordDeleteButton		'obsolete


    End Enum


    ''' <summary>
    ''' Member names are written to the file and compared in the constructor, in GetCompilerCode
    ''' and in GetCompilerString. Renaming a member changes what is stored and what is
    ''' recognised.
    ''' </summary>
    Public Enum WhichCompilerValue
        ''' <summary>
        ''' Framework is the zero value of this enum, while the _CompilerValue initializer picks
        ''' DEVENV, so a missing key loads DEVENV even though Framework is what an unassigned value
        ''' of the enum would be.
        ''' </summary>
        Framework
        DEVENV
    End Enum

    ''' <summary>
    ''' Stored by name through ToString. The constructor maps the stored name back.
    ''' </summary>
    Public Enum WhichDatabaseTypeValue
        ''' <summary>
        ''' Both the field initializer and the branch that runs when an existing file lacks the key
        ''' choose this member.
        ''' </summary>
        MSAccess
        MSSQLServer
        Oracle
        MySQL
        MSSQLAzure
        MSSQLServerCE
    End Enum

    ''' <summary>
    ''' Names such as v3_5 are the stored text, and the constructor and GetFrameworkString
    ''' compare against them. v3_5 is also what gets written when no version is stored.
    ''' </summary>
    Public Enum WhichFrameworkVersion
        ''' <summary>
        ''' Also what an instance holds when the file exists but its editor cannot be built, because
        ''' _FrameworkVersion has no initializer and the constructor's Catch does not assign it.
        ''' </summary>
        v1_0
        v1_1
        v2_0
        ''' <summary>
        ''' Written as the default when an existing file lacks the key, and assigned directly when
        ''' no file exists at all.
        ''' </summary>
        v3_5
        v4_0
    End Enum

#End Region

#Region "Variables"

    ''' <summary>
    ''' Shared by all instances. ReInitialize does not clear it, so if the file is missing at
    ''' that moment the previous editor stays in use.
    ''' </summary>
    Private Shared _appSettingsEditor As AppSettingsEditor = Nothing

    ''' <summary>
    ''' Reassigned on every construction before the existence check, and used afterwards by
    ''' UpdateSetting and DeleteSetting. The shared fields must stay in this order. Shared
    ''' initializers run in textual order, so _appSettingsEditor is set to Nothing before the
    ''' _Current initializer runs the constructor. If that line came after _Current, the Nothing
    ''' would wipe out the editor the constructor had just loaded.
    ''' </summary>
    Private Shared _filePath As String

    ''' <summary>
    ''' Built when the type is first used, so the first access to Current or to any shared
    ''' member reads the file.
    ''' </summary>
    Private Shared _Current As DesignerSettings = New DesignerSettings

    ''' <summary>
    ''' Has no initializer and its property adds no fallback, so it stays Nothing until the key is
    ''' loaded or assigned. The offline and trial activation URLs work the same way.
    ''' </summary>
    Private _ActivateURL As String

    ''' <summary>
    ''' This initializer matters only when no file exists. With a file, the constructor assigns the
    ''' field on every path and uses WebSite for an absent, empty or unreadable entry.
    ''' </summary>
    Private _ApplicationType As ApplicationProjectType =
            SharedUtils.ApplicationProjectType.WebSite

    ''' <summary>
    ''' As with the application type, a file being present means the constructor always assigns this
    ''' field, using SP2007 when the stored text is missing, empty or rejected by GetSPTypeNum.
    ''' </summary>
    Private _SharePointType As SharePointType =
            SharedUtils.SharePointType.SP2007

    Private _ActivateOfflineURL As String

    Private _connectionType As String = "1"	'This is "Direct" or "FTP", stored as string.

    Private _ConnectionState As Boolean = True	'This is state of the Direct/FTP switch.


    Private _ActivateTrialURL As String
    ''' <summary>
    ''' Both category-filter flags start False and stay False when their keys are absent or hold
    ''' text other than True or False.
    ''' </summary>
    Private _ShowCategoryFilter As Boolean = False
    Private _EditCategoryFilter As Boolean = False

    ''' <summary>
    ''' Stays CSharp when the key is missing or empty, or when Enum.Parse rejects the stored text.
    ''' </summary>
    Private _CodeLanguage As CodeLanguage = CodeLanguage.CSharp

    Private _CreateStdPagesOnLink As Boolean = True
    ''' <summary>
    ''' Used as is when no file exists. When a file exists without the key, the constructor assigns
    ''' MSAccess explicitly and removes the key rather than writing it.
    ''' </summary>
    Private _DatabaseType As WhichDatabaseTypeValue = WhichDatabaseTypeValue.MSAccess

    ''' <summary>
    ''' When the stored text is neither True nor False, the constructor sets this back to True by
    ''' hand, because the failed TryParse has already overwritten the field with False.
    ''' </summary>
    Private _AutoPopulateADConnectionStrings As Boolean = True

    'Added for Deek
    Private _AppWizardHeight As Integer = 566		'Changed from 516
    ''' <summary>
    ''' Starts empty, so an instance built without a file, or from a file lacking the key, scans the
    ''' theme folders the first time CameleonSelectedColor is read.
    ''' </summary>
    Private _CameleonSelectedColor As String = ""

    Private _AppWizardWidth As Integer = 1003  ' Changed from 950

    ''' <summary>
    ''' Read with Nothing as default. The property getter then substitutes C:\ and keeps it in the
    ''' field, without writing it.
    ''' </summary>
    Private _DefaultDirectory As String

    Private _DefaultSearchAndOneToMany As Boolean = True
    ''' <summary>
    ''' Left Nothing when the key is missing. The getter turns that into empty text.
    ''' </summary>
    Private _DocumentationLevel As String

    Private _ShowSignInStatus As Boolean = True
    ''' <summary>
    ''' The code-generation and run flags in this block default to True, except OverrideReadOnly,
    ''' BuildDialogAutoClose, UsePreCompilation and RunUsingIIS, which default to False.
    ''' </summary>
    Private _GenerateDateSelector As Boolean = True
    Private _GenerateLargeListSelector As Boolean = True
    Private _GenerateOnCreate As Boolean = True
    Private _GenerateOnRun As Boolean = True
    Private _RunAfterBuild As Boolean = True
    Private _OverrideReadOnly As Boolean = False
    Private _BuildDialogAutoClose As Boolean = False
    Private _UsePreCompilation As Boolean = False
    Private _RunUsingIIS As Boolean = False
    ''' <summary>
    ''' Survives only when no file exists. An existing file replaces it with the stored text or, if
    ''' the key is absent, with Nothing.
    ''' </summary>
    Private _DevelopmentServerPort As String = "-1"
    ''' <summary>
    ''' Has no initializer, so the field starts at v1_0, the first member of the enum. The
    ''' constructor replaces it when the file is missing or when the file holds a known version
    ''' name.
    ''' </summary>
    Private _FrameworkVersion As WhichFrameworkVersion

    ' Chart configuration

    Private _CompilerValue As WhichCompilerValue = WhichCompilerValue.DEVENV


    ''' <summary>
    ''' Chart defaults: five rows, 1000 by 1000 on a page, 200 by 200 inside a repeater, and a bar
    ''' thickness of 7. Each can be overwritten by a stored value, or by 0 if that value does not
    ''' parse.
    ''' </summary>
    Private _TopRowsForChart As Integer = 5

    Private _ShowAsPercentage As Boolean = False

    Private _ChartShowXAxisTitle As Boolean = True
    Private _ChartShowYAxisTitle As Boolean = True
    ''' <summary>
    ''' Backs the ChartShowTitle property and is read from the ChartShowTitle key, despite the extra
    ''' letter in the field name.
    ''' </summary>
    Private _ChartsShowTitle As Boolean = True

    Private _IncludeOthers As Boolean = True

    Private _ChartXSizeOnPage As Integer = 1000
    Private _ChartXSizeInRepeater As Integer = 200
    Private _ChartYSizeOnPage As Integer = 1000
    Private _ChartBarThickness As Integer = 7

    Private _ChartYSizeInRepeater As Integer = 200

    Private _ChartType As String = "Column"

    'Added for Deek
    Private _SplitterDistance1 As Integer = 230
    ''' <summary>
    ''' These splitter initializers hold only without a file. With a file, the constructor sets the
    ''' first two to 0 unless their keys parse as integers, and sets the third to 500 under the same
    ''' condition.
    ''' </summary>
    Private _SplitterDistance2 As Integer = 756

    ''' <summary>
    ''' The directives-editor fields keep these initializers whenever their keys are missing or
    ''' unreadable, because the constructor assigns them only on a successful parse.
    ''' </summary>
    Private _DirectivesEditorSplitterDistance As Integer = 263
    Private _DirectivesEditorPanelHeight As Integer = 632
    Private _DirectivesEditorPanelWidth As Integer = 684

    Private _SplitterDistance3 As Integer = 500
    ''' <summary>
    ''' GenerateStoredProcedures and GenerateEntityFramework default to True, and
    ''' GenerateSearchForCode defaults to False; all three read back through Boolean.Parse.
    ''' </summary>
    Private _GenerateStoredProcedures As Boolean = True
    Private _GenerateSearchForCode As Boolean = False
    Private _GenerateEntityFramework As Boolean = True
    ''' <summary>
    ''' Free text with no parsing by this class. The getter turns Nothing into empty text.
    ''' </summary>
    Private _SharePointServerAndDatabases As String
    ''' <summary>
    ''' Loaded straight into the field, so opening the designer neither rebuilds the recent list nor
    ''' writes anything; only the property setter does both.
    ''' </summary>
    Private _LastOpenApplication As String
    Private _LayoutFileLocation As String
    Private _ShowLineNumbers As Boolean = False
    ''' <summary>
    ''' Plain text, read and written unchanged. The getter returns empty text when nothing is
    ''' loaded.
    ''' </summary>
    Private _MachineKey As String
    ''' <summary>
    ''' Has no initializer, so it is False without a file and stays False unless the file stores
    ''' text that Boolean.Parse reads as True.
    ''' </summary>
    Private _firstApplication As Boolean
    ''' <summary>
    ''' After load these slots may hold Nothing. UpdateRecentApplications skips Nothing slots when
    ''' collecting entries and writes empty text for every slot it cannot fill.
    ''' </summary>
    Private _RecentApplication1 As String
    Private _RecentApplication2 As String
    Private _RecentApplication3 As String
    Private _RecentApplication4 As String
    Private _RecentApplication5 As String

    Private _ShowTableSearchable As Boolean = True
    Private _EditTableSearchable As Boolean = True
    Private _EnableColumnSortEdit As Boolean = True
    Private _EnableColumnSortShow As Boolean = True


    Private _StdPages As String
    ''' <summary>
    ''' Nothing until loaded or set. The getter's fallback is the one-letter text "p".
    ''' </summary>
    Private _StoredProcedurePrefix As String
    Private _Theme As String
    Private _TraceEnabled As Boolean = False
    ''' <summary>
    ''' Kept as text. The getter's fallback is "0", which is also text and not parsed here.
    ''' </summary>
    Private _TraceGenerations As String
    ''' <summary>
    ''' The view flags default to True, except ViewBuildDialog, ViewLayoutSource and ViewSeeAlso,
    ''' which default to False.
    ''' </summary>
    Private _ViewAppExplorer As Boolean = True
    Private _ViewBuildDialog As Boolean = False
    Private _ViewLivePreview As Boolean = True
    Private _SortFieldsAlphabetically As Boolean = True
    Private _WebServicesForSPSelected As Boolean = True
    Private _SecurityRolesSearchPattern As String = ""
    Private _SecuritySelectedRolesOnly As Boolean = True

    Private _SecurityRolesQty As String = ""


    Private _ViewLayoutSource As Boolean = False
    Private _ViewSeeAlso As Boolean = False
    Private _ViewToolbox As Boolean = True
    Private _ViewProperty As Boolean = True
    Private _AlwaysUseDotNETCompiler As Boolean = False
    Private _ViewConfigurator As Boolean = True
    ''' <summary>
    ''' Window geometry is kept as text. Callers receive whatever was stored, or the getter
    ''' defaults, and any conversion to numbers happens outside this class.
    ''' </summary>
    Private _WindowState As String
    Private _WindowWidth As String
    Private _WindowHeight As String
    Private _WindowLocationX As String
    Private _WindowLocationY As String
    ''' <summary>
    ''' Both this field and _TrialVersion get fixed defaults from their getters when nothing is
    ''' loaded; "Enterprise" is the trial version default.
    ''' </summary>
    Private _TraceURL As String
    Private _TrialVersion As String

    ''' <summary>
    ''' Read with the field as its default, so a missing key keeps empty text rather than Nothing,
    ''' and the getter needs no fallback.
    ''' </summary>
    Private _DefaultDeploymentFolder As String = ""
    Private _GenerateMSIInstaller As Boolean = False
    Private _AspnetRegistrationChecked As Boolean = False

    Private _EnablePopupForStringFields As Boolean = True
    Private _GenerateIncrementDecrementButtons As Boolean = True
    Private _EnablePopupForImageFields As Boolean = True

    ''' <summary>
    ''' The numeric-looking settings from here on are kept as strings. Their getters supply text
    ''' defaults such as "100", "20" and "10", and this class never parses them.
    ''' </summary>
    Private _PopupThreshold As String
    Private _FieldMaxLength As String
    Private _ImagePercentSize As String
    Private _MaxGenItem As String
    Private _ShowTableSize As String
    Private _EditTableSize As String
    Private _ShowDropDownFilter As String
    Private _EditDropDownFilter As String
    ''' <summary>
    ''' Panel styles fall back to "DefaultToTheme" in their getters, and the detail-table counts
    ''' fall back to the word "Two", not a digit.
    ''' </summary>
    Private _ShowTablePanelStyle As String
    Private _EditTablePanelStyle As String
    Private _AddRecordDetailTablesNum As String
    Private _EditRecordDetailTablesNum As String
    Private _ShowRecordDetailTablesNum As String
    Private _AddRecordPanelStyle As String
    Private _EditRecordPanelStyle As String
    Private _ShowRecordPanelStyle As String
    ''' <summary>
    ''' The menu getters fall back to "Multi-level", "DefaultToTheme" and "50" for type, style and
    ''' item count.
    ''' </summary>
    Private _MenuType As String
    Private _MenuStyle As String
    Private _MenuItems As String
    ''' <summary>
    ''' The page-button flags in this block default to True, except SkipNavigationLink, which
    ''' defaults to False.
    ''' </summary>
    Private _AddRecordDropDown As Boolean = True
    Private _ForeignKeyLinks As String
    Private _ShowRecordForeignKeyLinks As String
    Private _SkipNavigationLink As Boolean = False
    Private _PrintButton As Boolean = True
    Private _SelectTheme As Boolean = True
    Private _SetLanguageButton As Boolean = True
    Private _ShowRecordEditButton As Boolean = True
    Private _AddRecordSaveNNewButton As Boolean = True
    Private _MinListItems As String
    Private _SmoothPanelUpdate As Boolean = True

    ''' <summary>
    ''' Every record-action flag in this block defaults to True and is read on load with that value
    ''' as its default.
    ''' </summary>
    Private _AddRecord As Boolean = True
    Private _NewRecord As Boolean = True
    Private _CopyRecord As Boolean = True
    Private _ResetFilters As Boolean = True
    Private _EditResetFilters As Boolean = True
    Private _EditEditRecord As Boolean = True
    Private _ShowEditRecord As Boolean = True
    Private _EditDeleteRecord As Boolean = True
    Private _ShowDeleteRecord As Boolean = True
    Private _SaveRecord As Boolean = True
    Private _EditRefreshRecord As Boolean = True
    Private _ShowRefreshRecord As Boolean = True
    Private _ExportToPDF As Boolean = True
    Private _ExportToWord As Boolean = True
    Private _ExportToExcel As Boolean = True
    Private _ExportToCSV As Boolean = True
    Private _Import As Boolean = True
    Private _AutoTypeAhead As Boolean = True
    ''' <summary>
    ''' The auto type-ahead getters fall back to "2" for minimum characters, "700" for the delay and
    ''' "10" for the list size, all as text.
    ''' </summary>
    Private _AutoTypeAheadMinChars As String
    Private _AutoTypeAheadDelay As String
    Private _AutoTypeAheadListSize As String
    ''' <summary>
    ''' The rich text editor getters fall back to "500" for both thresholds, "Yes" and "No" for the
    ''' record and table toolbars, "Rich text" for encoding, 640 by 350 for records and 355 by 200
    ''' for tables.
    ''' </summary>
    Private _RTEHTMLThreshold As String
    Private _RTEThreshold As String
    Private _RTERecordShowToolbar As String
    Private _RTETableShowToolbar As String
    Private _RTEHTMLEncode As String
    Private _RTERecordWidth As String
    Private _RTERecordHeight As String
    Private _RTETableWidth As String
    Private _RTETableHeight As String
    Private _AutoTypeAheadSearch As String
    Private _AutoTypeAheadDisplayFoundText As String
    Private _AutoTypeAheadWordSeparators As String
    ''' <summary>
    ''' The row-action flags default to True; EncryptURL, just below them, defaults to False.
    ''' </summary>
    Private _EditRecordRowEdit As Boolean = True
    Private _ShowRecordRowEdit As Boolean = True
    Private _EditRecordRowShow As Boolean = True
    Private _ShowRecordRowShow As Boolean = True
    Private _EditRecordRowDelete As Boolean = True
    Private _ShowRecordRowDelete As Boolean = True
    Private _ShowRecordRowCopy As Boolean = True
    Private _EncryptURL As Boolean = False

    'New design option for Banana
    Private _ShowRecordLabelOnSide As Boolean = True
    Private _ShowRecordLabelOnTop As Boolean = False
    Private _ShowSelectRecord As Boolean = True
    Private _ShowTable As Boolean = True
    Private _ShowTableScrolling As Boolean = False
    Private _TableInsideTable As Boolean = True
    Private _AddRecordLabelOnSide As Boolean = True
    Private _AddRecordLabelOnTop As Boolean = False
    Private _EditRecordLabelOnSide As Boolean = True
    Private _EditRecordLabelOnTop As Boolean = False
    Private _EditTableScrolling As Boolean = False
    Private _EditTable As Boolean = True
    ''' <summary>
    ''' The three page-layout flags default to False and do not affect each other, while WebReport
    ''' defaults to True.
    ''' </summary>
    Private _BlankPage As Boolean = False
    Private _PageWithHeaderAndMenu As Boolean = False
    Private _ScrollingContentPage As Boolean = False
    Private _WebReport As Boolean = True

    Private _ShowTablePanelHeading As Boolean = True
    Private _ShowTableColumnHeadings As Boolean = True
    Private _ShowTablePaginationControl As Boolean = True

    Private _EditTablePanelHeading As Boolean = True
    Private _EditTableColumnHeadings As Boolean = True
    Private _EditTablePaginationControl As Boolean = True
    Private _pageFooter As Boolean = True
    Private _pageHeader As Boolean = True

    Private _EditTableRowSelectionCheckbox As Boolean = True
    Private _ShowTableRowSelectionCheckbox As Boolean = True

    Private _MenuControl As Boolean = True
    Private _EditSelectRecord As Boolean = True

    Private _ShowSearchPage As Boolean = True
    Private _EditSearchPage As Boolean = True

    ''' <summary>
    ''' Counts failed saves in a row on this instance. It is reset to 0 by any successful save
    ''' and again when the fifth failure throws.
    ''' </summary>
    Private _failedToSaveCount As Integer = 0

#End Region
    'sometimes when form is closing there is an error dialog if cannot delete file.
    Public Shared Sub ReInitialize(ByVal o As Object)
        ' Builds a fresh instance and makes it the one Current returns. When the file exists, the
        ' new instance opens a new editor, so edits held only in the old editor's memory after
        ' failed saves are dropped. Per-instance state such as _failedToSaveCount and
        ' AspnetRegistrationChecked starts over. Code still holding the old instance keeps its
        ' field values but writes through the same shared editor.
        _Current = New DesignerSettings()
    End Sub

#Region "Constructors"


    ''' <summary>
    ''' Private, so instances come only from the shared field and from ReInitialize. Reads every
    ''' known key from Designer.config. Where the current field is passed as the default, a
    ''' missing key keeps the initializer. Where Nothing is passed, a missing key sets the field
    ''' to Nothing, and the property getter then supplies its own fallback.
    ''' </summary>
    Private Sub New()
        ' Every construction works out the path again before checking for the file. UpdateSetting
        ' and DeleteSetting then use the same shared value.
        _filePath = GetDesignerPath("", "Designer.config")

        ' Only this check separates the two load paths. A file that exists but cannot be opened or
        ' read goes to the Catch at the end of the Try, not to the Else branch.
        If File.Exists(_filePath) Then
            ' Used as the out target for the splitter and directives-editor reads, so those
            ' fields change only through the explicit branches.
            Dim iVal As Integer

            Try
                ' Created before any read, so every GetSetting and GetBooleanSetting call in this
                ' block finds an editor. If any step below throws, the Catch at the end clears it
                ' again.
                _appSettingsEditor = New AppSettingsEditor(_filePath)

                ' Nothing is the default here, so a missing key leaves the field Nothing. The
                ' property getter then looks for a color among the installed themes.
                _CameleonSelectedColor = GetSetting(ConfigurationKey.CameleonSelectedColor, Nothing)
                ' ActivateURL has no getter fallback, so this read with Nothing as default can
                ' leave the property returning Nothing.
                _ActivateURL = GetSetting(ConfigurationKey.ActivateURL, Nothing)

                ' The current field is passed as the default, so a missing key keeps "1".
                _connectionType = GetSetting(ConfigurationKey.ConnectionType, _connectionType)
                ' Passing the field keeps True when ConnectionState is absent. Stored "false" in
                ' any letter case reads as False, and any other text keeps True.
                _ConnectionState = GetBooleanSetting(ConfigurationKey.ConnectionState, _ConnectionState)

                _ActivateOfflineURL = GetSetting(ConfigurationKey.ActivateOfflineURL, Nothing)
                _ActivateTrialURL = GetSetting(ConfigurationKey.ActivateTrialURL, Nothing)
                ' From here on, Boolean keys pass their current field as the default. A missing or
                ' unreadable entry therefore keeps the initializer shown in the field list.
                _ShowCategoryFilter = GetBooleanSetting(ConfigurationKey.ShowCategoryFilter, _ShowCategoryFilter)
                _EditCategoryFilter = GetBooleanSetting(ConfigurationKey.EditCategoryFilter, _EditCategoryFilter)

                ' A missing or empty key keeps CSharp. Enum.Parse throws on a name that is not
                ' in CodeLanguage; that error is ignored and CSharp stays. The setter stores
                ' the enum name, so values written by this class read back.
                If Not IsNothing(GetSetting(ConfigurationKey.CodeLanguage, Nothing)) AndAlso GetSetting(ConfigurationKey.CodeLanguage, Nothing).Length > 0 Then
                    Try
                        ' The two-argument Enum.Parse is case-sensitive, so stored "csharp" also
                        ' leaves CSharp in place. It also accepts numeric text such as "7", even
                        ' when no CodeLanguage member has that value.
                        _CodeLanguage = CType(System.Enum.Parse(GetType(CodeLanguage), GetSetting(ConfigurationKey.CodeLanguage, Nothing)), CodeLanguage)
                    Catch
                    End Try
                End If

                ' A missing, empty or unreadable value falls back to WebSite.
                If Not IsNothing(GetSetting(ConfigurationKey.ApplicationType, Nothing)) AndAlso GetSetting(ConfigurationKey.ApplicationType, Nothing).Length > 0 Then
                    Try
                        _ApplicationType = SharedUtils.GetAppTypeNum(GetSetting(ConfigurationKey.ApplicationType, Nothing))
                    Catch ex As Exception
                        _ApplicationType = SharedUtils.ApplicationProjectType.WebSite
                    End Try
                Else
                    _ApplicationType = SharedUtils.ApplicationProjectType.WebSite
                End If

                ' Same rule as the application type, with SP2007 as the fallback.
                If Not IsNothing(GetSetting(ConfigurationKey.SharePointType, Nothing)) AndAlso GetSetting(ConfigurationKey.SharePointType, Nothing).Length > 0 Then
                    Try
                        _SharePointType = SharedUtils.GetSPTypeNum(GetSetting(ConfigurationKey.SharePointType, Nothing))
                    Catch ex As Exception
                        _SharePointType = SharedUtils.SharePointType.SP2007
                    End Try
                Else
                    _SharePointType = SharedUtils.SharePointType.SP2007
                End If

                _CreateStdPagesOnLink = GetBooleanSetting(ConfigurationKey.CreateStdPagesOnLink, _CreateStdPagesOnLink)

                ' Only the exact text "MSAccess" restores MSAccess. Any other stored name,
                ' whichever database it names, loads as MSSQLServer.
                If Not IsNothing(GetSetting(ConfigurationKey.DatabaseType, Nothing)) Then
                    Try
                        If (GetSetting(ConfigurationKey.DatabaseType, Nothing) = WhichDatabaseTypeValue.MSAccess.ToString()) Then
                            _DatabaseType = WhichDatabaseTypeValue.MSAccess
                        Else
                            _DatabaseType = WhichDatabaseTypeValue.MSSQLServer

                        End If
                    Catch
                    End Try
                Else
                    ' When no key is stored, the default is MSAccess. DeleteSetting finds
                    ' nothing to remove but still saves the file, and any error from it is
                    ' ignored so loading continues.
                    Try
                        _DatabaseType = WhichDatabaseTypeValue.MSAccess
                        DeleteSetting(ConfigurationKey.DatabaseType.ToString())
                    Catch
                    End Try
                End If

                ' Only a present key is parsed. A missing one leaves the True initializer
                ' untouched, so no fallback is needed on that path.
                If Not IsNothing(GetSetting(ConfigurationKey.AutoPopulateADConnectionStrings, Nothing)) Then
                    Try
                        Dim autoPopulateADConnectionStrings As String = GetSetting(ConfigurationKey.AutoPopulateADConnectionStrings, Nothing)
                        ' Boolean.TryParse writes False into the field when parsing fails,
                        ' which overwrites the initializer. The True default has to be
                        ' restored by hand.
                        If Boolean.TryParse(autoPopulateADConnectionStrings, _AutoPopulateADConnectionStrings) = False Then
                            _AutoPopulateADConnectionStrings = True
                        End If
                    Catch ex As Exception
                    End Try
                End If

                'Added for Deek
                If Not IsNothing(GetSetting(ConfigurationKey.AppWizardHeight, Nothing)) Then
                    Try
                        Dim wizardHeight As String = GetSetting(ConfigurationKey.AppWizardHeight, Nothing)
                        ' Integer.TryParse writes 0 into the field on failure, so a fallback
                        ' must be assigned. The fallback is 516, not the initializer 566. A
                        ' missing key keeps 566, while an unreadable value such as "abc" gives
                        ' 516.
                        If Integer.TryParse(wizardHeight, _AppWizardHeight) = False Then
                            _AppWizardHeight = 516
                        End If
                    Catch ex As Exception
                    End Try
                End If


                If Not IsNothing(GetSetting(ConfigurationKey.AppWizardWidth, Nothing)) Then
                    Try
                        Dim wizardWidth As String = GetSetting(ConfigurationKey.AppWizardWidth, Nothing)
                        ' Same rule as the height: a missing key keeps the initializer 1003,
                        ' and an unreadable value gives 950.
                        If Integer.TryParse(wizardWidth, _AppWizardWidth) = False Then
                            _AppWizardWidth = 950
                        End If
                    Catch ex As Exception
                    End Try
                End If


                ' A missing key is written as v3_5 before the read below, so later loads find
                ' it. If that write throws, the outer Catch drops the editor and the remaining
                ' keys are not read.
                If IsNothing(GetSetting(ConfigurationKey.FrameworkVersion, Nothing)) Then
                    UpdateSetting(ConfigurationKey.FrameworkVersion, WhichFrameworkVersion.v3_5.ToString())
                    _FrameworkVersion = WhichFrameworkVersion.v3_5
                End If

                ' Maps the stored name back to the enum. A value that matches none of the
                ' names leaves the field at v1_0, because the field has no initializer. A
                ' stored "v1_0" is read as v1_1.
                Dim fv As String = GetSetting(ConfigurationKey.FrameworkVersion, Nothing)
                ' The stored text is compared exactly with each member name, from v4_0 down to
                ' v1_0. Text with different letter case, such as "V4_0", matches none and leaves
                ' the field at v1_0.
                If fv = WhichFrameworkVersion.v4_0.ToString() Then
                    _FrameworkVersion = WhichFrameworkVersion.v4_0
                ElseIf fv = WhichFrameworkVersion.v3_5.ToString() Then
                    _FrameworkVersion = WhichFrameworkVersion.v3_5
                ElseIf fv = WhichFrameworkVersion.v2_0.ToString() Then
                    _FrameworkVersion = WhichFrameworkVersion.v2_0
                ElseIf fv = WhichFrameworkVersion.v1_1.ToString() Then
                    _FrameworkVersion = WhichFrameworkVersion.v1_1
                ElseIf fv = WhichFrameworkVersion.v1_0.ToString() Then
                    ' that was the name of a different version
                    _FrameworkVersion = WhichFrameworkVersion.v1_1
                End If

                ' Chart configuration options 
                ' when user closes a project all the settings are saved in the configuration file.

                If Not IsNothing(GetSetting(ConfigurationKey.ChartType, Nothing)) Then
                    ' Replaced only when the key is present, so "Column" stays otherwise. The
                    ' text is not checked against any list of chart types.
                    _ChartType = GetSetting(ConfigurationKey.ChartType, Nothing)
                End If

                ' Integer.TryParse writes straight into the field, so a stored value that does
                ' not parse leaves 0 rather than the initializer. For example, "abc" stored
                ' for TopRowsForChart gives 0 instead of 5. Only a missing key keeps the
                ' initializer. The chart sizes and the bar thickness below follow the same
                ' rule.
                If Not IsNothing(GetSetting(ConfigurationKey.TopRowsForChart, Nothing)) Then
                    Integer.TryParse(GetSetting(ConfigurationKey.TopRowsForChart, Nothing), _TopRowsForChart)
                End If

                If Not IsNothing(GetSetting(ConfigurationKey.ChartBarThickness, Nothing)) Then
                    Integer.TryParse(GetSetting(ConfigurationKey.ChartBarThickness, Nothing), _ChartBarThickness)
                End If

                If Not IsNothing(GetSetting(ConfigurationKey.ChartXSizeOnPage, Nothing)) Then
                    Integer.TryParse(GetSetting(ConfigurationKey.ChartXSizeOnPage, Nothing), _ChartXSizeOnPage)
                End If

                If Not IsNothing(GetSetting(ConfigurationKey.ChartXSizeInRepeater, Nothing)) Then
                    Integer.TryParse(GetSetting(ConfigurationKey.ChartXSizeInRepeater, Nothing), _ChartXSizeInRepeater)
                End If

                If Not IsNothing(GetSetting(ConfigurationKey.ChartYSizeOnPage, Nothing)) Then
                    Integer.TryParse(GetSetting(ConfigurationKey.ChartYSizeOnPage, Nothing), _ChartYSizeOnPage)
                End If

                If Not IsNothing(GetSetting(ConfigurationKey.ChartYSizeInRepeater, Nothing)) Then
                    Integer.TryParse(GetSetting(ConfigurationKey.ChartYSizeInRepeater, Nothing), _ChartYSizeInRepeater)
                End If

                _ShowAsPercentage = GetBooleanSetting(ConfigurationKey.ShowAsPercentage, _ShowAsPercentage)

                _IncludeOthers = GetBooleanSetting(ConfigurationKey.IncludeOthers, _IncludeOthers)

                _ChartsShowTitle = GetBooleanSetting(ConfigurationKey.ChartShowTitle, _ChartsShowTitle)

                _ChartShowYAxisTitle = GetBooleanSetting(ConfigurationKey.ChartShowYAxisTitle, _ChartShowYAxisTitle)

                _ChartShowXAxisTitle = GetBooleanSetting(ConfigurationKey.ChartShowXAxisTitle, _ChartShowXAxisTitle)

                ' Only the names DEVENV and Framework are accepted. Anything else keeps the
                ' DEVENV initializer.
                If Not IsNothing(GetSetting(ConfigurationKey.CompilerValue, Nothing)) Then
                    Dim s As String = GetSetting(ConfigurationKey.CompilerValue, Nothing)
                    If s = WhichCompilerValue.DEVENV.ToString() Then
                        _CompilerValue = WhichCompilerValue.DEVENV
                    ElseIf (s = WhichCompilerValue.Framework.ToString()) Then
                        _CompilerValue = WhichCompilerValue.Framework
                    End If
                End If

                ' The string settings from here on mostly pass Nothing, so a missing key leaves
                ' the field Nothing and the property getter supplies its default later. For
                ' example, ImagePercentSize becomes "20" on the first get.
                _ImagePercentSize = GetSetting(ConfigurationKey.ImagePercentSize, Nothing)
                _FieldMaxLength = GetSetting(ConfigurationKey.FieldMaxLength, Nothing)
                _PopupThreshold = GetSetting(ConfigurationKey.PopupThreshold, Nothing)
                ' A missing DefaultDirectory key leaves Nothing, which the getter replaces with
                ' C:\.
                _DefaultDirectory = GetSetting(ConfigurationKey.DefaultDirectory, Nothing)

                _GenerateIncrementDecrementButtons = GetBooleanSetting(ConfigurationKey.GenerateIncrementDecrementButtons,
                                                     _GenerateIncrementDecrementButtons)

                _DefaultSearchAndOneToMany =
                        GetBooleanSetting(ConfigurationKey.DefaultSearchAndOneToMany, _DefaultSearchAndOneToMany)
                ' A missing key makes DocumentationLevel return empty text through its getter;
                ' stored text, even empty, is returned as stored.
                _DocumentationLevel = GetSetting(ConfigurationKey.DocumentationLevel, Nothing)

                _EnablePopupForStringFields = GetBooleanSetting(ConfigurationKey.EnablePopupForStringFields,
                                                                _EnablePopupForStringFields)
                _EnablePopupForImageFields = GetBooleanSetting(ConfigurationKey.EnablePopupForImageFields,
                                                               _EnablePopupForImageFields)
                _SmoothPanelUpdate = GetBooleanSetting(ConfigurationKey.SmoothPanelUpdate,
                                                                 _SmoothPanelUpdate)
                ' Both drop-down filter settings fall back to "AboveTable" in their getters when
                ' their keys are missing.
                _ShowDropDownFilter = GetSetting(ConfigurationKey.ShowDropDownFilter, Nothing)
                _EditDropDownFilter = GetSetting(ConfigurationKey.EditDropDownFilter, Nothing)

                _GenerateDateSelector = GetBooleanSetting(ConfigurationKey.GenerateDateSelector,
                                        _GenerateDateSelector)
                _ShowSignInStatus = GetBooleanSetting(ConfigurationKey.ShowSignInStatus, _ShowSignInStatus)
                _GenerateLargeListSelector =
                        GetBooleanSetting(ConfigurationKey.GenerateLargeListSelector,
                                          _GenerateLargeListSelector)
                _GenerateOnCreate = GetBooleanSetting(ConfigurationKey.GenerateOnCreate, _GenerateOnCreate)
                _GenerateOnRun = GetBooleanSetting(ConfigurationKey.GenerateOnRun, _GenerateOnRun)
                _RunAfterBuild = GetBooleanSetting(ConfigurationKey.RunAfterBuild, _RunAfterBuild)
                _OverrideReadOnly = GetBooleanSetting(ConfigurationKey.OverrideReadOnly, _OverrideReadOnly)

                _BuildDialogAutoClose = GetBooleanSetting(ConfigurationKey.BuildDialogAutoClose,
                                        _BuildDialogAutoClose)
                _UsePreCompilation = GetBooleanSetting(ConfigurationKey.UsePreCompilation,
                                     _UsePreCompilation)
                _RunUsingIIS = GetBooleanSetting(ConfigurationKey.RunUsingIIS, _RunUsingIIS)
                ' Read with Nothing as the default. When the file exists but lacks the key,
                ' the field becomes Nothing and the "-1" initializer does not apply. The
                ' getter returns the field as it is.
                _DevelopmentServerPort = GetSetting(ConfigurationKey.DevelopmentServerPort, Nothing)

                _GenerateStoredProcedures =
                        GetBooleanSetting(ConfigurationKey.GenerateStoredProcedures, _GenerateStoredProcedures)
                _GenerateEntityFramework =
                        GetBooleanSetting(ConfigurationKey.GenerateEntityFramework, _GenerateEntityFramework)
                _GenerateSearchForCode = GetBooleanSetting(ConfigurationKey.GenerateSearchForCode, _GenerateSearchForCode)

                ' Assigned straight to the field, so loading does not run UpdateRecentApplications
                ' or write to the file.
                _LastOpenApplication = GetSetting(ConfigurationKey.LastOpenApplication, Nothing)

                _SharePointServerAndDatabases = GetSetting(ConfigurationKey.SharePointServerAndDatabases,
                                                Nothing)

                _LayoutFileLocation = GetSetting(ConfigurationKey.LayoutFileLocation, Nothing)
                _ShowLineNumbers = GetBooleanSetting(ConfigurationKey.ShowLineNumbers, _ShowLineNumbers)
                _MachineKey = GetSetting(ConfigurationKey.MachineKey, Nothing)
                ' No initializer, so FirstApplication loads False unless the file stores text that
                ' Boolean.Parse reads as True.
                _firstApplication = GetBooleanSetting(ConfigurationKey.FirstApplication, _firstApplication)
                ' The slots load as stored, without checking that their folders still exist. That
                ' check happens only when UpdateRecentApplications next runs.
                _RecentApplication1 = GetSetting(ConfigurationKey.RecentApplication1, Nothing)
                _RecentApplication2 = GetSetting(ConfigurationKey.RecentApplication2, Nothing)
                _RecentApplication3 = GetSetting(ConfigurationKey.RecentApplication3, Nothing)
                _RecentApplication4 = GetSetting(ConfigurationKey.RecentApplication4, Nothing)
                _RecentApplication5 = GetSetting(ConfigurationKey.RecentApplication5, Nothing)
                _ShowTableSearchable = GetBooleanSetting(ConfigurationKey.ShowTableSearchable,
                                       _ShowTableSearchable)
                _EditTableSearchable = GetBooleanSetting(ConfigurationKey.EditTableSearchable, _EditTableSearchable)
                _EnableColumnSortEdit =
                        GetBooleanSetting(ConfigurationKey.EnableColumnSortEdit,
                                          _EnableColumnSortEdit)
                _EnableColumnSortShow =
                        GetBooleanSetting(ConfigurationKey.EnableColumnSortShow,
                                          _EnableColumnSortShow)
                ' StdPages, StoredProcedurePrefix and Theme fall back in their getters to the page
                ' list, "p" and empty text.
                _StdPages = GetSetting(ConfigurationKey.StdPages, Nothing)
                _StoredProcedurePrefix = GetSetting(ConfigurationKey.StoredProcedurePrefix, Nothing)
                _Theme = GetSetting(ConfigurationKey.Theme, Nothing)
                ' Unlike its neighbours, this passes the field as default, so a missing key keeps
                ' the empty initializer.
                _DefaultDeploymentFolder = GetSetting(ConfigurationKey.DefaultDeploymentFolder, _DefaultDeploymentFolder)
                _TraceEnabled = GetBooleanSetting(ConfigurationKey.TraceEnabled, _TraceEnabled)
                ' A missing key gives "0" later through the TraceGenerations getter.
                _TraceGenerations = GetSetting(ConfigurationKey.TraceGenerations, Nothing)
                ' Window settings fall back to "maximized" for the state and to empty text for the
                ' size and position values.
                _WindowState = GetSetting(ConfigurationKey.WindowState, Nothing)
                _WindowWidth = GetSetting(ConfigurationKey.WindowWidth, Nothing)
                _WindowHeight = GetSetting(ConfigurationKey.WindowHeight, Nothing)
                _WindowLocationX = GetSetting(ConfigurationKey.WindowLocationX, Nothing)
                _WindowLocationY = GetSetting(ConfigurationKey.WindowLocationY, Nothing)
                _TraceURL = GetSetting(ConfigurationKey.TraceURL, Nothing)
                _TrialVersion = GetSetting(ConfigurationKey.TrialVersion, Nothing)

                _ViewAppExplorer = GetBooleanSetting(ConfigurationKey.ViewAppExplorer, _ViewAppExplorer)
                _ViewBuildDialog = GetBooleanSetting(ConfigurationKey.ViewBuildDialog, _ViewBuildDialog)
                _ViewLivePreview = GetBooleanSetting(ConfigurationKey.ViewLivePreview, _ViewLivePreview)
                _SortFieldsAlphabetically = GetBooleanSetting(ConfigurationKey.SortFieldsAlphabetically, _SortFieldsAlphabetically)
                _WebServicesForSPSelected = GetBooleanSetting(ConfigurationKey.WebServicesForSPSelected, _WebServicesForSPSelected)

                ' Read with Nothing as the default, which replaces the "" initializers when
                ' the key is missing. Both getters return the field without a fallback.
                _SecurityRolesQty = GetSetting(ConfigurationKey.SecurityRolesQty, Nothing)
                _SecurityRolesSearchPattern = GetSetting(ConfigurationKey.SecurityRolesSearchPattern, Nothing)
                _SecuritySelectedRolesOnly = GetBooleanSetting(ConfigurationKey.SecuritySelectedRolesOnly, _SecuritySelectedRolesOnly)

                _ViewLayoutSource = GetBooleanSetting(ConfigurationKey.ViewLayoutSource, _ViewLayoutSource)

                _ViewSeeAlso = GetBooleanSetting(ConfigurationKey.ViewSeeAlso, _ViewSeeAlso)

                _ViewToolbox = GetBooleanSetting(ConfigurationKey.ViewToolbox, _ViewToolbox)
                _ViewProperty = GetBooleanSetting(ConfigurationKey.ViewProperty, _ViewProperty)
                _AlwaysUseDotNETCompiler = GetBooleanSetting(ConfigurationKey.AlwaysUseDotNETCompiler, _AlwaysUseDotNETCompiler)

                _ViewConfigurator = GetBooleanSetting(ConfigurationKey.ViewConfigurator, _ViewConfigurator)

                ' The default here is the literal False rather than the field, which gives the
                ' same result because the initializer is also False.
                _GenerateMSIInstaller = GetBooleanSetting(ConfigurationKey.GenerateMSIInstaller, False)
                _AutoTypeAhead = GetBooleanSetting(ConfigurationKey.AutoTypeAhead, _AutoTypeAhead)

                ' Missing type-ahead keys are left Nothing here. The getters replace them with
                ' "2", "700", "10", "WordsStartingWithSearchString" and
                ' "AtBeginningOfMatchedString".
                _AutoTypeAheadMinChars = GetSetting(ConfigurationKey.AutoTypeAheadMinChars, Nothing)
                _AutoTypeAheadDelay = GetSetting(ConfigurationKey.AutoTypeAheadDelay, Nothing)
                _AutoTypeAheadListSize = GetSetting(ConfigurationKey.AutoTypeAheadListSize, Nothing)
                _AutoTypeAheadSearch = GetSetting(ConfigurationKey.AutoTypeAheadSearch, Nothing)
                _AutoTypeAheadDisplayFoundText =
                        GetSetting(ConfigurationKey.AutoTypeAheadDisplayFoundText, Nothing)

                ' Each rich text editor value missing from the file becomes Nothing, and its
                ' getter supplies the text default when first read.
                _RTEHTMLEncode = GetSetting(ConfigurationKey.RTEHTMLEncode, Nothing)

                _RTERecordHeight = GetSetting(ConfigurationKey.RTERecordHeight, Nothing)
                _RTERecordWidth = GetSetting(ConfigurationKey.RTERecordWidth, Nothing)
                _RTETableHeight = GetSetting(ConfigurationKey.RTETableHeight, Nothing)
                _RTETableWidth = GetSetting(ConfigurationKey.RTETableWidth, Nothing)
                _RTEThreshold = GetSetting(ConfigurationKey.RTEThreshold, Nothing)
                _RTEHTMLThreshold = GetSetting(ConfigurationKey.RTEHTMLThreshold, Nothing)
                _RTERecordShowToolbar = GetSetting(ConfigurationKey.RTERecordShowToolbar, Nothing)
                _RTETableShowToolbar = GetSetting(ConfigurationKey.RTETableShowToolbar, Nothing)

                ' Missing menu keys give "Multi-level", "DefaultToTheme" and "50" through the
                ' getters.
                _MenuType = GetSetting(ConfigurationKey.MenuType, Nothing)
                _MenuStyle = GetSetting(ConfigurationKey.MenuStyle, Nothing)
                _MenuItems = GetSetting(ConfigurationKey.MenuItems, Nothing)
                _EncryptURL = GetBooleanSetting(ConfigurationKey.EncryptURL, _EncryptURL)


                'Code below added for Deek
                If Integer.TryParse(GetSetting(ConfigurationKey.SplitterDistance1, Nothing), iVal) = True Then
                    _SplitterDistance1 = iVal
                Else
                    _SplitterDistance1 = 0
                End If


                ' Same rule as the first splitter: the 756 initializer is replaced by 0 when the
                ' key is missing or does not parse.
                If Integer.TryParse(GetSetting(ConfigurationKey.SplitterDistance2, Nothing), iVal) = True Then
                    _SplitterDistance2 = iVal
                Else
                    _SplitterDistance2 = 0
                End If

                ' The fallback 500 equals the initializer, so unlike the first two splitters this
                ' one keeps its usual value when the key is missing.
                If Integer.TryParse(GetSetting(ConfigurationKey.SplitterDistance3, Nothing), iVal) = True Then
                    _SplitterDistance3 = iVal
                Else
                    _SplitterDistance3 = 500
                End If


                'Configuration settings added for the directives editor
                If Integer.TryParse(GetSetting(ConfigurationKey.DirectivesEditorPanelHeight, Nothing), iVal) = True Then
                    _DirectivesEditorPanelHeight = iVal
                End If
                If Integer.TryParse(GetSetting(ConfigurationKey.DirectivesEditorPanelWidth, Nothing), iVal) = True Then
                    _DirectivesEditorPanelWidth = iVal
                End If
                If Integer.TryParse(GetSetting(ConfigurationKey.DirectivesEditorSplitterDistance, Nothing), iVal) = True Then
                    _DirectivesEditorSplitterDistance = iVal
                End If

                _AddRecordDropDown = GetBooleanSetting(ConfigurationKey.AddRecordDropDown, _AddRecordDropDown)
                _SkipNavigationLink = GetBooleanSetting(ConfigurationKey.SkipNavigationLink, _SkipNavigationLink)

                ' Table panel styles fall back to "DefaultToTheme" and table sizes to "10" when
                ' their keys are missing.
                _EditTablePanelStyle = GetSetting(ConfigurationKey.EditTablePanelStyle, Nothing)
                _EditTableSize = GetSetting(ConfigurationKey.EditTableSize, Nothing)
                _AddRecord = GetBooleanSetting(ConfigurationKey.AddRecord, _AddRecord)
                _EditEditRecord = GetBooleanSetting(ConfigurationKey.EditEditRecord, _EditEditRecord)
                _EditDeleteRecord = GetBooleanSetting(ConfigurationKey.EditDeleteRecord, _EditDeleteRecord)
                ' SaveRecord is stored under the SaveButton key, and the SaveRecord property
                ' writes that same key. The ConfigurationKey.SaveRecord entry is not read or
                ' written by this class.
                _SaveRecord = GetBooleanSetting(ConfigurationKey.SaveButton, _SaveRecord)
                _EditRefreshRecord = GetBooleanSetting(ConfigurationKey.EditRefreshRecord, _EditRefreshRecord)
                ' _EditResetFilters is stored under the EditPanelResetFilters key, which
                ' matches its property name rather than the field name.
                _EditResetFilters = GetBooleanSetting(ConfigurationKey.EditPanelResetFilters, _EditResetFilters)
                _EditRecordRowShow = GetBooleanSetting(ConfigurationKey.EditRecordRowShow, _EditRecordRowShow)
                _EditRecordRowEdit = GetBooleanSetting(ConfigurationKey.EditRecordRowEdit, _EditRecordRowEdit)
                _EditRecordRowDelete = GetBooleanSetting(ConfigurationKey.EditRecordRowDelete, _EditRecordRowDelete)

                _ShowTablePanelStyle = GetSetting(ConfigurationKey.ShowTablePanelStyle, Nothing)

                _ShowTableSize = GetSetting(ConfigurationKey.ShowTableSize, Nothing)
                ' Both foreign-key link settings fall back to "ShowRecordPage" in their getters.
                _ForeignKeyLinks = GetSetting(ConfigurationKey.ForeignKeyLinks, Nothing)
                _NewRecord = GetBooleanSetting(ConfigurationKey.NewRecord, _NewRecord)
                _ShowEditRecord = GetBooleanSetting(ConfigurationKey.ShowEditRecord, _ShowEditRecord)
                _CopyRecord = GetBooleanSetting(ConfigurationKey.CopyRecord, _CopyRecord)
                _ShowDeleteRecord = GetBooleanSetting(ConfigurationKey.ShowDeleteRecord, _ShowDeleteRecord)
                _ExportToPDF = GetBooleanSetting(ConfigurationKey.ExportToPDF, _ExportToPDF)
                _ExportToWord = GetBooleanSetting(ConfigurationKey.ExportToWord, _ExportToWord)
                _ExportToExcel = GetBooleanSetting(ConfigurationKey.ExportToExcel, _ExportToExcel)
                _ExportToCSV = GetBooleanSetting(ConfigurationKey.ExportToCSV, _ExportToCSV)
                _Import = GetBooleanSetting(ConfigurationKey.Import, _Import)

                _ShowRefreshRecord = GetBooleanSetting(ConfigurationKey.ShowRefreshRecord, _ShowRefreshRecord)
                _ResetFilters = GetBooleanSetting(ConfigurationKey.ResetFilters, _ResetFilters)


                _ShowRecordRowShow = GetBooleanSetting(ConfigurationKey.ShowRecordRowShow, _ShowRecordRowShow)
                _ShowRecordRowEdit = GetBooleanSetting(ConfigurationKey.ShowRecordRowEdit, _ShowRecordRowEdit)
                _ShowRecordRowCopy = GetBooleanSetting(ConfigurationKey.ShowRecordRowCopy, _ShowRecordRowCopy)
                _ShowRecordRowDelete = GetBooleanSetting(ConfigurationKey.ShowRecordRowDelete, _ShowRecordRowDelete)
                ' Missing detail-table counts fall back to "Two" in their getters, and missing
                ' panel styles fall back to "DefaultToTheme".
                _AddRecordPanelStyle = GetSetting(ConfigurationKey.AddRecordPanelStyle, Nothing)
                _AddRecordDetailTablesNum = GetSetting(ConfigurationKey.AddRecordDetailTablesNum, Nothing)
                _AddRecordSaveNNewButton = GetBooleanSetting(ConfigurationKey.AddRecordSaveNNewButton,
                                           _AddRecordSaveNNewButton)
                _EditRecordPanelStyle = GetSetting(ConfigurationKey.EditRecordPanelStyle, Nothing)
                _EditRecordDetailTablesNum = GetSetting(ConfigurationKey.EditRecordDetailTablesNum, Nothing)
                _ShowRecordPanelStyle = GetSetting(ConfigurationKey.ShowRecordPanelStyle, Nothing)
                _ShowRecordDetailTablesNum = GetSetting(ConfigurationKey.ShowRecordDetailTablesNum, Nothing)
                _ShowRecordEditButton = GetBooleanSetting(ConfigurationKey.ShowRecordEditButton,
                                        _ShowRecordEditButton)
                _ShowRecordForeignKeyLinks = GetSetting(ConfigurationKey.ShowRecordForeignKeyLinks, Nothing)
                _SetLanguageButton = GetBooleanSetting(ConfigurationKey.SetLanguageButton, _SetLanguageButton)
                _SelectTheme = GetBooleanSetting(ConfigurationKey.SelectTheme, _SelectTheme)
                _PrintButton = GetBooleanSetting(ConfigurationKey.PrintButton, _PrintButton)
                ' MaxGenItem and MinListItems both fall back to "100". The word separators fall
                ' back to a regular expression character class.
                _MaxGenItem = GetSetting(ConfigurationKey.MaxGenItem, Nothing)
                _AutoTypeAheadWordSeparators = GetSetting(ConfigurationKey.AutoTypeAheadWordSeparators, Nothing)
                _MinListItems = GetSetting(ConfigurationKey.MinListItems, Nothing)


                'Added for Banana - New Design Options
                _ShowRecordLabelOnSide = GetBooleanSetting(ConfigurationKey.ShowRecordLabelOnSide, _ShowRecordLabelOnSide)
                _ShowRecordLabelOnTop = GetBooleanSetting(ConfigurationKey.ShowRecordLabelOnTop, _ShowRecordLabelOnTop)
                _ShowSelectRecord = GetBooleanSetting(ConfigurationKey.ShowSelectRecord, _ShowSelectRecord)
                _ShowSearchPage = GetBooleanSetting(ConfigurationKey.ShowSearchPage, _ShowSearchPage)
                _ShowTable = GetBooleanSetting(ConfigurationKey.ShowTable, _ShowTable)
                _ShowTableScrolling = GetBooleanSetting(ConfigurationKey.ShowTableScrolling, _ShowTableScrolling)
                _TableInsideTable = GetBooleanSetting(ConfigurationKey.TableInsideTable, _TableInsideTable)
                _AddRecordLabelOnSide = GetBooleanSetting(ConfigurationKey.AddRecordLabelOnSide, _AddRecordLabelOnSide)
                _AddRecordLabelOnTop = GetBooleanSetting(ConfigurationKey.AddRecordLabelOnTop, _AddRecordLabelOnTop)
                _EditRecordLabelOnSide = GetBooleanSetting(ConfigurationKey.EditRecordLabelOnSide, _EditRecordLabelOnSide)
                _EditRecordLabelOnTop = GetBooleanSetting(ConfigurationKey.EditRecordLabelOnTop, _EditRecordLabelOnTop)
                _EditSelectRecord = GetBooleanSetting(ConfigurationKey.EditSelectRecord, _EditSelectRecord)
                _EditSearchPage = GetBooleanSetting(ConfigurationKey.EditSearchPage, _EditSearchPage)
                _EditTableScrolling = GetBooleanSetting(ConfigurationKey.EditTableScrolling, _EditTableScrolling)
                _EditTable = GetBooleanSetting(ConfigurationKey.EditTable, _EditTable)
                _WebReport = GetBooleanSetting(ConfigurationKey.WebReport, _WebReport)
                _BlankPage = GetBooleanSetting(ConfigurationKey.BlankPage, _BlankPage)
                _PageWithHeaderAndMenu = GetBooleanSetting(ConfigurationKey.PageWithHeaderAndMenu, _PageWithHeaderAndMenu)
                _ScrollingContentPage = GetBooleanSetting(ConfigurationKey.ScrollingContentPage, _ScrollingContentPage)

                _ShowTablePanelHeading = GetBooleanSetting(ConfigurationKey.ShowTablePanelHeading, _ShowTablePanelHeading)
                _ShowTableColumnHeadings = GetBooleanSetting(ConfigurationKey.ShowTableColumnHeadings, _ShowTableColumnHeadings)
                _ShowTablePaginationControl = GetBooleanSetting(ConfigurationKey.ShowTablePaginationControl, _ShowTablePaginationControl)

                _EditTablePanelHeading = GetBooleanSetting(ConfigurationKey.EditTablePanelHeading, _EditTablePanelHeading)
                _EditTableColumnHeadings = GetBooleanSetting(ConfigurationKey.EditTableColumnHeadings, _EditTableColumnHeadings)
                _EditTablePaginationControl = GetBooleanSetting(ConfigurationKey.EditTablePaginationControl, _EditTablePaginationControl)

                _EditTableRowSelectionCheckbox = GetBooleanSetting(ConfigurationKey.EditTableRowSelectionCheckBox, _EditTableRowSelectionCheckbox)
                _ShowTableRowSelectionCheckbox = GetBooleanSetting(ConfigurationKey.ShowTableRowSelectionCheckBox, _ShowTableRowSelectionCheckbox)

                _pageHeader = GetBooleanSetting(ConfigurationKey.PageHeader, _pageHeader)
                _pageFooter = GetBooleanSetting(ConfigurationKey.PageFooter, _pageFooter)

                ' MenuControl is the last key read. An exception anywhere from the editor creation
                ' to here lands in the Catch below.
                _MenuControl = GetBooleanSetting(ConfigurationKey.MenuControl, _MenuControl)

            Catch ex As Exception
                ' Fields assigned before the failing step keep what they loaded, and later ones
                ' keep their initializers. If the editor itself could not be built,
                ' _FrameworkVersion stays v1_0, because only the missing-file branch sets v3_5.
                ' The next UpdateSetting call opens a fresh editor for the file.
                _appSettingsEditor = Nothing
            End Try

        Else
            ' There is no file yet, so only the framework version is set and every other field
            ' keeps its initializer. The first UpdateSetting call creates the file.
            _FrameworkVersion = WhichFrameworkVersion.v3_5
        End If

    End Sub

    ''' <summary>
    ''' Returns False when no file was loaded or loading failed, as well as when the key is
    ''' absent.
    ''' </summary>
    Public Function HasSetting(ByVal key As ConfigurationKey) As Boolean
        ' With no editor, the file is treated as having no keys, even if it exists on disk.
        If IsNothing(_appSettingsEditor) Then
            Return False
        End If

        ' This lookup passes the enum key to GetItem, while GetSetting and UpdateSetting pass the
        ' key text to Item.
        Dim item As AppSettingsItem = _appSettingsEditor.GetItem(key)

        If IsNothing(item) Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "private methods"

    ''' <summary>
    ''' The key text is the name of the enum member.
    ''' </summary>
    Private Function GetSetting(ByVal key As ConfigurationKey,
                                Optional ByVal defaultVal As String = Nothing) As String
        ' The enum name is the only key text used, so this overload and the string overload read
        ' the same entry.
        Return GetSetting(key.ToString(), defaultVal)
    End Function

    ''' <summary>
    ''' Returns defaultVal when no editor is loaded or when the key is absent. A key that is
    ''' present returns its stored text unchanged, which may be empty.
    ''' </summary>
    Private Function GetSetting(ByVal key As String,
                                Optional ByVal defaultVal As String = Nothing) As String
        If IsNothing(_appSettingsEditor) Then
            Return defaultVal
        End If

        ' A Nothing result from Item marks an absent key. A present key returns its Value even
        ' when that is empty, so callers that need non-empty text check Length themselves, as the
        ' CodeLanguage branch does.
        Dim item As AppSettingsItem = _appSettingsEditor.Item(key)

        If Not IsNothing(item) Then
            Return item.Value
        End If

        Return defaultVal
    End Function

    ''' <summary>
    ''' Converts the enum to its member name, the same key text the setters write through
    ''' UpdateSetting.
    ''' </summary>
    Private Function GetBooleanSetting(ByVal key As ConfigurationKey, ByVal defaultVal As Boolean) As Boolean
        Return GetBooleanSetting(key.ToString(), defaultVal)
    End Function

    ''' <summary>
    ''' Boolean.Parse accepts True or False in any letter case, with white space around it. Any
    ''' other text, empty included, falls back to defaultVal.
    ''' </summary>
    Private Function GetBooleanSetting(ByVal key As String, ByVal defaultVal As Boolean) As Boolean
        ' Without an editor the result is False whatever defaultVal is. Every call in the
        ' constructor comes after the editor has been created.
        If IsNothing(_appSettingsEditor) Then
            Return False
        End If

        Dim item As AppSettingsItem = _appSettingsEditor.Item(key)

        If Not IsNothing(item) Then
            Try
                ' A present key whose value is Nothing also makes Parse throw, and that case falls
                ' back to defaultVal as well.
                Return (Boolean.Parse(item.Value))
            Catch
            End Try
        End If

        Return defaultVal
    End Function

    ''' <summary>
    ''' Writes one key and saves the whole file at once, so every setter that calls this costs a
    ''' file write. If the file is missing, a skeleton with one empty appSettings section is
    ''' created first. If that cannot be done, the method throws and keeps the cause as the
    ''' inner exception. The old entry is removed before the new one is added, so the key is
    ''' held once.
    ''' </summary>
    Private Sub UpdateSetting(ByVal key As ConfigurationKey, ByVal value As String)
        ' Checked on every write, so a file removed while the designer runs is recreated as an
        ' empty skeleton. An editor already in memory is then saved into it with all the entries
        ' it holds.
        If Not File.Exists(_filePath) Then
            Try
                ' Creates a file holding only an empty appSettings section, so the editor
                ' below has a file to open.
                WriteTextFile(_filePath, "<?xml version=""1.0"" encoding=""utf-8""?>" +
                        "<configuration><appSettings></appSettings></configuration>",
                              False, True, "UTF8")

            Catch cdiEx As Exception
                Throw New Exception("Unable to update Designer setting.  Could not create file: " + _filePath, cdiEx)
            End Try
        End If

        ' Needed after the file has just been created above, or after loading failed in the
        ' constructor and dropped the editor. An editor that is already loaded is reused, so
        ' changes made through it since the last successful save are kept.
        If File.Exists(_filePath) AndAlso IsNothing(_appSettingsEditor) Then
            ' This call is outside the Try below, so an error while opening the file reaches the
            ' caller as is, without the system-error text added further down.
            _appSettingsEditor = New AppSettingsEditor(_filePath)
        End If

        Try

            ' Lookup, removal and addition all use the enum member name as key text, matching what
            ' the constructor reads.
            Dim existingItem As AppSettingsItem = _appSettingsEditor.Item(key.ToString())

            If Not IsNothing(existingItem) Then
                _appSettingsEditor.Remove(existingItem)
            End If

            ' The value is added before Save, so the editor holds it even when the save that
            ' follows fails. A later successful save then writes it.
            _appSettingsEditor.Add(key.ToString(), value)
            'Save the configuration file.
            Try
                _appSettingsEditor.Save()
                ' Any successful save clears the streak, so only consecutive failures reach the
                ' limit. For example, fail, fail, succeed, fail leaves the count at 1, not 3.
                _failedToSaveCount = 0
            Catch ex As Exception
                ' Then just try again (not more than five time, then warn user.
                _failedToSaveCount = _failedToSaveCount + 1
                ' Save failures are counted across calls on this instance. Failures one to
                ' four are swallowed: the new value stays in the field and in the editor's
                ' memory, and the next save that succeeds writes every pending change. The
                ' fifth failure in a row resets the count to 0 and throws. The outer Catch
                ' below catches that exception and wraps it again, so callers see the
                ' system-error text followed by the failed-save message.
                If _failedToSaveCount > 4 Then
                    _failedToSaveCount = 0
                    Dim msg As String = "failed to save the file " + _appSettingsEditor.FilePath + vbCrLf
                    Throw New Exception(msg + ex.Message)
                End If

            End Try

        Catch exc As Exception
            ' Every failure in this block ends here and is rethrown with this text, including
            ' the fifth-save exception above. Only the message of the caught exception is
            ' carried over.
            Dim msg As String = "GalvaVik Designer has encountered a system error while trying to"
            msg = msg + " update a value in the Designer.config file."
            msg = msg + " The message reported by the system is: "

            Throw New Exception(msg + exc.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Expects the file to exist or an editor to be loaded already. Saves even when the key was
    ''' not present, so the file is rewritten either way.
    ''' </summary>
    Private Sub DeleteSetting(ByVal key As String)

        ' Opens an editor only when the file exists and none is loaded. When the constructor calls
        ' this, one has always been loaded already.
        If File.Exists(_filePath) AndAlso IsNothing(_appSettingsEditor) Then
            _appSettingsEditor = New AppSettingsEditor(_filePath)
        End If

        Dim existingItem As AppSettingsItem = _appSettingsEditor.Item(key.ToString())

        If Not IsNothing(existingItem) Then
            _appSettingsEditor.Remove(existingItem)
        End If
        ' Calling Save instantly updates the config file, and you can see its does not have the key anymore.
        _appSettingsEditor.Save()

    End Sub

    ''' <summary>
    ''' Keeps a most-recently-used list of five folders, with the last opened application at the
    ''' top. It runs only when that application is a non-empty path to an existing folder and is
    ''' not already in slot 1; otherwise nothing changes and nothing is written. Earlier entries
    ''' equal to the new one, or whose folder no longer exists, are dropped. Example: with
    ''' A,B,C,D,E, opening C gives C,A,B,D,E, and opening a new F gives F,A,B,C,D, so E falls
    ''' off.
    ''' </summary>
    Private Sub UpdateRecentApplications()
        ' A path that is empty or names a missing folder leaves the list unchanged, although the
        ' LastOpenApplication setter has already written that key.
        If Not IsNothing(_LastOpenApplication) AndAlso
            _LastOpenApplication.Length > 0 AndAlso
            Directory.Exists(_LastOpenApplication) Then

            ' The upper-cased copy is used only for comparison, so paths that differ only in
            ' letter case count as the same entry. The stored text keeps its original casing.
            Dim normalizedApplication As String = _LastOpenApplication.ToUpperInvariant

            ' The comparison ignores letter case, so reopening the top entry with different casing
            ' changes nothing, and slot 1 keeps its old casing.
            If _RecentApplication1 Is Nothing OrElse
                Not normalizedApplication = _RecentApplication1.ToUpperInvariant Then

                ' Collects the surviving older entries in slot order, 1 to 5. Up to five can be
                ' added, but only the first four are copied back below.
                Dim recent As New ArrayList

                ' Slot 1 is included because the previous top entry moves down to slot 2.
                If Not IsNothing(_RecentApplication1) AndAlso
                    _RecentApplication1.ToUpperInvariant <> normalizedApplication AndAlso
                    Directory.Exists(_RecentApplication1) Then

                    recent.Add(_RecentApplication1)
                End If

                If Not IsNothing(_RecentApplication2) AndAlso
                    _RecentApplication2.ToUpperInvariant <> normalizedApplication AndAlso
                    Directory.Exists(_RecentApplication2) Then

                    recent.Add(_RecentApplication2)
                End If

                If Not IsNothing(_RecentApplication3) AndAlso
                    _RecentApplication3.ToUpperInvariant <> normalizedApplication AndAlso
                    Directory.Exists(_RecentApplication3) Then

                    recent.Add(_RecentApplication3)
                End If

                If Not IsNothing(_RecentApplication4) AndAlso
                    _RecentApplication4.ToUpperInvariant <> normalizedApplication AndAlso
                    Directory.Exists(_RecentApplication4) Then

                    recent.Add(_RecentApplication4)
                End If

                If Not IsNothing(_RecentApplication5) AndAlso
                    _RecentApplication5.ToUpperInvariant <> normalizedApplication AndAlso
                    Directory.Exists(_RecentApplication5) Then

                    ' Example: with A,B,C,D,E where B's folder has been deleted, opening F gives
                    ' F,A,C,D,E. The missing folder frees a slot, so E stays instead of dropping
                    ' off.
                    recent.Add(_RecentApplication5)
                End If

                ' Clearing first means that slots with no surviving entry are saved as empty
                ' strings and hold no stale path.
                _RecentApplication1 = ""
                _RecentApplication2 = ""
                _RecentApplication3 = ""
                _RecentApplication4 = ""
                _RecentApplication5 = ""

                ' Slot 1 takes the casing the caller passed, even when an older entry that matched
                ' it ignoring case was just dropped from slots 2 to 5.
                _RecentApplication1 = _LastOpenApplication
                ' At most four earlier entries are copied, so together with the new entry in
                ' slot 1 the list never holds more than five.
                If recent.Count > 0 Then _RecentApplication2 = recent.Item(0)
                If recent.Count > 1 Then _RecentApplication3 = recent.Item(1)
                If recent.Count > 2 Then _RecentApplication4 = recent.Item(2)
                If recent.Count > 3 Then _RecentApplication5 = recent.Item(3)

                ' Time to save these values in the config file
                UpdateSetting(DesignerSettings.ConfigurationKey.RecentApplication1, _RecentApplication1)
                ' Each call saves the file separately, so this step writes the file five times. If
                ' one call throws, the later slots are not written, although all five fields
                ' already hold the new list.
                UpdateSetting(DesignerSettings.ConfigurationKey.RecentApplication2, _RecentApplication2)
                UpdateSetting(DesignerSettings.ConfigurationKey.RecentApplication3, _RecentApplication3)
                UpdateSetting(DesignerSettings.ConfigurationKey.RecentApplication4, _RecentApplication4)
                UpdateSetting(DesignerSettings.ConfigurationKey.RecentApplication5, _RecentApplication5)

            End If
        End If
    End Sub

#End Region

#Region "public properties"

    ''' <summary>
    ''' Any text other than the two names, Nothing included, leaves the Select without a Return.
    ''' The function then yields the enum default, Framework, whose value is 0.
    ''' </summary>
    Public Shared Function GetCompilerCode(ByVal cl As String) As WhichCompilerValue
        ' The match is on exact text. A result of Framework cannot tell "Framework" apart from
        ' unrecognised input.
        Select Case cl
            Case "DEVENV"
                Return WhichCompilerValue.DEVENV
            Case "Framework"
                Return WhichCompilerValue.Framework
        End Select
    End Function

    ''' <summary>
    ''' Returns the member name for both members, the same text the CompilerValue setter stores, so
    ''' GetCompilerCode(GetCompilerString(x)) gives back x.
    ''' </summary>
    Public Shared Function GetCompilerString(ByVal cl As WhichCompilerValue) As String
        Select Case cl
            Case WhichCompilerValue.DEVENV
                Return "DEVENV"
            Case WhichCompilerValue.Framework
                Return "Framework"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' JScript and any other value give an empty string; only VB and CSharp have names.
    ''' </summary>
    Public Shared Function GetCodeLanguageString(ByVal cl As CodeLanguage) As String
        Select Case cl
            Case CodeLanguage.VB
                Return "VB"
            Case CodeLanguage.CSharp
                Return "CSharp"
            Case CodeLanguage.JScript
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns the member name, which is the same text the FrameworkVersion setter stores.
    ''' Values outside the enum give an empty string.
    ''' </summary>
    Public Shared Function GetFrameworkString(ByVal fw As WhichFrameworkVersion) As String
        Select Case fw
            Case WhichFrameworkVersion.v1_0
                Return WhichFrameworkVersion.v1_0.ToString()
            Case WhichFrameworkVersion.v1_1
                Return WhichFrameworkVersion.v1_1.ToString()
            Case WhichFrameworkVersion.v2_0
                Return WhichFrameworkVersion.v2_0.ToString()
            Case WhichFrameworkVersion.v3_5
                Return WhichFrameworkVersion.v3_5.ToString()
            Case WhichFrameworkVersion.v4_0
                Return WhichFrameworkVersion.v4_0.ToString()
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns the instance built most recently, by the shared initializer or by ReInitialize. A
    ''' caller that stored the result earlier keeps using the older instance.
    ''' </summary>
    Public Shared ReadOnly Property Current() As DesignerSettings
        Get
            Return _Current
        End Get
    End Property

    ''' <summary>
    ''' Setters here assign the field first and then write the value at once through
    ''' UpdateSetting. If the write throws, the field keeps the new value while the file keeps
    ''' the old one.
    ''' </summary>
    Public Property ActivateURL() As String
        Get
            ' No fallback, so this returns Nothing when no file existed, when the key was missing,
            ' or when Nothing was assigned.
            Return _ActivateURL
        End Get
        Set(ByVal value As String)
            _ActivateURL = value
            UpdateSetting(ConfigurationKey.ActivateURL, value)
        End Set
    End Property

    Public Property ApplicationType() As ApplicationProjectType
        Get
            Return _ApplicationType
        End Get
        Set(ByVal value As ApplicationProjectType)
            _ApplicationType = value
            ' Stored as the text from GetAppTypeString. The constructor turns it back into a
            ' value with GetAppTypeNum.
            Dim val As String = SharedUtils.GetAppTypeString(value)
            UpdateSetting(ConfigurationKey.ApplicationType, val)
        End Set
    End Property

    Public Property SharePointType() As SharePointType
        Get
            Return _SharePointType
        End Get
        Set(value As SharePointType)
            _SharePointType = value
            ' Stored as the text from GetSPTypeString. The constructor turns it back into a
            ' value with GetSPTypeNum.
            Dim val As String = SharedUtils.GetSPTypeString(value)
            UpdateSetting(ConfigurationKey.SharePointType, val)
        End Set
    End Property

    Public Property ActivateOfflineURL() As String
        Get
            Return _ActivateOfflineURL
        End Get
        Set(ByVal value As String)
            _ActivateOfflineURL = value
            UpdateSetting(ConfigurationKey.ActivateOfflineURL, value)
        End Set
    End Property

    Public Property ConnectionType() As String
        Get
            ' Returns "1" until a different value is loaded or assigned.
            Return _connectionType
        End Get
        Set(value As String)
            ' Writes only when the value changes, which saves a file write on repeated
            ' assignments. VB string comparison treats Nothing and "" as equal, so switching
            ' between those two is not stored.
            If _connectionType <> value Then
                _connectionType = value
                UpdateSetting(ConfigurationKey.ConnectionType, value)
            End If
        End Set
    End Property

    Public Property ConnectionState() As Boolean
        Get
            Return _ConnectionState
        End Get
        Set(value As Boolean)
            ' Writes only when the value changes.
            If _ConnectionState <> value Then
                _ConnectionState = value
                UpdateSetting(ConfigurationKey.ConnectionState, value.ToString())
            End If
        End Set
    End Property

    Public Property ActivateTrialURL() As String
        Get
            Return _ActivateTrialURL
        End Get
        Set(ByVal value As String)
            _ActivateTrialURL = value
            UpdateSetting(ConfigurationKey.ActivateTrialURL, value)
        End Set
    End Property

    Public Property ShowCategoryFilter() As Boolean
        Get
            Return _ShowCategoryFilter
        End Get
        Set(ByVal value As Boolean)
            ' This setter and almost every other one write the file on each assignment, even when
            ' the value does not change. Only ConnectionType and ConnectionState skip equal
            ' values.
            _ShowCategoryFilter = value
            UpdateSetting(ConfigurationKey.ShowCategoryFilter, value.ToString())
        End Set
    End Property

    Public Property EditCategoryFilter() As Boolean
        Get
            Return _EditCategoryFilter
        End Get
        Set(ByVal value As Boolean)
            _EditCategoryFilter = value
            UpdateSetting(ConfigurationKey.EditCategoryFilter, value.ToString())
        End Set
    End Property

    Public Property CodeLanguage() As CodeLanguage
        Get
            Return _CodeLanguage
        End Get

        Set(ByVal value As CodeLanguage)
            _CodeLanguage = value
            ' Stores the enum name, which the constructor reads back with Enum.Parse.
            UpdateSetting(ConfigurationKey.CodeLanguage, value.ToString())
        End Set
    End Property

    Public Property CreateStdPagesOnLink() As Boolean
        Get
            Return _CreateStdPagesOnLink
        End Get
        Set(ByVal value As Boolean)
            _CreateStdPagesOnLink = value
            UpdateSetting(ConfigurationKey.CreateStdPagesOnLink, value.ToString())
        End Set
    End Property

    Public Property DatabaseType() As WhichDatabaseTypeValue
        Get
            If IsNothing(_DatabaseType) Then
                _DatabaseType = WhichDatabaseTypeValue.MSAccess
            End If

            Return _DatabaseType
        End Get
        Set(ByVal value As WhichDatabaseTypeValue)
            _DatabaseType = value
            ' Stores the enum name. On reload only MSAccess reads back as itself; every other
            ' name loads as MSSQLServer.
            UpdateSetting(ConfigurationKey.DatabaseType, value.ToString())
        End Set
    End Property

    Public Property AutoPopulateADConnectionStrings() As Boolean
        Get
            Return _AutoPopulateADConnectionStrings
        End Get

        Set(ByVal value As Boolean)
            _AutoPopulateADConnectionStrings = value
            UpdateSetting(ConfigurationKey.AutoPopulateADConnectionStrings, value.ToString())
        End Set
    End Property

    'Added for Deek
    Public Property AppWizardHeight() As Integer
        Get
            Return _AppWizardHeight
        End Get

        Set(ByVal value As Integer)
            _AppWizardHeight = value
            ' Written as decimal text, which Integer.TryParse reads back on the next load. Writing
            ' any value here stops the 516 fallback from applying.
            UpdateSetting(ConfigurationKey.AppWizardHeight, value.ToString())
        End Set
    End Property

    Public Property CameleonSelectedColor() As String
        Get
            ' When no color is stored, takes the first color folder inside the Variations
            ' folder of the first theme that has one. The result is kept in the field but not
            ' written to the file. If no theme qualifies, the field stays empty and the folder
            ' scan runs again on every get.
            If String.IsNullOrEmpty(_CameleonSelectedColor) Then
                Dim designThemesPath As String = SharedUtils.GetDesignThemesPath("", "")
                If System.IO.Directory.Exists(designThemesPath) Then
                    ' Only the immediate subfolders of the themes folder count as themes. The
                    ' folders are not sorted, so the chosen color depends on the order the file
                    ' system returns them.
                    Dim themeDirs As String() = System.IO.Directory.GetDirectories(designThemesPath, "*", IO.SearchOption.TopDirectoryOnly)
                    For Each theme As String In themeDirs
                        Dim variationDirs As String() = Directory.GetDirectories(theme, "Variations", IO.SearchOption.TopDirectoryOnly)
                        ' Only a theme with exactly one Variations folder counts. The search
                        ' pattern has no wildcards, so it matches that folder name alone.
                        If variationDirs IsNot Nothing AndAlso variationDirs.Length = 1 Then
                            Dim colorDirs As String() = Directory.GetDirectories(variationDirs(0), "*", IO.SearchOption.TopDirectoryOnly)
                            If colorDirs IsNot Nothing AndAlso colorDirs.Length > 0 Then
                                ' Which color counts as first depends on the order in which
                                ' GetDirectories returns the folders.
                                Dim colorDirInfo As New System.IO.DirectoryInfo(colorDirs(0))
                                If colorDirInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(colorDirInfo.Name) Then
                                    ' Kept in the field so later gets skip the scan. A new
                                    ' instance from ReInitialize starts empty and scans again
                                    ' unless a color has been stored.
                                    _CameleonSelectedColor = colorDirInfo.Name
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            Return _CameleonSelectedColor
        End Get
        Set(value As String)
            _CameleonSelectedColor = value
            ' Empty text is stored as given. The next get then scans the themes again because the
            ' field is empty.
            UpdateSetting(ConfigurationKey.CameleonSelectedColor, value)
        End Set
    End Property

    Public Property AppWizardWidth() As Integer
        Get
            Return _AppWizardWidth
        End Get

        Set(ByVal value As Integer)
            _AppWizardWidth = value
            UpdateSetting(ConfigurationKey.AppWizardWidth, value.ToString())
        End Set
    End Property

    Public Property Defaultdirectory() As String
        Get
            ' The fallback is kept in the field only; the file gets a value when the setter is
            ' called. The other getters below that check for Nothing follow the same rule.
            If IsNothing(_DefaultDirectory) Then
                _DefaultDirectory = "C:\"
            End If

            Return _DefaultDirectory

        End Get

        Set(ByVal Value As String)
            _DefaultDirectory = Value
            ' The assigned text is written unchanged, and assigning Nothing makes the next get
            ' return C:\ again.
            UpdateSetting(ConfigurationKey.DefaultDirectory, Value)

        End Set
    End Property

    Public Property DefaultSearchAndOneToMany() As Boolean
        Get
            Return _DefaultSearchAndOneToMany
        End Get

        Set(ByVal value As Boolean)
            _DefaultSearchAndOneToMany = value
            UpdateSetting(ConfigurationKey.DefaultSearchAndOneToMany, value.ToString())
        End Set
    End Property

    Public Property DocumentationLevel() As String
        Get
            If IsNothing(_DocumentationLevel) Then
                _DocumentationLevel = ""
            End If

            Return _DocumentationLevel
        End Get

        Set(ByVal Value As String)
            _DocumentationLevel = Value
            UpdateSetting(ConfigurationKey.DocumentationLevel, Value.ToString())
        End Set
    End Property

    Public Property ShowSignInStatus() As Boolean
        Get
            Return _ShowSignInStatus
        End Get
        Set(ByVal value As Boolean)
            _ShowSignInStatus = value
            UpdateSetting(ConfigurationKey.ShowSignInStatus, value.ToString())
        End Set
    End Property

    Public Property GenerateDateSelector() As Boolean
        Get
            Return _GenerateDateSelector
        End Get

        Set(ByVal value As Boolean)
            _GenerateDateSelector = value
            UpdateSetting(ConfigurationKey.GenerateDateSelector, value.ToString())
        End Set
    End Property

    Public Property GenerateLargeListSelector() As Boolean
        Get
            Return _GenerateLargeListSelector
        End Get

        Set(ByVal value As Boolean)
            _GenerateLargeListSelector = value
            UpdateSetting(ConfigurationKey.GenerateLargeListSelector, value.ToString())
        End Set
    End Property

    Public Property GenerateOnCreate() As Boolean
        Get
            Return _GenerateOnCreate
        End Get

        Set(ByVal value As Boolean)
            _GenerateOnCreate = value
            ' Written as True or False. Once False is stored, later loads return False, because
            ' the True initializer applies only when the key is absent.
            UpdateSetting(ConfigurationKey.GenerateOnCreate, value.ToString())
        End Set
    End Property

    Public Property GenerateOnRun() As Boolean
        Get
            Return _GenerateOnRun
        End Get

        Set(ByVal value As Boolean)
            _GenerateOnRun = value
            UpdateSetting(ConfigurationKey.GenerateOnRun, value.ToString())
        End Set
    End Property

    'added for Deek
    Public Property RunAfterBuild() As Boolean
        Get
            Return _RunAfterBuild
        End Get
        Set(ByVal value As Boolean)
            _RunAfterBuild = value
            ' A failing write leaves the field changed for this session, while the file keeps its
            ' previous text.
            UpdateSetting(ConfigurationKey.RunAfterBuild, value.ToString())
        End Set
    End Property

    Public Property OverrideReadOnly() As Boolean
        Get
            Return _OverrideReadOnly
        End Get
        Set(ByVal value As Boolean)
            _OverrideReadOnly = value
            UpdateSetting(ConfigurationKey.OverrideReadOnly, value.ToString())
        End Set
    End Property

    Public Property BuildDialogAutoClose() As Boolean
        Get
            Return _BuildDialogAutoClose
        End Get
        Set(ByVal value As Boolean)
            _BuildDialogAutoClose = value
            UpdateSetting(ConfigurationKey.BuildDialogAutoClose, value.ToString())
        End Set
    End Property

    'added for Deek
    Public Property UsePreCompilation() As Boolean
        Get
            Return _UsePreCompilation
        End Get
        Set(ByVal value As Boolean)
            _UsePreCompilation = value
            UpdateSetting(ConfigurationKey.UsePreCompilation, value.ToString())
        End Set
    End Property

    Public Property RunUsingIIS() As Boolean
        Get
            Return _RunUsingIIS
        End Get
        Set(ByVal value As Boolean)
            _RunUsingIIS = value
            ' Stored like the other flags. The class does not connect this flag to
            ' DevelopmentServerPort.
            UpdateSetting(ConfigurationKey.RunUsingIIS, value.ToString())
        End Set
    End Property

    Public Property DevelopmentServerPort() As String
        Get
            Return _DevelopmentServerPort
        End Get
        Set(ByVal value As String)
            _DevelopmentServerPort = value
            ' The text is stored as given, with no check that it is a number or a valid port.
            UpdateSetting(ConfigurationKey.DevelopmentServerPort, value)
        End Set
    End Property

    Public Property FrameworkVersion() As WhichFrameworkVersion
        Get
            ' Returns v3_5 for an instance built without a file, and v1_0 when an existing file
            ' could not be opened or holds a name that matches no member.
            Return _FrameworkVersion
        End Get
        Set(ByVal value As WhichFrameworkVersion)
            ' A different version clears the registration check so it runs again. Setting the
            ' same version keeps the flag but still writes the file.
            If _FrameworkVersion <> value Then
                _AspnetRegistrationChecked = False ' need checking again
            End If
            _FrameworkVersion = value
            UpdateSetting(ConfigurationKey.FrameworkVersion, value.ToString())
        End Set
    End Property

    Public Property CompilerValue() As WhichCompilerValue
        Get
            Return _CompilerValue
        End Get
        Set(ByVal value As WhichCompilerValue)
            ' Changing this value does not require run-after-build.
            _CompilerValue = value
            UpdateSetting(ConfigurationKey.CompilerValue, value.ToString())
        End Set
    End Property

    ' Some charting related settings
    Public Property TopRowsForChart() As Integer
        Get
            Return _TopRowsForChart
        End Get

        Set(ByVal value As Integer)
            ' Any integer is accepted, including 0 or negative values. The class sets no range,
            ' and the value is written as decimal text.
            _TopRowsForChart = value
            UpdateSetting(ConfigurationKey.TopRowsForChart, value.ToString())
        End Set
    End Property


    Public Property ShowAsPercentage() As Boolean
        Get
            Return _ShowAsPercentage
        End Get
        Set(ByVal value As Boolean)
            _ShowAsPercentage = value
            UpdateSetting(ConfigurationKey.ShowAsPercentage, value.ToString())
        End Set
    End Property

    ' Whether you wnat to show the title on the x-axis of the graph

    Public Property ChartShowXAxisTitle() As Boolean
        Get
            Return _ChartShowXAxisTitle
        End Get
        Set(ByVal value As Boolean)
            _ChartShowXAxisTitle = value
            UpdateSetting(ConfigurationKey.ChartShowXAxisTitle, value.ToString())
        End Set
    End Property

    ' Whether you want to show the title on the y-axis 

    Public Property ChartShowYAxisTitle() As Boolean
        Get
            Return _ChartShowYAxisTitle
        End Get
        Set(ByVal value As Boolean)
            _ChartShowYAxisTitle = value
            UpdateSetting(ConfigurationKey.ChartShowYAxisTitle, value.ToString())
        End Set
    End Property


    Public Property ChartShowTitle() As Boolean
        Get
            Return _ChartsShowTitle
        End Get
        Set(ByVal value As Boolean)
            _ChartsShowTitle = value
            UpdateSetting(ConfigurationKey.ChartShowTitle, value.ToString())
        End Set
    End Property

    Public Property IncludeOthers() As Boolean
        Get
            Return _IncludeOthers
        End Get
        Set(ByVal value As Boolean)
            _IncludeOthers = value
            UpdateSetting(ConfigurationKey.IncludeOthers, value.ToString())
        End Set
    End Property

    Public Property ChartXSizeOnPage() As Integer
        Get
            Return _ChartXSizeOnPage
        End Get

        Set(ByVal value As Integer)
            ' No range check here either. The size is written as decimal text and parsed back with
            ' Integer.TryParse on load.
            _ChartXSizeOnPage = value
            UpdateSetting(ConfigurationKey.ChartXSizeOnPage, value.ToString())
        End Set
    End Property

    Public Property ChartXSizeInRepeater() As Integer
        Get
            Return _ChartXSizeInRepeater
        End Get

        Set(ByVal value As Integer)
            _ChartXSizeInRepeater = value
            UpdateSetting(ConfigurationKey.ChartXSizeInRepeater, value.ToString())
        End Set
    End Property


    Public Property ChartYSizeOnPage() As Integer
        Get
            Return _ChartYSizeOnPage
        End Get

        Set(ByVal value As Integer)
            _ChartYSizeOnPage = value
            UpdateSetting(ConfigurationKey.ChartYSizeOnPage, value.ToString())
        End Set
    End Property

    Public Property ChartBarThickness() As Integer
        Get
            Return _ChartBarThickness
        End Get

        Set(ByVal value As Integer)
            _ChartBarThickness = value
            UpdateSetting(ConfigurationKey.ChartBarThickness, value.ToString())
        End Set
    End Property

    Public Property ChartYSizeInRepeater() As Integer
        Get
            Return _ChartYSizeInRepeater
        End Get

        Set(ByVal value As Integer)
            _ChartYSizeInRepeater = value
            UpdateSetting(ConfigurationKey.ChartYSizeInRepeater, value.ToString())
        End Set
    End Property


    ' This says what type of chart has to be shown. right now it is hard coded, default set Column, in future we
    ' will base it on drop down box in the setting configuration

    Public Property ChartType() As String
        Get
            Return _ChartType
        End Get

        Set(ByVal value As String)
            ' The text is stored as given. The getter returns "Column" only until a value is
            ' loaded or assigned.
            _ChartType = value
            UpdateSetting(ConfigurationKey.ChartType, value)
        End Set
    End Property

    ' End of new changes for  chart related settings

    'added for Deek
    'Application Wizard - changing splitter distance
    Public Property SplitterDistance1() As Integer
        Get
            Return _SplitterDistance1
        End Get

        Set(ByVal value As Integer)
            ' Storing a value here is what keeps the next load from falling back to 0 for this
            ' splitter.
            _SplitterDistance1 = value
            UpdateSetting(ConfigurationKey.SplitterDistance1, value.ToString())
        End Set
    End Property

    Public Property SplitterDistance2() As Integer
        Get
            Return _SplitterDistance2
        End Get

        Set(ByVal value As Integer)
            _SplitterDistance2 = value
            ' Same as the first splitter: a stored integer is what keeps the next load from giving
            ' 0 instead of 756.
            UpdateSetting(ConfigurationKey.SplitterDistance2, value.ToString())
        End Set
    End Property

    Public Property DirectivesEditorSplitterDistance() As Integer
        Get
            Return _DirectivesEditorSplitterDistance
        End Get

        Set(ByVal value As Integer)
            _DirectivesEditorSplitterDistance = value
            UpdateSetting(ConfigurationKey.DirectivesEditorSplitterDistance, value.ToString)

        End Set
    End Property

    Public Property DirectivesEditorPanelHeight() As Integer
        Get
            Return _DirectivesEditorPanelHeight
        End Get

        Set(ByVal value As Integer)
            _DirectivesEditorPanelHeight = value
            ' Directives-editor sizes are stored as decimal text and restored only when they
            ' parse, so a value that cannot be read later falls back to 632 here.
            UpdateSetting(ConfigurationKey.DirectivesEditorPanelHeight, value.ToString)
        End Set
    End Property

    Public Property DirectivesEditorPanelWidth() As Integer
        Get
            Return _DirectivesEditorPanelWidth
        End Get

        Set(ByVal value As Integer)
            _DirectivesEditorPanelWidth = value
            UpdateSetting(ConfigurationKey.DirectivesEditorPanelWidth, value.ToString)
        End Set
    End Property

    Public Property SplitterDistance3() As Integer
        Get
            Return _SplitterDistance3
        End Get

        Set(ByVal value As Integer)
            _SplitterDistance3 = value
            ' If this value is missing or unreadable later, the next load falls back to 500, the
            ' same as the initializer.
            UpdateSetting(ConfigurationKey.SplitterDistance3, value.ToString())
        End Set
    End Property

    'added for Deek
    Public Property GenerateStoredProcedures() As Boolean
        Get
            Return _GenerateStoredProcedures
        End Get
        Set(ByVal value As Boolean)
            _GenerateStoredProcedures = value
            UpdateSetting(ConfigurationKey.GenerateStoredProcedures, value.ToString())
        End Set
    End Property

    'added for Deek
    Public Property GenerateSearchForCode() As Boolean
        Get
            Return _GenerateSearchForCode
        End Get
        Set(ByVal value As Boolean)
            _GenerateSearchForCode = value
            UpdateSetting(ConfigurationKey.GenerateSearchForCode, value.ToString())

        End Set
    End Property

    Public Property GenerateEntityFramework() As Boolean
        Get
            Return _GenerateEntityFramework
        End Get
        Set(ByVal value As Boolean)
            _GenerateEntityFramework = value
            UpdateSetting(ConfigurationKey.GenerateEntityFramework, value.ToString())

        End Set
    End Property


    Public Property SharePointServerAndDatabases() As String
        Get
            If IsNothing(_SharePointServerAndDatabases) Then
                _SharePointServerAndDatabases = ""
            End If

            Return _SharePointServerAndDatabases
        End Get
        Set(ByVal Value As String)
            _SharePointServerAndDatabases = Value
            UpdateSetting(ConfigurationKey.SharePointServerAndDatabases, Value)
        End Set
    End Property


    Public Property LastOpenApplication() As String
        Get
            If IsNothing(_LastOpenApplication) Then
                _LastOpenApplication = ""
            End If

            Return _LastOpenApplication
        End Get

        Set(ByVal Value As String)
            _LastOpenApplication = Value
            ' The key is written first, so a failed write throws before the recent list is
            ' rebuilt. The field already holds the new path in that case.
            UpdateSetting(ConfigurationKey.LastOpenApplication, Value)
            ' The field must be set before UpdateRecentApplications runs, because that method
            ' reads _LastOpenApplication to rebuild the list.
            UpdateRecentApplications()
        End Set
    End Property

    Public Property LayoutFileLocation() As String
        Get
            If IsNothing(_LayoutFileLocation) Then
                _LayoutFileLocation = ""
            End If

            Return _LayoutFileLocation
        End Get

        Set(ByVal Value As String)
            ' Only this exact placeholder is stored as empty text. Any other value is written as
            ' given.
            If Value = "<Table Name>" Then
                'LayoutFileLocation was originally written to config on initialization; remove the bad data
                Value = ""
            End If
            _LayoutFileLocation = Value
            UpdateSetting(ConfigurationKey.LayoutFileLocation, Value)
        End Set
    End Property

    Public Property ShowLineNumbers() As Boolean
        Get
            Return _ShowLineNumbers
        End Get
        Set(ByVal value As Boolean)
            _ShowLineNumbers = value
            UpdateSetting(ConfigurationKey.ShowLineNumbers, value.ToString())
        End Set
    End Property

    Public Property MachineKey() As String
        Get
            If IsNothing(_MachineKey) Then
                _MachineKey = ""
            End If

            Return _MachineKey
        End Get

        Set(ByVal Value As String)
            _MachineKey = Value
            UpdateSetting(ConfigurationKey.MachineKey, Value)
        End Set
    End Property

    Public Property FirstApplication() As Boolean
        Get
            Return _firstApplication
        End Get
        Set(ByVal value As Boolean)
            _firstApplication = value
            UpdateSetting(ConfigurationKey.FirstApplication, value.ToString())

        End Set
    End Property

    ''' <summary>
    ''' Changes the field only; nothing is written to the file. The slots reach the file when
    ''' UpdateRecentApplications runs.
    ''' </summary>
    Public Property RecentApplication1() As String
        Get
            ' Can return Nothing when the file lacked the key. After UpdateRecentApplications has
            ' run, unused slots hold empty text instead.
            Return _RecentApplication1
        End Get
        Set(ByVal value As String)
            _RecentApplication1 = value
        End Set
    End Property

    ''' <summary>
    ''' Like slot 1, this setter changes memory only. If UpdateRecentApplications runs later, it
    ''' drops this value when the folder does not exist.
    ''' </summary>
    Public Property RecentApplication2() As String
        Get
            Return _RecentApplication2
        End Get
        Set(ByVal value As String)
            _RecentApplication2 = value
        End Set
    End Property

    ''' <summary>
    ''' Values placed here by hand reach the file only if a later LastOpenApplication assignment
    ''' triggers a rebuild that keeps them.
    ''' </summary>
    Public Property RecentApplication3() As String
        Get
            Return _RecentApplication3
        End Get
        Set(ByVal value As String)
            _RecentApplication3 = value
        End Set
    End Property

    Public Property RecentApplication4() As String
        Get
            Return _RecentApplication4
        End Get
        Set(ByVal value As String)
            _RecentApplication4 = value
        End Set
    End Property

    Public Property RecentApplication5() As String
        Get
            Return _RecentApplication5
        End Get
        Set(ByVal value As String)
            _RecentApplication5 = value
        End Set
    End Property

    Public Property ShowTableSearchable() As Boolean
        Get
            Return _ShowTableSearchable
        End Get
        Set(ByVal value As Boolean)
            _ShowTableSearchable = value
            UpdateSetting(ConfigurationKey.ShowTableSearchable, value.ToString())
        End Set
    End Property

    Public Property EditTableSearchable() As Boolean
        Get
            Return _EditTableSearchable
        End Get
        Set(ByVal value As Boolean)
            _EditTableSearchable = value
            UpdateSetting(ConfigurationKey.EditTableSearchable, value.ToString())

        End Set
    End Property

    Public Property EnableColumnSortEdit() As Boolean
        Get
            Return _EnableColumnSortEdit

        End Get
        Set(ByVal value As Boolean)
            _EnableColumnSortEdit = value
            ' Stored as True or False. The edit and show sort flags are separate keys and can
            ' differ.
            UpdateSetting(ConfigurationKey.EnableColumnSortEdit, value.ToString)

        End Set
    End Property

    Public Property EnableColumnSortShow() As Boolean
        Get
            Return _EnableColumnSortShow

        End Get
        Set(ByVal value As Boolean)
            _EnableColumnSortShow = value
            UpdateSetting(ConfigurationKey.EnableColumnSortShow, value.ToString)

        End Set
    End Property


    ''' <summary>
    ''' The default is a comma-separated list of page codes. It is returned and kept in memory,
    ''' but it is not written until the setter runs.
    ''' </summary>
    Public Property StdPages() As String
        Get
            If IsNothing(_StdPages) Then
                _StdPages = "AR,ET,ER,VR,VT"
            End If

            Return _StdPages
        End Get

        Set(ByVal Value As String)
            _StdPages = Value
            ' Assigning Nothing makes the next get return the page-list default again, though only
            ' in memory.
            UpdateSetting(ConfigurationKey.StdPages, Value)
        End Set
    End Property

    Public Property StoredProcedurePrefix() As String
        Get
            If IsNothing(_StoredProcedurePrefix) Then
                _StoredProcedurePrefix = "p"
            End If

            Return _StoredProcedurePrefix
        End Get

        Set(ByVal Value As String)
            _StoredProcedurePrefix = Value
            ' Any text is accepted, including empty text. Empty text is returned as is, since the
            ' getter replaces only Nothing.
            UpdateSetting(ConfigurationKey.StoredProcedurePrefix, Value)
        End Set
    End Property


    Public Property Theme() As String
        Get
            If IsNothing(_Theme) Then
                _Theme = ""
            End If

            Return _Theme
        End Get

        Set(ByVal Value As String)
            _Theme = Value
            UpdateSetting(ConfigurationKey.Theme, Value)
        End Set
    End Property

    Public Property TraceEnabled() As Boolean
        Get
            Return _TraceEnabled
        End Get
        Set(ByVal value As Boolean)
            _TraceEnabled = value
            UpdateSetting(ConfigurationKey.TraceEnabled, value.ToString())
        End Set
    End Property

    Public Property TraceGenerations() As String
        Get
            If IsNothing(_TraceGenerations) Then
                ' The fallback "0" is text, like the stored value, and the class does not parse
                ' it.
                _TraceGenerations = "0"
            End If

            Return _TraceGenerations
        End Get

        Set(ByVal Value As String)
            _TraceGenerations = Value
            UpdateSetting(ConfigurationKey.TraceGenerations, Value)
        End Set
    End Property

    Public Property ViewAppExplorer() As Boolean
        Get
            Return _ViewAppExplorer
        End Get
        Set(ByVal value As Boolean)
            _ViewAppExplorer = value
            UpdateSetting(ConfigurationKey.ViewAppExplorer, value.ToString())
        End Set
    End Property


    Public Property ViewBuildDialog() As Boolean
        Get
            Return _ViewBuildDialog
        End Get
        Set(ByVal value As Boolean)
            _ViewBuildDialog = value
            UpdateSetting(ConfigurationKey.ViewBuildDialog, value.ToString())
        End Set
    End Property


    Public Property ViewLivePreview() As Boolean
        Get
            Return _ViewLivePreview
        End Get
        Set(ByVal value As Boolean)
            _ViewLivePreview = value
            UpdateSetting(ConfigurationKey.ViewLivePreview, value.ToString())
        End Set
    End Property

    Public Property SortFieldsAlphabetically() As Boolean
        Get
            Return _SortFieldsAlphabetically
        End Get
        Set(ByVal value As Boolean)
            _SortFieldsAlphabetically = value
            UpdateSetting(ConfigurationKey.SortFieldsAlphabetically, value.ToString())
        End Set
    End Property

    Public Property WebServicesForSPSelected() As Boolean
        Get
            Return _WebServicesForSPSelected
        End Get
        Set(ByVal value As Boolean)
            _WebServicesForSPSelected = value
            UpdateSetting(ConfigurationKey.WebServicesForSPSelected, value.ToString())
        End Set
    End Property

    ' New Security Repeater properties for Security Table Specification Pane
    Public Property SecurityRolesSearchPattern() As String
        Get
            Return _SecurityRolesSearchPattern
        End Get
        Set(ByVal value As String)
            ' Unlike SecurityRolesQty, any text is accepted and written here, including empty
            ' text.
            _SecurityRolesSearchPattern = value
            UpdateSetting(ConfigurationKey.SecurityRolesSearchPattern, value)
        End Set
    End Property

    Public Property SecuritySelectedRolesOnly() As Boolean
        Get
            Return _SecuritySelectedRolesOnly
        End Get

        Set(ByVal value As Boolean)
            _SecuritySelectedRolesOnly = value
            UpdateSetting(ConfigurationKey.SecuritySelectedRolesOnly, value.ToString())
        End Set
    End Property

    Public Property SecurityRolesQty() As String
        Get
            ' Can return "" when no file existed, Nothing when the file lacked the key, or the
            ' stored integer text.
            Return _SecurityRolesQty
        End Get
        Set(ByVal value As String)
            ' Only text that parses as an Integer is kept and written. Anything else, empty
            ' text included, is ignored and the old value stays. For example, "12" is saved
            ' and "abc" changes nothing. Integer.TryParse allows white space around the
            ' number, so " 12 " is stored as given, spaces included.
            Dim i As Integer
            If Integer.TryParse(value, i) = True Then
                _SecurityRolesQty = value
                UpdateSetting(ConfigurationKey.SecurityRolesQty, value)
            End If
        End Set
    End Property

    Public Property ViewLayoutSource() As Boolean
        Get
            Return _ViewLayoutSource
        End Get
        Set(ByVal value As Boolean)
            _ViewLayoutSource = value
            UpdateSetting(ConfigurationKey.ViewLayoutSource, value.ToString())

        End Set
    End Property

    Public Property ViewSeeAlso() As Boolean
        Get
            Return _ViewSeeAlso
        End Get
        Set(ByVal value As Boolean)
            _ViewSeeAlso = value
            UpdateSetting(ConfigurationKey.ViewSeeAlso, value.ToString())

        End Set
    End Property

    Public Property ViewToolbox() As Boolean
        Get
            Return _ViewToolbox
        End Get
        Set(ByVal value As Boolean)
            _ViewToolbox = value
            UpdateSetting(ConfigurationKey.ViewToolbox, value.ToString())
        End Set
    End Property

    Public Property ViewProperty() As Boolean
        Get
            Return _ViewProperty
        End Get

        Set(ByVal value As Boolean)
            _ViewProperty = value
            UpdateSetting(ConfigurationKey.ViewProperty, value.ToString())
        End Set
    End Property

    Public Property AlwaysUseDotNETCompiler() As Boolean
        Get
            Return _AlwaysUseDotNETCompiler
        End Get

        Set(ByVal value As Boolean)
            _AlwaysUseDotNETCompiler = value
            UpdateSetting(ConfigurationKey.AlwaysUseDotNETCompiler, value.ToString())
        End Set
    End Property

    Public Property ViewConfigurator() As Boolean
        Get
            Return _ViewConfigurator
        End Get

        Set(ByVal value As Boolean)
            _ViewConfigurator = value
            UpdateSetting(ConfigurationKey.ViewConfigurator, value.ToString())
        End Set
    End Property

    Public Property WindowState() As String
        Get
            If IsNothing(_WindowState) Then
                ' The fallback text is lowercase "maximized". A stored value is returned exactly
                ' as written.
                _WindowState = "maximized"
            End If

            Return _WindowState
        End Get

        Set(ByVal Value As String)
            _WindowState = Value
            UpdateSetting(ConfigurationKey.WindowState, Value)
        End Set
    End Property


    Public Property WindowWidth() As String
        Get
            If IsNothing(_WindowWidth) Then
                ' An empty string from this getter can mean either that nothing was stored or that
                ' empty text was stored.
                _WindowWidth = ""
            End If

            Return _WindowWidth
        End Get

        Set(ByVal Value As String)
            _WindowWidth = Value
            UpdateSetting(ConfigurationKey.WindowWidth, Value)
        End Set
    End Property

    Public Property WindowHeight() As String
        Get
            If IsNothing(_WindowHeight) Then
                _WindowHeight = ""
            End If

            Return _WindowHeight
        End Get

        Set(ByVal Value As String)
            _WindowHeight = Value
            UpdateSetting(ConfigurationKey.WindowHeight, Value)
        End Set
    End Property

    Public Property WindowLocationX() As String
        Get
            If IsNothing(_WindowLocationX) Then
                _WindowLocationX = ""
            End If

            Return _WindowLocationX
        End Get

        Set(ByVal Value As String)
            _WindowLocationX = Value
            UpdateSetting(ConfigurationKey.WindowLocationX, Value)
        End Set
    End Property

    Public Property WindowLocationY() As String
        Get
            If IsNothing(_WindowLocationY) Then
                _WindowLocationY = ""
            End If

            Return _WindowLocationY
        End Get

        Set(ByVal Value As String)
            _WindowLocationY = Value
            UpdateSetting(ConfigurationKey.WindowLocationY, Value)
        End Set
    End Property

    Public Property TraceURL() As String
        Get
            If IsNothing(_TraceURL) Then
                _TraceURL = "http://www.vendor.example/mktg/Reg/AddLogEntry.aspx"
            End If

            Return _TraceURL
        End Get

        Set(ByVal Value As String)
            _TraceURL = Value
            UpdateSetting(ConfigurationKey.TraceURL, Value)
        End Set
    End Property

    Public Property TrialVersion() As String
        Get
            If IsNothing(_TrialVersion) Then
                _TrialVersion = "Enterprise"
            End If

            Return _TrialVersion
        End Get

        Set(ByVal Value As String)
            _TrialVersion = Value
            UpdateSetting(ConfigurationKey.TrialVersion, Value)
        End Set
    End Property

    Public Property DefaultDeploymentFolder() As String
        Get
            ' Returns empty text when nothing is stored, and Nothing only if a caller assigned
            ' Nothing.
            Return _DefaultDeploymentFolder
        End Get
        Set(ByVal value As String)
            _DefaultDeploymentFolder = value
            UpdateSetting(ConfigurationKey.DefaultDeploymentFolder, value)
        End Set
    End Property

    Public Property GenerateMSIInstaller() As Boolean
        Get
            Return _GenerateMSIInstaller
        End Get
        Set(ByVal value As Boolean)
            _GenerateMSIInstaller = value
            UpdateSetting(ConfigurationKey.GenerateMSIInstaller, value.ToString())
        End Set
    End Property


    ''' <summary>
    ''' Kept in memory only and never written to the file. Each new instance starts at False,
    ''' including one made by ReInitialize, and a change of FrameworkVersion clears it.
    ''' </summary>
    Public Property AspnetRegistrationChecked() As Boolean
        Get
            Return _AspnetRegistrationChecked
        End Get
        Set(ByVal value As Boolean)
            _AspnetRegistrationChecked = value
        End Set
    End Property

    'Added for Deek
    Public Property EnablePopupForStringFields() As Boolean
        Get
            Return _EnablePopupForStringFields
        End Get
        Set(ByVal value As Boolean)
            _EnablePopupForStringFields = value
            UpdateSetting(ConfigurationKey.EnablePopupForStringFields, value.ToString())
        End Set
    End Property

    'added for Deek
    Public Property GenerateIncrementDecrementButtons() As Boolean
        Get
            Return _GenerateIncrementDecrementButtons
        End Get
        Set(ByVal value As Boolean)
            _GenerateIncrementDecrementButtons = value
            UpdateSetting(ConfigurationKey.GenerateIncrementDecrementButtons, value.ToString())
        End Set
    End Property

    'Added for Deek
    Public Property EnablePopupForImageFields() As Boolean
        Get
            Return _EnablePopupForImageFields
        End Get
        Set(ByVal value As Boolean)
            _EnablePopupForImageFields = value
            UpdateSetting(ConfigurationKey.EnablePopupForImageFields, value.ToString())
        End Set
    End Property

    Public Property PopupThreshold() As String
        Get
            If IsNothing(_PopupThreshold) Then
                ' If the file stores empty text for this key, the getter returns "" rather than
                ' "100", because only Nothing triggers the fallback.
                _PopupThreshold = "100"
            End If

            Return _PopupThreshold
        End Get

        Set(ByVal value As String)
            _PopupThreshold = value
            UpdateSetting(ConfigurationKey.PopupThreshold, value)
        End Set
    End Property

    Public Property FieldMaxLength() As String
        Get
            If IsNothing(_FieldMaxLength) Then
                ' Same fallback rule as PopupThreshold: "100" only for Nothing, while stored empty
                ' text is returned as is.
                _FieldMaxLength = "100"
            End If

            Return _FieldMaxLength
        End Get

        Set(ByVal value As String)
            _FieldMaxLength = value
            UpdateSetting(ConfigurationKey.FieldMaxLength, value)
        End Set
    End Property

    Public Property ImagePercentSize() As String
        Get
            If IsNothing(_ImagePercentSize) Then
                ' The fallback "20" is applied once and kept in the field. HasSetting still
                ' reports the key as absent until the setter writes it.
                _ImagePercentSize = "20"
            End If

            Return _ImagePercentSize
        End Get

        Set(ByVal value As String)
            _ImagePercentSize = value
            UpdateSetting(ConfigurationKey.ImagePercentSize, value)
        End Set
    End Property

    Public Property MaxGenItem() As String
        Get
            If IsNothing(_MaxGenItem) Then
                ' The class never parses this. A stored "abc" is returned unchanged to callers.
                _MaxGenItem = "100"
            End If

            Return _MaxGenItem
        End Get

        Set(ByVal value As String)
            _MaxGenItem = value
            UpdateSetting(ConfigurationKey.MaxGenItem, value)
        End Set
    End Property

    Public Property ShowTableSize() As String
        Get
            If IsNothing(_ShowTableSize) Then
                ' Both table-size getters default to "10". Stored text replaces it exactly,
                ' without trimming.
                _ShowTableSize = "10"
            End If

            Return _ShowTableSize
        End Get

        Set(ByVal value As String)
            _ShowTableSize = value
            UpdateSetting(ConfigurationKey.ShowTableSize, value)
        End Set
    End Property

    Public Property EditTableSize() As String
        Get
            If IsNothing(_EditTableSize) Then
                _EditTableSize = "10"
            End If

            Return _EditTableSize
        End Get

        Set(ByVal value As String)
            _EditTableSize = value
            UpdateSetting(ConfigurationKey.EditTableSize, value)
        End Set
    End Property

    Public Property ShowDropDownFilter() As String
        Get
            If IsNothing(_ShowDropDownFilter) Then
                _ShowDropDownFilter = "AboveTable"
            End If


            Return _ShowDropDownFilter
        End Get
        Set(ByVal value As String)
            _ShowDropDownFilter = value
            UpdateSetting(ConfigurationKey.ShowDropDownFilter, value.ToString())
        End Set
    End Property

    Public Property EditDropDownFilter() As String
        Get
            If IsNothing(_EditDropDownFilter) Then
                _EditDropDownFilter = "AboveTable"
            End If

            Return _EditDropDownFilter
        End Get
        Set(ByVal value As String)
            _EditDropDownFilter = value
            UpdateSetting(ConfigurationKey.EditDropDownFilter, value.ToString())
        End Set
    End Property


    Public Property ShowTablePanelStyle() As String
        Get
            If IsNothing(_ShowTablePanelStyle) Then
                ' The fallback is kept in memory only, so the file keeps lacking this key until
                ' the setter runs.
                _ShowTablePanelStyle = "DefaultToTheme"
            End If


            Return _ShowTablePanelStyle
        End Get
        Set(ByVal value As String)
            _ShowTablePanelStyle = value
            UpdateSetting(ConfigurationKey.ShowTablePanelStyle, value)
        End Set
    End Property

    Public Property EditTablePanelStyle() As String
        Get
            If IsNothing(_EditTablePanelStyle) Then
                _EditTablePanelStyle = "DefaultToTheme"
            End If

            Return _EditTablePanelStyle
        End Get
        Set(ByVal value As String)
            _EditTablePanelStyle = value
            UpdateSetting(ConfigurationKey.EditTablePanelStyle, value)
        End Set
    End Property

    Public Property AddRecordDetailTablesNum() As String
        Get
            If IsNothing(_AddRecordDetailTablesNum) Then
                ' The default count is the word "Two". Callers that compare or convert it must
                ' expect words rather than digits, unless digits have been stored.
                _AddRecordDetailTablesNum = "Two"
            End If

            Return _AddRecordDetailTablesNum
        End Get
        Set(ByVal value As String)
            _AddRecordDetailTablesNum = value
            UpdateSetting(ConfigurationKey.AddRecordDetailTablesNum, value)
        End Set
    End Property

    Public Property EditRecordDetailTablesNum() As String
        Get
            If IsNothing(_EditRecordDetailTablesNum) Then
                _EditRecordDetailTablesNum = "Two"
            End If

            Return _EditRecordDetailTablesNum
        End Get
        Set(ByVal value As String)
            _EditRecordDetailTablesNum = value
            UpdateSetting(ConfigurationKey.EditRecordDetailTablesNum, value)
        End Set
    End Property

    Public Property ShowRecordDetailTablesNum() As String
        Get
            If IsNothing(_ShowRecordDetailTablesNum) Then
                _ShowRecordDetailTablesNum = "Two"
            End If

            Return _ShowRecordDetailTablesNum
        End Get
        Set(ByVal value As String)
            _ShowRecordDetailTablesNum = value
            UpdateSetting(ConfigurationKey.ShowRecordDetailTablesNum, value)
        End Set
    End Property

    Public Property AddRecordPanelStyle() As String
        Get
            If IsNothing(_AddRecordPanelStyle) Then
                _AddRecordPanelStyle = "DefaultToTheme"
            End If

            Return _AddRecordPanelStyle
        End Get
        Set(ByVal value As String)
            _AddRecordPanelStyle = value
            UpdateSetting(ConfigurationKey.AddRecordPanelStyle, value)
        End Set
    End Property

    Public Property EditRecordPanelStyle() As String
        Get
            If IsNothing(_EditRecordPanelStyle) Then
                _EditRecordPanelStyle = "DefaultToTheme"
            End If

            Return _EditRecordPanelStyle
        End Get
        Set(ByVal value As String)
            _EditRecordPanelStyle = value
            UpdateSetting(ConfigurationKey.EditRecordPanelStyle, value)
        End Set
    End Property

    Public Property ShowRecordPanelStyle() As String
        Get
            If IsNothing(_ShowRecordPanelStyle) Then
                _ShowRecordPanelStyle = "DefaultToTheme"
            End If

            Return _ShowRecordPanelStyle
        End Get

        Set(ByVal value As String)
            _ShowRecordPanelStyle = value
            UpdateSetting(ConfigurationKey.ShowRecordPanelStyle, value)
        End Set
    End Property



    Public Property MenuType() As String
        Get
            If IsNothing(_MenuType) Then
                _MenuType = "Multi-level"
            End If

            Return _MenuType
        End Get

        Set(ByVal Value As String)
            _MenuType = Value
            UpdateSetting(ConfigurationKey.MenuType, Value.ToString())
        End Set
    End Property


    Public Property MenuStyle() As String
        Get
            If IsNothing(_MenuStyle) Then
                _MenuStyle = "DefaultToTheme"
            End If

            Return _MenuStyle
        End Get

        Set(ByVal Value As String)
            _MenuStyle = Value
            UpdateSetting(ConfigurationKey.MenuStyle, Value)
        End Set
    End Property

    Public Property MenuItems() As String
        Get
            If IsNothing(_MenuItems) Then
                ' The default "50" is text, like every stored menu value.
                _MenuItems = "50"
            End If

            Return _MenuItems
        End Get

        Set(ByVal value As String)
            _MenuItems = value
            UpdateSetting(ConfigurationKey.MenuItems, value)
        End Set
    End Property

    Public Property AddRecordDropDown() As Boolean
        Get
            Return _AddRecordDropDown
        End Get
        Set(ByVal value As Boolean)
            _AddRecordDropDown = value
            UpdateSetting(ConfigurationKey.AddRecordDropDown, value.ToString())
        End Set
    End Property

    Public Property ForeignKeyLinks() As String
        Get
            If IsNothing(_ForeignKeyLinks) Then
                ' Both foreign-key link getters fall back to "ShowRecordPage" independently.
                ' Setting one does not change the other.
                _ForeignKeyLinks = "ShowRecordPage"
            End If

            Return _ForeignKeyLinks

        End Get

        Set(ByVal Value As String)
            _ForeignKeyLinks = Value

            UpdateSetting(ConfigurationKey.ForeignKeyLinks, Value)

        End Set
    End Property

    Public Property ShowRecordForeignKeyLinks() As String
        Get
            If IsNothing(_ShowRecordForeignKeyLinks) Then
                _ShowRecordForeignKeyLinks = "ShowRecordPage"
            End If

            Return _ShowRecordForeignKeyLinks

        End Get

        Set(ByVal Value As String)
            _ShowRecordForeignKeyLinks = Value

            UpdateSetting(ConfigurationKey.ShowRecordForeignKeyLinks, Value)

        End Set
    End Property

    Public Property SkipNavigationLink() As Boolean
        Get
            Return _SkipNavigationLink
        End Get
        Set(ByVal value As Boolean)
            _SkipNavigationLink = value
            UpdateSetting(ConfigurationKey.SkipNavigationLink, value.ToString())
        End Set
    End Property

    Public Property PrintButton() As Boolean
        Get
            Return _PrintButton
        End Get
        Set(ByVal value As Boolean)
            _PrintButton = value
            UpdateSetting(ConfigurationKey.PrintButton, value.ToString())
        End Set
    End Property

    Public Property SelectTheme() As Boolean
        Get
            Return _SelectTheme
        End Get
        Set(ByVal value As Boolean)
            _SelectTheme = value
            UpdateSetting(ConfigurationKey.SelectTheme, value.ToString())
        End Set
    End Property

    Public Property SetLanguageButton() As Boolean
        Get
            Return _SetLanguageButton
        End Get
        Set(ByVal value As Boolean)
            _SetLanguageButton = value
            UpdateSetting(ConfigurationKey.SetLanguageButton, value.ToString())
        End Set
    End Property

    Public Property ShowRecordEditButton() As Boolean
        Get
            Return _ShowRecordEditButton
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordEditButton = value
            UpdateSetting(ConfigurationKey.ShowRecordEditButton, value.ToString())
        End Set
    End Property
    Public Property AddRecordSaveNNewButton() As Boolean
        Get
            Return _AddRecordSaveNNewButton
        End Get
        Set(ByVal value As Boolean)
            _AddRecordSaveNNewButton = value
            UpdateSetting(ConfigurationKey.AddRecordSaveNNewButton, value.ToString())
        End Set
    End Property

    'Added for Deek
    Public Property MinListItems() As String
        Get
            If IsNothing(_MinListItems) Then
                ' The "100" fallback lives only in the field. A new instance from ReInitialize
                ' returns to Nothing and then to "100" again.
                _MinListItems = "100"
            End If

            Return _MinListItems
        End Get
        Set(ByVal value As String)
            _MinListItems = value
            UpdateSetting(ConfigurationKey.MinListItems, value)
        End Set
    End Property

    ' Added for Deek
    Public Property SmoothPanelUpdate() As Boolean
        Get
            Return _SmoothPanelUpdate
        End Get
        Set(ByVal value As Boolean)
            _SmoothPanelUpdate = value
            UpdateSetting(ConfigurationKey.SmoothPanelUpdate, value.ToString())
        End Set
    End Property

    Public Property AddRecord() As Boolean
        Get
            Return _AddRecord
        End Get
        Set(ByVal value As Boolean)
            _AddRecord = value
            ' Every flag in this group writes its own key on assignment, costing one file save
            ' each time.
            UpdateSetting(ConfigurationKey.AddRecord, value.ToString())
        End Set
    End Property

    Public Property NewRecord() As Boolean
        Get
            Return _NewRecord
        End Get
        Set(ByVal value As Boolean)
            _NewRecord = value
            UpdateSetting(ConfigurationKey.NewRecord, value.ToString())
        End Set
    End Property

    Public Property CopyRecord() As Boolean
        Get
            Return _CopyRecord
        End Get
        Set(ByVal value As Boolean)
            _CopyRecord = value
            UpdateSetting(ConfigurationKey.CopyRecord, value.ToString())
        End Set
    End Property

    Public Property ResetFilters() As Boolean
        Get
            Return _ResetFilters
        End Get
        Set(ByVal value As Boolean)
            _ResetFilters = value
            UpdateSetting(ConfigurationKey.ResetFilters, value.ToString())
        End Set
    End Property


    Public Property EditPanelResetFilters() As Boolean
        Get
            Return _EditResetFilters
        End Get
        Set(ByVal value As Boolean)
            _EditResetFilters = value
            UpdateSetting(ConfigurationKey.EditPanelResetFilters, value.ToString())
        End Set
    End Property


    Public Property EditEditRecord() As Boolean
        Get
            Return _EditEditRecord
        End Get
        Set(ByVal value As Boolean)
            _EditEditRecord = value
            UpdateSetting(ConfigurationKey.EditEditRecord, value.ToString())
        End Set
    End Property

    Public Property ShowEditRecord() As Boolean
        Get
            Return _ShowEditRecord
        End Get
        Set(ByVal value As Boolean)
            _ShowEditRecord = value
            UpdateSetting(ConfigurationKey.ShowEditRecord, value.ToString())
        End Set
    End Property

    Public Property EditDeleteRecord() As Boolean
        Get
            Return _EditDeleteRecord
        End Get
        Set(ByVal value As Boolean)
            _EditDeleteRecord = value
            UpdateSetting(ConfigurationKey.EditDeleteRecord, value.ToString())
        End Set
    End Property

    Public Property ShowDeleteRecord() As Boolean
        Get
            Return _ShowDeleteRecord
        End Get
        Set(ByVal value As Boolean)
            _ShowDeleteRecord = value
            UpdateSetting(ConfigurationKey.ShowDeleteRecord, value.ToString())
        End Set
    End Property

    Public Property SaveRecord() As Boolean
        Get
            Return _SaveRecord
        End Get
        Set(ByVal value As Boolean)
            _SaveRecord = value
            ' A failing write leaves the field changed for this session, while the file keeps its
            ' previous text.
            UpdateSetting(ConfigurationKey.SaveButton, value.ToString())
        End Set
    End Property

    Public Property EditRefreshRecord() As Boolean
        Get
            Return _EditRefreshRecord
        End Get
        Set(ByVal value As Boolean)
            _EditRefreshRecord = value
            UpdateSetting(ConfigurationKey.EditRefreshRecord, value.ToString())
        End Set
    End Property

    Public Property ShowRefreshRecord() As Boolean
        Get
            Return _ShowRefreshRecord
        End Get
        Set(ByVal value As Boolean)
            _ShowRefreshRecord = value
            UpdateSetting(ConfigurationKey.ShowRefreshRecord, value.ToString())
        End Set
    End Property

    Public Property ExportToPDF() As Boolean
        Get
            Return _ExportToPDF
        End Get
        Set(ByVal value As Boolean)

            _ExportToPDF = value
            ' Each export flag is independent and written on its own. Turning one off leaves the
            ' others as they are.
            UpdateSetting(ConfigurationKey.ExportToPDF, value.ToString())
        End Set
    End Property

    Public Property ExportToWord() As Boolean
        Get
            Return _ExportToWord
        End Get
        Set(ByVal value As Boolean)

            _ExportToWord = value
            UpdateSetting(ConfigurationKey.ExportToWord, value.ToString())
        End Set
    End Property


    Public Property ExportToExcel() As Boolean
        Get
            Return _ExportToExcel
        End Get
        Set(ByVal value As Boolean)

            _ExportToExcel = value
            UpdateSetting(ConfigurationKey.ExportToExcel, value.ToString())
        End Set
    End Property

    Public Property ExportToCSV() As Boolean
        Get
            Return _ExportToCSV
        End Get
        Set(ByVal value As Boolean)

            _ExportToCSV = value
            UpdateSetting(ConfigurationKey.ExportToCSV, value.ToString())
        End Set
    End Property

    Public Property Import() As Boolean
        Get
            Return _Import
        End Get
        Set(ByVal value As Boolean)

            _Import = value
            ' Import is stored as True or False like the export flags, and defaults to True when
            ' absent.
            UpdateSetting(ConfigurationKey.Import, value.ToString())
        End Set
    End Property

    Public Property AutoTypeAhead() As Boolean
        Get
            Return _AutoTypeAhead
        End Get
        Set(ByVal value As Boolean)
            _AutoTypeAhead = value
            UpdateSetting(ConfigurationKey.AutoTypeAhead, value.ToString())
        End Set
    End Property

    Public Property AutoTypeAheadMinChars() As String
        Get
            If IsNothing(_AutoTypeAheadMinChars) Then
                _AutoTypeAheadMinChars = "2"
            End If

            Return _AutoTypeAheadMinChars
        End Get
        Set(ByVal value As String)
            _AutoTypeAheadMinChars = value
            UpdateSetting(ConfigurationKey.AutoTypeAheadMinChars, value.ToString())
        End Set
    End Property
    Public Property AutoTypeAheadDelay() As String
        Get
            If IsNothing(_AutoTypeAheadDelay) Then
                _AutoTypeAheadDelay = "700"
            End If

            Return _AutoTypeAheadDelay
        End Get
        Set(ByVal value As String)
            _AutoTypeAheadDelay = value
            UpdateSetting(ConfigurationKey.AutoTypeAheadDelay, value.ToString())
        End Set
    End Property

    Public Property AutoTypeAheadListSize() As String
        Get
            If IsNothing(_AutoTypeAheadListSize) Then
                _AutoTypeAheadListSize = "10"
            End If

            Return _AutoTypeAheadListSize
        End Get
        Set(ByVal value As String)
            _AutoTypeAheadListSize = value
            ' Stored as given. The class does not check that the list size is a number.
            UpdateSetting(ConfigurationKey.AutoTypeAheadListSize, value)
        End Set
    End Property

    Public Property RTEHTMLThreshold() As String
        Get
            If IsNothing(_RTEHTMLThreshold) Then
                _RTEHTMLThreshold = "500"
            End If

            Return _RTEHTMLThreshold
        End Get

        Set(ByVal value As String)
            _RTEHTMLThreshold = value
            UpdateSetting(ConfigurationKey.RTEHTMLThreshold, value)
        End Set
    End Property


    Public Property RTEThreshold() As String
        Get
            If IsNothing(_RTEThreshold) Then
                _RTEThreshold = "500"
            End If

            Return _RTEThreshold
        End Get

        Set(ByVal value As String)
            _RTEThreshold = value
            ' Both thresholds fall back to "500" separately. Setting one leaves the other as it
            ' was.
            UpdateSetting(ConfigurationKey.RTEThreshold, value)
        End Set
    End Property

    Public Property RTERecordShowToolbar() As String
        Get
            If IsNothing(_RTERecordShowToolbar) Then
                _RTERecordShowToolbar = "Yes"
            End If

            Return _RTERecordShowToolbar
        End Get

        Set(ByVal value As String)
            _RTERecordShowToolbar = value
            ' The record toolbar defaults to "Yes" and the table toolbar to "No". Both are stored
            ' as free text rather than as Boolean values.
            UpdateSetting(ConfigurationKey.RTERecordShowToolbar, value)
        End Set
    End Property

    Public Property RTETableShowToolbar() As String
        Get
            If IsNothing(_RTETableShowToolbar) Then
                _RTETableShowToolbar = "No"
            End If

            Return _RTETableShowToolbar
        End Get

        Set(ByVal value As String)
            _RTETableShowToolbar = value
            UpdateSetting(ConfigurationKey.RTETableShowToolbar, value)
        End Set
    End Property

    Public Property RTEHTMLEncode() As String
        Get
            If IsNothing(_RTEHTMLEncode) Then
                _RTEHTMLEncode = "Rich text"
            End If

            Return _RTEHTMLEncode
        End Get

        Set(ByVal value As String)
            _RTEHTMLEncode = value
            UpdateSetting(ConfigurationKey.RTEHTMLEncode, value)
        End Set
    End Property

    Public Property RTERecordWidth() As String
        Get
            If IsNothing(_RTERecordWidth) Then
                _RTERecordWidth = "640"
            End If

            Return _RTERecordWidth
        End Get

        Set(ByVal value As String)
            _RTERecordWidth = value
            ' Record and table editor sizes are kept as text. The class does not check that a
            ' width or height is a number.
            UpdateSetting(ConfigurationKey.RTERecordWidth, value)
        End Set
    End Property


    Public Property RTERecordHeight() As String
        Get
            If IsNothing(_RTERecordHeight) Then
                _RTERecordHeight = "350"
            End If

            Return _RTERecordHeight
        End Get

        Set(ByVal value As String)
            _RTERecordHeight = value
            UpdateSetting(ConfigurationKey.RTERecordHeight, value)
        End Set
    End Property

    Public Property RTETableWidth() As String
        Get
            If IsNothing(_RTETableWidth) Then
                _RTETableWidth = "355"
            End If

            Return _RTETableWidth
        End Get

        Set(ByVal value As String)
            _RTETableWidth = value
            UpdateSetting(ConfigurationKey.RTETableWidth, value)
        End Set
    End Property

    Public Property RTETableHeight() As String
        Get
            If IsNothing(_RTETableHeight) Then
                _RTETableHeight = "200"
            End If

            Return _RTETableHeight
        End Get

        Set(ByVal value As String)
            _RTETableHeight = value
            UpdateSetting(ConfigurationKey.RTETableHeight, value)
        End Set
    End Property


    Public Property AutoTypeAheadSearch() As String
        Get
            If IsNothing(_AutoTypeAheadSearch) Then
                _AutoTypeAheadSearch = "WordsStartingWithSearchString"
            End If

            Return _AutoTypeAheadSearch
        End Get
        Set(ByVal value As String)
            _AutoTypeAheadSearch = value
            ' Any text is accepted. Only Nothing falls back to "WordsStartingWithSearchString" in
            ' the getter.
            UpdateSetting(ConfigurationKey.AutoTypeAheadSearch, value)
        End Set
    End Property

    Public Property AutoTypeAheadDisplayFoundText() As String
        Get
            If IsNothing(_AutoTypeAheadDisplayFoundText) Then
                _AutoTypeAheadDisplayFoundText = "AtBeginningOfMatchedString"
            End If

            Return _AutoTypeAheadDisplayFoundText
        End Get
        Set(ByVal value As String)
            _AutoTypeAheadDisplayFoundText = value
            UpdateSetting(ConfigurationKey.AutoTypeAheadDisplayFoundText, value)
        End Set
    End Property

    Public Property AutoTypeAheadWordSeparators() As String
        Get
            If IsNothing(_AutoTypeAheadWordSeparators) Then
                ' The default is a regular expression character class: any character that is
                ' not an ASCII letter or digit separates words.
                _AutoTypeAheadWordSeparators = "[^a-zA-Z0-9]"
            End If

            Return _AutoTypeAheadWordSeparators
        End Get
        Set(ByVal value As String)
            _AutoTypeAheadWordSeparators = value
            ' The pattern is stored unchanged and not validated here, so an invalid regular
            ' expression only shows up where it is used.
            UpdateSetting(ConfigurationKey.AutoTypeAheadWordSeparators, value)
        End Set
    End Property
    Public Property EditRecordRowEdit() As Boolean
        Get
            Return _EditRecordRowEdit
        End Get
        Set(ByVal value As Boolean)
            _EditRecordRowEdit = value
            ' The edit and show row-action flags are separate keys, so EditRecordRowEdit and
            ' ShowRecordRowEdit can differ.
            UpdateSetting(ConfigurationKey.EditRecordRowEdit, value.ToString())
        End Set
    End Property

    Public Property ShowRecordRowEdit() As Boolean
        Get
            Return _ShowRecordRowEdit
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordRowEdit = value
            UpdateSetting(ConfigurationKey.ShowRecordRowEdit, value.ToString())
        End Set
    End Property

    Public Property EditRecordRowShow() As Boolean
        Get
            Return _EditRecordRowShow
        End Get
        Set(ByVal value As Boolean)
            _EditRecordRowShow = value
            UpdateSetting(ConfigurationKey.EditRecordRowShow, value.ToString())
        End Set
    End Property

    Public Property ShowRecordRowShow() As Boolean
        Get
            Return _ShowRecordRowShow
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordRowShow = value
            UpdateSetting(ConfigurationKey.ShowRecordRowShow, value.ToString())
        End Set
    End Property

    Public Property EditRecordRowDelete() As Boolean
        Get
            Return _EditRecordRowDelete
        End Get
        Set(ByVal value As Boolean)
            _EditRecordRowDelete = value
            UpdateSetting(ConfigurationKey.EditRecordRowDelete, value.ToString())
        End Set
    End Property

    Public Property ShowRecordRowDelete() As Boolean
        Get
            Return _ShowRecordRowDelete
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordRowDelete = value
            UpdateSetting(ConfigurationKey.ShowRecordRowDelete, value.ToString())
        End Set
    End Property

    Public Property ShowRecordRowCopy() As Boolean
        Get
            Return _ShowRecordRowCopy
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordRowCopy = value
            UpdateSetting(ConfigurationKey.ShowRecordRowCopy, value.ToString())
        End Set
    End Property
    Public Property EncryptURL() As Boolean
        Get
            Return _EncryptURL
        End Get
        Set(ByVal value As Boolean)
            _EncryptURL = value
            ' Defaults to False, unlike the row flags around it, and is written as True or False.
            UpdateSetting(ConfigurationKey.EncryptURL, value.ToString())
        End Set
    End Property

    Public Property ShowRecordLabelOnSide() As Boolean
        Get
            Return _ShowRecordLabelOnSide
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordLabelOnSide = value
            ' Setting this does not change ShowRecordLabelOnTop. A caller that wants only one
            ' placement has to set both flags.
            UpdateSetting(ConfigurationKey.ShowRecordLabelOnSide, value.ToString())
        End Set
    End Property

    Public Property ShowRecordLabelOnTop() As Boolean
        Get
            Return _ShowRecordLabelOnTop
        End Get
        Set(ByVal value As Boolean)
            _ShowRecordLabelOnTop = value
            ' Independent of ShowRecordLabelOnSide. Writing True here leaves the side flag as it
            ' was.
            UpdateSetting(ConfigurationKey.ShowRecordLabelOnTop, value.ToString())
        End Set
    End Property

    Public Property ShowSelectRecord() As Boolean
        Get
            Return _ShowSelectRecord
        End Get
        Set(ByVal value As Boolean)
            _ShowSelectRecord = value
            UpdateSetting(ConfigurationKey.ShowSelectRecord, value.ToString())
        End Set
    End Property

    Public Property ShowTable() As Boolean
        Get
            Return _ShowTable
        End Get
        Set(ByVal value As Boolean)
            _ShowTable = value
            UpdateSetting(ConfigurationKey.ShowTable, value.ToString())
        End Set
    End Property

    Public Property ShowTableScrolling() As Boolean
        Get
            Return _ShowTableScrolling
        End Get
        Set(ByVal value As Boolean)
            _ShowTableScrolling = value
            UpdateSetting(ConfigurationKey.ShowTableScrolling, value.ToString())
        End Set
    End Property

    Public Property TableInsideTable() As Boolean
        Get
            Return _TableInsideTable
        End Get
        Set(ByVal value As Boolean)
            _TableInsideTable = value
            UpdateSetting(ConfigurationKey.TableInsideTable, value.ToString())
        End Set
    End Property

    Public Property AddRecordLabelOnSide() As Boolean
        Get
            Return _AddRecordLabelOnSide
        End Get
        Set(ByVal value As Boolean)
            _AddRecordLabelOnSide = value
            ' Add-record label flags follow the same rule: each setter writes only its own key.
            UpdateSetting(ConfigurationKey.AddRecordLabelOnSide, value.ToString())
        End Set
    End Property
    Public Property AddRecordLabelOnTop() As Boolean
        Get
            Return _AddRecordLabelOnTop
        End Get
        Set(ByVal value As Boolean)
            _AddRecordLabelOnTop = value
            UpdateSetting(ConfigurationKey.AddRecordLabelOnTop, value.ToString())
        End Set
    End Property

    Public Property EditRecordLabelOnSide() As Boolean
        Get
            Return _EditRecordLabelOnSide
        End Get
        Set(ByVal value As Boolean)
            _EditRecordLabelOnSide = value
            ' Edit-record label flags are likewise separate, and the class never keeps them
            ' exclusive.
            UpdateSetting(ConfigurationKey.EditRecordLabelOnSide, value.ToString())
        End Set
    End Property

    Public Property EditRecordLabelOnTop() As Boolean
        Get
            Return _EditRecordLabelOnTop
        End Get
        Set(ByVal value As Boolean)
            _EditRecordLabelOnTop = value
            UpdateSetting(ConfigurationKey.EditRecordLabelOnTop, value.ToString())
        End Set
    End Property

    Public Property EditTableScrolling() As Boolean
        Get
            Return _EditTableScrolling
        End Get
        Set(ByVal value As Boolean)
            _EditTableScrolling = value
            UpdateSetting(ConfigurationKey.EditTableScrolling, value.ToString())
        End Set
    End Property

    Public Property EditTable() As Boolean
        Get
            Return _EditTable
        End Get
        Set(ByVal value As Boolean)
            _EditTable = value
            UpdateSetting(ConfigurationKey.EditTable, value.ToString())
        End Set
    End Property

    Public Property BlankPage() As Boolean
        Get
            Return _BlankPage
        End Get
        Set(ByVal value As Boolean)
            _BlankPage = value
            ' The three page-layout flags are written independently. Choosing one does not clear
            ' the others.
            UpdateSetting(ConfigurationKey.BlankPage, value.ToString())
        End Set
    End Property

    Public Property PageWithHeaderAndMenu() As Boolean
        Get
            Return _PageWithHeaderAndMenu
        End Get
        Set(ByVal value As Boolean)
            _PageWithHeaderAndMenu = value
            UpdateSetting(ConfigurationKey.PageWithHeaderAndMenu, value.ToString())
        End Set
    End Property


    Public Property ScrollingContentPage() As Boolean
        Get
            Return _ScrollingContentPage
        End Get
        Set(ByVal value As Boolean)
            _ScrollingContentPage = value
            UpdateSetting(ConfigurationKey.ScrollingContentPage, value.ToString())
        End Set
    End Property

    Public Property WebReport() As Boolean
        Get
            Return _WebReport
        End Get
        Set(ByVal value As Boolean)
            _WebReport = value
            ' WebReport defaults to True, unlike the page-layout flags just above.
            UpdateSetting(ConfigurationKey.WebReport, value.ToString())
        End Set
    End Property

    Public Property ShowTablePanelHeading() As Boolean
        Get
            Return _ShowTablePanelHeading
        End Get
        Set(ByVal value As Boolean)
            _ShowTablePanelHeading = value
            UpdateSetting(ConfigurationKey.ShowTablePanelHeading, value.ToString())
        End Set
    End Property

    Public Property ShowTableColumnHeadings() As Boolean
        Get
            Return _ShowTableColumnHeadings
        End Get
        Set(ByVal value As Boolean)
            _ShowTableColumnHeadings = value
            UpdateSetting(ConfigurationKey.ShowTableColumnHeadings, value.ToString())
        End Set
    End Property

    Public Property ShowTablePaginationControl() As Boolean
        Get
            Return _ShowTablePaginationControl
        End Get
        Set(ByVal value As Boolean)
            _ShowTablePaginationControl = value
            UpdateSetting(ConfigurationKey.ShowTablePaginationControl, value.ToString())
        End Set
    End Property

    Public Property EditTablePanelHeading() As Boolean
        Get
            Return _EditTablePanelHeading
        End Get
        Set(ByVal value As Boolean)
            _EditTablePanelHeading = value
            UpdateSetting(ConfigurationKey.EditTablePanelHeading, value.ToString())
        End Set
    End Property

    Public Property EditTableColumnHeadings() As Boolean
        Get
            Return _EditTableColumnHeadings
        End Get
        Set(ByVal value As Boolean)
            _EditTableColumnHeadings = value
            UpdateSetting(ConfigurationKey.EditTableColumnHeadings, value.ToString())
        End Set
    End Property

    Public Property EditTablePaginationControl() As Boolean
        Get
            Return _EditTablePaginationControl
        End Get
        Set(ByVal value As Boolean)
            _EditTablePaginationControl = value
            UpdateSetting(ConfigurationKey.EditTablePaginationControl, value.ToString())
        End Set
    End Property

    Public Property PageFooter() As Boolean
        Get
            Return _pageFooter
        End Get
        Set(ByVal value As Boolean)
            _pageFooter = value
            ' _pageFooter and _pageHeader are loaded from the PageFooter and PageHeader keys,
            ' which are the keys these setters write.
            UpdateSetting(ConfigurationKey.PageFooter, value.ToString())
        End Set
    End Property

    Public Property PageHeader() As Boolean
        Get
            Return _pageHeader
        End Get
        Set(ByVal value As Boolean)
            _pageHeader = value
            UpdateSetting(ConfigurationKey.PageHeader, value.ToString())
        End Set
    End Property

    Public Property EditTableRowSelectionCheckbox() As Boolean
        Get
            Return _EditTableRowSelectionCheckbox
        End Get
        Set(ByVal value As Boolean)
            _EditTableRowSelectionCheckbox = value
            ' The key name ends in CheckBox with a capital B, while the property ends in Checkbox.
            ' The setter uses the key member, so the stored text is EditTableRowSelectionCheckBox.
            UpdateSetting(ConfigurationKey.EditTableRowSelectionCheckBox, value.ToString())
        End Set
    End Property

    Public Property ShowTableRowSelectionCheckbox() As Boolean
        Get
            Return _ShowTableRowSelectionCheckbox
        End Get
        Set(ByVal value As Boolean)
            _ShowTableRowSelectionCheckbox = value
            ' Same naming as the edit-table flag: the key text ends in CheckBox, and the
            ' constructor reads that same key.
            UpdateSetting(ConfigurationKey.ShowTableRowSelectionCheckBox, value.ToString())
        End Set
    End Property

    Public Property MenuControl() As Boolean
        Get
            Return _MenuControl
        End Get
        Set(ByVal value As Boolean)
            _MenuControl = value
            ' MenuControl is the last key the constructor reads, and it is written here as True or
            ' False.
            UpdateSetting(ConfigurationKey.MenuControl, value.ToString())
        End Set
    End Property

    Public Property EditSelectRecord() As Boolean
        Get
            Return _EditSelectRecord
        End Get
        Set(ByVal value As Boolean)
            _EditSelectRecord = value
            UpdateSetting(ConfigurationKey.EditSelectRecord, value.ToString())
        End Set
    End Property
    Public Property ShowSearchPage() As Boolean
        Get
            Return _ShowSearchPage
        End Get
        Set(ByVal value As Boolean)
            _ShowSearchPage = value
            UpdateSetting(ConfigurationKey.ShowSearchPage, value.ToString())
        End Set
    End Property
    Public Property EditSearchPage() As Boolean
        Get
            Return _EditSearchPage
        End Get
        Set(ByVal value As Boolean)
            _EditSearchPage = value
            ' The search-page flags for edit and show tables are separate keys. Both default to
            ' True when absent.
            UpdateSetting(ConfigurationKey.EditSearchPage, value.ToString())
        End Set
    End Property


#End Region

End Class
