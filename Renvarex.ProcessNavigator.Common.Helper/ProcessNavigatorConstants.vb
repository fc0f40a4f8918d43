' Callers named these enum members in many ways; they were pointed at the members below. Where the
' choice was not obvious:
' - MessageStatus is a logging strength: a message shows when its value is not above the configured
'   "Logging Strength" (default trMedium). trLow = summaries and results (always shown), trMedium =
'   ordinary progress, trHigh = debug detail; the old comment on the enum speaks of urgency instead.
' - enumMessageType: warnings and errors alike are trException (a literal 2 is passed for a warning).
' - ShapeSides: "none"/"undefined" used as a wildcard side is ssAll; an undetermined side is ssUnknown.
' - enumLoadStatus: structure loaded is trPartial, properties loaded is trFull.
' - enumRunMode: runs that must not touch the main form are trWindowsNonUserInteractive; task and
'   publishing runs without prompts are trUnattended.
' - enumPNDocumentType gains trProcessCatalogue and trEmbeddedObject (help page choices in 014).
' - StencilMaster: the drop tip shown without an element (stenLayouts) is the connector's.
Imports System.ComponentModel
Imports System.Xml
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.DataAccess.Properties
Imports Renvarex.DataAccess.Diagram

<Runtime.InteropServices.ComVisible(False)> _
Public Class ProcessNavigatorConstants

#Region "Eunumerations"
#Region "XML"
    ''' <summary>
    ''' Both XML enums start at 1, so a variable left at its default 0 matches none of their
    ''' members.
    ''' </summary>
    Public Enum enumXMLSourceType
        trVDX = 1
        trCatalogue = 2
    End Enum

    ''' <summary>
    ''' Values 1 and 2 mean VDX and a catalogue both here and in enumXMLSourceType; only this enum
    ''' splits catalogues, and value 3 exists only here.
    ''' </summary>
    Public Enum enumSolutionXMLSaveType
        trVDX = 1
        trSingleFileCatalogue = 2
        trMultiFileCatalogue = 3
    End Enum
#End Region
#Region "XML Output"
    ''' <summary>
    ''' Starts at 1, so 0 is not an export format.
    ''' </summary>
    Public Enum ExportFormats
        trVisio = 1
        trMultipleExcel = 2
    End Enum

    ''' <summary>
    ''' Values are implicit and start at 0, so trVisio is also what an unassigned enumObjMode holds.
    ''' </summary>
    Public Enum enumObjMode
        trVisio
        trSolutionXML
    End Enum
#End Region
#Region "Document Type"
    ''' <summary>
    ''' Values are implicit, running from trUnknown = 0 to trEmbeddedObject = 7. Inserting a member
    ''' shifts every later value, which matters wherever these are compared or kept as numbers.
    ''' </summary>
    Public Enum enumPNDocumentType
        trUnknown
        trMap
        trProcessHierarchy
        trPlanningChart
        trE2EDiagram
        ''' <summary>
        ''' A missing file is reported as a document type of its own, value 5, rather than through a
        ''' separate status.
        ''' </summary>
        trFileDoesNotExist
        trProcessCatalogue
        trEmbeddedObject
    End Enum
#End Region
#Region "Directory"
    ''' <summary>
    ''' trValid is 0, so a variable of this type that no check has assigned reads as valid. Folder
    ''' and file results are interleaved rather than grouped, and trFileNotWritable is last at 11.
    ''' </summary>
    Public Enum enumPathValidation
        trValid
        trFolderDoesNotExist
        trFolderNotReadable
        trFolderNotWritable
        trFolderNotInMultiMapRoot
        trFileDoesNotExist
        trFileNotReadable
        trFileWrongType
        trFolderNotSpecified
        trFileNotSpecified
        trFolderIsSubFolder
        trFileNotWritable
    End Enum

    ''' <summary>
    ''' Starts at 1, so 0 names no edition.
    ''' </summary>
    Public Enum enumCallingApplication
        trAnalystEdition = 1
        trMappingEdition = 2
    End Enum
#End Region
#Region "Visio Load"
    ''' <summary>
    ''' Mixes load progress (trUnknown 0, trPartial 1, trFull 2), outcomes such as
    ''' trLockedByOtherProcess 5, and document kinds such as trProcessHierarchy 6 and trE2EDiagram
    ''' 10. One value can therefore state only one of these at a time. The implicit numbering means
    ''' reordering changes the numbers.
    ''' </summary>
    Public Enum enumLoadStatus
        trUnknown
        trPartial
        trFull
        trOpenInVisio
        trInvalidMap
        trLockedByOtherProcess
        trProcessHierarchy
        trReading
        trPlanningChart
        trCircularityError
        trE2EDiagram
        trIncorrectFileExtension
        trLockedForApproval
    End Enum

    ''' <summary>
    ''' The sign carries the outcome: negative when saving failed, zero when there was nothing to
    ''' save, positive when actions were saved.
    ''' </summary>
    Public Enum enumSaveLoadTimeActionsReturnValue
        trErrorSavingLoadTimeActions = -1
        trNoLoadTimeActions = 0
        trLoadTimeActionsSaved = 1
    End Enum

#End Region
#Region "Message Types"
    ''' <summary>
    ''' Starts at 1, so an unassigned 0 matches no message type.
    ''' </summary>
    Public Enum enumMessageType
        trMessage = 1
        trException = 2
        trProgressWindowOnly = 3
    End Enum

    ''' <summary>
    ''' Numerically trLow 1 &lt; trMedium 2 &lt; trHigh 3, whatever the declaration order. trNotSet
    ''' 0 sits below all three and is the value of an unassigned variable.
    ''' </summary>
    Public Enum MessageStatus
        trNotSet = 0
        trHigh = 3
        trMedium = 2
        trLow = 1
    End Enum
#End Region
#Region "Excel Export: Property Synchronisation"
    ''' <summary>
    ''' Implicit values 0 to 2, so trExcelWins is the value of an unassigned variable.
    ''' </summary>
    Public Enum enumDMSyncConflict
        trExcelWins
        trVisioWins
        trNeitherWinsAndReport
    End Enum

    ''' <summary>
    ''' trNotSet comes last with value 3, so an unassigned variable of this type holds 0, which is
    ''' trToVisioOnly, not trNotSet; trNotSet has to be assigned explicitly.
    ''' </summary>
    Public Enum enumDMSyncDirection
        trToVisioOnly
        trToExcelOnly
        trBiDirectional
        trNotSet
    End Enum

    ''' <summary>
    ''' Hex bit values: intSelectTHEFile is 4096 and intShouldNotExists is 2. Combined with Or they
    ''' give &amp;H1002 (4098). intOkayIfExists is 0 and adds no bit to any combination.
    ''' </summary>
    Public Enum trDialogFlags
        intSelectTHEFile = &H1000
        intOkayIfExists = 0
        intShouldNotExists = &H2
    End Enum

    ''' <summary>
    ''' Explicit values 0 and 1, so intOpen is the default.
    ''' </summary>
    Public Enum trdlgType
        intOpen = 0
        intsave = 1
    End Enum

    ''' <summary>
    ''' Contiguous from 0 to 11, so each number in that range names a file type, and intLogFile is
    ''' the default.
    ''' </summary>
    Public Enum trFileType
        intLogFile = 0
        intDatabase = 1
        intStyleSheet = 2
        intFieldSpec = 3
        intHTML = 4
        intTextFiles = 5
        intVisioFiles = 6
        intVisioVDXFiles = 7
        intHTMLorTextFiles = 8
        intStencilFiles = 9
        intXMLFiles = 10
        intVisioTemplates = 11
    End Enum
#End Region
#Region "HTML Export"
    ''' <summary>
    ''' Implicit values 0 to 3, so trNoPNMetaTags is what an unassigned option holds.
    ''' </summary>
    Public Enum enumHTMLMetaTagOptions
        trNoPNMetaTags
        trPNMetaTags
        trPNMetaTagsWithProperties
        trPNMetaTagsSingleDescription
    End Enum

    ''' <summary>
    ''' trUnanticipated is 0 and is the value of an unassigned enumMapErrors.
    ''' </summary>
    Public Enum enumMapErrors
        trUnanticipated
        trExportToHTMLDuplicateFilename
    End Enum

    ''' <summary>
    ''' trNormal is 0, so a run mode left unassigned is the normal one.
    ''' </summary>
    Public Enum enumRunMode
        trNormal
        trUnattended
        trWindowsNonUserInteractive
    End Enum
#End Region
#Region "Visio Shapes"
    ''' <summary>
    ''' Runs from 1 for etActivity to 6 for etNode, so 0 names no master.
    ''' </summary>
    Public Enum StencilMaster
        etActivity = 1
        etDecision = 2
        etInternalDeliverable = 3
        etExternalDeliverable = 4
        etConnector = 5
        etNode = 6
    End Enum

    ''' <summary>
    ''' Contiguous from 0 to 14. trNoShapeType is 0, the value of an unassigned ShapeType, and it
    ''' stays distinct from trUnknownShapePlaceHolder 12 and trNonRenvarexShape 13.
    ''' </summary>
    Public Enum ShapeType
        trNoShapeType = 0
        trActivity = 1
        trDeliverable = 2
        trFlexilane = 3
        trLane = 4
        trLinksPage = 5
        trNode = 6
        trOffPageConnector = 7
        trSwimlane = 8
        trHyperlinkCircle = 9
        trRelationship = 10
        trFeedbackEmail = 11
        trUnknownShapePlaceHolder = 12
        trNonRenvarexShape = 13
        trE2EP = 14
    End Enum

    ''' <summary>
    ''' Input is 0, so an unassigned direction reads as Input.
    ''' </summary>
    Public Enum ConnectionDirection
        Input = 0
        Output = 1
    End Enum

    ''' <summary>
    ''' ssAll is 0 and is the value of an unassigned ShapeSides; sstop keeps its lower-case
    ''' spelling, which the language ignores when matching names.
    ''' </summary>
    Public Enum ShapeSides
        ssAll = 0
        sstop = 1
        ssLeft = 2
        ssRight = 3
        ssBottom = 4
        ssUnknown = 5
    End Enum

#End Region

#Region "Anything not defined elsewhere"
    ''' <summary>
    ''' The numbers follow Visio's visPropType values for the shape data Type cell: 0 string, 1
    ''' fixed list, 2 number, 3 Boolean, 4 variable list, 5 date, 6 duration, 7 currency. trListFix
    ''' is declared last, but its value 1 puts it between trString and trNumber.
    ''' </summary>
    Public Enum enumVisioDataTypes
        trString = 0
        trNumber = 2
        trBool = 3
        trListVar = 4
        trDate = 5
        trDuration = 6
        trCurrency = 7
        trListFix = 1
    End Enum

    ''' <summary>
    ''' IDs are grouped by hundreds: 1xx data files, 2xx errors, 3xx element names and 5xx exception
    ''' codes. The 4xx block belongs to enumWebPage, and no number is shared between the two enums.
    ''' </summary>
    Public Enum enumResourceStringIDs
        'Data
        trDefaultPropertiesXMLFile = 101
        trDefaultProcessMetricsXMLFile = 102
        trDefaultMatchingRulesFile = 103

        'Errors and Exceptions
        trErrorPageNameExists = 201

        'Visio shape element translation
        trElementActivity = 301
        trElementDecision = 302
        trElementDeliverable = 303
        trElementDeliverableInternal = 304
        trElementDeliverableExternal = 305
        trElementNode = 306
        trElementLinksPageBorder = 307
        trElementSwimlane = 308

        'Exception Codes
        trExceptionNotPropertyRow = 501
        trExceptionPropertyReadOnly = 502
    End Enum

    ''' <summary>
    ''' Numbers run from 401 to 441 with gaps at 406, 419, 426 to 428 and 435 to 437, so stepping
    ''' through the range does not meet a member at every number.
    ''' </summary>
    Public Enum enumWebPage
        trWebRenvarexHome = 401
        trWebSupportHome = 402
        trWebSupportFAQs = 403
        trWebSupportKB = 404
        trWebSupportForum = 405
        trWebHelp = 407
        trActivityHelp = 408
        trDecisionHelp = 409
        trConnectorHelp = 410
        trNodeHelp = 411
        trDeliverableHelp = 412
        trDrillDownHelp = 413
        trConfigureHelp = 414
        trDataReplaceHelp = 415
        trDatabaseHelp = 416
        trProjectHelp = 417
        trFlexilaneHelp = 418
        trHTMLHelp = 420
        trHylerlinkReplaceHelp = 421
        trGNLHelp = 422
        trPNOptionsHelp = 423
        trShapeReplaceHelp = 424
        trXSLHelp = 425
        trPlanningChartHelp = 429
        trProcessHierarchyHelp = 430
        trE2EDiagramHelp = 431
        trHyperlinkCircleHelp = 432
        trITSMLibrary = 433
        trGettingStarted = 434
        trDataManager = 438
        trPNActivation = 439
        trPositionalOverride = 440
        trRunTaskSet = 441
    End Enum

    ''' <summary>
    ''' trIDAndLevel is 0 and is the default.
    ''' </summary>
    Public Enum enumActivityAdditionalInfo
        trIDAndLevel = 0
        trInfoBox = 1
    End Enum

    ''' <summary>
    ''' Three members take the MsgBox result codes vbCancel 2, vbYes 6 and vbNo 7, so an answer from
    ''' MsgBox compares directly with them. trDisplayPrompt is 0, which is not a MsgBox result.
    ''' </summary>
    Public Enum enumCloseSaveResponse
        trDisplayPrompt = 0
        trCancel = vbCancel
        trYes = vbYes
        trNo = vbNo
    End Enum

    ''' <summary>
    ''' trBothNameAndProperty is a value of its own, not a bit combination: trNameOnly is 0, so
    ''' Or-ing the other two members gives 1, not 2.
    ''' </summary>
    Public Enum enumOPCLinkType
        trNameOnly = 0
        trPropertyOnly = 1
        trBothNameAndProperty = 2
    End Enum

    ''' <summary>
    ''' trCreate is 0 and is the value of an unassigned event type; trFileSave ends the list at 4.
    ''' </summary>
    Public Enum enumAuditEventType
        trCreate = 0
        trModify = 1
        trDelete = 2
        trAdd = 3
        trFileSave = 4
    End Enum

#End Region
#End Region

#Region "Publics"
    ''' <summary>
    ''' Key fragments combine with a backslash. The base plus "Analyst Edition" gives
    ''' SOFTWARE\Renvarex\Process Navigator\Analyst Edition, the same text as c_gstrAEkey. Changing
    ''' either one leaves the other unchanged.
    ''' </summary>
    Public Const c_gstrBaseKeyPart As String = "SOFTWARE\Renvarex\Process Navigator"
    ''' <summary>
    ''' Appended to the base with a backslash, this gives the same text as c_gstrPOGeneralKey; each
    ''' of the two constants changes independently.
    ''' </summary>
    Public Const c_gstrMappingEditionKeyPart As String = "Mapping Edition"
    Public Const c_gstrAnalystEditionKeyPart As String = "Analyst Edition"
    ''' <summary>
    ''' Neither of these fragments has a full-key twin here. Joined to the base, they give
    ''' SOFTWARE\Renvarex\Process Navigator\Installation Locations and ...\Product Versions.
    ''' </summary>
    Public Const c_gstrInstallationLocationsKeyPart As String = "Installation Locations"
    Public Const c_gstrProductVersionsKeyPart As String = "Product Versions"

    Public Const c_gstrReplaceShapes As String = "Replace Shapes"

#Region "Registry"
#Region "Registry: General"

    ' Registry: AE Preference Key
    Public Const c_gstrAEkey As String = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"
    ' Registry: PO General Key
    Public Const c_gstrPOGeneralKey As String = "SOFTWARE\Renvarex\Process Navigator\Mapping Edition"
    '  Registry: PN Installation location key
    Public Const c_gstrPNInstallationLocationsKey As String = "SOFTWARE\Renvarex\Process Navigator"
    ' Registry: PN Base Installation Directory (value name)
    Public Const c_mstrPNBaseDirectoryValueName As String = "Installation Folder"

    ''' <summary>
    ''' The value names below are plain text with spaces and mixed case. Two constants holding the
    ''' same text are interchangeable wherever only the text counts.
    ''' </summary>
    Public Const c_strAutoFillRolesKey As String = "Auto-fill Node Roles"
    Public Const c_strAutoFillVersionKey As String = "Auto-fill Node Version Management"
    Public Const c_strDeleteOrphansKey As String = "Delete Orphans"
    Public Const c_strUnconnectedOrphansKey As String = "Unconnected Orphans"
    Public Const c_strNamePageKey As String = "Name Page as processobjects.activity"
    Public Const c_strChildOfKey As String = "Child Of"
    Public Const c_strAutoShadowKey As String = "Auto Add Shadow"
    Public Const c_strProcessOwnerKey As String = "Process Owner"
    Public Const c_strProcessManagerKey As String = "Process Manager"
    Public Const c_strAuthorKey As String = "Author"
    Public Const c_strVersionKey As String = "Version"
    Public Const c_strRevisionKey As String = "Revision"
    Public Const c_strRevisedKey As String = "Revised"
    Public Const c_strRevisedByKey As String = "RevisedBy"
    Public Const c_strStatusKey As String = "Status"
    Public Const c_strShowonActivityKey As String = "Show on Activity"
    Public Const c_strShowonDecisionKey As String = "Show on Decision"
    Public Const c_strShowonIntDeliverableKey As String = "Show on IntDeliverable"
    Public Const c_strShowonExtDeliverableKey As String = "Show on ExtDeliverable"
    Public Const c_strShowonConnectorKey As String = "Show on Connector"
    Public Const c_strHelpFileLocationKey As String = "HELP FILE LOCATION"
    Public Const c_strShowLevelKey As String = "ShowLevelAndID"
    Public Const c_strAdditionalInfoKey As String = "Activity Additional Info Box"
    Public Const c_strShowIDEFTabKey As String = "ShowIDEFTab"
    Public Const c_strShowRACITabKey As String = "ShowRACITab"
    Public Const c_strShowProgressKey As String = "Show Progress"
    Public Const c_strExpandPropertyGroupsKey As String = "Expand Property Groups"
    Public Const c_strAutoPopProperties As String = "Auto-Pop Properties"
    Public Const c_strShowDoubleClickWarningKey As String = "Show Double-Click Warning"
    Public Const c_gstrGNLTarget As String = "Generate Next Level Target"
    Public Const c_strSkipConfirmationKey As String = "Display Replace Shape Warning"
    Public Const c_strBlockExcelExport As String = "Block Excel Export"
    Public Const c_strExcelMaxNonRenvarexShapes As String = "Excel Max Non Renvarex Shapes"
    Public Const c_strExportOverrideDataTypes As String = "Override Data Types"

    ''' <summary>
    ''' This is a value name, not a file name. c_strPropertiesXMLFileKey holds a different name,
    ''' "Properties XML File", and c_strPropertiesXMLFile and c_strPropertiesFileName hold the file
    ''' name "Properties.xml".
    ''' </summary>
    Public Const c_strPropertiesFile As String = "Properties File"

    ''' <summary>
    ''' Defaults that match the keys above by name: five are False, and three (ShowProgress,
    ''' ExpandPropertyGroups, AutoPopProperties) are True.
    ''' </summary>
    Public Const c_blnOverrideDataTypesDefault As Boolean = False
    Public Const c_blnAutoFillRolesDefault As Boolean = False
    Public Const c_blnAutoFillVersionDefault As Boolean = False
    Public Const c_blnShowLevelDefault As Boolean = False
    Public Const c_blnSkipConfirmationDefault As Boolean = False
    Public Const c_blnShowProgressDefault As Boolean = True
    Public Const c_blnExpandPropertyGroupsDefault As Boolean = True
    Public Const c_blnAutoPopPropertiesDefault As Boolean = True

    'ISAE only
    Public Const c_strAlertInvalidKey As String = "Alert Invalid"
    Public Const c_strAutoDeliverableKey As String = "Auto Deliverable"
    Public Const c_strAutoActivityKey As String = "Auto Activity"
    Public Const c_strShowonNodeKey As String = "Show on Node"
    Public Const c_strPropertiesXMLFileKey As String = "Properties XML File"
    Public Const c_strMatchingRulesXMLFileKey As String = "Matching Rules XML File"

    'ISME ONLy
    Public Const c_strServerPropertiesFile As String = "Server Properties File"
    ''' <summary>
    ''' Holds the same text as c_mstrIntranet further down.
    ''' </summary>
    Public Const c_gstrIntranetPath As String = "Intranet"
    Public Const c_strSyncOnStartup As String = "Sync Server Properties on Startup"
    Public Const c_strSuppressTimeStamp As String = "Suppress Time Stamp in Log Files"

    Public Const c_gstrMEFilesValueName As String = "ME FILES"
    Public Const c_gstrAEFilesValueName As String = "AE FILES"
    Public Const c_gstrCommonRenvarexFilesValueName As String = "COMMON RENVAREX FILES"
    Public Const c_gstrUpgradeInProgress As String = "Upgrade In Progress"
    Public Const c_gstrOPCEnforceLevelMatching As String = "OPC Enforce Level Matching"
    Public Const c_gstrOPCTopLevelLinkOnly As String = "OPC Top Level Link Only"

    ''' <summary>
    ''' Booleans named after the two OPC value names above: True for level matching and False for
    ''' top-level link only. Only the first has Default in its name.
    ''' </summary>
    Public Const c_gblnOPCEnforceLevelMatchingDefault As Boolean = True
    Public Const c_gblnOPCTopLevelLinkOnly As Boolean = False

    ''' <summary>
    ''' Holds the same text, "Override Data Types", as c_strExportOverrideDataTypes above, so both
    ''' constants name one value, yet each can be edited without the other.
    ''' </summary>
    Public Const c_gstrOverRideDataTypes As String = "Override Data Types"
    Public Const c_gstrOverridePropertiesFile As String = "Override Properties File"

    Public Const c_gstrCLLNewWindow As String = "Open Cross Library Link in New Window"
    Public Const c_gstrCLLColourParentDeliverable As String = "Colour Cross Library Off-Page Connectors"
    Public Const c_gstrRHLTA As String = "Always Add Replace Hyperlink LTA"
    Public Const c_gstrEnableRollback As String = "Enable Rollback"
    Public Const c_gstrRollbackPurgeDays As String = "Rollback Purge Days"
    Public Const c_gstrE2ELayout As String = "End-to-End Diagram Layout"
    Public Const c_gstrRunInAnalystMode As String = "Run in Business Analyst Mode"
    Public Const c_gstrE2EUngroupondrop As String = "End-to-End Diagram Ungroup on Drop"
    Public Const c_gstrProcessIslandsSeparatePage As String = "Put Process Islands on Separate Page"
    Public Const c_gstrSimulationRuns As String = "Simulation Runs"
    Public Const c_gstrSimulationSweepsMax As String = "Simulation Iterations Maximim"
    Public Const c_gstrSimulationWriteToMap As String = "Simulation Write to Map"
    Public Const c_gstrProcessMetricsTimeUnits As String = "Process Metrics Time Units"
    Public Const c_gstrProcessMetricsFile As String = "Process Metrics File"
    Public Const c_gstrMatchingRulesFile As String = "Matching Rules File"
    Public Const c_gstrDeleteDuplicates As String = "Delete Duplicate Feedback E-mails"
    Public Const c_gstrLevelPropertyName As String = "AutoLevel Property Name"
    Public Const c_gstrRollbackBehaviour As String = "Delete Rollback Sets on Completion"

    Public Const c_gstrLogProgressWindow = "Log Progress Window to File"
    Public Const c_gstrLogUARWindow = "Log User Actions Required Window to File"
    Public Const c_gstrProgressLog = "Progress Log"
    Public Const c_gstrUARLog = "User Actions Required Log"

    Public Const c_gstrLogAuditTrail = "Log Audit Trail to XML File"
    Public Const c_gstrAuditTrailLog = "Audit Trail"

    Public Const c_gstrEnableProcessMetrics = "Enable Process Metrics"

    Public Const c_gstrEnableDFL = "Enable Distributed File Locking"
    Public Const c_gstrSVGReexportEnabled = "SVG Re-Export Enabled"
    Public Const c_gstrSVGReexportEnabledDefault = True
    Public Const c_gstrWhiteSpaceIsSignificant = "Import Properties White Space is Significant"

    Public Const c_gstrCreateLabel = "Create Label and Prompt"
    Public Const c_gstrOneFeedbackEmail = "Allow Only 1 Feedback E-mail"

    Public Const c_gstrLastRunTaskSet As String = "Last Task Set"

    Public Const c_gstrEnableAspose As String = "Enable Aspose"

    Public Const c_gstrHTMLFrameset As String = "HTML Frameset"
    Public Const c_gstrHTMLDefaultFont As String = "HTML Default Font"
    Public Const c_gstrHTMLConvertHyperlinkCircle As String = "HTML Convert Hyperlink Circle"
    ''' <summary>
    ''' Only c_gstrHTMLConvertHyperlinkCircle has a default here; the frameset and default-font
    ''' names have none.
    ''' </summary>
    Public Const c_gblnHTMLConvertHyperlinkCircleDefault As Boolean = True

    ''' <summary>
    ''' Holds the same text as c_strPropertiesFileName below; changing one leaves the other as it
    ''' was.
    ''' </summary>
    Public Const c_strPropertiesXMLFile As String = "Properties.xml"

#End Region

#Region "Registry: Files"



#End Region

#End Region

#Region "Publics: Files"
    Public Const c_mstrTemplateAndStencilsFolderName As String = "Templates and Stencils"
    ''' <summary>
    ''' Each template and stencil comes in two names: a .vtx or .vss file and a 2013 twin ending in
    ''' .vstx or .vssx. The Process Hierarchy and Planning Chart templates add "Renvarex " to their
    ''' 2013 names, while their stencils do not.
    ''' </summary>
    Public Const c_strProcessHierarchyTemplateName As String = "Process Hierarchy.vtx"
    Public Const c_strProcessHierarchyTemplateName2013 As String = "Renvarex Process Hierarchy.vstx"
    Public Const c_strProcessHierarchyStencilName As String = "Process Hierarchy.vss"
    Public Const c_strProcessHierarchyStencilName2013 As String = "Process Hierarchy.vssx"
    Public Const c_strPropertiesFileName As String = "Properties.xml"
    ''' <summary>
    ''' This is the file name. c_gstrMatchingRulesFile and c_strMatchingRulesXMLFileKey above are
    ''' separate value names with different text.
    ''' </summary>
    Public Const c_strMatchingRulesFileName As String = "Matching Rules.xml"
    Public Const c_strPlanningChartTemplateName As String = "Planning Chart.vtx"
    Public Const c_strPlanningChartTemplateName2013 As String = "Renvarex Planning Chart.vstx"
    Public Const c_strPlanningChartStencilName As String = "Planning Chart.vss"
    Public Const c_strPlanningChartStencilName2013 As String = "Planning Chart.vssx"
    ''' <summary>
    ''' Holds the same text as the Friend c_strTemplateName below, and the two constants change
    ''' independently.
    ''' </summary>
    Public Const c_strE2ETemplateName As String = "Renvarex PN Template.vtx"
#End Region

    ''' <summary>
    ''' Friend constants are visible only inside this assembly, unlike the Public ones around them.
    ''' The main stencil and template pair the way the others do, but their 2013 names use "Renvarex
    ''' Process Map" instead of "Renvarex PN".
    ''' </summary>
    Friend Const c_strStencilName2013 As String = "Renvarex Process Map.vssx"
    Friend Const c_strStencilName As String = "Renvarex PN Stencil.vss"
    Friend Const c_strTemplateName As String = "Renvarex PN Template.vtx"
    Friend Const c_strTemplateName2013 As String = "Renvarex Process Map.vstx"
    Friend Const c_strExcelTemplateName As String = "Renvarex Minimum Template.xlt"
    Friend Const c_strOldTemplateName As String = "Process Navigator.vst"


    ''' <summary>
    ''' These are value names, not file names; the file names they sit beside are the Friend
    ''' constants above.
    ''' </summary>
    Public Const c_strTemplateFileValueName As String = "Template File"
    Public Const c_strStencilFileValueName As String = "Stencil File"
    Public Const c_strExcelTemplateFileValueName As String = "Excel Template File"

    ''' <summary>
    ''' c_strProcessNavigator, c_strDialogTitle and c_gstrApplicationName all hold "Process
    ''' Navigator". Each can be changed alone, so a dialog title can come to differ from the
    ''' application name.
    ''' </summary>
    Public Const c_strProcessNavigator = "Process Navigator"
    Public Const c_strDialogTitle = "Process Navigator"
    ''' <summary>
    ''' Property cell names match the registry value names above only in part: "ProcessOwner" here
    ''' against "Process Owner" there, and "LastRevised" against "Revised". The two sets are not
    ''' interchangeable.
    ''' </summary>
    Public Const c_strFollowHyperlinkCell As String = "FollowHyperlink"
    Public Const c_strDrillDownBehaviourCell As String = "DrillDownBehaviour"
    Public Const c_strInternalPropertyCell As String = "Internal"
    Public Const c_strDescriptionPropertyCell As String = "Description"
    Public Const c_strIDPropertyCell As String = "ID"
    Public Const c_strLevelPropertyCell As String = "Level"
    Public Const c_strVersionPropertyCell As String = "Version"
    Public Const c_strRevisionPropertyCell As String = "Revision"
    Public Const c_strAuthorPropertyCell As String = "Author"
    Public Const c_strProcessOwnerPropertyCell As String = "ProcessOwner"
    Public Const c_strProcessManagerPropertyCell As String = "ProcessManager"
    Public Const c_strLastRevisedPropertyCell As String = "LastRevised"
    Public Const c_strLastRevisedByPropertyCell As String = "LastRevisedBy"
    Public Const c_strStatusPropertyCell As String = "Status"

    ''' <summary>
    ''' Both constants hold "Deliverable".
    ''' </summary>
    Public Const c_strDataMasterName = "Deliverable"
    Public Const c_strDataElementName = "Deliverable"
    Public Const c_gstrApplicationName = "Process Navigator"

    ''' <summary>
    ''' Written without the space that c_strProcessNavigator has.
    ''' </summary>
    Public Const c_strProcessNavigatorTag As String = "ProcessNavigator"

    Public Const c_strActivityPropertiesTag As String = "ActivityProperties"
    Public Const c_strDeliverablePropertiesTag As String = "DeliverableProperties"
    Public Const c_strNodePropertiesTag As String = "NodeProperties"

    ''' <summary>
    ''' Both texts are lower case, and the child tag's text is "row".
    ''' </summary>
    Public Const c_strGroupTag As String = "group"
    Public Const c_strChildTag As String = "row"

    Public Const c_gstrMultiMapRootPath As String = "Multi-Map Root"
    ''' <summary>
    ''' c_strRollbacks, c_gstrRollbacksPath and c_mstrRollbacks all hold "Rollbacks".
    ''' </summary>
    Public Const c_strRollbacks As String = "Rollbacks"
    'ISME onyl
    Public Const c_gstrCatalogueTransformsPath = "Catalogue Transforms"
    ''' <summary>
    ''' This constant and c_gstrCatalogueTransformsPath above repeat the texts of
    ''' c_mstrHierarchyTransforms and c_mstrCatalogueTransforms below.
    ''' </summary>
    Public Const c_gstrHierarchyTransformsPath = "Hierarchy Transforms"
    Public Const c_gstrRollbacksPath = "Rollbacks"
    Public Const c_gstrLastTransformsPath = "Last Transform Path"

    Public Const c_mstrReports As String = "Reports"
    Public Const c_mstrLogFiles As String = "Log Files"
    Public Const c_mstrIntranet As String = "Intranet"
    Public Const c_mstrCatalogueTransforms = "Catalogue Transforms"
    Public Const c_mstrHierarchyTransforms = "Hierarchy Transforms"
    Public Const c_mstrRollbacks = "Rollbacks"

    Public Const c_gstrProcessMetricsTemplates = "Process Metrics Templates"
    Public Const c_gstrProcessMetricsOutputPath = "Process Metrics Output Path"
    Public Const c_gstrProcessMetricsWebServerRoot = "Process Metrics Web Server Root"
    Public Const c_gstrMarkerEvtArgSeperator As String = "|"

    ' Data Manager
    Public Const c_gstrDataManagerBaseFile = "Data Manager Base File"


    '8.65.0.0
    Friend Const c_strActivityTagName As String = "Activity"
    ''' <summary>
    ''' Friend, so usable anywhere in this assembly, while the tag names that follow are Private and
    ''' usable only inside this class.
    ''' </summary>
    Friend Const c_strActivityIDTagName As String = "ActivityID"

    Private Const c_strIDEFControlsTagName As String = "IDEFControls"
    Private Const c_strIDEFInputsTagName As String = "IDEFInputs"
    Private Const c_strIDEFMechanismsTagName As String = "IDEFMechanisms"
    Private Const c_strInputActivitiesTagName As String = "InputActivities"
    Private Const c_strLevelTagName As String = "Level"
    Private Const c_strNameTagName As String = "Name"
    Private Const c_strOutputActivitiesTagName As String = "OutputActivities"
    Private Const c_strOutputsTagName As String = "Outputs"
    Private Const c_strPropertiesTagName As String = "Properties"
    Private Const c_strRightSideInputsTagName As String = "RightSideInputs"
    Private Const c_strSourceNameTagName As String = "SourceName"
    Private Const c_strStyleTagName As String = "Style"
    Private Const c_strUniqueIDTagName As String = "UniqueID"
    Private Const c_strHeightTagName As String = "Height"
    Private Const c_strWidthTagName As String = "Width"
    Private Const c_strPageXTagName As String = "PageX"
    Private Const c_strPageYTagName As String = "PageY"
    ''' <summary>
    ''' One tag per side: Bottom, Top, Left and Right. ShapeSides has a member for each of these
    ''' four sides, plus ssAll and ssUnknown, which have no tag here.
    ''' </summary>
    Private Const c_strBottomConnectionPointsTagName As String = "BottomConnectionPoints"
    Private Const c_strTopConnectionPointsTagName As String = "TopConnectionPoints"
    Private Const c_strLeftConnectionPointsTagName As String = "LeftConnectionPoints"
    Private Const c_strRightConnectionPointsTagName As String = "RightConnectionPoints"

#End Region

    '8.08.01.02. New constants for HTML templates
    Public Const c_strHTMLSuffix = ".html"
    ' 12.17 Version update process
    Public Const c_gstrLatestVersionURL As String = "https://updates.example/LatestRelease.xml"
End Class
