' Runs command-line automation. It reads a task-definition XML file, finds the TaskSet named by
' the /TaskSet: switch, and runs each Task element in document order, choosing the work from its
' Type attribute, which may be a numeric code or a long upper-case name. The file comes from the
' /TaskFile: switch, or else the registry value "Task Definition File", or else Tasks.xml in the
' program folder. Task attributes are parsed into an Encyclopaedia keyed by upper-cased attribute
' name, and most handlers check them against ValidationItem definitions before they usually load
' maps and call the feature classes that do the work. State links the tasks: CommandLine must be
' set before RunTasks, the definitions are rebuilt at the start of each task set, mActivationType
' gates licensed tasks, a SetMultiMapRoot task supplies the folder for a later IMPORTFROMEXCEL
' task, and the scope registry values are cleared when the set ends.
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports System.Xml
Imports System.Xml.Xsl

Imports System.IO
Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.MappingEdition
Imports Renvarex.Publication.Progress
Imports System.Collections.ObjectModel
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Renvarex.Infrastructure


''' <summary>
''' An instance holds the command line and per-run state shared by the task handlers. RunTasks is
''' the only public Sub, and each other method is reached from it through ProcessTaskSet and
''' ProcessTask. Progress, failures and task boundaries are all reported through gEventProgress
''' rather than returned to the caller.
''' </summary>
Friend Class clsTaskManager
    ''' <summary>
    ''' Builds one Collection of ValidationItem per task type, each keyed by the argument name, with
    ''' the third constructor argument as the Required flag. ProcessTaskSet calls this before the
    ''' first task of a non-empty set, so the collections are new for every set. Until then the
    ''' fields are Nothing, and a handler reached any other way would pass Nothing to the
    ''' validators. Keys only have to be unique within one collection, which is why several
    ''' collections can each use "Target" or "Source".
    ''' </summary>
    Private Sub InitialiseArgumentDefinitions()
        'TASK ARGUMENTS

        'ExportToHTML
        colExportToHTMLArgumentDefinitions = New Collection
        ' TargetRoot must be an existing writable folder. The Boolean flags marked Required must
        ' be present in the Task element, or ValidateTaskArgumentExistence reports each missing
        ' one and the HTML export does not start.
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentTargetRoot, InputArgValidator.enumEntityType.trExistingWritablePath, True), c_mstrHTMLTaskArgumentTargetRoot)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentBackup, InputArgValidator.enumEntityType.trBoolean, True), c_mstrHTMLTaskArgumentBackup)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentBackupRoot, InputArgValidator.enumEntityType.trHTMLBackupRoot, True), c_mstrHTMLTaskArgumentBackupRoot)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentAddHeaderFooter, InputArgValidator.enumEntityType.trBoolean, True), c_mstrHTMLTaskArgumentAddHeaderFooter)
        ' HeaderPage and FooterPage are not required, so a task that omits them passes the
        ' existence check. ProcessHTMLTask still reads both and passes them to the exporter
        ' together with AddHeaderFooter.
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentHeaderPage, InputArgValidator.enumEntityType.trString, False), c_mstrHTMLTaskArgumentHeaderPage)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentFooterPage, InputArgValidator.enumEntityType.trString, False), c_mstrHTMLTaskArgumentFooterPage)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentAddMetaData, InputArgValidator.enumEntityType.trBoolean, True), c_mstrHTMLTaskArgumentAddMetaData)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentIncludePropertyValues, InputArgValidator.enumEntityType.trBoolean, True), c_mstrHTMLTaskArgumentIncludePropertyValues)
        ' MetaDataSingleDescription is optional. ProcessHTMLTask reads it only when the attribute
        ' is present and otherwise leaves the flag False.
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentMetaDataSingleDescription, InputArgValidator.enumEntityType.trBoolean, False), c_mstrHTMLTaskArgumentMetaDataSingleDescription)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentConvertHyperlinkCircles, InputArgValidator.enumEntityType.trBoolean, True), c_mstrHTMLTaskArgumentConvertHyperlinkCircles)
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentUseVisio2002MouseOver, InputArgValidator.enumEntityType.trBoolean, True), c_mstrHTMLTaskArgumentUseVisio2002MouseOver)
        ' FileName has the trOptionalReadableFile type, which the existence check exempts whatever
        ' the Required flag says. A task can therefore leave it out, and ProcessHTMLTask then
        ' exports all loaded maps instead of one file.
        colExportToHTMLArgumentDefinitions.Add(New ValidationItem(c_mstrHTMLTaskArgumentFileName, InputArgValidator.enumEntityType.trOptionalReadableFile, True), c_mstrHTMLTaskArgumentFileName)

        'InsertMultiMap
        colSetMultiMapArgumentDefinitions = New Collection
        ' NewFolder is the new multi-map root. ProcessSetMultiMapTask also keeps it as the folder
        ' for a later IMPORTFROMEXCEL task.
        colSetMultiMapArgumentDefinitions.Add(New ValidationItem("NewFolder", InputArgValidator.enumEntityType.trString, True), "NewFolder")

        'ExportToXMLHierarchy
        colXMLHierarchyArgumentDefinitions = New Collection
        ' Target must be a file that can be created or written in an existing folder. The handler
        ' still creates the folder path before writing, so the output location is ready.
        colXMLHierarchyArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")

        'ExportToXMLCatalogue
        colXMLCatalogueArgumentDefinitions = New Collection
        colXMLCatalogueArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")
        ' GenerateListOfHTML is optional. When it is absent, ProcessExportToXMLCatalogueTask
        ' treats it as True and writes the list of HTML after the catalogue.
        colXMLCatalogueArgumentDefinitions.Add(New ValidationItem(c_mstrExportToXMLCatalogueTaskArgumentGenerateListOfHTML, InputArgValidator.enumEntityType.trBoolean, False), c_mstrExportToXMLCatalogueTaskArgumentGenerateListOfHTML)

        'ExportToProject
        colProjectArgumentDefinitions = New Collection
        colProjectArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")
        ' Version is an optional string, so a Project task passes the existence check with only
        ' Target given.
        colProjectArgumentDefinitions.Add(New ValidationItem(c_mstrApplyTransformTaskArgumentVersion, InputArgValidator.enumEntityType.trOptionalString, False), c_mstrApplyTransformTaskArgumentVersion)

        'ApplyXSLTTransform
        colApplyTransformArgumentDefinitions = New Collection
        ' All three arguments are required. Source and Transform must be readable files that
        ' already exist, and Target must be writable in an existing folder, before the XSLT
        ' transform is loaded.
        colApplyTransformArgumentDefinitions.Add(New ValidationItem("Source", InputArgValidator.enumEntityType.trExistingReadableFile, True), "Source")
        colApplyTransformArgumentDefinitions.Add(New ValidationItem(c_mstrApplyTransformTaskArgumentTransform, InputArgValidator.enumEntityType.trExistingReadableFile, True), c_mstrApplyTransformTaskArgumentTransform)
        colApplyTransformArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")

        'ReplaceHyperlinks
        colReplaceHyperlinksArgumentDefinitions = New Collection
        ' SearchFor and MatchCase are required here, while ReplaceWith is not required by the
        ' existence check. The handler reads all three straight from the attributes.
        colReplaceHyperlinksArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceHyperlinksSearchFor, InputArgValidator.enumEntityType.trString, True), c_mstrReplaceHyperlinksSearchFor)
        colReplaceHyperlinksArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceHyperlinksReplaceWith, InputArgValidator.enumEntityType.trString, False), c_mstrReplaceHyperlinksReplaceWith)
        colReplaceHyperlinksArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceHyperlinksMatchCase, InputArgValidator.enumEntityType.trBoolean, True), c_mstrReplaceHyperlinksMatchCase)

        'ReplaceData
        colReplaceDataArgumentDefinitions = New Collection
        ' ReplaceData reuses the ReplaceHyperlinks argument names for SearchFor, ReplaceWith and
        ' MatchCase. Here SearchFor is optional, and ProcessReplaceDataTask substitutes an empty
        ' string when it is absent.
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceDataShapeType, InputArgValidator.enumEntityType.trString, True), c_mstrReplaceDataShapeType)
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceDataPropertyName, InputArgValidator.enumEntityType.trString, True), c_mstrReplaceDataPropertyName)
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceHyperlinksSearchFor, InputArgValidator.enumEntityType.trString, False), c_mstrReplaceHyperlinksSearchFor)
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceHyperlinksReplaceWith, InputArgValidator.enumEntityType.trString, False), c_mstrReplaceHyperlinksReplaceWith)
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceHyperlinksMatchCase, InputArgValidator.enumEntityType.trBoolean, True), c_mstrReplaceHyperlinksMatchCase)
        ' ForceCreate is a required Boolean and is passed unchanged to clsDataReplace.ReplaceData.
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceDataForceCreate, InputArgValidator.enumEntityType.trBoolean, True), c_mstrReplaceDataForceCreate)
        ' Nodes and ChangeFlagProperty are optional strings. The handler keeps an empty string for
        ' either one when it is absent.
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceDataNodes, InputArgValidator.enumEntityType.trOptionalString, False), c_mstrReplaceDataNodes)
        colReplaceDataArgumentDefinitions.Add(New ValidationItem(c_mstrReplaceDataChangeFlagProperty, InputArgValidator.enumEntityType.trOptionalString, False), c_mstrReplaceDataChangeFlagProperty)

        'ImportProperties
        colImportPropertiesArgumentDefinitions = New Collection
        ' ExcelFilePath is used as a folder: ProcessImportPropertiesTask synchronises every file
        ' in it and then imports properties from it.
        colImportPropertiesArgumentDefinitions.Add(New ValidationItem(c_mstrImportPropertiesExcelFilePath, InputArgValidator.enumEntityType.trString, True), c_mstrImportPropertiesExcelFilePath)

        'SetIntranet
        colSetIntranetArgumentDefinitions = New Collection
        ' NewFolder becomes the intranet root through ProcessNavigatorSupport.Intranet.
        colSetIntranetArgumentDefinitions.Add(New ValidationItem("NewFolder", InputArgValidator.enumEntityType.trString, True), "NewFolder")

        'ExportToPlanningChart
        colPlanningChartArgumentDefinitions = New Collection
        ' PlanningChart arguments: Target is the output file, the two years set the chart range,
        ' and RowRecurrence is a Boolean flag.
        colPlanningChartArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")
        ' StartYear and EndYear are checked only as strings here. ProcessExportToPlanningChartTask
        ' converts them with CInt, so a value such as "next" throws in the handler, and
        ' ProcessTaskSet's per-task Try reports it.
        colPlanningChartArgumentDefinitions.Add(New ValidationItem(c_mstrExportToPlanningChartTaskArgumentStartYear, InputArgValidator.enumEntityType.trString, True), c_mstrExportToPlanningChartTaskArgumentStartYear)
        colPlanningChartArgumentDefinitions.Add(New ValidationItem(c_mstrExportToPlanningChartTaskArgumentEndYear, InputArgValidator.enumEntityType.trString, True), c_mstrExportToPlanningChartTaskArgumentEndYear)
        colPlanningChartArgumentDefinitions.Add(New ValidationItem(c_mstrExportToPlanningChartTaskArgumentRowRecurrence, InputArgValidator.enumEntityType.trBoolean, True), c_mstrExportToPlanningChartTaskArgumentRowRecurrence)

        'ExportToProcessHierarchy
        colProcessHierarchyArgumentDefinitions = New Collection
        ' One required Target, the output file for the process hierarchy.
        colProcessHierarchyArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")

        'ExportToExport
        colExcelSingleFileArgumentDefinitions = New Collection
        ' Target for the single-file workbook export. Its extension later selects the save format.
        colExcelSingleFileArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")

        'ImportFromCatalogue
        colImportFromCatalogueFileArgumentDefinitions = New Collection
        ' Source must be an existing readable catalogue file before GenerateFilesFromCatalogue is
        ' called.
        colImportFromCatalogueFileArgumentDefinitions.Add(New ValidationItem("Source", InputArgValidator.enumEntityType.trExistingReadableFile, True), "Source")

        'SetScopeByInclude
        colSetScopeByIncludeArgumentDefinitions = New Collection
        ' Search is the text stored in the SetScopeByInclude registry value for the rest of the
        ' task set.
        colSetScopeByIncludeArgumentDefinitions.Add(New ValidationItem("Search", InputArgValidator.enumEntityType.trString, True), "Search")

        'SetScopeByExclude
        colSetScopeByExcludeArgumentDefinitions = New Collection
        ' Search is the text stored in the SetScopeByExclude registry value for the rest of the
        ' task set.
        colSetScopeByExcludeArgumentDefinitions.Add(New ValidationItem("Search", InputArgValidator.enumEntityType.trString, True), "Search")

        'GenerateSinglePageModel
        colGenerateSinglePageModelArgumentDefinitions = New Collection
        ' Target is the output file for the single-page model. The handler creates its folder
        ' before generating.
        colGenerateSinglePageModelArgumentDefinitions.Add(New ValidationItem("Target", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Target")

        'ChangeOverallApprovalStatus
        colChangeOverallApprovalStatusArgumentDefinitions = New Collection
        ' All five ChangeOverallApprovalStatus arguments are required, so a missing one stops the
        ' task before any map is changed.
        colChangeOverallApprovalStatusArgumentDefinitions.Add(New ValidationItem(c_mstrChangeOverallApprovalStatusTaskArgumentApprovalStatusProperties, InputArgValidator.enumEntityType.trString, True), c_mstrChangeOverallApprovalStatusTaskArgumentApprovalStatusProperties)
        colChangeOverallApprovalStatusArgumentDefinitions.Add(New ValidationItem(c_mstrChangeOverallApprovalStatusTaskArgumentApprovedDesignator, InputArgValidator.enumEntityType.trString, True), c_mstrChangeOverallApprovalStatusTaskArgumentApprovedDesignator)
        colChangeOverallApprovalStatusArgumentDefinitions.Add(New ValidationItem(c_mstrChangeOverallApprovalStatusTaskArgumentIncrementVersion, InputArgValidator.enumEntityType.trBoolean, True), c_mstrChangeOverallApprovalStatusTaskArgumentIncrementVersion)
        colChangeOverallApprovalStatusArgumentDefinitions.Add(New ValidationItem(c_mstrChangeOverallApprovalStatusTaskArgumentIncrementRevision, InputArgValidator.enumEntityType.trBoolean, True), c_mstrChangeOverallApprovalStatusTaskArgumentIncrementRevision)
        colChangeOverallApprovalStatusArgumentDefinitions.Add(New ValidationItem(c_mstrChangeOverallApprovalStatusTaskArgumentListOfNodeUniqueIDs, InputArgValidator.enumEntityType.trBoolean, True), c_mstrChangeOverallApprovalStatusTaskArgumentListOfNodeUniqueIDs)

        'LockForApproval
        colLockForApprovalArgumentDefinitions = New Collection
        ' Filenames holds one or more map paths joined by MULTIPLE_FILENAMES_SPLIT_CHAR.
        colLockForApprovalArgumentDefinitions.Add(New ValidationItem(c_mstrLockForApprovalTaskArgumentFilenames, InputArgValidator.enumEntityType.trString, True), c_mstrLockForApprovalTaskArgumentFilenames)

        'DisplayProperties 
        colDisplayPropertiesArgumentDefinition = New Collection
        ' Method is passed unchanged to each map's display-properties load-time action.
        colDisplayPropertiesArgumentDefinition.Add(New ValidationItem(c_mstrDisplayPropertiesTaskArgumentMethod, InputArgValidator.enumEntityType.trString, True), c_mstrDisplayPropertiesTaskArgumentMethod)

        'Synchronise Data Manager
        colSynchroniseDataManagerArgumentDefinitions = New Collection
        ' Source is the Data Manager workbook. The three optional-string arguments after it never
        ' fail the existence check, even with Required set, so older task files without them still
        ' run.
        colSynchroniseDataManagerArgumentDefinitions.Add(New ValidationItem("Source", InputArgValidator.enumEntityType.trExistingPathCreatableWritableFile, True), "Source")
        colSynchroniseDataManagerArgumentDefinitions.Add(New ValidationItem(c_mstrSynchroniseDataManagerTaskArgumentMatchingMethod, InputArgValidator.enumEntityType.trOptionalString, True), c_mstrSynchroniseDataManagerTaskArgumentMatchingMethod)
        colSynchroniseDataManagerArgumentDefinitions.Add(New ValidationItem(c_mstrSynchroniseDataManagerTaskArgumentDirectionOverride, InputArgValidator.enumEntityType.trOptionalString, True), c_mstrSynchroniseDataManagerTaskArgumentDirectionOverride)
        colSynchroniseDataManagerArgumentDefinitions.Add(New ValidationItem(c_mstrSynchroniseDataManagerTaskArgumentAlternateTextColumnName, InputArgValidator.enumEntityType.trOptionalString, True), c_mstrSynchroniseDataManagerTaskArgumentAlternateTextColumnName)

        'ResetLibraryFiles
        colResetLibraryFilesArgumentDefinitions = New Collection
        ' All three map-store roots must be existing writable folders. ReportOnly is required, and
        ' ProcessResetLibraryFiles also falls back to True if it cannot be converted.
        colResetLibraryFilesArgumentDefinitions.Add(New ValidationItem(c_mstrResetLibraryFilesTaskArgumentSandpitRoot, InputArgValidator.enumEntityType.trExistingWritablePath, True), c_mstrResetLibraryFilesTaskArgumentSandpitRoot)
        colResetLibraryFilesArgumentDefinitions.Add(New ValidationItem(c_mstrResetLibraryFilesTaskArgumentPreliveRoot, InputArgValidator.enumEntityType.trExistingWritablePath, True), c_mstrResetLibraryFilesTaskArgumentPreliveRoot)
        colResetLibraryFilesArgumentDefinitions.Add(New ValidationItem(c_mstrResetLibraryFilesTaskArgumentLiveRoot, InputArgValidator.enumEntityType.trExistingWritablePath, True), c_mstrResetLibraryFilesTaskArgumentLiveRoot)
        colResetLibraryFilesArgumentDefinitions.Add(New ValidationItem(c_mstrResetLibraryFilesTaskArgumentReportOnly, InputArgValidator.enumEntityType.trBoolean, True), c_mstrResetLibraryFilesTaskArgumentReportOnly)

    End Sub

    ''' <summary>
    ''' The full command line from which the /TaskSet: and /TaskFile: switches are parsed. It must
    ''' be set before RunTasks is called.
    ''' </summary>
    Private mstrCommandLine As String
    Public Property CommandLine() As String
        Get
            CommandLine = mstrCommandLine
        End Get
        Set(ByVal Value As String)
            mstrCommandLine = Value
        End Set
    End Property

    Private mdteStartDateTime As Date
    Public Property StartDateTime() As Date
        Get
            StartDateTime = mdteStartDateTime
        End Get
        Set(ByVal Value As Date)
            mdteStartDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Attribute that selects the task type. Lookups upper-case it to "TYPE" because
    ''' ParseAttributes stores every key in upper case.
    ''' </summary>
    Private Const c_mstrTaskArgumentType = "Type"

    ''' <summary>
    ''' Each early task type has a short numeric code and a long name, and ProcessTask accepts
    ''' either one. The Type value is upper-cased before matching, so "exportToHtml" and "1" both
    ''' select the HTML export.
    ''' </summary>
    Private Const c_mstrExportToHTML As String = "1"
    Private Const c_mstrExportToHTMLLong As String = "EXPORTTOHTML"
    Private Const c_mstrRefreshOffPageConnectors As String = "2"
    Private Const c_mstrRefreshOffPageConnectorsLong As String = "REFRESHOFFPAGECONNECTORS"
    Private Const c_mstrSetMultiMap As String = "3"
    Private Const c_mstrSetMultiMapLong As String = "SETMULTIMAPROOT"
    Private Const c_mstrExportToXMLHierarchy As String = "4"
    Private Const c_mstrExportToXMLHierarchyLong As String = "EXPORTTOXMLHIERARCHY"
    Private Const c_mstrExportToXMLCatalogue As String = "5"
    Private Const c_mstrExportToXMLCatalogueLong As String = "EXPORTTOXMLCATALOGUE"
    Private Const c_mstrExportToProject As String = "6"
    Private Const c_mstrExportToProjectLong As String = "EXPORTTOPROJECT"
    Private Const c_mstrApplyTransform As String = "7"
    Private Const c_mstrApplyTransformLong As String = "APPLYTRANSFORM"
    Private Const c_mstrReplaceHyperlinks As String = "9"
    Private Const c_mstrReplaceHyperlinksLong As String = "REPLACEHYPERLINKS"
    Private Const c_mstrSetIntranet As String = "10"
    Private Const c_mstrSetIntranetLong As String = "SETINTRANET"
    Private Const c_mstrRefreshExcelFiles As String = "11"
    Private Const c_mstrRefreshExcelFilesLong As String = "GENERATEFROMEXCEL"
    Private Const c_mstrReplaceData As String = "12"
    Private Const c_mstrReplaceDataLong As String = "REPLACEDATA"
    Private Const c_mstrGeneratePlanningChart As String = "13"
    Private Const c_mstrGeneratePlanningChartLong As String = "GENERATEPLANNINGCHART"
    Private Const c_mstrGenerateProcessHierarchy As String = "14"
    Private Const c_mstrGenerateProcessHierarchyLong As String = "GENERATEPROCESSHIERARCHY"
    ''' <summary>
    ''' From here on most task types have only a long name, with IMPORTFROMEXCEL ("15") as the
    ''' exception. Task files must use these spellings, in any letter case.
    ''' </summary>
    Private Const c_mstrUpgradeWithoutSave As String = "UPGRADEWITHOUTSAVE"
    Private Const c_mstrUpgradeWithSave As String = "UPGRADEWITHSAVE"
    Private Const c_mstrImportFromVisio As String = "IMPORTFROMVISIO"
    Private Const c_mstrExportToExcelSingleFile As String = "EXPORTTOEXCELSINGLEFILE"
    Private Const c_mstrExportToVisio As String = "EXPORTTOVISIO"
    Private Const c_mstrExportToMultipleExcel As String = "EXPORTTOMULTIPLEEXCEL"
    Private Const c_mstrImportFromCatalogue As String = "IMPORTFROMCATALOGUE"
    Private Const c_mstrImportExcelFiles As String = "15"
    Private Const c_mstrImportExcelFilesLong As String = "IMPORTFROMEXCEL"
    Private Const c_mstrSetScopeByInclude As String = "SETSCOPEBYINCLUDE"
    Private Const c_mstrSetScopeByExclude As String = "SETSCOPEBYEXCLUDE"
    Private Const c_mstrImportProperties As String = "IMPORTPROPERTIES"
    Private Const c_mstrGenerateSinglePageModel As String = "GENERATESINGLEPAGEMODEL"
    Private Const c_mstrRefreshLevels As String = "REFRESHLEVELS"
    Private Const c_mstrChangeOverallApprovalStatus As String = "CHANGEOVERALLAPPROVALSTATUS"
    Private Const c_mstrSimulate As String = "SIMULATE"
    Private Const c_mstrLoadAllMaps = "LOADALLMAPS"
    Private Const c_mstrRefreshInheritance As String = "REFRESHINHERITANCE"
    Private Const c_mstrLockForApproval As String = "LOCKFORAPPROVAL"
    Private Const c_mstrDisplayProperties As String = "DISPLAYPROPERTIES"
    Private Const c_mstrSynchroniseDataManager = "SYNCHRONISEDATAMANAGER"
    Private Const c_mstrRefreshProcessMetrics = "REFRESHPROCESSMETRICS"
    Private Const c_mstrResetLibraryFiles = "RESETLIBRARYFILES"

    ''' <summary>
    ''' Argument definitions for each task type, filled by InitialiseArgumentDefinitions. They hold
    ''' Nothing until the first non-empty task set starts.
    ''' </summary>
    Private colExportToHTMLArgumentDefinitions As Collection
    Private colSetMultiMapArgumentDefinitions As Collection
    Private colXMLHierarchyArgumentDefinitions As Collection
    Private colXMLCatalogueArgumentDefinitions As Collection
    Private colProjectArgumentDefinitions As Collection
    Private colApplyTransformArgumentDefinitions As Collection
    Private colReplaceHyperlinksArgumentDefinitions As Collection
    Private colReplaceDataArgumentDefinitions As Collection
    Private colSetIntranetArgumentDefinitions As Collection
    Private colPlanningChartArgumentDefinitions As Collection
    Private colProcessHierarchyArgumentDefinitions As Collection
    Private colExcelSingleFileArgumentDefinitions As Collection
    Private colImportFromCatalogueFileArgumentDefinitions As Collection
    Private colSetScopeByIncludeArgumentDefinitions As Collection
    Private colSetScopeByExcludeArgumentDefinitions As Collection
    Private colImportPropertiesArgumentDefinitions As Collection
    Private colGenerateSinglePageModelArgumentDefinitions As Collection
    Private colChangeOverallApprovalStatusArgumentDefinitions As Collection
    Private colLockForApprovalArgumentDefinitions As Collection
    Private colDisplayPropertiesArgumentDefinition As Collection
    Private colSynchroniseDataManagerArgumentDefinitions As Collection
    Private colResetLibraryFilesArgumentDefinitions As Collection


    ''' <summary>
    ''' Immutable description of one task argument: its attribute name, the kind of value
    ''' InputArgValidator should check, and whether it must be present. Its properties are
    ''' read-only, and its values are fixed when the definition collections are built.
    ''' </summary>
    Private Class ValidationItem
        ''' <summary>
        ''' The values are stored as given. Name must match the attribute spelling used in task
        ''' files, because the existence check upper-cases it to find the parsed attribute.
        ''' </summary>
        Public Sub New(ByVal strName As String, ByVal intEntityType As InputArgValidator.enumEntityType, ByVal blnRequired As Boolean)
            mstrName = strName
            mintEntityType = intEntityType
            mblnRequired = blnRequired
        End Sub

        Private mstrName As String
        Public ReadOnly Property Name() As String
            Get
                Name = mstrName
            End Get
        End Property

        Private mintEntityType As InputArgValidator.enumEntityType
        Public ReadOnly Property EntityType() As InputArgValidator.enumEntityType
            Get
                EntityType = mintEntityType
            End Get
        End Property

        ''' <summary>
        ''' Required affects the existence check only when EntityType is not one of the optional
        ''' kinds. ValidateArgumentValues also hands it to InputArgValidator.
        ''' </summary>
        Private mblnRequired As Boolean
        Public ReadOnly Property Required() As Boolean
            Get
                Required = mblnRequired
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Attribute names as written in task files. The handlers pass them through UCase before every
    ''' lookup, so Target="C:\Out\a.xml" is found under the key "TARGET".
    ''' </summary>
    Private Const c_mstrHTMLTaskArgumentTargetRoot As String = "TargetRoot"
    Private Const c_mstrHTMLTaskArgumentBackup As String = "Backup"
    Private Const c_mstrHTMLTaskArgumentBackupRoot As String = "BackupRoot"
    Private Const c_mstrHTMLTaskArgumentAddHeaderFooter As String = "AddHeaderFooter"
    Private Const c_mstrHTMLTaskArgumentHeaderPage As String = "HeaderPage"
    Private Const c_mstrHTMLTaskArgumentFooterPage As String = "FooterPage"
    Private Const c_mstrHTMLTaskArgumentAddMetaData As String = "AddMetaData"
    Private Const c_mstrHTMLTaskArgumentIncludePropertyValues As String = "IncludePropertyValues"
    Private Const c_mstrHTMLTaskArgumentMetaDataSingleDescription As String = "MetaDataSingleDescription"
    Private Const c_mstrHTMLTaskArgumentConvertHyperlinkCircles As String = "ConvertHyperlinkCircles"
    Private Const c_mstrHTMLTaskArgumentUseVisio2002MouseOver As String = "UseVisio2002MouseOver"
    ''' <summary>
    ''' UseDescriptionMouseOver, ExportModifiedFilesOnly, Index and Count have no ValidationItem.
    ''' ProcessHTMLTask reads them directly, and for all but the mouse-over flag it checks Contains
    ''' first.
    ''' </summary>
    Private Const c_mstrHTMLTaskArgumentUseDescriptionMouseOver As String = "UseDescriptionMouseOver"
    Private Const c_mstrHTMLTaskArgumentExportModifiedFilesOnly As String = "ExportModifiedFilesOnly"
    Private Const c_mstrHTMLTaskArgumentFileName As String = "FileName"
    Private Const c_mstrHTMLTaskArgumentIndex As String = "Index"
    Private Const c_mstrHTMLTaskArgumentCount As String = "Count"
    ''' <summary>
    ''' Several task types share the attribute names "Target", "Source", "Search" and "NewFolder".
    ''' Each type keeps its own constant, so each handler reads its own name.
    ''' </summary>
    Private Const c_mstrSetMultiMapTaskArgumentNewFolder = "NewFolder"
    Private Const c_mstrExportToXMLHierarchyTaskArgumentTarget As String = "Target"
    Private Const c_mstrExportToXMLCatalogueTaskArgumentTarget As String = "Target"
    Private Const c_mstrExportToXMLCatalogueTaskArgumentGenerateListOfHTML As String = "GenerateListOfHTML"
    Private Const c_mstrExportToProjectTaskArgumentTarget = "Target"
    Private Const c_mstrExportToExcelSingleFileTaskArgumentTarget = "Target"
    Private Const c_mstrSetScopeByExcludeArgumentSearch As String = "Search"
    Private Const c_mstrSetScopeByIncludeArgumentSearch As String = "Search"
    Private Const c_mstrApplyTransformTaskArgumentTarget As String = "Target"
    Private Const c_mstrApplyTransformTaskArgumentVersion As String = "Version"
    Private Const c_mstrApplyTransformTaskArgumentSource As String = "Source"
    Private Const c_mstrApplyTransformTaskArgumentTransform As String = "Transform"
    Private Const c_mstrGenerateSinglePageModelTaskArgumentTarget = "Target"
    Private Const c_mstrReplaceHyperlinksSearchFor = "SearchFor"
    Private Const c_mstrReplaceHyperlinksReplaceWith = "ReplaceWith"
    Private Const c_mstrReplaceHyperlinksMatchCase = "MatchCase"
    Private Const c_mstrReplaceDataShapeType As String = "ShapeType"
    Private Const c_mstrReplaceDataPropertyName As String = "PropertyName"
    Private Const c_mstrReplaceDataForceCreate As String = "ForceCreate"
    Private Const c_mstrReplaceDataNodes As String = "Nodes"
    Private Const c_mstrReplaceDataChangeFlagProperty As String = "ChangeFlagProperty"
    Private Const c_mstrImportPropertiesExcelFilePath As String = "ExcelFilePath"
    Private Const c_mstrSetIntranetTaskArgumentNewFolder As String = "NewFolder"
    ''' <summary>
    ''' Expected XML layout: a ProcessNavigator element and a TaskSets element whose TaskSet
    ''' children carry a Name attribute and contain Task elements.
    ''' </summary>
    Private Const c_mstrProcessNavigatorTag As String = "ProcessNavigator"
    Private Const c_mstrTaskSetsTag As String = "TaskSets"
    Private Const c_mstrTaskSetTag As String = "TaskSet"
    Private Const c_mstrTaskSetNameAttribute As String = "Name"
    Private Const c_mstrTaskTag As String = "Task"
    Private Const c_mstrExportToPlanningChartTaskArgumentTarget As String = "Target"
    Private Const c_mstrExportToPlanningChartTaskArgumentStartYear As String = "StartYear"
    Private Const c_mstrExportToPlanningChartTaskArgumentEndYear As String = "EndYear"
    Private Const c_mstrExportToPlanningChartTaskArgumentRowRecurrence As String = "RowRecurrence"
    Private Const c_mstrExportToProcessHierarchyTaskArgumentTarget As String = "Target"
    Private Const c_mstrImportFromVisioTaskArgumentTarget As String = "Target"
    Private Const c_mstrImportFromExcelTaskArgumentTarget As String = "Target"
    Private Const c_mstrModuleName As String = "clsTaskManager"
    Private Const c_mstrImportFromCatalogueTaskArgumentSource As String = "Source"
    Private Const c_mstrChangeOverallApprovalStatusTaskArgumentApprovalStatusProperties As String = "ApprovalStatusProperties"
    Private Const c_mstrChangeOverallApprovalStatusTaskArgumentApprovedDesignator As String = "ApprovedDesignator"
    Private Const c_mstrChangeOverallApprovalStatusTaskArgumentIncrementVersion As String = "IncrementVersion"
    Private Const c_mstrChangeOverallApprovalStatusTaskArgumentIncrementRevision As String = "IncrementRevision"
    Private Const c_mstrChangeOverallApprovalStatusTaskArgumentListOfNodeUniqueIDs As String = "ListOfNodeUniqueIDs"
    Private Const c_mstrLockForApprovalTaskArgumentFilenames As String = "Filenames"
    Private Const c_mstrDisplayPropertiesTaskArgumentMethod As String = "Method"
    Private Const c_mstrSynchroniseDataManagerTaskArgumentSource As String = "Source"
    Private Const c_mstrSynchroniseDataManagerTaskArgumentMatchingMethod As String = "MatchingMethod"
    Private Const c_mstrSynchroniseDataManagerTaskArgumentAlternateTextColumnName As String = "AlternateTextColumnName"
    Private Const c_mstrSynchroniseDataManagerTaskArgumentDirectionOverride As String = "DirectionOverride"
    ''' <summary>
    ''' Attribute names for the three map-store roots that ResetLibraryFiles works on.
    ''' </summary>
    Private Const c_mstrResetLibraryFilesTaskArgumentSandpitRoot As String = "SandpitMapStoreRoot"
    Private Const c_mstrResetLibraryFilesTaskArgumentPreliveRoot As String = "PreliveMapStoreRoot"
    Private Const c_mstrResetLibraryFilesTaskArgumentLiveRoot As String = "LiveMapStoreRoot"
    Private Const c_mstrResetLibraryFilesTaskArgumentReportOnly As String = "ReportOnly"

    ''' <summary>
    ''' Separates entries in ListOfNodeUniqueIDs. Each entry is a map path, "!" and a node UniqueID,
    ''' so "C:\Maps\A.vsd!12,C:\Maps\B.vsd!7" names two nodes.
    ''' </summary>
    Public Const NODES_SPLIT_CHAR As Char = ","

    ''' <summary>
    ''' Entry point for command-line automation. It reports the version, finds the task file, checks
    ''' its structure, runs the named task set and reports completion. Each structural failure is
    ''' reported and ends the run without an exception. An XmlException or any other exception is
    ''' caught at the end, so the caller never sees it.
    ''' </summary>
    Public Sub RunTasks()
        Dim strTaskSetName As String
        Dim xmlTaskDoc As XmlDocument
        Dim xmlTaskSetsNodeList As XmlNodeList
        Dim xmlChildTaskSetNode As XmlNode
        Dim xmlTaskSetsNode As XmlNode
        Dim xmlParseException As XmlException = Nothing
        Dim strTaskFileName As String = Nothing

        Try
            Dim strVersionNumber As String

            ' Builds the version as Major.Minor.Build from the executing assembly, so assembly
            ' version 5.2.1100.0 is reported as "5.2.1100".
            strVersionNumber = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build

            gEventProgress.ReportEvent("Process Navigator Version: " & strVersionNumber)

            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineProcessingCommandLineAutomation))
            ' The task set name is required. When it is empty, the other branch reports that no
            ' task set was given and no task file is opened.
            strTaskSetName = GetTaskSetName(mstrCommandLine)
            If strTaskSetName <> "" Then
                ' CompareMethod.Text makes the switch test case-insensitive, so "/taskfile:" is
                ' found as well.
                If InStr(1, mstrCommandLine, "/TaskFile:", CompareMethod.Text) > 0 Then
                    strTaskFileName = ParseSwitchArgument(mstrCommandLine, "/TaskFile:")
                Else
                    ' With no /TaskFile: switch, the path comes from the current user's registry,
                    ' and the default "" sends it on to the fallback below.
                    strTaskFileName = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Task Definition File", ""))
                End If
                ' Last fallback: Tasks.xml in the program folder. EnsurePathWithTrailingSlash
                ' makes "C:\PN" into "C:\PN\", so the result is "C:\PN\Tasks.xml".
                If strTaskFileName = "" Then
                    Dim strPath As String
                    strPath = ProcessNavigatorSupport.ProcessNavigatorFolder
                    strPath = FileSupport.EnsurePathWithTrailingSlash(strPath)
                    strTaskFileName = strPath & "Tasks.xml"

                End If
                gEventProgress.ReportEvent(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineOpeningTaskFile), "%File%", strTaskFileName, 1, -1, CompareMethod.Text))

                ' A missing task file is reported through gEventProgress and not thrown, and the
                ' finished message still follows.
                If FileSupport.FileExists(strTaskFileName) Then
                    xmlTaskDoc = New XmlDocument
                    ' Load throws XmlException for malformed XML. That exception skips the
                    ' remaining steps and lands in the XmlException Catch below, whose message
                    ' names the file.
                    xmlTaskDoc.Load(strTaskFileName)
                    If xmlParseException Is Nothing Then
                        ' GetElementsByTagName searches the whole document at any depth, so these
                        ' checks only prove the tags exist somewhere. Only the first TaskSets
                        ' element found is used.
                        If xmlTaskDoc.GetElementsByTagName(c_mstrProcessNavigatorTag).Count > 0 Then
                            If xmlTaskDoc.GetElementsByTagName(c_mstrTaskSetsTag).Count > 0 Then
                                xmlTaskSetsNode = xmlTaskDoc.GetElementsByTagName(c_mstrTaskSetsTag).Item(0)
                                If xmlTaskSetsNode.HasChildNodes Then
                                    xmlTaskSetsNodeList = xmlTaskSetsNode.ChildNodes
                                    ' Returns Nothing when no TaskSet child has a matching Name.
                                    ' That case is reported as task set not found.
                                    xmlChildTaskSetNode = GetSpecificTaskSet(xmlTaskSetsNodeList, strTaskSetName)
                                    If Not xmlChildTaskSetNode Is Nothing Then
                                        gEventProgress.ReportEvent(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineProcessingTaskSet), "%TaskSet%", strTaskSetName, 1, -1, CompareMethod.Text))
                                        ' The ProcessingTaskSet events bracket the whole set in
                                        ' the publication event log, with the task set name as
                                        ' their argument.
                                        PublicationEventSource.Log.ProcessingTaskSetStart(strTaskSetName)
                                        ProcessTaskSet(xmlChildTaskSetNode)
                                        PublicationEventSource.Log.ProcessingTaskSetStop(strTaskSetName)
                                        gEventProgress.ReportEvent(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineFinishedTaskSet), "%TaskSet%", strTaskSetName, 1, -1, CompareMethod.Text))
                                    Else
                                        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskSetNotFound), "%TaskSet%", strTaskSetName, 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                                    End If
                                Else
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNoTaskSetTags))
                                End If
                            Else
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNoTaskSetsTag), ProcessNavigatorConstants.enumMessageType.trException)
                            End If
                        Else
                            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNoProcessNavigatorTag), ProcessNavigatorConstants.enumMessageType.trException)
                        End If
                    Else
                        Dim strMessage As String
                        strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineXMLParseError)
                        strMessage = Replace(strMessage, "%ErrorMessage%", xmlParseException.Message, 1, -1, CompareMethod.Text)
                        strMessage = Replace(strMessage, "%ErrorLine%", CStr(xmlParseException.LineNumber), 1, -1, CompareMethod.Text)
                        gEventProgress.ReportEvent(strMessage, ProcessNavigatorConstants.enumMessageType.trException)
                    End If
                Else
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskFileNotFound), ProcessNavigatorConstants.enumMessageType.trException)
                End If
            Else
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingCommandLineAutomation) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNoTaskSetSpecified), ProcessNavigatorConstants.enumMessageType.trException)
            End If
            ' Reported after every branch above, including the error branches, but not when an
            ' exception reaches the Catch blocks below.
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineFinishedCommandLineAutomation))
        Catch expXmlParseException As System.Xml.XmlException
            gEventProgress.ReportEvent("The Task Definition File " & strTaskFileName & " is not valid XML." & Environment.NewLine & _
                                        expXmlParseException.Message, _
                                       ProcessNavigatorConstants.enumMessageType.trException)
        Catch exp As Exception
            gEventProgress.ReportEvent(exp.Message, _
                                       ProcessNavigatorConstants.enumMessageType.trException)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the TaskSets children in order and returns the first TaskSet element whose Name
    ''' attribute matches strTaskSetName, comparing both the tag and the name case-insensitively.
    ''' The loop ends as soon as a match is found, so a later duplicate name is never used. Other
    ''' child nodes, such as comments named "#comment", fail the tag test and are skipped. Returns
    ''' Nothing when the list is used up without a match, including for an empty list.
    ''' </summary>
    Private Function GetSpecificTaskSet(ByRef xmlTaskSetList As XmlNodeList, ByVal strTaskSetName As String) As XmlNode
        Dim intCount As Integer
        Dim blnFound As Boolean
        Dim xmlTaskSetNode As XmlNode = Nothing

        intCount = 0
        blnFound = False
        While Not (intCount = xmlTaskSetList.Count) And Not blnFound
            xmlTaskSetNode = xmlTaskSetList.Item(intCount)
            If UCase(xmlTaskSetNode.Name) = UCase(c_mstrTaskSetTag) Then
                ' A TaskSet with no Name attribute makes GetNamedItem return Nothing, and the
                ' .Value access then throws. RunTasks reports that exception through its general
                ' Catch.
                If UCase(xmlTaskSetNode.Attributes.GetNamedItem(c_mstrTaskSetNameAttribute).Value) = UCase(strTaskSetName) Then
                    blnFound = True
                End If
            End If
            intCount = intCount + 1
        End While
        If blnFound Then
            Return xmlTaskSetNode
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Turns every attribute of a Task element into an Encyclopaedia entry, with the value trimmed
    ''' and the name upper-cased as the key. For example, Type=" exporttohtml " becomes the key
    ''' "TYPE" with the value "exporttohtml". The callers' UCase lookups depend on this key form.
    ''' </summary>
    Private Function ParseAttributes(ByRef xmlTaskNode As XmlNode) As Encyclopaedia
        Dim enc As Encyclopaedia
        Dim xmlAttributes As XmlNode
        Dim intCount As Integer

        enc = New Encyclopaedia

        For intCount = 0 To xmlTaskNode.Attributes.Count - 1 Step 1
            xmlAttributes = xmlTaskNode.Attributes.Item(intCount)
            enc.Add(Trim(xmlAttributes.Value), UCase(xmlAttributes.Name))
        Next
        ParseAttributes = enc
    End Function

    ''' <summary>
    ''' Runs the tasks of one TaskSet in document order, after setting the activation type used to
    ''' gate licensed tasks. Each task runs inside its own Try, so one failure is reported and the
    ''' next task still runs. When the set ends, both scope registry values are cleared so that
    ''' scope set by a task applies only within this set.
    ''' </summary>
    Private Sub ProcessTaskSet(ByRef xmlTaskSetNode As XmlNode)
        Dim xmlTaskNodes As XmlNodeList
        Dim xmlChildTaskNode As XmlNode
        Dim intCount As Integer

        'Do my activation test now, at the task set level.
        With ActivationManager.Activation
            ' mActivationType changes only when the activation is neither GoldMaster nor
            ' server-checked. Otherwise it keeps its earlier value, initially NotApplicable, and
            ' ProcessTask passes it to IsValidForAgreementType for the gated task types.
            If Not .GoldMaster And Not .CheckServerActivation Then
                mActivationType = .ActivationType
            End If
        End With


        ' HasChildNodes is also true for a set that holds only comments or text. In that case
        ' SelectNodes finds no Task elements, and the loop reports nothing.
        If xmlTaskSetNode.HasChildNodes Then
            'Initialise here
            InitialiseArgumentDefinitions()

            ' SelectNodes("Task") returns only direct Task children, in document order. Position
            ' intCount + 1 is the 1-based task number used in the progress messages.
            xmlTaskNodes = xmlTaskSetNode.SelectNodes(c_mstrTaskTag)
            For intCount = 0 To xmlTaskNodes.Count - 1 Step 1
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineProcessingTask) & CStr(intCount + 1))
                xmlChildTaskNode = xmlTaskNodes.Item(intCount)
                ' Writes the raw Task XML to the progress log, so each report shows exactly which
                ' attributes the task had.
                gEventProgress.ReportEvent(xmlChildTaskNode.OuterXml)
                ' Catching here keeps the task set going after a failing task. Exceptions rethrown
                ' by handlers, for example from ProcessRefreshProcessMetrics, end up here.
                Try
                    ProcessTask(xmlChildTaskNode)
                Catch exp As Exception
                    gEventProgress.RaiseUnanticipatedException("An unanticipated exception occurred processing a task.", exp)
                End Try
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineFinishedTask) & CStr(intCount + 1))
            Next
        Else
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTaskSet) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNoTaskTags))
        End If
        ' Both scope values are reset to "" once the set is done, so a SETSCOPEBYINCLUDE or
        ' SETSCOPEBYEXCLUDE task affects only later tasks in the same set.
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByExclude", "")
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByInclude", "")
    End Sub

    ''' <summary>
    ''' Checks that the node is a Task with attributes, parses them and dispatches on the
    ''' upper-cased Type value to the matching handler. Gated types call
    ''' ActivationInfo.IsValidForAgreementType first and report a refusal instead of running. Each
    ''' failed check is reported with the ErrorProcessingTask prefix, and no exception is raised.
    ''' </summary>
    Private Sub ProcessTask(ByRef xmlTaskNode As XmlNode)
        Dim enc As Encyclopaedia

        If UCase(xmlTaskNode.Name) = UCase(c_mstrTaskTag) Then
            If xmlTaskNode.Attributes.Count > 0 Then
                enc = ParseAttributes(xmlTaskNode)
                ' ParseAttributes always returns a new Encyclopaedia, so this check passes for
                ' every node that reaches it.
                If Not enc Is Nothing Then
                    If enc.Contains(UCase(c_mstrTaskArgumentType)) Then

                        ' The value is upper-cased before matching, so Type="replacedata" becomes
                        ' "REPLACEDATA" and selects the ReplaceData case, while numeric codes such
                        ' as "12" are unchanged.
                        Select Case UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType))))
                            Case c_mstrExportToHTML, c_mstrExportToHTMLLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsHTML))
                                ProcessHTMLTask(enc)
                            Case c_mstrRefreshOffPageConnectors, c_mstrRefreshOffPageConnectorsLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsRefreshOffPageConnectors))
                                ProcessROPCTask()
                            Case c_mstrSetMultiMap, c_mstrSetMultiMapLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsSetMultiMap))
                                ProcessSetMultiMapTask(enc)
                            Case c_mstrExportToXMLHierarchy, c_mstrExportToXMLHierarchyLong
                                ' Gated tasks run only when the current activation type allows the
                                ' given functional area. When it does not, the message names the
                                ' task type and the activation type, and the handler is skipped.
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToXMLHierarchy, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToXMLHierarchy))
                                    ProcessExportToXMLHierarchyTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrExportToXMLCatalogue, c_mstrExportToXMLCatalogueLong
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToXMLCatalogue, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToXMLCatalogue))
                                    ProcessExportToXMLCatalogueTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrExportToProject, c_mstrExportToProjectLong
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToProject, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToProject))
                                    ProcessExportToProjectTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrApplyTransform, c_mstrApplyTransformLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsApplyTransform))
                                ProcessApplyTransformTask(enc)
                            Case c_mstrReplaceHyperlinks, c_mstrReplaceHyperlinksLong
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceHyperlink, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsReplaceHyperlinks))
                                    ProcessReplaceHyperlinksTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrSetIntranet, c_mstrSetIntranetLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsSetIntranet))
                                ProcessSetIntranetTask(enc)
                            Case c_mstrRefreshExcelFiles, c_mstrRefreshExcelFilesLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsRefreshExcelFiles))
                                ProcessRefreshExcelFilesTask(enc)
                            Case c_mstrReplaceData, c_mstrReplaceDataLong
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceData, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsReplaceData))
                                    ProcessReplaceDataTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrGeneratePlanningChart, c_mstrGeneratePlanningChartLong
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GeneratePlanningChart, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToPlanningChart))
                                    ProcessExportToPlanningChartTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrGenerateProcessHierarchy, c_mstrGenerateProcessHierarchyLong
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GenerateProcessHierarchy, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToProcessHierarchy))
                                    ProcessExportToProcessHierarchyTask(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            ' Both upgrade types share one handler. The Boolean decides whether
                            ' the upgraded maps are saved.
                            Case c_mstrUpgradeWithoutSave
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsUpgradeWithoutSave))
                                ProcessUpgradeTask(False)
                            Case c_mstrUpgradeWithSave
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsUpgradeWithSave))
                                ProcessUpgradeTask(True)
                            Case c_mstrImportFromVisio
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsImportFromVisio))
                                ProcessImportFromVisioTask(enc)
                            Case c_mstrExportToExcelSingleFile
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToExcelSingleFile))
                                ProcessExportToExcelSingleFile(enc)
                            Case c_mstrExportToVisio
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToVisio))
                                ProcessExportToVisio()
                            Case c_mstrExportToMultipleExcel
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsExportToMultipleExcel))
                                ProcessExportToMultipleExcel()
                            Case c_mstrImportFromCatalogue
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ImportFromXMLCatalogue, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsImportFromCatalogue))
                                    ProcessImportFromCatalogue(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            ' IMPORTFROMEXCEL takes its folder from the last SetMultiMapRoot task
                            ' run by this instance, not from its own attributes.
                            Case c_mstrImportExcelFiles, c_mstrImportExcelFilesLong
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsImportExcelFiles))
                                ProcessImportExcelFilesTask(enc)
                            Case c_mstrSetScopeByExclude
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsSetScopeByExclude))
                                ProcessSetScopeByExclude(enc)
                            Case c_mstrSetScopeByInclude
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsSetScopeByInclude))
                                ProcessSetScopeByInclude(enc)
                            Case c_mstrImportProperties
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineTaskIsImportProperties))
                                ProcessImportPropertiesTask(enc)
                            Case c_mstrGenerateSinglePageModel
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineGenerateSinglePageModel))
                                ProcessGenerateSinglePageModel(enc)
                            Case c_mstrRefreshLevels
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineRefreshLevels))
                                ProcessRefreshLevels()
                            Case c_mstrChangeOverallApprovalStatus
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineChangeOverallApprovalStatus))
                                ProcessChangeOverallApprovalStatus(enc)
                            ' SIMULATE and REFRESHPROCESSMETRICS are both gated on the
                            ' ProcessMetrics functional area.
                            Case c_mstrSimulate
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ProcessMetrics, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSimulate))
                                    ProcessSimulate()
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrLoadAllMaps
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineLoadAllMaps))
                                ProcessLoadAllMaps()
                            Case c_mstrRefreshInheritance
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineRefreshInheritance))
                                ProcessRefreshInheritance()
                            Case c_mstrLockForApproval
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineLockForApproval))
                                ProcessLockForApproval(enc)
                            Case c_mstrDisplayProperties
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineDisplayProperties))
                                ProcessDisplayProperties(enc)
                            Case c_mstrSynchroniseDataManager
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.DataManager, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSynchroniseDataManager))
                                    ProcessSynchroniseDataManager(enc)
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrRefreshProcessMetrics
                                If ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ProcessMetrics, mActivationType) Then
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineRefreshProcessMetrics))
                                    ProcessRefreshMetricsServerLevel()
                                Else
                                    gEventProgress.ReportEvent("Task " & UCase(CStr(enc.Item(UCase(c_mstrTaskArgumentType)))) & " is not valid for activation type " & mActivationType.ToString, ProcessNavigatorConstants.enumMessageType.trException)
                                End If
                            Case c_mstrResetLibraryFiles
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineResetLibraryFiles))
                                ProcessResetLibraryFiles(enc)
                            ' An unrecognised Type value is reported by putting the attribute name
                            ' "Type" into the ArgNotValid resource text at its %Argument%
                            ' placeholder.
                            Case Else
                                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineArgNotValid), c_mstrArgumentSearchString, c_mstrTaskArgumentType, 1, -1, CompareMethod.Text))
                        End Select
                    Else
                        ' A Task without a Type attribute is reported with the same placeholder
                        ' replacement, using the ArgNotSpecified text.
                        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineArgNotSpecified), c_mstrArgumentSearchString, c_mstrTaskArgumentType, 1, -1, CompareMethod.Text))
                    End If
                Else
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineUnableToParseAttributes))
                End If
            Else
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNoAttributes))
            End If
        Else
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineNotATaskTag))
        End If
    End Sub

    ''' <summary>
    ''' Loads the maps, then refreshes off-page connector links in the style stored in the registry
    ''' value "OPC Style", which defaults to 1 when unset. The value is cast to enumOPCStyle, and a
    ''' value that matches neither case refreshes nothing.
    ''' </summary>
    Private Sub ProcessROPCTask()
        Dim opc As clsOpc

        PublicationEventSource.Log.RefreshOffPageConnectors()
        LoadDocuments()

        opc = New clsOpc

        Select Case CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Style", 1), AssemblyConstants.enumOPCStyle)
            Case AssemblyConstants.enumOPCStyle.trMultipleOPCs
                opc.RefreshOpcLinks()
            Case AssemblyConstants.enumOPCStyle.trSingleOPC
                opc.RefreshOpcLinks2()
        End Select
    End Sub

    ''' <summary>
    ''' Only loads the documents. A task set can use it to have maps loaded before tasks that do not
    ''' load maps themselves.
    ''' </summary>
    Private Sub ProcessLoadAllMaps()
        LoadDocuments()
    End Sub

    ''' <summary>
    ''' The SimulateAndAggregate instance is created before loading, but SimEntryPoint runs only
    ''' after LoadDocuments has filled the map collection.
    ''' </summary>
    Private Sub ProcessSimulate()
        Dim simToBe As SimulateAndAggregate

        simToBe = New SimulateAndAggregate

        LoadDocuments()
        simToBe.SimEntryPoint(False)
    End Sub

    ''' <summary>
    ''' Logs the event, loads the maps and then renumbers levels over the loaded maps through
    ''' RefreshLevels.
    ''' </summary>
    Private Sub ProcessRefreshLevels()
        PublicationEventSource.Log.RefreshLevels()
        Dim autoNumber As New RefreshLevels

        LoadDocuments()
        autoNumber.RefreshLevels()
    End Sub

    ''' <summary>
    ''' Inheritance is applied only after LoadDocuments, so it covers the maps loaded for the
    ''' current multi-map root.
    ''' </summary>
    Private Sub ProcessRefreshInheritance()
        Dim inherit As clsInherit

        inherit = New clsInherit
        LoadDocuments()
        inherit.PerformInheritance()
    End Sub

    ''' <summary>
    ''' We want to 
    ''' - do the CreatePSRSimToBeTable simulation for each mmr.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcessRefreshMetricsServerLevel()
        ' The server-level refresh consists only of the per-folder metrics run below.
        Me.ProcessRefreshProcessMetrics()
    End Sub

    ''' <summary>
    ''' Runs one simulation for each immediate subfolder of the current multi-map root. For each one
    ''' it points the root at the subfolder, loads its maps, runs SimulateAndAggregate with
    ''' CreatePSR and WriteToMaps, and collects the instance. It then restores the root and builds
    ''' the PCR and PTR reports from the whole collection. For a root C:\Maps with subfolders A and
    ''' B, two simulations run and both feed the reports. A failed simulation is reported and left
    ''' out of the collection.
    ''' </summary>
    Private Sub ProcessRefreshProcessMetrics()
        'Save name of MMR in a string variable
        Dim savedMMR As String = ProcessNavigatorSupport.MultiMapRoot(True)

        'Set MMR to each child level folder/Loop start
        gEventProgress.RaiseDisplayProgressMessage("Initialise Simulation Objects", ProcessNavigatorConstants.MessageStatus.trLow)

        'List of Simulates
        Dim simList As New Collection(Of SimulateAndAggregate)

        'Set MMR to
        gEventProgress.RaiseDisplayProgressMessage("Set Multi-map Root " & savedMMR, ProcessNavigatorConstants.MessageStatus.trLow)
        ' GetDirectories is not recursive, so only the first level of subfolders becomes a run.
        ' Maps stored directly in the root are not simulated as a run of their own.
        Dim currentMMR As New IO.DirectoryInfo(ProcessNavigatorSupport.MultiMapRoot(True))
        Dim subDirList() As IO.DirectoryInfo = currentMMR.GetDirectories

        ' The user-interface steps run only when the program is not in non-interactive mode.
        ' ProcessFileChanges stays False across all the root switches and is set back to True at
        ' the end or in the Catch below.
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            'Turn Process File Changes off
            gEventProgress.RaiseDisplayProgressMessage("Turn off Process File Changes", ProcessNavigatorConstants.MessageStatus.trLow)
            ' This is turned back on at the end of the method. An exception thrown outside
            ' the per-folder Try, for example from LoadDocuments, turns it back on and
            ' restores the root before it propagates.
            gfrmMainMDI.ProcessFileChanges = False

            'Select/Uncheck all Maps
            ListViewSelectAndCheckAll(gfrmMainMDI.lvwMaps, False)

            'Sync LoadStatus
            gfrmMainMDI.SyncLoadStatusWithCheckStatus()
        End If

        Try
        For Each subDir As IO.DirectoryInfo In subDirList
            'Set MMR to
            gEventProgress.RaiseDisplayProgressMessage("Set MMR to " & subDir.FullName, ProcessNavigatorConstants.MessageStatus.trLow)
            ' Setting the root here changes what the following InitialiseMapsList and
            ' LoadDocuments calls see, which is how each run covers only its own subfolder.
            ProcessNavigatorSupport.MultiMapRoot(True) = subDir.FullName

            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                'Initialise Maps List
                gEventProgress.RaiseDisplayProgressMessage("Initialise Maps List", ProcessNavigatorConstants.MessageStatus.trLow)
                gfrmMainMDI.InitialiseMapsList()
            End If


            'Load Documents
            gEventProgress.RaiseDisplayProgressMessage("Load Documents", ProcessNavigatorConstants.MessageStatus.trLow)
            ' LoadDocuments sits outside the inner Try, so a load failure is not reported per
            ' folder. It goes to the outer Catch, which restores the root and rethrows.
            LoadDocuments()

            ' A simulation failure in one folder is reported and the loop goes on to the next
            ' folder. That instance is not added, because the Add comes after SimEntryPoint.
            Try
                'Perform the comparison and write to maps.
                Dim simToBe As New SimulateAndAggregate
                ' Both flags are set before SimEntryPoint: CreatePSR and WriteToMaps are switched
                ' on for every folder's run.
                simToBe.CreatePSR = True
                simToBe.WriteToMaps = True
                simToBe.SimEntryPoint(False)
                ' Only simulations that completed without an exception are added, so the reports
                ' cover the successful folders only.
                simList.Add(simToBe) 'Add to collection.

                If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                    'Select/Uncheck all Maps
                    gEventProgress.RaiseDisplayProgressMessage("Select and Uncheck All Maps", ProcessNavigatorConstants.MessageStatus.trLow)
                    ListViewSelectAndCheckAll(gfrmMainMDI.lvwMaps, False)
                End If

            Catch exp As Exception
                gEventProgress.RaiseUnanticipatedException("Unanticipated Exception in As-Is to To-Be Comparison", exp)
            End Try


        Next
        Catch
            ProcessNavigatorSupport.MultiMapRoot(True) = savedMMR
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                gfrmMainMDI.ProcessFileChanges = True
            End If
            Throw
        End Try
        'Loop end

        'Set MMR back to
        ProcessNavigatorSupport.MultiMapRoot(True) = savedMMR

        ' After the loop the restored root's maps list is rebuilt and every map is unchecked, so
        ' the load status matches what the user sees before the reports run.
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            'Initialise Maps List
            gEventProgress.RaiseDisplayProgressMessage("Initialise Maps List 2", ProcessNavigatorConstants.MessageStatus.trLow)
            gfrmMainMDI.InitialiseMapsList()

            'Select/Uncheck all Maps
            ListViewSelectAndCheckAll(gfrmMainMDI.lvwMaps, False)

            'Sync LoadStatus
            gfrmMainMDI.SyncLoadStatusWithCheckStatus()
        End If

        'Invoke the code that generates the report
        Dim simReport As New SimulateAndAggregate
        ' A new SimulateAndAggregate produces both reports from the collected per-folder
        ' instances. With no subfolders, or with every simulation failed, simList is empty.
        gEventProgress.RaiseDisplayProgressMessage("Generate Reports", ProcessNavigatorConstants.MessageStatus.trLow)
        simReport.SimReportPCR(simList)
        simReport.SimReportPTR(simList)

        'Set MMR back to
        ProcessNavigatorSupport.MultiMapRoot(True) = savedMMR

        ' The maps list is rebuilt once more for the restored root, and file-change processing,
        ' turned off before the loop, is switched back on.
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            'Initialise Maps List
            gEventProgress.RaiseDisplayProgressMessage("Initialise Maps List 3", ProcessNavigatorConstants.MessageStatus.trLow)
            gfrmMainMDI.InitialiseMapsList()

            'Turn Process File Changes back on()
            gfrmMainMDI.ProcessFileChanges = True
        End If

    End Sub

    ''' <summary>
    ''' Filenames holds map paths separated by "|", for example "C:\a.vsd|C:\b.vsd". Each path
    ''' is added to Maps, then gets a lock-for-approval load-time action that is
    ''' saved straight away. Paths that are not of map document type are ignored.
    ''' </summary>
    Private Sub ProcessLockForApproval(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        'As this could change the state, make this the first and only action for this documents current load cycle.
        Dim blnArgumentDefinitionsValid As Boolean

        ' Maps that get the lock-for-approval action are looked up in gProcessObjects.Maps by path
        ' as they are handled.
        Dim CollOfMaps As New System.Collections.ObjectModel.Collection(Of Map)

        'Check that the task arguments have been specified.
        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colLockForApprovalArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineLockForApproval))

            'Perform the Lock for approval operation
            Dim listOfNodeUniqueIDs() As String
            ' The attribute value is split on "|" into separate paths. A value with no separator
            ' gives one path, and each path is handled on its own.
            listOfNodeUniqueIDs = encTaskAttributes(c_mstrLockForApprovalTaskArgumentFilenames).ToString.Split(MULTIPLE_FILENAMES_SPLIT_CHAR)
            Dim smCount As Integer
            ' GetUpperBound(0) is the last index, so a list of two paths gives indexes 0 and 1.
            For smCount = 0 To listOfNodeUniqueIDs.GetUpperBound(0)
                ' The same string is used for the type check, the Add and the Item
                ' lookup, so the key used to fetch the map matches the key it was added under.
                Select Case gProcessObjects.GetPNDocumentType(listOfNodeUniqueIDs(smCount))
                    Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                        gProcessObjects.Maps.Add(listOfNodeUniqueIDs(smCount))
                        Dim smap As Map = gProcessObjects.Maps.Item(listOfNodeUniqueIDs(smCount))
                        ' The action is added and saved at once for each map, so it is stored per
                        ' file before the next path is handled.
                        smap.AddLockForApprovalLoadTimeAction()
                        smap.SaveLoadTimeActions()
                End Select
            Next

        End If
    End Sub

    ''' <summary>
    ''' Resets library files across the sandpit, prelive and live map stores after checking that all
    ''' four arguments are present. ReportOnly defaults to True, and any conversion failure leaves
    ''' it True, so "yes", which CBool cannot convert, becomes a report-only run. The three root
    ''' paths are passed to ResetLibraryFiles as given, and ResetFiles does the work.
    ''' </summary>
    Private Sub ProcessResetLibraryFiles(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnReportOnly As Boolean
        Dim rlf As ResetLibraryFiles

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colResetLibraryFilesArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineResetLibraryFiles))

            blnReportOnly = True
            Try
                ' CBool accepts "True", "False" and numeric strings, such as "0", which gives
                ' False. Any other text throws, the empty Catch swallows the error, and the True
                ' default stays.
                blnReportOnly = CBool(encTaskAttributes(UCase(c_mstrResetLibraryFilesTaskArgumentReportOnly)))
            Catch exp As Exception
            End Try

            rlf = New ResetLibraryFiles(CStr(encTaskAttributes(UCase(c_mstrResetLibraryFilesTaskArgumentSandpitRoot))), _
                                          CStr(encTaskAttributes(UCase(c_mstrResetLibraryFilesTaskArgumentPreliveRoot))), _
                                          CStr(encTaskAttributes(UCase(c_mstrResetLibraryFilesTaskArgumentLiveRoot))), _
                                          blnReportOnly)
            rlf.ResetFiles()
        End If
    End Sub

    ''' <summary>
    ''' Adds a display-properties load-time action to every map in gProcessObjects.Maps and saves
    ''' each one. This handler does not call LoadDocuments, so it acts on the maps already loaded by
    ''' earlier tasks in the set.
    ''' </summary>
    Private Sub ProcessDisplayProperties(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        'As this could change the state, make this the first and only action for this documents current load cycle.
        Dim blnArgumentDefinitionsValid As Boolean

        Dim CollOfMaps As New System.Collections.ObjectModel.Collection(Of Map)

        'Check that the task arguments have been specified.
        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colDisplayPropertiesArgumentDefinition, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineDisplayProperties))
            'First build a list of maps so that we can unload and loop through. Once you do the unload, the collection of maps changes so the loop winds up
            'enumerating the wrong one. 
            Dim CollMaps As New System.Collections.ObjectModel.Collection(Of Map)

            'Load up the list of maps.
            For Each CurDoc As Map In gProcessObjects.Maps
                CollMaps.Add(CurDoc)
            Next
            For Each m As Map In CollMaps
                ' Each map gets the same Method value, and its actions are saved before the next
                ' map is handled.
                m.AddDisplayPropertiesLoadTimeAction(CStr(encTaskAttributes(UCase(c_mstrDisplayPropertiesTaskArgumentMethod))))
                m.SaveLoadTimeActions()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maps are loaded before clsUpgradeMaps.Upgrade runs. Its second argument is passed as
    ''' Nothing.
    ''' </summary>
    Private Sub ProcessUpgradeTask(ByVal blnWithSave As Boolean)
        Dim upgradeMaps As clsUpgradeMaps

        LoadDocuments()
        upgradeMaps = New clsUpgradeMaps
        upgradeMaps.Upgrade(blnWithSave, Nothing)
    End Sub

    ''' <summary>
    ''' Generates files from the Excel workbooks in the Target folder. This task has no definition
    ''' collection, so Target is read without existence or value checks. An ActivationManager for
    ''' the Analyst Edition is created, but no option-pack check happens here.
    ''' </summary>
    Private Sub ProcessRefreshExcelFilesTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim genFilesFromExcel As GenerateFilesFromExcel
        Dim strTargetPath As String
        Dim i2 As ActivationManager

        i2 = New ActivationManager(trInterface.enumProducts.trAnalystEdition)

        strTargetPath = CStr(encTaskAttributes(UCase("Target")))

        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineRefreshingExcelFiles))
        genFilesFromExcel = New GenerateFilesFromExcel
        genFilesFromExcel.GenerateFilesFromExcelInDirectory(strTargetPath)
    End Sub

    ''' <summary>
    ''' Unlike GENERATEFROMEXCEL, this task is gated on the Excel interface option pack. Its folder
    ''' is mstrImportFromExcelFolder, which a SetMultiMapRoot task earlier in the same instance must
    ''' have set, and which is otherwise Nothing.
    ''' </summary>
    Private Sub ProcessImportExcelFilesTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)

        Dim genFilesFromExcel As GenerateFilesFromExcel
        Dim strTargetPath As String
        Dim i2 As ActivationManager

        i2 = New ActivationManager(trInterface.enumProducts.trAnalystEdition)

        If i2.GetOptionPackStatus(ActivationManager.enumOptionPacks.trAEExcelInterface) Then
            strTargetPath = mstrImportFromExcelFolder

            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineImportExcelFiles))
            genFilesFromExcel = New GenerateFilesFromExcel
            genFilesFromExcel.GenerateFilesFromExcelInDirectory(strTargetPath)
        Else
            gEventProgress.ReportEvent("Refresh Excel Files did not proceed because the current license does not include this option pack.", ProcessNavigatorConstants.enumMessageType.trException)

        End If


    End Sub
    ''' <summary>
    ''' No validation is done: Target is read directly and passed with False to
    ''' RefreshVisioVSDFiles.
    ''' </summary>
    Private Sub ProcessImportFromVisioTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim strTargetPath As String

        'Target is the name of the mm folder to regenerate.
        strTargetPath = CStr(encTaskAttributes(UCase(c_mstrImportFromVisioTaskArgumentTarget)))

        gProcessObjects.RefreshVisioVSDFiles(strTargetPath, False)

    End Sub

    ''' <summary>
    ''' The Source file is read without validation here, even though a Source definition is built
    ''' for this task type, and it is passed with True to GenerateFilesFromCatalogue.
    ''' </summary>
    Private Sub ProcessImportFromCatalogue(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim strSourceFile As String

        strSourceFile = CStr(encTaskAttributes(UCase(c_mstrImportFromCatalogueTaskArgumentSource)))

        GenerateFilesFromCatalogue(strSourceFile, True)
    End Sub

    ''' <summary>
    ''' The target folder is created before the transform writes the output file.
    ''' XsltSettings.Default leaves the document() function and embedded script in the
    ''' stylesheet off, and XmlUrlResolver resolves the stylesheet's includes and imports.
    ''' </summary>
    Private Sub ProcessApplyTransformTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strTargetFile As String
        Dim strSourceFile As String
        Dim strTransformFile As String
        Dim xmlTransform As XslCompiledTransform
        Dim xmlReaderSettings As XsltSettings

        xmlTransform = New XslCompiledTransform

        ' The value checks run only after every required argument has been found. Any failure in
        ' either check ends the task with the reports already made.
        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colApplyTransformArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colApplyTransformArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineApplyingTransform))
                strTargetFile = CStr(encTaskAttributes(UCase(c_mstrApplyTransformTaskArgumentTarget)))
                strSourceFile = CStr(encTaskAttributes(UCase(c_mstrApplyTransformTaskArgumentSource)))
                strTransformFile = CStr(encTaskAttributes(UCase(c_mstrApplyTransformTaskArgumentTransform)))
                PublicationEventSource.Log.ApplyingXSLTTransform(strTransformFile, strSourceFile, strTargetFile)
                gEventProgress.ReportEvent("Source File: " & strSourceFile)
                gEventProgress.ReportEvent("Transform File: " & strTransformFile)
                gEventProgress.ReportEvent("Target File: " & strTargetFile)
                ' Creates the Target folder before Load and Transform, so a new output folder does
                ' not make the write fail.
                FileSupport.CreatePath(FileSupport.GetPath(strTargetFile))
                xmlReaderSettings = XsltSettings.Default
                ' A stylesheet that cannot be compiled throws here. ProcessTaskSet's per-task
                ' handler then reports it, and the Target file is not written.
                xmlTransform.Load(strTransformFile, xmlReaderSettings, New XmlUrlResolver)
                ' The overload that takes two paths reads Source as XML and writes the result to
                ' Target, replacing any existing file.
                xmlTransform.Transform(strSourceFile, strTargetFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only that Target is present. A missing Target gets an explicit message instead of the
    ''' generic argument report alone, and the task stops before maps are loaded.
    ''' </summary>
    Private Sub ProcessExportToProjectTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim strTargetFile As String = ""

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colProjectArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineExportingToProject))
            strTargetFile = CStr(encTaskAttributes(UCase(c_mstrExportToProjectTaskArgumentTarget)))
            LoadDocuments()
            clsExportToProject.ExportToProject(strTargetFile)
        Else
            gEventProgress.ReportEvent("Export to Project did not proceed because the Target attribute was missing", ProcessNavigatorConstants.enumMessageType.trException)
        End If
    End Sub

    ''' <summary>
    ''' Loads the maps, asks gProcessObjects.Maps for a workbook stream for Target, and saves it in
    ''' the format chosen by the file extension. A missing Target is reported, and nothing is
    ''' loaded.
    ''' </summary>
    Private Sub ProcessExportToExcelSingleFile(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim strTargetFile As String

        Dim workbookStream As Stream
        Dim fiTarget As FileInfo
        Dim strErrorMessage As String = ""

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colExcelSingleFileArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineExportingToExcelSingleFile))
            strTargetFile = CStr(encTaskAttributes(UCase(c_mstrExportToExcelSingleFileTaskArgumentTarget)))
            LoadDocuments()
            workbookStream = gProcessObjects.Maps.ExportToExcel(strTargetFile)

            'get the extension to identify the proper saveformat argument for SaveWorkbookToFile
            fiTarget = New FileInfo(strTargetFile)

            ' The extension is compared exactly, so only ".xls" and ".xlsx" choose a save format.
            ' For any other extension, neither save call runs and strErrorMessage stays "".
            If fiTarget.Extension = ".xls" Then
                strErrorMessage = FileSupport.SaveWorkbookToFile(workbookStream, strTargetFile, FileSupport.enumOfficeFileFormat.trFFExcel1997)
            ElseIf fiTarget.Extension = ".xlsx" Then
                strErrorMessage = FileSupport.SaveWorkbookToFile(workbookStream, strTargetFile, FileSupport.enumOfficeFileFormat.trFFExcel2007)
            End If

            ' A non-empty message from SaveWorkbookToFile produces a general error report. The
            ' message text itself is not included.
            If strErrorMessage <> "" Then
                gEventProgress.ReportEvent("An general error has occurred while exporting to Excel.")
            End If


        Else
            gEventProgress.ReportEvent("Export to Excel did not proceed because the Target attribute was missing", ProcessNavigatorConstants.enumMessageType.trException)
        End If

    End Sub


    ''' <summary>
    ''' Creates the Target folder, loads the maps and has E2EGenerator write the single-page model
    ''' to Target, calling GenerateE2EDiagram with False.
    ''' </summary>
    Private Sub ProcessGenerateSinglePageModel(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim strTargetFile As String = ""
        Dim e2eGD As E2EGenerator

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colGenerateSinglePageModelArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineGenerateSinglePageModel))
            strTargetFile = CStr(encTaskAttributes(UCase(c_mstrGenerateSinglePageModelTaskArgumentTarget)))
            FileSupport.CreatePath(FileSupport.GetPath(strTargetFile))
            LoadDocuments()
            e2eGD = New E2EGenerator
            e2eGD.FullPathAndFileName = strTargetFile
            e2eGD.GenerateE2EDiagram(False)
        Else
            gEventProgress.ReportEvent("Generate Single Page Model did not proceed because the Target attribute was missing", ProcessNavigatorConstants.enumMessageType.trException)
        End If

    End Sub


    ''' <summary>
    ''' Loads the maps and runs clsExport with the trMultipleExcel format. No arguments are read,
    ''' and no definitions are checked.
    ''' </summary>
    Private Sub ProcessExportToMultipleExcel()
        Dim export As clsExport

        LoadDocuments()
        export = New clsExport
        export.Export(ProcessNavigatorConstants.ExportFormats.trMultipleExcel)
    End Sub

    ''' <summary>
    ''' Loads the maps and runs clsExport with the trVisio format. No task arguments are read.
    ''' </summary>
    Private Sub ProcessExportToVisio()
        Dim export As clsExport

        LoadDocuments()
        export = New clsExport
        export.Export(ProcessNavigatorConstants.ExportFormats.trVisio)
    End Sub

    ''' <summary>
    ''' After both checks pass, it loads the maps, creates the Target folder and writes the XML
    ''' catalogue. It then optionally updates the list of HTML in the same folder.
    ''' GenerateListOfHTML defaults to True.
    ''' </summary>
    Private Sub ProcessExportToXMLCatalogueTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strTargetFile As String
        Dim blnGenerateListOfHtml As Boolean = True

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colXMLCatalogueArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colXMLCatalogueArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineExportingToXMLCatalogue))
                strTargetFile = CStr(encTaskAttributes(UCase(c_mstrExportToXMLCatalogueTaskArgumentTarget)))

                ' An absent GenerateListOfHTML means True. A present value goes through CBool, so
                ' "false" or "0" turns the list update off.
                If encTaskAttributes.Contains(UCase(c_mstrExportToXMLCatalogueTaskArgumentGenerateListOfHTML)) Then
                    blnGenerateListOfHtml = CBool(encTaskAttributes(UCase(c_mstrExportToXMLCatalogueTaskArgumentGenerateListOfHTML)))
                Else
                    blnGenerateListOfHtml = True
                End If

                PublicationEventSource.Log.ExportingToCatalogueXML(strTargetFile)
                LoadDocuments()
                FileSupport.CreatePath(FileSupport.GetPath(strTargetFile))
                gProcessObjects.WriteXMLCatalogue(strTargetFile)

                If blnGenerateListOfHtml Then
                    ' A failure while updating the list of HTML is reported as unanticipated but
                    ' does not fail the task, because the catalogue has already been written.
                    Try
                        gProcessObjects.UpdateListOfHTML(FileSupport.GetPath(strTargetFile))
                    Catch ex As Exception
                        gEventProgress.RaiseUnanticipatedException("Failure creating listofhtml.xml for deleting obsolete html", ex)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces hyperlink text across the loaded maps with clsFileUpdate.ReplaceHyperlink. The maps
    ''' are loaded only on this instance's first ReplaceHyperlinks task, so later ones in the run
    ''' reuse what is loaded.
    ''' </summary>
    Private Sub ProcessReplaceHyperlinksTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strSearchFor As String
        Dim strReplaceWith As String
        Dim blnMatchCase As Boolean
        Dim clsFileUpdate As clsFileUpdate

        'Only need to do this once.
        Static blnFirstTime As Boolean = True

        ' The Static flag keeps its value between calls on the same instance. LoadDocuments runs
        ' on the first call even if validation then fails, and is skipped on every later call.
        If blnFirstTime Then LoadDocuments()

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colReplaceHyperlinksArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colReplaceHyperlinksArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                strSearchFor = CStr(encTaskAttributes(UCase(c_mstrReplaceHyperlinksSearchFor)))
                strReplaceWith = CStr(encTaskAttributes(UCase(c_mstrReplaceHyperlinksReplaceWith)))
                ' MatchCase is required. CBool turns "true" or "1" into True, and text it cannot
                ' convert throws before any replacement starts.
                blnMatchCase = CBool(encTaskAttributes(UCase(c_mstrReplaceHyperlinksMatchCase)))
                clsFileUpdate = New clsFileUpdate
                clsFileUpdate.ReplaceHyperlink(strSearchFor, strReplaceWith, blnMatchCase)
            End If
        End If
        ' Cleared after the first call whatever the outcome, so a failed first task still counts
        ' as the one that loaded the maps.
        blnFirstTime = False
    End Sub

    ''' <summary>
    ''' Replaces or sets a property on shapes of a given type through clsDataReplace. All arguments
    ''' are read and converted before LoadDocuments, so a conversion error stops the task before
    ''' maps load. The optional Nodes and ChangeFlagProperty are passed as "" when absent.
    ''' </summary>
    Private Sub ProcessReplaceDataTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strShapeType As String
        Dim strPropertyName As String
        Dim strSearchFor As String
        Dim strReplaceWith As String
        Dim blnMatchCase As Boolean
        Dim blnForceCreate As Boolean
        Dim strNodes As String = ""
        Dim strChangeFlagProperty As String = ""

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colReplaceDataArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colReplaceDataArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineReplacingData))
                strShapeType = CStr(encTaskAttributes(UCase(c_mstrReplaceDataShapeType)))
                strPropertyName = CStr(encTaskAttributes(UCase(c_mstrReplaceDataPropertyName)))

                ' SearchFor may be absent. String.Empty is then passed on, and clsDataReplace
                ' receives an empty search text.
                If encTaskAttributes.Contains(UCase(c_mstrReplaceHyperlinksSearchFor)) Then
                    strSearchFor = CStr(encTaskAttributes(UCase(c_mstrReplaceHyperlinksSearchFor)))
                Else
                    strSearchFor = String.Empty
                End If

                strReplaceWith = CStr(encTaskAttributes(UCase(c_mstrReplaceHyperlinksReplaceWith)))
                blnMatchCase = CBool(encTaskAttributes(UCase(c_mstrReplaceHyperlinksMatchCase)))
                ' ForceCreate is required. It is converted with CBool like MatchCase and passed
                ' unchanged.
                blnForceCreate = CBool(encTaskAttributes(UCase(c_mstrReplaceDataForceCreate)))

                If encTaskAttributes.Contains(UCase(c_mstrReplaceDataNodes)) Then
                    strNodes = CStr(encTaskAttributes(UCase(c_mstrReplaceDataNodes)))
                End If

                If encTaskAttributes.Contains(UCase(c_mstrReplaceDataChangeFlagProperty)) Then
                    strChangeFlagProperty = CStr(encTaskAttributes(UCase(c_mstrReplaceDataChangeFlagProperty)))
                End If


                ' Maps are loaded only after every argument has been read, just before the
                ' replacement runs.
                LoadDocuments()
                Dim clsDataReplace As New clsDataReplace
                clsDataReplace.ReplaceData(strShapeType, strPropertyName, strSearchFor, strReplaceWith, blnMatchCase, blnForceCreate, strNodes, strChangeFlagProperty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Synchronises every Data Manager file in ExcelFilePath first, then loads the maps and imports
    ''' properties from the same folder. The synchronisation comes before LoadDocuments, so the
    ''' import reads the folder after it has been synchronised.
    ''' </summary>
    Private Sub ProcessImportPropertiesTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)

        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strSyncFolderName As String

        Dim dmSync As DataManager

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colImportPropertiesArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colImportPropertiesArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineImportProperties))

                'Synchronise the Data Manager in the appropriate way.
                strSyncFolderName = CStr(encTaskAttributes(UCase(c_mstrImportPropertiesExcelFilePath)))
                dmSync = New DataManager
                dmSync.SynchroniseAllFilesInFolder(strSyncFolderName)

                LoadDocuments()

                Dim genFilesFromExcel As New GenerateFilesFromExcel
                ' ImportProperties gets an empty first argument, True, and the same folder that
                ' was synchronised.
                genFilesFromExcel.ImportProperties("", True, strSyncFolderName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Configures a DataManager from Source and the optional MatchingMethod,
    ''' AlternateTextColumnName and DirectionOverride, then synchronises. Absent options stay "",
    ''' and an empty DirectionOverride selects the Visio-only direction.
    ''' </summary>
    Private Sub ProcessSynchroniseDataManager(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)

        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean

        Dim strSource As String
        Dim strMatchingMethod As String = ""
        Dim strDirectionOverride As String = ""
        Dim strAlternateTextColumnName As String = ""
        Dim dmSync As DataManager


        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colSynchroniseDataManagerArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colSynchroniseDataManagerArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSynchroniseDataManager))

                'Synchronise the Data Manager in the appropriate way.
                strSource = CStr(encTaskAttributes(UCase(c_mstrSynchroniseDataManagerTaskArgumentSource)))
                'Each optional argument is read in its own Try block so that the original default behaviour applies if the argument is missing.
                'Older task files may not contain all the arguments, e.g. MatchingMethod, and this must not cause the task to fail.
                Try
                    strMatchingMethod = CStr(encTaskAttributes(UCase(c_mstrSynchroniseDataManagerTaskArgumentMatchingMethod)))

                Catch ex As Exception
                End Try

                'This should not ideally be inside the regular Try block because we need matchingmethod to work especially because if we set 
                ' the import direction to import, but the MatchingMethod to SelectedText, then currently, the code treats it as a telephone
                'method match.
                Try
                    strAlternateTextColumnName = CStr(encTaskAttributes(UCase(c_mstrSynchroniseDataManagerTaskArgumentAlternateTextColumnName)))
                Catch ex As Exception
                End Try

                Try
                    strDirectionOverride = CStr(encTaskAttributes(UCase(c_mstrSynchroniseDataManagerTaskArgumentDirectionOverride)))
                Catch ex As Exception
                End Try

                dmSync = New DataManager
                ' The source workbook path is set before Synchronise, together with the matching
                ' options.
                dmSync.FullPathAndFileName = strSource
                dmSync.MatchingMethod = strMatchingMethod
                dmSync.AlternateTextColumnName = strAlternateTextColumnName

                ' Codes: "0" is Visio only, "1" is Excel only and "2" is both ways. Anything else,
                ' including "" when the argument is absent or "3", falls back to Visio only.
                Select Case strDirectionOverride
                    Case "0"
                        dmSync.DirectionOverride = ProcessNavigatorConstants.enumDMSyncDirection.trToVisioOnly
                    Case "1"
                        dmSync.DirectionOverride = ProcessNavigatorConstants.enumDMSyncDirection.trToExcelOnly
                    Case "2"
                        dmSync.DirectionOverride = ProcessNavigatorConstants.enumDMSyncDirection.trBiDirectional
                    Case Else
                        dmSync.DirectionOverride = ProcessNavigatorConstants.enumDMSyncDirection.trToVisioOnly
                End Select

                dmSync.Synchronise()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the years with CInt and RowRecurrence with CBool, creates the Target folder, loads
    ''' the maps and generates the planning chart with GeneratePlanningChart(False). For
    ''' StartYear="2020" and EndYear="2024", the generator receives 2020 and 2024.
    ''' </summary>
    Private Sub ProcessExportToPlanningChartTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strTargetFile As String
        Dim intStartYear As Integer
        Dim intEndYear As Integer
        Dim blnRowRecurrence As Boolean
        Dim pcGenerator As PlanningChartGenerator

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colPlanningChartArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colPlanningChartArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineExportingToPlanningChart))
                strTargetFile = CStr(encTaskAttributes(UCase(c_mstrExportToPlanningChartTaskArgumentTarget)))
                intStartYear = CInt(encTaskAttributes(UCase(c_mstrExportToPlanningChartTaskArgumentStartYear)))
                intEndYear = CInt(encTaskAttributes(UCase(c_mstrExportToPlanningChartTaskArgumentEndYear)))
                blnRowRecurrence = CBool(encTaskAttributes(UCase(c_mstrExportToPlanningChartTaskArgumentRowRecurrence)))
                FileSupport.CreatePath(FileSupport.GetPath(strTargetFile))
                LoadDocuments()
                pcGenerator = New PlanningChartGenerator(strTargetFile, intStartYear, intEndYear, blnRowRecurrence)
                pcGenerator.GeneratePlanningChart(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After validation it creates the Target folder, loads the maps and has clsProcessHierarchy
    ''' write the hierarchy to Target, calling GenerateProcessHierarchy with False.
    ''' </summary>
    Private Sub ProcessExportToProcessHierarchyTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strTargetFile As String
        Dim phGenerator As clsProcessHierarchy

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colProcessHierarchyArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colProcessHierarchyArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineExportingToProcessHierarchy))
                strTargetFile = CStr(encTaskAttributes(UCase(c_mstrExportToProcessHierarchyTaskArgumentTarget)))
                FileSupport.CreatePath(FileSupport.GetPath(strTargetFile))
                LoadDocuments()
                phGenerator = New clsProcessHierarchy
                phGenerator.FullPathAndFileName = strTargetFile
                phGenerator.GenerateProcessHierarchy(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the loaded maps as hierarchical XML with gProcessObjects.WriteXml. The Target folder
    ''' is created after loading and before writing.
    ''' </summary>
    Private Sub ProcessExportToXMLHierarchyTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strTargetFile As String

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colXMLHierarchyArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colXMLHierarchyArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineExportingToXMLHierarchy))
                strTargetFile = CStr(encTaskAttributes(UCase(c_mstrExportToXMLHierarchyTaskArgumentTarget)))
                PublicationEventSource.Log.ExportingToHierarchyXML(strTargetFile)
                LoadDocuments()
                FileSupport.CreatePath(FileSupport.GetPath(strTargetFile))
                gProcessObjects.WriteXml(strTargetFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues an approval-status change on each node named in ListOfNodeUniqueIDs, then saves each
    ''' affected map once. Maps are not loaded here, so only nodes in the maps already loaded can
    ''' match. Every ID is compared with every loaded node, so the work grows with the number of IDs
    ''' times the number of nodes.
    ''' </summary>
    Private Sub ProcessChangeOverallApprovalStatus(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        'As this could change the state, make this the first and only action for this documents current load cycle.
        Dim blnArgumentDefinitionsValid As Boolean

        Dim CollOfMaps As New System.Collections.ObjectModel.Collection(Of Map)

        'Check that the task arguments have been specified.
        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colChangeOverallApprovalStatusArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineChangeOverallApprovalStatus))

            Dim listOfNodeUniqueIDs() As String
            ' Entries have the form map path, "!" and UniqueID, split on NODES_SPLIT_CHAR.
            ' "C:\Maps\A.vsd!42" matches node 42 of that map.
            listOfNodeUniqueIDs = encTaskAttributes(c_mstrChangeOverallApprovalStatusTaskArgumentListOfNodeUniqueIDs).ToString.Split(NODES_SPLIT_CHAR)
            Dim nodeCount As Integer
            For nodeCount = 0 To listOfNodeUniqueIDs.GetUpperBound(0)

                For Each nCheck As Node In gProcessObjects.Maps.Nodes
                    ' Both sides are lower-cased, so the letter case of the path or ID in the task
                    ' file does not affect the match.
                    If (nCheck.ParentMap.FullPathAndFileName & "!" & nCheck.UniqueID).ToLower = listOfNodeUniqueIDs(nodeCount).ToLower Then
                        nCheck.ParentMap.AddChangeOverallApprovalStatusLoadTimeAction(encTaskAttributes(c_mstrChangeOverallApprovalStatusTaskArgumentApprovalStatusProperties).ToString, _
                                                                                  encTaskAttributes(c_mstrChangeOverallApprovalStatusTaskArgumentApprovedDesignator).ToString, _
                                                                                  CBool(encTaskAttributes(c_mstrChangeOverallApprovalStatusTaskArgumentIncrementVersion)), _
                                                                                  CBool(encTaskAttributes(c_mstrChangeOverallApprovalStatusTaskArgumentIncrementRevision)), _
                                                                                  nCheck.UniqueID)
                        ' A map with several matching nodes is added only once, so it is saved
                        ' once with all its queued actions.
                        If Not CollOfMaps.Contains(nCheck.ParentMap) Then
                            CollOfMaps.Add(nCheck.ParentMap)
                        End If


                    End If
                Next
            Next
        End If
        ' Runs even when validation failed. CollOfMaps is then empty, and nothing is saved.
        For Each m As Map In CollOfMaps
            m.SaveLoadTimeActions()
        Next
    End Sub

    ''' <summary>
    ''' Stores the Search text in the "SetScopeByExclude" registry value. It stays there until
    ''' ProcessTaskSet clears it at the end of the set.
    ''' </summary>
    Private Sub ProcessSetScopeByExclude(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim strSearch As String

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colSetScopeByExcludeArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSetScopeByExclude))
            With encTaskAttributes
                strSearch = CStr(.Item(UCase(c_mstrSetScopeByExcludeArgumentSearch)))
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByExclude", strSearch)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Stores the Search text in the "SetScopeByInclude" registry value. It stays there until
    ''' ProcessTaskSet clears it at the end of the set.
    ''' </summary>
    Private Sub ProcessSetScopeByInclude(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim strSearch As String

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colSetScopeByIncludeArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSetScopeByInclude))
            With encTaskAttributes
                strSearch = CStr(.Item(UCase(c_mstrSetScopeByIncludeArgumentSearch)))
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByInclude", strSearch)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Records NewFolder for a later IMPORTFROMEXCEL task, then makes it the multi-map root if it
    ''' differs from the current one. In interactive mode it also rebuilds the maps list. A path
    ''' that is too long is reported, and the run continues with the old root.
    ''' </summary>
    Private Sub ProcessSetMultiMapTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim strNewFolder As String

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colSetMultiMapArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSettingMultiMap))
            With encTaskAttributes
                strNewFolder = CStr(.Item(UCase(c_mstrSetMultiMapTaskArgumentNewFolder)))

                'Remember the folder so that the Import from Excel task uses it as its target.
                mstrImportFromExcelFolder = strNewFolder
            End With

            Try
                ' The comparison ignores case, so "c:\maps" against a current "C:\Maps" changes
                ' nothing: no log event and no list rebuild.
                If Not ProcessNavigatorSupport.MultiMapRoot(True).ToUpper = strNewFolder.ToUpper Then
                    PublicationEventSource.Log.SettingMultiMapRoot(strNewFolder)

                    ProcessNavigatorSupport.MultiMapRoot(True) = strNewFolder
                    If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                        gfrmMainMDI.InitialiseMapsList()
                    End If
                End If

            Catch expPathTooLong As PathTooLongException
                gEventProgress.ReportEvent("The Multi-Map root " & strNewFolder & " is too long and cannot be set. " & _
                                           "Command Line Automation will continue with the existing path.", _
                                           ProcessNavigatorConstants.enumMessageType.trException)

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Folder set by ProcessSetMultiMapTask and read by ProcessImportExcelFilesTask. It is Nothing
    ''' until a SetMultiMapRoot task has run on this instance.
    ''' </summary>
    Private mstrImportFromExcelFolder As String

    ''' <summary>
    ''' Validates NewFolder, logs the event and assigns it to the intranet root.
    ''' </summary>
    Private Sub ProcessSetIntranetTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strNewFolder As String

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colSetIntranetArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colSetIntranetArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineSettingIntranet))
                With encTaskAttributes
                    strNewFolder = CStr(.Item(UCase(c_mstrSetIntranetTaskArgumentNewFolder)))
                End With
                PublicationEventSource.Log.SettingIntranetRoot(strNewFolder)

                ProcessNavigatorSupport.Intranet(True) = strNewFolder
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the HTML export options, loads either all maps or only FileName, runs clsExportToHTML,
    ''' and then releases the single file. Options outside the definitions come from optional
    ''' attributes or the registry, and ConvertHyperlinkCircles is also written back to the
    ''' registry. Index and Count only label the single-file log event.
    ''' </summary>
    Private Sub ProcessHTMLTask(ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia)
        Dim clsExportToHTML As clsExportToHTML
        Dim blnArgumentDefinitionsValid As Boolean
        Dim blnArgumentValuesValid As Boolean
        Dim strTargetRoot As String
        Dim blnBackup As Boolean
        Dim strBackupRoot As String
        Dim blnAddHeaderFooter As Boolean
        Dim strHeaderPage As String
        Dim strFooterPage As String
        Dim strAddMetaData As String
        Dim blnIncludePropertyValues As Boolean
        Dim blnMetaDataSingleDescription As Boolean
        Dim blnUseVisio2002MouseOver As Boolean
        Dim blnUseDescriptionMouseOver As Boolean
        Dim blnConvertHyperlinkCircles As Boolean
        Dim blnExportModifiedFilesOnly As Boolean
        Dim strFileName As String = ""
        Dim intIndex As Integer = 1
        Dim intCount As Integer = 0

        blnArgumentDefinitionsValid = ValidateTaskArgumentExistence(colExportToHTMLArgumentDefinitions, encTaskAttributes)
        If blnArgumentDefinitionsValid Then
            blnArgumentValuesValid = ValidateArgumentValues(colExportToHTMLArgumentDefinitions, encTaskAttributes)
            If blnArgumentValuesValid Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineRunningHTML))
                With encTaskAttributes
                    strTargetRoot = CStr(.Item(UCase(c_mstrHTMLTaskArgumentTargetRoot)))
                    blnBackup = CBool(.Item(UCase(c_mstrHTMLTaskArgumentBackup)))
                    strBackupRoot = CStr(.Item(UCase(c_mstrHTMLTaskArgumentBackupRoot)))
                    blnAddHeaderFooter = CBool(.Item(UCase(c_mstrHTMLTaskArgumentAddHeaderFooter)))
                    strHeaderPage = CStr(.Item(UCase(c_mstrHTMLTaskArgumentHeaderPage)))
                    strFooterPage = CStr(.Item(UCase(c_mstrHTMLTaskArgumentFooterPage)))
                    ' AddMetaData is kept as the string "True" or "False". Each later use turns it
                    ' back into a Boolean with CBool.
                    strAddMetaData = CStr(CBool(.Item(UCase(c_mstrHTMLTaskArgumentAddMetaData))))

                    ' Or evaluates both sides. IncludePropertyValues is True only when its value
                    ' is non-empty and true and AddMetaData is True, so AddMetaData="false" with
                    ' IncludePropertyValues="true" gives False.
                    If CStr(.Item(UCase(c_mstrHTMLTaskArgumentIncludePropertyValues))) = "" Or Not CBool(strAddMetaData) Then
                        blnIncludePropertyValues = False
                    Else
                        blnIncludePropertyValues = CBool(.Item(UCase(c_mstrHTMLTaskArgumentIncludePropertyValues)))
                    End If

                    ' When the attribute is absent, the flag keeps its default of False. The same
                    ' AddMetaData rule as for IncludePropertyValues applies when it is present.
                    If .Contains(UCase(c_mstrHTMLTaskArgumentMetaDataSingleDescription)) Then
                        If CStr(.Item(UCase(c_mstrHTMLTaskArgumentMetaDataSingleDescription))) = "" Or Not CBool(strAddMetaData) Then
                            blnMetaDataSingleDescription = False
                        Else
                            blnMetaDataSingleDescription = CBool(.Item(UCase(c_mstrHTMLTaskArgumentMetaDataSingleDescription)))
                        End If
                    End If
                    ' Both mouse-over options are read only when the registered version is
                    ' enumVisioVersion.trVisio2003 or later; otherwise they are False whatever the
                    ' attributes say.
                    If GetRegisteredVisioVersion() >= enumVisioVersion.trVisio2003 Then
                        ' Both attributes are read directly here without a Contains check.
                        blnUseVisio2002MouseOver = CBool(.Item(UCase(c_mstrHTMLTaskArgumentUseVisio2002MouseOver)))
                        blnUseDescriptionMouseOver = CBool(.Item(UCase(c_mstrHTMLTaskArgumentUseDescriptionMouseOver)))
                    Else
                        blnUseVisio2002MouseOver = False
                        blnUseDescriptionMouseOver = False
                    End If


                    blnConvertHyperlinkCircles = CBool(.Item(UCase(c_mstrHTMLTaskArgumentConvertHyperlinkCircles)))
                    ' The task's value is stored as the "HTML Convert Hyperlink Circle" registry
                    ' setting as well as passed to the exporter.
                    RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Convert Hyperlink Circle", blnConvertHyperlinkCircles)
                    Dim blnUseRegistryValue As Boolean
                    ' The task's ExportModifiedFilesOnly wins when CBool can convert it. A missing
                    ' attribute, or text such as "abc" that throws InvalidCastException, falls
                    ' back to the "HTML Export Modified Files Only" registry value, which defaults
                    ' to True.
                    If .Contains(UCase(c_mstrHTMLTaskArgumentExportModifiedFilesOnly)) Then
                        Try
                            blnExportModifiedFilesOnly = CBool(.Item(UCase(c_mstrHTMLTaskArgumentExportModifiedFilesOnly)))
                            ' As casting of 'c_mstrHTMLTaskArgumentExportModifiedFilesOnly' succeeded and did not result in an exception, set flag, indicating this.
                            blnUseRegistryValue = False
                        Catch expInvalidCast As System.InvalidCastException
                            blnUseRegistryValue = True
                        End Try
                    Else
                        blnUseRegistryValue = True
                    End If
                    If blnUseRegistryValue Then
                        blnExportModifiedFilesOnly = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Export Modified Files Only", True))
                    End If
                    If .Contains(UCase(c_mstrHTMLTaskArgumentFileName)) Then
                        strFileName = CStr(.Item(UCase(c_mstrHTMLTaskArgumentFileName)))
                    End If
                    ' Index and Count keep their defaults of 1 and 0 when absent. They are used
                    ' only in the ExportingMapToHTML log event.
                    If .Contains(UCase(c_mstrHTMLTaskArgumentIndex)) Then
                        intIndex = CInt(.Item(UCase(c_mstrHTMLTaskArgumentIndex)))
                    End If
                    If .Contains(UCase(c_mstrHTMLTaskArgumentCount)) Then
                        intCount = CInt(.Item(UCase(c_mstrHTMLTaskArgumentCount)))
                    End If
                End With
                ' With no FileName, all documents are loaded. Otherwise only that map is loaded,
                ' and RemoveDocument releases it after the export.
                If strFileName = "" Then
                    LoadDocuments()
                Else
                    PublicationEventSource.Log.ExportingMapToHTML(strFileName, intIndex, intCount)
                    LoadDocuments(strFileName)
                End If

                clsExportToHTML = New clsExportToHTML
                clsExportToHTML.Export(strTargetRoot, _
                                                blnBackup, _
                                                strBackupRoot, _
                                                blnAddHeaderFooter, _
                                                strHeaderPage, _
                                                strFooterPage, _
                                                CBool(strAddMetaData), _
                                                blnIncludePropertyValues, _
                                                blnUseVisio2002MouseOver, _
                                                blnUseDescriptionMouseOver, _
                                                blnConvertHyperlinkCircles, _
                                                blnExportModifiedFilesOnly, _
                                                blnMetaDataSingleDescription)
                If Not String.IsNullOrEmpty(strFileName) Then RemoveDocument(strFileName)

                ' Forces a full collection and waits for pending finalizers after each HTML task,
                ' before the next task starts.
                GC.Collect()

                GC.WaitForPendingFinalizers()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the value of each defined argument that is present in the task, in collection order
    ''' (Collection is 1-based). The loop stops after the first failure, which is the only one
    ''' reported. Missing arguments are skipped, because ValidateTaskArgumentExistence deals with
    ''' them. Returns True only when no present argument fails.
    ''' </summary>
    Private Function ValidateArgumentValues(ByVal colArguments As Collection, ByVal encTaskAttributes As Encyclopaedia) As Boolean
        Dim ivValidator As Renvarex.ProcessNavigator.Common.Helper.InputArgValidator
        Dim i As Integer
        Dim blnOK As Boolean
        Dim vi As clsTaskManager.ValidationItem

        blnOK = True
        For i = 1 To colArguments.Count
            ' The failure flag is tested at the top of each pass, so the loop stops at the first
            ' argument that fails.
            If Not blnOK Then Exit For
            vi = CType(colArguments.Item(i), clsTaskManager.ValidationItem)
            If encTaskAttributes.Contains(vi.Name) Then
                ivValidator = New Renvarex.ProcessNavigator.Common.Helper.InputArgValidator(vi.Name, CStr(encTaskAttributes(vi.Name)), vi.EntityType, vi.Required)
                Select Case vi.EntityType
                    ' Typed-file arguments named HeaderPage or FooterPage are limited to the
                    ' extensions txt, htm and html before validation.
                    Case InputArgValidator.enumEntityType.trExistingReadableTypedFile
                        Select Case vi.Name
                            Case c_mstrHTMLTaskArgumentHeaderPage, c_mstrHTMLTaskArgumentFooterPage
                                ivValidator.Extension = "txt;htm;html"
                        End Select
                End Select
                With ivValidator
                    .Validate()
                    ' Any status other than trOK fails the whole check and reports the validator's
                    ' own failure description after the ErrorProcessingTask prefix.
                    If .StatusCode <> InputArgValidator.enumStatusCodes.trOK Then
                        blnOK = False
                        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & .FailureDescription, ProcessNavigatorConstants.enumMessageType.trException)
                    End If
                End With
            End If
        Next
        ValidateArgumentValues = blnOK
    End Function

    ''' <summary>
    ''' Unlike the value check, this goes through every definition and reports each missing required
    ''' argument, so a task missing two arguments produces two reports. Definitions of the optional
    ''' types never fail, whatever their Required flag. For a Project task with no Target attribute,
    ''' one report is made and False is returned.
    ''' </summary>
    Private Function ValidateTaskArgumentExistence(ByVal colArgumentDefinitions As Collection, ByRef encTaskAttributes As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia) As Boolean
        Dim i As Integer
        Dim vi As ValidationItem

        Dim blnOK As Boolean
        i = 1
        blnOK = True
        With encTaskAttributes
            While i <= colArgumentDefinitions.Count
                vi = CType(colArgumentDefinitions.Item(i), ValidationItem)
                ' UCase turns the definition name into the key form that ParseAttributes stored,
                ' so "Target" is looked up as "TARGET".
                If Not .Contains(UCase(vi.Name)) And vi.EntityType <> Renvarex.ProcessNavigator.Common.Helper.InputArgValidator.enumEntityType.trOptionalReadableFile And vi.EntityType <> Renvarex.ProcessNavigator.Common.Helper.InputArgValidator.enumEntityType.trOptionalString Then
                    If vi.Required Then
                        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineErrorProcessingTask) & Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineArgNotSpecified), c_mstrArgumentSearchString, vi.Name, 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                        blnOK = False
                    End If
                End If
                i = i + 1
            End While
        End With

        ValidateTaskArgumentExistence = blnOK
    End Function

    ''' <summary>
    ''' The task set name is the text after /TaskSet:, as returned by ParseSwitchArgument.
    ''' </summary>
    Private Function GetTaskSetName(ByVal strCommandLine As String) As String
        GetTaskSetName = ParseSwitchArgument(strCommandLine, "/TaskSet:")
    End Function


    ''' <summary>
    ''' Placeholder in the ArgNotSpecified and ArgNotValid resource strings that is replaced with
    ''' the argument name.
    ''' </summary>
    Private Const c_mstrArgumentSearchString As String = "%Argument%"

    ''' <summary>
    ''' Separates the map paths in the LockForApproval Filenames argument, as in
    ''' "C:\a.vsd|C:\b.vsd".
    ''' </summary>
    Public Const MULTIPLE_FILENAMES_SPLIT_CHAR As Char = "|"

    ''' <summary>
    ''' Starts as NotApplicable and is updated by ProcessTaskSet from the activation. ProcessTask
    ''' checks it before every gated task type.
    ''' </summary>
    Private mActivationType As ActivationInfo.enumActivationType = ActivationInfo.enumActivationType.NotApplicable

End Class
