' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): the Vis* enumerations
' the code names, with Visio's documented numeric values.

Public Enum VisSectionIndices
    visSectionFirst = 0
    visSectionObject = 1
    visSectionMember = 2
    visSectionCharacter = 3
    visSectionParagraph = 4
    visSectionTab = 5
    visSectionScratch = 6
    visSectionConnectionPts = 7
    visSectionTextField = 8
    visSectionControls = 9
    visSectionFirstComponent = 10
    visSectionLastComponent = 239
    visSectionAction = 240
    visSectionLayer = 241
    visSectionUser = 242
    visSectionProp = 243
    visSectionHyperlink = 244
    visSectionReviewer = 245
    visSectionAnnotation = 246
    visSectionSmartTag = 247
    visSectionLast = 252
    visSectionInval = 255
    visSectionNone = 255
End Enum

Public Enum VisRowIndices
    visRowInval = -1
    visRowNone = -1
    visRowLast = -2
    visRowFirst = 0
    visRowAction = 0
    visRowCharacter = 0
    visRowComponent = 0
    visRowConnectionPts = 0
    visRowField = 0
    visRowLayer = 0
    visRowParagraph = 0
    visRowProp = 0
    visRowScratch = 0
    visRowUser = 0
    visRow1stHyperlink = 0
    visRowXFormOut = 1
    visRowVertex = 1
    visRowLine = 2
    visRowFill = 3
    visRowXForm1D = 4
    visRowEvent = 5
    visRowLayerMem = 6
    visRowStyle = 8
    visRowForeign = 9
    visRowPage = 10
    visRowText = 11
    visRowTextXForm = 12
    visRowAlign = 14
    visRowLock = 15
    visRowHelpCopyright = 16
    visRowMisc = 17
    visRowRulerGrid = 18
    visRowDoc = 20
    visRowImage = 21
    visRowGroup = 22
    visRowShapeLayout = 23
    visRowPageLayout = 24
    visRowPrintProperties = 25
End Enum

Public Enum VisCellIndices
    ''' <summary>
    ''' VisCellIndices holds only some of Visio's cell indices, while Visio's enumeration has many
    ''' more, such as the shadow and arrowhead cells. Code that names a cell index missing here will
    ''' not compile against this stub until that member is added with Visio's value.
    ''' </summary>
    visXFormPinX = 0
    visXFormPinY = 1
    visXFormWidth = 2
    visXFormHeight = 3
    visXFormLocPinX = 4
    visXFormLocPinY = 5
    visXFormAngle = 6
    visXFormFlipX = 7
    visXFormFlipY = 8
    visXFormResizeMode = 9
    vis1DBeginX = 0
    vis1DBeginY = 1
    vis1DEndX = 2
    vis1DEndY = 3
    visX = 0
    visY = 1
    visCompNoFill = 0
    visCompNoLine = 1
    visCompNoShow = 2
    visCompNoSnap = 3
    visCnnctX = 0
    visCnnctY = 1
    visCnnctA = 2
    visCnnctB = 3
    visCnnctC = 4
    visCnnctD = 5
    visCnnctDirX = 2
    visCnnctDirY = 3
    visCnnctType = 4
    visCustPropsValue = 0
    visCustPropsPrompt = 1
    visCustPropsLabel = 2
    visCustPropsFormat = 3
    visCustPropsSortKey = 4
    visCustPropsType = 5
    visCustPropsInvis = 6
    visCustPropsInvisible = 6
    visCustPropsAsk = 7
    visCustPropsLangID = 14
    visCustPropsCalendar = 15
    visUserValue = 0
    visUserPrompt = 1
    visActionMenu = 0
    visActionPrompt = 1
    visActionHelp = 2
    visActionAction = 3
    visActionChecked = 4
    visActionDisabled = 5
    visActionReadOnly = 6
    visActionInvisible = 7
    visActionBeginGroup = 8
    visActionTagName = 14
    visActionButtonFace = 15
    visActionSortKey = 16
    visHLinkDescription = 0
    visHLinkAddress = 1
    visHLinkSubAddress = 2
    visHLinkExtraInfo = 3
    visHLinkFrame = 4
    visHLinkNewWin = 5
    visHLinkDefault = 7
    visHLinkInvisible = 8
    visHLinkSortKey = 15
    visScratchX = 0
    visScratchY = 1
    visScratchA = 2
    visScratchB = 3
    visScratchC = 4
    visScratchD = 5
    visCharacterFont = 0
    visCharacterColor = 1
    visCharacterStyle = 2
    visCharacterSize = 7
    visCharacterColorTrans = 17
    visHorzAlign = 6
    visFieldCell = 0
    visFieldFormat = 2
    visFieldType = 3
    visFillForegnd = 0
    visFillBkgnd = 1
    visFillPattern = 2
    visFillForegndTrans = 6
    visLineWeight = 0
    visLineColor = 1
    visLinePattern = 2
    visLockWidth = 0
    visLockHeight = 1
    visLockDelete = 5
    visLockTextEdit = 11
    visLockGroup = 13
    visLockSelect = 15
    visComment = 16
    visGroupSelectMode = 0
    visGroupDisplayMode = 1
    visGroupIsDropTarget = 2
    visGroupIsSnapTarget = 3
    visGroupIsTextEditTarget = 4
    visGroupDontMoveChildren = 5
    visTxtBlkPinX = 0
    visTxtBlkPinY = 1
    visTxtBlkWidth = 2
    visTxtBlkHeight = 3
    visLayerName = 0
    visLayerColor = 2
    visLayerStatus = 3
    visLayerVisible = 4
    visLayerPrint = 5
    visLayerActive = 6
    visLayerLock = 7
    visLayerSnap = 8
    visLayerGlue = 9
    visLayerNameUniv = 10
    visLayerColorTrans = 11
    visLayerMember = 0
    visPageWidth = 0
    visPageHeight = 1
End Enum

Public Enum VisLayerCellIndices
    visLayerName = 0
    visLayerColor = 2
    visLayerStatus = 3
    visLayerVisible = 4
    visLayerPrint = 5
    visLayerActive = 6
    visLayerLock = 7
    visLayerSnap = 8
    visLayerGlue = 9
    visLayerNameUniv = 10
    visLayerColorTrans = 11
End Enum

Public Enum VisUnitCodes
    ''' <summary>
    ''' VisUnitCodes holds only some of Visio's unit codes, while Visio's enumeration also has
    ''' others, such as the codes for yards and miles. Code that names one of those will not compile
    ''' against this stub.
    ''' </summary>
    visNumber = 32
    visPercent = 33
    visDate = 40
    visPicas = 51
    visPoints = 50
    visPageUnits = 63
    visDrawingUnits = 64
    visInches = 65
    visFeet = 66
    visCentimeters = 69
    visMillimeters = 70
    visMeters = 71
    visDegrees = 81
    visRadians = 83
    visUnitsString = 231
    visUnitsColor = 251
    visNoCast = 252
    visUnitsInval = 255
End Enum

Public Enum VisEventCodes
    visEvtCodeDocCreate = 1
    visEvtCodeDocOpen = 2
    visEvtCodeDocSave = 3
    visEvtCodeDocSaveAs = 4
    visEvtCodeDocRunning = 5
    visEvtCodeDocDesign = 6
    visEvtCodeBefDocSave = 7
    visEvtCodeBefDocSaveAs = 8
    visEvtCodeQueryCancelDocClose = 9
    visEvtCodeCancelDocClose = 10
    visEvtCodeQueryCancelPageDel = 500
    visEvtCodeCancelPageDel = 501
    visEvtCodeWinSelChange = 701
    visEvtCodeShapeDelete = 801
    visEvtWindow = 1
    visEvtDoc = 2
    visEvtStyle = 4
    visEvtMaster = 8
    visEvtPage = 16
    visEvtShape = 64
    visEvtText = 128
    visEvtConnect = 256
    visEvtSection = 512
    visEvtRow = 1024
    visEvtCell = 2048
    visEvtFormula = 4096
    visEvtApp = 4096
    visEvtMod = 8192
    visEvtDel = 16384
    visEvtAdd = -32768
    visEvtAppActivate = 1
    visEvtAppDeactivate = 2
    visEvtObjActivate = 4
    visEvtObjDeactivate = 8
    visEvtBeforeQuit = 16
    visEvtBeforeModal = 32
    visEvtAfterModal = 64
    visEvtWinActivate = 128
    visEvtMarker = 256
    visEvtNonePending = 512
    visEvtIdle = 1024
    ''' <summary>MarkerEvent: visEvtApp + visEvtMarker.</summary>
    visEvtCodeAppMarker = 4352
    ''' <summary>BeforeDocumentClose: visEvtDel + visEvtDoc.</summary>
    visEvtCodeBefDocClose = 16386
    ''' <summary>BeforeWindowClosed: visEvtDel + visEvtWindow.</summary>
    visEvtCodeBefWinClose = 16385
    visActCodeRunAddon = 1
    visActCodeAdvise = 2
End Enum

Public Enum VisUniqueIDArgs
    visGetGUID = 0
    visGetOrMakeGUID = 1
    visDeleteGUID = 2
End Enum

Public Enum VisRowTags
    visTagDefault = 0
    visTagComponent = 137
    visTagMoveTo = 138
    visTagLineTo = 139
    visTagCnnctPt = 153
    visTagCnnctNamed = 185
End Enum

Public Enum VisExistsFlags
    visExistsAnywhere = 0
    visExistsLocally = 1
End Enum

Public Enum VisShapeTypes
    visTypeInval = 0
    visTypePage = 1
    visTypeGroup = 2
    visTypeShape = 3
    visTypeForeignObject = 4
    visTypeGuide = 5
    visTypeDoc = 6
End Enum

Public Enum VisDocumentTypes
    visTypeDrawing = 1
    visTypeStencil = 2
    visTypeTemplate = 3
End Enum

Public Enum VisFromParts
    visConnectFromError = -1
    visFromNone = 0
    visLeftEdge = 1
    visCenterEdge = 2
    visRightEdge = 3
    visBottomEdge = 4
    visMiddleEdge = 5
    visTopEdge = 6
    visBeginX = 7
    visBeginY = 8
    visBegin = 9
    visEndX = 10
    visEndY = 11
    visEnd = 12
    visFromAngle = 13
    visFromPin = 14
    visControlPoint = 100
End Enum

Public Enum VisToParts
    visConnectToError = -1
    visToNone = 0
    visGuideX = 1
    visGuideY = 2
    visWholeShape = 3
    visGuideIntersect = 4
    visToAngle = 7
    visConnectionPoint = 100
End Enum

Public Enum VisOpenSaveArgs
    visOpenCopy = 1
    visOpenRO = 2
    visOpenDocked = 4
    visOpenDontList = 8
    visOpenMinimized = 16
    visOpenRW = 32
    visOpenHidden = 64
    visOpenMacrosDisabled = 128
    visOpenNoWorkspace = 256
    visSaveAsRO = 1
    visSaveAsWS = 2
    visSaveAsListInMRU = 4
End Enum

Public Enum VisSaveAsFlags
    visSaveAsRO = 1
    visSaveAsWS = 2
    visSaveAsListInMRU = 4
End Enum

Public Enum VisWinTypes
    visDrawing = 1
    visStencil = 2
    visSheet = 3
    visIcon = 4
    visMasterWin = 5
    visPageWin = 6
    visDockedStencilBuiltIn = 7
End Enum

Public Enum VisSelectArgs
    visDeselect = 1
    visSelect = 2
    visSubSelect = 3
    visSelectAll = 4
    visDeselectAll = 256
End Enum

Public Enum VisRoundFlags
    visTruncate = 0
    visRound = 1
End Enum

Public Enum VisLayerMemberFlags
    visLayerMemberPrimary = 0
    visLayerMemberAll = 1
End Enum

Public Enum VisDocCleanTargets
    visCleanAll = 255
End Enum

Public Enum VisDocCleanActions
    visCleanReport = 8
End Enum
