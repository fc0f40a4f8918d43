''' <summary>
''' Gathers the assembly's shared values in one Friend class: enumerations for settings, status
''' codes and numeric resource identifiers, plus string constants used as setting keys, default
''' values, dialog titles, folder names, command-line switches and a registry key path. Nothing here
''' runs. Other code reads these members by name, so every form sees the same numbers and texts.
''' Several members of enumResourceStringID share a number, so one stored text serves more than one
''' dialog. Some Integer and Short constants near the end repeat numbers that also appear in
''' enumResourceStringID, so renumbering one side means checking the other.
''' </summary>
Friend Class AssemblyConstants
    'all public and friend declarations must be here so that different forms can access it
#Region " Friend Enumerations "

    ''' <summary>
    ''' No member has an explicit value, so they number from 0 in declaration order: trUnknown is 0,
    ''' trVisio5 is 1, trVisio2000 is 2 and trVisio2002 is 3. Inserting a member before the end
    ''' shifts every later value. That matters wherever these numbers are stored or compared
    ''' numerically. trUnknown is also what an unassigned variable of this type holds.
    ''' </summary>
    Friend Enum enumVisioVersion
        trUnknown
        trVisio5
        trVisio2000
        trVisio2002
    End Enum

    ''' <summary>
    ''' The values equal the remainder of division by 2 for non-negative whole numbers. For example
    ''' 7 Mod 2 = 1 gives trOdd and 4 Mod 2 = 0 gives trEven. In VB, Mod keeps the sign of the
    ''' dividend, so -3 Mod 2 is -1, which matches neither member.
    ''' </summary>
    Friend Enum enumOddEvenReturnValue
        trEven = 0
        trOdd = 1
    End Enum

    ''' <summary>
    ''' trValid is 0, so a variable of this type that was never assigned reads as valid. The two
    ''' failure members say which bound a number broke, not by how much.
    ''' </summary>
    Friend Enum enumNumberValidation
        trValid = 0
        trNumberTooHigh = 1
        trNumberTooLow = 2
    End Enum

    ''' <summary>
    ''' Because trHeader is 0, a default-initialised variable of this type means header, not trNone.
    ''' Code that wants no user information must assign trNone explicitly.
    ''' </summary>
    Friend Enum trUserInfoPosition
        trHeader = 0
        trFooter = 1
        trNone = 2
    End Enum

    ''' <summary>
    ''' Starts at 1 with no member for 0. A variable of this type that is never set holds 0, which
    ''' names no member and falls through any Select Case over these values unless a Case Else
    ''' catches it. The values run from 1 to 12 without gaps.
    ''' </summary>
    Friend Enum enumAEFunctionality
        'this enumerated type is not sorted alphabetically, so order is important.
        trFormatShapes = 1
        trReplaceHyperlink = 2
        trReplaceData = 3
        trRefreshOffPageConnectors = 4
        trGenerateNextLevel = 5
        trGenerateProcessHierarchy = 6
        trExportToDatabase = 7
        trExportToHTML = 8
        trExportToXMLHierarchy = 9
        trExportToXMLCatalogue = 10
        trExportToProjectXML = 11
        trReports = 12
    End Enum

    ''' <summary>
    ''' Implicit numbering gives trActive 0, trCancelStop 1 and trCancelRollBack 2. A fresh status
    ''' variable therefore starts as active, and reordering the members changes what a default
    ''' status means.
    ''' </summary>
    Friend Enum enumCancelStatus
        trActive        'allow cancel button
        trCancelStop    'stop but leave as is
        trCancelRollBack    'stop and roll back to original
    End Enum

    ''' <summary>
    ''' The default c_gintOPCStyleDefault further down is taken from trSingleOPC, so changing the
    ''' value here also changes that stored default.
    ''' </summary>
    Friend Enum enumOPCStyle
        trMultipleOPCs = 0
        trSingleOPC = 1
    End Enum

    ''' <summary>
    ''' There is no zero member here either: Always is 1, Newer is 2 and Never is 3. A variable that
    ''' was never assigned holds 0, which is none of them. VSDMUpgradeOverwriteDefault below picks
    ''' Newer.
    ''' </summary>
    Friend Enum VSDMUpgradeOverwrite
        Always = 1
        Newer = 2
        Never = 3
    End Enum

    ''' <summary>
    ''' Numeric identifiers of bitmap resources. The five side-bar buttons each have a pair of IDs
    ''' in which the depressed image is the normal image plus 1, for example trSideBarHelp 1909 and
    ''' trSideBarHelpDepressed 1910. A new side-bar button should keep that pattern so the pairs
    ''' stay predictable.
    ''' </summary>
    Friend Enum enumResourceBitmapID
        trAnalystEdition = 1601         'splash screen 200 x 300
        trSplashScreen = 1602           'splash screeen 200 x 300
        trExclamation = 1604
        trTaskInProgress = 1702         '23 x 23
        trTaskDone = 1703
        trMultipleOPC = 1801
        trSingleOPC = 1802
        trSideBarMapControlConsole = 1901
        trSideBarMapControlConsoleDepressed = 1902
        trSideBarPublishedMapViewer = 1903
        trSideBarPublishedMapViewerDepressed = 1904
        trSideBarReportViewer = 1905
        trSideBarReportViewerDepressed = 1906
        trSideBarSupportForum = 1907
        trSideBarSupportForumDepressed = 1908
        trSideBarHelp = 1909
        trSideBarHelpDepressed = 1910
    End Enum

    Friend Enum enumResourceIconID
        trAnalystEdition = 1701         '32 x 32
    End Enum

    ''' <summary>
    ''' Declared As Short, so every member must lie between -32768 and 32767; the largest here is
    ''' 4023. Many members share a value with another member. For a value carried by several names,
    ''' .NET does not define which name ToString returns, so code should compare values, not member
    ''' names.
    ''' </summary>
    Friend Enum enumResourceStringID As Short
        'this enumerated type is not sorted alphabetically, so order is important.

        'MappingEdition Text string identifiers
        trWarningMessageinHelpDialog = 501
        trCopyrightInformation = 502

        'thisprocess (TP) text string identifiers
        trProgramTitle = 1001                    'Process Navigator - Analyst Edition

        'O2D (ED) text string identifiers
        trIdO2DBackUpFolderPrompt = 2201
        ''' <summary>
        ''' 2202 is also the value of trIdMDWInValidFileNameMsg and trIdGNLInValidFileNameMsg, so
        ''' any text looked up by this number appears in all three places.
        ''' </summary>
        trIdO2DValidFileNameMsg = 2202
        'these two not used in main AE, but in ProcessObjects.Database
        trIdO2DAccess1997 = 2203                'Process Navigator Microsoft Access (1997 Format)
        trIdO2DAccess2000 = 2204                'Process Navigator Microsoft Access (2000 Format)
        trIdO2DSQLServer = 2205                 'Process Navigator Microsoft SQL Server
        trIdO2DSQLOracle = 2206                 'Process Navigator ORACLE
        trIdO2DSQLDbase = 2207                  'dBase
        trIdO2DWizardStep = 2208
        ''' <summary>
        ''' 2211, 2212 and 2213 are reused by trIdO2HFileIsReadOnlyMsg,
        ''' trIdO2HPathMissingWillBeCreatedMsg and trIdO2HDoYouWant2ContinuePrompt. 2213 is also the
        ''' value of trIdGNLDoYouWant2ContinuePrompt. 2212 is named as a folder-replace message here
        ''' and as a path-missing message there, yet both resolve to the same text.
        ''' </summary>
        trIdO2DFileIsReadOnlyMsg = 2211
        trIdO2DFolderReplaceMsg = 2212
        trIdO2DDoYouWant2ContinuePrompt = 2213
        trIdO2DBkUpFolderMissingMsg = 2214
        trIdO2DOverWriteMsg = 2215
        trIdO2DSameFoldersMsg = 2216
        trIdO2DNoAccess2FolderMsg = 2217
        trIdO2DDuplicateTableNamesMsg = 2218
        trIdO2DScr1Info1Caption = 2219
        trIdO2DScr1Info2Caption = 2220
        trIdO2DScr1Info3Caption = 2221
        ''' <summary>
        ''' 2222 is skipped between Info3 at 2221 and Info5 at 2223.
        ''' </summary>
        trIdO2DScr1Info5Caption = 2223
        trIdO2DScr1Info6Caption = 2224
        trIdO2DScr1Info7Caption = 2225
        trIdO2DScr1Info8Caption = 2226
        trIdO2DScr2TargetDatabaseCaption = 2227
        trIdO2DScr2TargetDatabaseTypeCaption = 2228
        trIdO2DScr2AccessOnlyCaption = 2229
        trIdO2DScr3ProcessObjctCaption = 2230
        trIdO2DScr3DatabaseTableNameCaption = 2231
        trIdO2DScr3DefaultTableNameCaption = 2232
        trIdO2DScr3TableNameCustomiseCaption = 2233
        trIdO2DScr4BackUpDatabaseCaption = 2234
        trIdO2DScr4UsePrefixCaption = 2235
        trIdO2DScr4BackFailCaption = 2236
        trIdO2DScr4BkUpFailedContinueCaption = 2237
        trIdO2DScr4BkUpFailedStopExportCaption = 2238
        trIdO2DScr4BkUpFailedPromptCaption = 2239

        trldfrmBrowserPrintPreviewNotSupported = 2802

        'GD (PT) text string identifiers
        trIdPathAccessDeniedMsg = 2252
        trIdPathFolderNotAccessibleMsg = 2253
        trIdPathMMFolderNotAccessibledMsg = 2254
        trIdPathVerifyFolderOrSelectFolderMsg = 2255
        trIdPathExploringDashCaption = 2256

        'H2D (LH) text string identifiers
        trIdO2HWizardStep = 2305
        trIdO2HTargetFolderMsg = 2301
        trIdO2HBackupFolderMsg = 2312
        trIdO2HSourceFolderMsg = 2313
        trIdO2HCoverPageFileMsg = 2302
        trIdO2HHeaderPageFileMsg = 2303
        trIdO2HFooterPageFileMsg = 2304
        trIdO2HFolderIsReadOnlyMsg = 2306
        trIdO2HPath = 2307
        trIdO2HCurrentLogFileCaption = 2308
        trIdO2HFile = 2309
        trIdO2HBackupFailedPrompt = 2310
        trIdO2HFolderCreateFailedMsg = 2311

        ''' <summary>
        ''' These three take their numbers from the O2D block higher up rather than from the 2300
        ''' range around them, so they resolve to the same texts as the O2D members.
        ''' </summary>
        trIdO2HFileIsReadOnlyMsg = 2211
        trIdO2HPathMissingWillBeCreatedMsg = 2212
        trIdO2HDoYouWant2ContinuePrompt = 2213

        trIdO2HScr1Info1Caption = 2316
        trIdO2HScr1Info2Caption = 2317
        ''' <summary>
        ''' 2221 is the O2D screen-one caption number, not part of the 2316 to 2324 run beside it.
        ''' 2318, which that run would otherwise use, belongs to no member of this enumeration.
        ''' </summary>
        trIdO2HScr1Info3Caption = 2221
        trIdO2HScr1Info4Caption = 2319
        trIdO2HScr1Info5Caption = 2320
        trIdO2HScr1Info6Caption = 2321
        trIdO2HScr1Info7Caption = 2322
        trIdO2HScr1Info8Caption = 2323
        trIdO2HScr1Info9Caption = 2324

        trIdO2HScr2BackUpOptionsCaption = 2326
        trIdO2HScr2BackupVersionInfoCaption = 2327
        trIdO2HScr2BackUpExistingFilesCaption = 2328
        trIdO2HScr2NextBackInfoCaption = 2329

        trIdO2HScr3AddCoverPageCaption = 2330
        trIdO2HScr3CoverPageSettingCaption = 2331
        trIdO2HScr3NumberOfHierarchicalCaption = 2332
        trIdO2HScr3AddHeaderAndFooterPageCaption = 2333
        trIdO2HScr3HeaderAndFooterSettingCaption = 2334
        trIdO2HScr3HeaderpageCaption = 2335
        trIdO2HScr3FooterCaption = 2336

        trIdO2HCancelledMsg = 2337
        trIdO2HFailedNoAccessToFolderMsg = 2338
        trIdO2HCannotCreateOrAccessFolderMsg = 2339
        trIdO2HInvalidValidFolderMsg = 2340

        trIdO2HUsingShortFileNamesMsg = 2880

        trIdO2HScr2FileLocationsFrameCaption = 2370
        trIdO2HScr2SourceFolderLabelCaption = 2371
        trIdO2HScr2BrowseSourceButtonCaption = 2372
        trIdO2HScr2IterateFoldersCaption = 2373
        trIdO2HScr2BrowseTargetButtonCaption = 2374
        trIdO2HScr2BackupRootLabelCaption = 2375
        trIdO2HScr2BrowseBackupButtonCaption = 2376
        trIdO2HScr2TargetFolderCaption = 2377
        trIdO2HScr2MultiMapRootLabelCaption = 2378
        trIdO2HScr2ScopeCaption = 2379
        ''' <summary>
        ''' The scope captions jump from 2379 to 2390 because 2380 to 2389 are taken by the
        ''' trIDO2HMsg members below. New O2H captions therefore cannot simply continue upward from
        ''' 2379.
        ''' </summary>
        trIdO2HScr2ScopeOpenFilesCaption = 2390
        trIdO2HScr2ScopeFolderCaption = 2391
        trIdO2HScr3AddMetadataCaption = 2392
        trIdO2HScr3MetadataSettingsCaption = 2393
        trIdO2HScr3MetadataIncludePropertiesCaption = 2394
        trIdO2HScr3ConvertHyperlinkCircleCaption = 2398

        trIDO2HMsgPathDoesNotExist = 2380
        trIDO2HMsgPathNotWritable = 2381
        trIDO2HMsgPathNotReadable = 2382
        trIDO2HMsgPathNotInMultiMapRoot = 2383
        trIDO2HMsgFileDoesNotExist = 2384
        trIDO2HMsgFileNotReadable = 2385
        trIDO2HMsgFileWrongType = 2386
        trIDO2HMsgNumberOfLevelsTooLow = 2387
        trIDO2HMsgNumberOfLevelsTooHigh = 2388
        trIDO2HMsgPathNotSpecified = 2389
        trIDFolderValidationError = 2395
        trIDO2HMsgPathDoesNotExistCouldNotCreate = 2396
        trIDO2HMsgPathWithinPathInvalid = 2397

        ''' <summary>
        ''' The completion and unanticipated-error messages occupy 2430 to 2437 consecutively, just
        ''' above the O2H block.
        ''' </summary>
        trIDO2HMsgExportCompleted = 2430
        trIDO2HMsgExportCompletedExceptions = 2431
        trIDO2HMsgUnanticipatedError = 2432              'a catastrophic error occurred that we didn't expect
        trIDO2HMsgUnanticipatedErrorErrorNumberSearch = 2433
        trIDO2HMsgUnanticipatedErrorErrorDescriptionSearch = 2434
        trIDO2HMsgUnanticipatedErrorComponentSearch = 2435
        trIDO2HMsgUnanticipatedErrorModuleSearch = 2436
        trIDO2HMsgUnanticipatedErrorProcedureSearch = 2437

        ''main form 
        trIdfrmMainRenvarexURL = 2351
        trIdfrmMainPNURL = 2352
        trIdfrmMainPNSupportURL = 2353
        trIdfrmMainPNFaqsURL = 2354
        trIdfrmMainPNKbURL = 2355
        trIdfrmMainPNSupportForumURL = 2356
        trIdfrmMainMEUpdateURL = 2357
        trIdfrmMainAEUpdateURL = 2358

        trIdfrmMainLogFilesFilter = 2360
        trIdfrmMainDatabaseFilesFilter = 2361
        trIdfrmMainStyleSheetFilesFilter = 2362
        trIdfrmMainFieldSpecFilesFilter = 2363
        trIdfrmMainHTMLFilesFilter = 2364
        trIdfrmMainTextFilesFilter = 2365
        trIdfrmMainFileNamePrompt = 2366
        trIdfrmMainStencilFilesFilter = 2367

        'for frmMDW
        trIdMDWWizardStep = 2401
        trIdMDWSelectOneItemMsg = 2402
        trIdMDWSelectItemSMsg = 2403
        trIdMDWInValidFileNameMsg = 2202
        trIdMDWNoMoreUMDeliverablesMsg = 2405
        trIdMDWScr1Info1Caption = 2406
        trIdMDWScr1Info2Caption = 2407
        trIdMDWScr1Info3Caption = 2408
        trIdMDWScr1Info4Caption = 2409
        trIdMDWScr1Info5Caption = 2410
        trIdMDWScr1Info6Caption = 2411
        trIdMDWScr2UMInputDeliverablesCaption = 2412
        trIdMDWScr2EligibleOutputDeliverablesCaption = 2413
        trIdMDWScr2InfoCaption = 2414
        trIdMDWScr3UMOutputDeliverablesCaption = 2415
        trIdMDWScr3EligibleInputDeliverablesCaption = 2416
        trIdMDWScr3InfoCaption = 2417
        trIdMDWScr4PotentialExternalCaption = 2418
        trIdMDWScr4PotentialInternalCaption = 2419
        trIdMDWScr4InfoCaption = 2420
        trIdMDWMatchCmdButtonCaption = 2421
        trIdMDWMakeExternalCmdButtonCaption = 2422

        'Generate next level wizard items
        trIdGNLWizardStep = 2451
        ''' <summary>
        ''' The next two members reuse 2402 and 2403 from the frmMDW block, and later members reuse
        ''' 2202 and 2213. Those generate-next-level prompts therefore share their texts with the
        ''' other wizards.
        ''' </summary>
        trIdGNLSelectOneItemMsg = 2402
        trIdGNLSelectItemsMsg = 2403
        trIdGNLInValidFileNameMsg = 2202
        trIdGNLInValidPageNameMsg = 2455
        trIdGNLMapsClosedMsg = 2456
        trIdGNLErrorAndAbortMsg = 2457
        trIdGNLPathReplacementMsg = 2458
        trIdGNLDoYouWant2ContinuePrompt = 2213

        trIdGNLScr1Info1Caption = 2460
        trIdGNLScr1Info2Caption = 2461
        trIdGNLScr1Info3Caption = 2462
        trIdGNLScr1Info4Caption = 2463
        trIdGNLScr1Info5Caption = 2464

        trIdGNLScr2SelectPagesCaption = 2465
        trIdGNLScr2TopLevelMapsCaption = 2466
        trIdGNLScr2MultiSelectInfo1Caption = 2467
        trIdGNLScr2MultiSelectInfo2Caption = 2468

        trIdGNLScr3SelectFileCaption = 2469
        trIdGNLScr3FileCaption = 2470
        trIdGNLScr3PageCaption = 2471
        ''' <summary>
        ''' 2472 is also the value of the Integer constant c_glngGNLFile near the end of the class,
        ''' so the two must change together.
        ''' </summary>
        trIdGNLFile = 2472
        trIdGNLPath = 2473
        trIDGNLCancelled = 2474

        trIDGNLFileIsReadOnly = 2475
        trIDGNLFileIsNotVisioFile = 2476

        trIdGNLScr1Number1Caption = 2477
        trIdGNLScr1Number2Caption = 2478
        trIdGNLScr1Number3Caption = 2479
        trIdGNLScr1Number4Caption = 2480
        trIDGNLProgress1Caption = 2481
        trIDGNLProgress2Caption = 2482
        trIDGNLProgress3Caption = 2483
        trIDGNLProgress4Caption = 2484
        trIDGNLLayoutCaption = 2485
        trIDGNLSavingCaption = 2486

        ''' <summary>
        ''' 2487, skipped in this run, belongs to trIdDRMValidMapFileMsg and to
        ''' c_glngGNLNonPNFilePrompt.
        ''' </summary>
        trIdGNLNoNodeOnSourceMapPage = 2488
        trIdGNLNoNodeNameOnSourceMapPage = 2489

        'for frmHyperlinkReplace
        trIDHRFormCaption = 2950
        trIDHRMultiMapRootCaption = 2951
        trIDHRSourceCaption = 2952
        trIDHRFindCaption = 2953
        trIDHRReplaceCaption = 2954
        trIDHROptionsCaption = 2955
        trIDHRIterateCaption = 2956
        trIDHRNonMECaption = 2957
        trIDHRMatchCaseCaption = 2958
        trIDHRProgressCaption = 2959
        trIDHRFileNameTitleCaption = 2960
        trIDHRShapeTitleCaption = 2961
        trIDHRTotalTitleCaption = 2962
        trIDHRRollBackMessage = 2965

        ''PatchOption form
        trIdfrmOptionNoSelectionMsg = 2551
        trIdfrmOptionSelectpathForPrompt = 2560
        trIdfrmOptionErrorMsg1Msg = 2561
        trIdfrmOptionErrorMsg2Msg = 2562
        trIdfrmOptionErrorMsg3Msg = 2563
        trIdfrmOptionBrowsibgDashMsg = 2564
        tridfrmOptionFileNotFoundMsg = 2565
        tridfrmOptionPathNotFoundMsg = 2566
        tridfrmOptionCreatepathPromptMsg = 2567
        tridfrmOptionInValidpathMsg = 2568
        tridfrmOptionIntranetNoAccessMsg = 2569
        tridfrmOptionClearPathPrompt = 2570
        tridfrmOptionRollbacksNoAccessMsg = 271

        ''Also Used on Main for labels of frames in Options
        trIdMainLogFileTitle = 2601
        trIdMainFieldSpecFileTitle = 2602
        trIdMainStyleSheetFileTitle = 2603
        trIdMainSaveDatabaseFileTitle = 2604

        'other text
        trIdSupportFileMissingFatalMsg = 2608
        trIdMENotInstalledMsg = 2609

        'for clsDBMUserInfo
        trIdclsDBFileLockedMsg1Msg = 2651
        trIdclsDBFileLockedMsg2Msg = 2652
        trIdclsDBErrorSt4ring = 2653
        trIdclsDBExportMsg = 2654
        trIdclsDBBuildDatabaseMsg = 2655
        trIdclsDBExportElementsMsg = 2656
        trIdclsDBExportReserved = 2657
        trIdclsDBCancelButtonInfoCaption = 2658
        trIdclsDBBackUpFailedpromptMsg = 2659
        trIdclsDBExportUnCompletedMsg = 2660
        trIdclsDBExportCancelledMsg = 2661
        trIdclsDBExportCompletedMsg = 2662
        trIdclsDBNoAccessFatalMsg = 2663
        trIdclsDBInvalidDBFile1Msg = 2664
        trIdclsDBInvalidDBFile2Msg = 2665
        trIdclsDBCreateFailed1Msg = 2666
        trIdclsDBCreateFailed2Msg = 2667
        trIdclsDBPrimaryKeyFailMsg = 2668
        trIdclsDBInvalidTableNameMsg = 2669
        trIdclsDBLocationNoLongerAvailableMsg = 2670

        'for clsHTMLUserInfo
        trIdclsHTMLFileNotFoundMsg = 2701
        trIdclsHTMLCannotOpenFileMsg = 2702
        trIdclsHTMLCannotWriteFileDiskFullMsg = 2703
        trIdclsHTMLCannotWriteFileNoPermissionMsg = 2704
        trIdclsHTMLCannotAccessFileMsg = 2705
        trIdclsHTMLReadFailedMsg = 2707
        trIdclsHTMLPublishedOnMsg = 2708
        trIdclsHTMLPublishedByMsg = 2709
        trIdclsHTMLUnderscoresRemovedMsg = 2710
        trIdclsHTMLCancelledMsg = 2711

        'for clsOPCs
        trIdclsOPCClearOPCCaption = 2751
        trIdclsOPCBuildListCaption = 2752
        trIdclsOPCUpdateMapCaption = 2753
        trIdclsOPCProcessingCaption = 2754
        trIdclsOPCProgressTitleCaption = 2755
        trIdclsOPCCancelledMsg = 2756

        'for Genericforms
        trIdGENOkButtonCaption = 2501
        trIdGENCancelButtonCaption = 2502
        trIdGENUpdateButtonCaption = 2503
        trIdGENHelpButtonCaption = 2504
        trIdGENBackButtonCaption = 2505
        trIdGENNextButtonCaption = 2506
        trIdGENFinishButtonCaption = 2507
        trIdGENCloseButtonCaption = 2508

        ' Fields Replacement Tool
        trIdGENStartDelimiter = 2509
        trIdGENEndDelimiter = 2510

        ''Reports 2200 range reserved for ProcessObjects - see AssemblyConstants in 
        'Renvarex.ProcessNavigator.Common.ProcessObjects
        trIdAboutSysInfoErrorMessage = 2801
        trIDAboutAEVersion = 2803

        ''' <summary>
        ''' These eleven values, 2000 to 2010, match c_glngReportActivityGeneral through
        ''' c_glngReportDeliverableUnproducedInputs one for one. For example,
        ''' trIDReportActivityMetrics converted to Integer is 2001, the same as
        ''' c_glngReportActivityMetrics.
        ''' </summary>
        trIDReportActivityGeneral = 2000
        trIDReportActivityMetrics = 2001
        trIDReportActivityHealthAndSafety = 2002
        trIDReportActivityControls = 2003
        trIDReportActivityIndicators = 2004
        trIDReportActivityOpportunities = 2005
        trIDReportDeliverableGeneral = 2006
        trIDReportDeliverableQualityAndTimeliness = 2007
        trIDReportDeliverableOpinionMismatch = 2008
        trIDReportDeliverableUnusedOutputs = 2009
        trIDReportDeliverableUnproducedInputs = 2010

        'for frmSelectActivityDeliverable GD Reports
        trIDclsRepGenProgressFormCaption = 2810
        trIDclsRepGenProgressCaption1 = 2811
        trIDclsRepGenProgressCaption2 = 2812
        trIDclsRepGenProgressCaption3 = 2813

        'ExtractToAccess Custom View Reports
        trIDclsRepGenPropertiesFileNotExist1 = 2814 ' file 
        trIDclsRepGenPropertiesFileNotExist2 = 2815 ' does not exist
        trIDclsRepGenPropertiesFileNotExist3 = 2816 ' in the Fieldspec sub-folder
        trIDclsRepGenFolderAccessError1 = 2817
        trIDclsRepGenFolderAccessError2 = 2818
        trIDclsRepGenFolderAccessError3 = 2819
        trIDclsRepGenFolderAccessError4 = 2820
        trIDclsRepGenFolderAccessError5 = 2821
        trIDclsRepGenFolderAccessError6 = 2822
        trIDclsRepGenFolderAccessError7 = 2823
        trIDclsRepGenSpecifyFolder = 2824

        'Report field caption names 
        trIDReportFieldCaptionTotalEffort = 2830
        trIDReportFieldCaptionTotalCost = 2831
        trIDReportFieldCaptionNumberOfErrors = 2832
        trIDReportFieldCaptionNumberOfComplaints = 2833
        trIDReportFieldCaptionElapsedTime = 2834
        trIDReportFieldCaptionNumberOfPeople = 2835
        trIDReportFieldCaptionInvolvesChildren = 2836
        trIDReportFieldCaptionInvolvesAnimals = 2837
        trIDReportFieldCaptionInvolvesThePublic = 2838
        trIDReportFieldCaptionInvolvesHazardousEnvironment = 2839
        trIDReportFieldCaptionInvolvesHazardousSubstances = 2840
        trIDReportFieldCaptionOtherRisks = 2841
        trIDReportFieldCaptionDescription = 2268
        trIDReportFieldCaptionDiscussWithHandSOfficer = 2843
        trIDReportFieldCaptionOtherDepartments = 2844
        trIDReportFieldCaptionSuppliers = 2845
        trIDReportFieldCaptionMembersOfStaff = 2846
        trIDReportFieldCaptionAnyoneElse = 2847
        trIDReportFieldCaptionCheckingProcess = 2848
        trIDReportFieldCaptionAuthorisationProcess = 2849
        trIDReportFieldCaptionManualDataEntry = 2850
        trIDReportFieldCaptionDataFormatConversion = 2851
        trIDReportFieldCaptionHandoverOfResponsibility = 2852
        trIDReportFieldCaptionTRM = 2853
        trIDReportFieldCaptionImprovement1 = 2854
        trIDReportFieldCaptionImprovement2 = 2855
        trIDReportFieldCaptionImprovement3 = 2856
        trIDReportFieldCaptionDiscussWithTeam = 2857
        trIDReportFieldCaptionQuality = 2858
        trIDReportFieldCaptionCouldQualityBeImproved = 2859
        trIDReportFieldCaptionHowQualityCouldBeImproved = 2860
        trIDReportFieldCaptionDeliveredOnTime = 2861
        trIDReportFieldCaptionCouldDeliveryTimeBeReduced = 2862
        trIDReportFieldCaptionHowDeliveryTimeCouldBeReduced = 2863

        'Executive Summary Report
        trIDReportScriptCannotOpenMap1 = 2870
        trIDReportScriptCannotOpenMap2 = 2871
        trIDReportScriptCannotOpenMap3 = 2872
        trIDReportScriptCannotAccessMap = 2873
        trIDReportScriptUpgradeVBScript = 2874
        trIDReportMessageReportSuperceded = 2878


        'clsProdAuth.vb - change
        trRegProductCode = 2881
        trRegNumberOfDaysTrial = 2882
        trRegGeneralErrorMsg = 2883
        trRegEvaluationLapsed = 2884
        trRegFullVersion = 2885
        trRegMaintenanceAgreement = 2886
        trRegEvaluationLeft = 2887
        trRegContactPart1 = 2888
        trRegContactPart2 = 2889
        trRegContactPart3 = 2890

        'File list
        trIDFileListOutsideMultiMapRoot = 2900
        trIDFileListPathGreaterThan255 = 2901
        trIDFileListPathNotAcessible = 2902
        trIDFileListPathCompoundFile = 2903
        trIDFileListPathDCOM95 = 2904
        trIDFileListFileNameTooLong = 2905
        trIDEmptyString = 2910

        'for frmStatus
        trIDfrmStatusGridTitleItem = 2970
        trIDfrmStatusGridTitleException = 2971
        trIDfrmStatusButtonCopyToClipboard = 2972

        'Cmd Line Automation
        trIDStartupArgumentsMessage = 3000
        trIDStartupVersionIncompatibilityMessage = 3001
        trIDCmdLineProcessingCommandLineAutomation = 3010
        trIDCmdLineErrorProcessingCommandLineAutomation = 3011
        trIDCmdLineNoTaskTags = 3012
        trIDCmdLineTaskSetNotFound = 3013
        trIDCmdLineNoTaskSetTags = 3014
        trIDCmdLineNoTaskSetsTag = 3015
        trIDCmdLineNoProcessNavigatorTag = 3016
        trIDCmdLineXMLParseError = 3017
        trIDCmdLineTaskFileNotFound = 3018
        trIDCmdLineNoTaskSetSpecified = 3019
        trIDCmdLineOpeningTaskFile = 3020
        trIDCmdLineProcessingTaskSet = 3021
        trIDCmdLineErrorProcessingTaskSet = 3022
        trIDCmdLineProcessingTask = 3023
        trIDCmdLineErrorProcessingTask = 3024
        trIDCmdLineUnableToParseAttributes = 3025
        trIDCmdLineNoAttributes = 3026
        trIDCmdLineNotATaskTag = 3027
        trIDCmdLineArgNotSpecified = 3028
        trIDCmdLineArgNotNumeric = 3029
        trIDCmdLineArgNotBoolean = 3030
        trIDCmdLineArgNotValid = 3031
        trIDCmdLineArgDoesNotExist = 3032
        trIDCmdLineArgNotInMultiMap = 3033
        trIDCmdLineArgNotReadable = 3034
        trIDCmdLineArgValueNotSpecified = 3035
        trIDCmdLineArgWithinTargetRoot = 3036
        trIDCmdLineArgWrongType = 3037
        trIDCmdLineCoverPageLevelsTooHigh = 3038
        trIDCmdLineCoverPageLevelsTooLow = 3039
        trIDCmdLineTaskIsHTML = 3040

        trIDCmdLineRunningHTML = 3041

        trIDCmdLineErrorRunningTask = 3042
        trIDCmdLineHTMLCompletedWithExceptions = 3043
        trIDCmdLineFinishedTask = 3044
        trIDCmdLineFinishedTaskSet = 3045
        trIDCmdLineFinishedCommandLineAutomation = 3046
        trIDCmdLineHTMLVisioOpen = 3047
        trIDCmdLineHTMLVisioNotFound = 3048
        trIDCmdLineHTMLVisioClosing = 3049
        trIDCmdLineTaskIsRefreshOffPageConnectors = 3050
        trIDCmdLineTaskIsSetMultiMap = 3051
        trIDCmdLineSettingMultiMap = 3052
        trIDCmdLineTaskIsExportToXMLHierarchy = 3053
        trIDCmdLineTaskIsExportToXMLCatalogue = 3054
        trIDCmdLineExportingToXMLHierarchy = 3055
        trIDCmdLineExportingToXMLCatalogue = 3056
        trIDCmdLineTaskIsExportToProject = 3057
        trIDCmdLineExportingToProject = 3058
        trIDCmdLineApplyingTransform = 3059
        trIDCmdLineTaskIsApplyTransform = 3060
        trIDCmdLineGeneratingReport = 3061
        trIDCmdLineTaskIsGenerateReport = 3062
        trIDCmdLineGenReportIDNotAReportError = 3063
        trIDCmdLineGenReportTargetNotWritable = 3064
        trIDCmdLineGenReportTargetPathNotWritable = 3065
        trIDCmdLineTaskIsReplaceHyperlinks = 3066
        trIDCmdLineReplacingHyperlinks = 3067
        trIDCmdLineTaskIsSetIntranet = 3068
        trIDCmdLineSettingIntranet = 3069
        trIDCmdLineTaskIsRefreshExcelFiles = 3070
        trIDCmdLineRefreshingExcelFiles = 3071
        trIDCmdLineTaskIsReplaceData = 3072
        trIDCmdLineTaskIsExportToPlanningChart = 3073
        trIDCmdLineExportingToPlanningChart = 3074
        trIDCmdLineExportingToProcessHierarchy = 3075
        trIDCmdLineTaskIsExportToProcessHierarchy = 3076
        trIDCmdLineTaskIsUpgradeWithoutSave = 3077
        trIDCmdLineTaskIsUpgradeWithSave = 3078
        trIDCmdLineTaskIsImportFromVisio = 3079
        trIDCmdLineExportingToExcelSingleFile = 3080
        trIDCmdLineTaskIsExportToExcelSingleFile = 3081
        trIDCmdLineTaskIsExportToVisio = 3082
        trIDCmdLineTaskIsExportToMultipleExcel = 3083
        trIDCmdLineTaskIsImportFromCatalogue = 3084

        'Options current setting tests

        trIDOptionsLoggingNotChangedTillRestartMsg = 3100
        trIDOptionsFileNotWritableMsg = 3101
        trIDOptionsFileWrongTypeMsg = 3102
        trIDOptionsFileNotSpecifiedMsg = 3103
        trIDOptionsFileCannotBeCreatedMsg = 3104

        'Progress strings
        trIDExportingToVisio = 4001
        trIDExportingToMultipleExcel = 4002

        trIDCmdLineTaskIsImportExcelFiles = 4003
        trIDCmdLineImportExcelFiles = 4004

        trIDCmdLineTaskIsSetScopeByExclude = 4006
        trIDCmdLineSetScopeByExclude = 4007
        trIDCmdLineTaskIsSetScopeByInclude = 4008
        trIDCmdLineSetScopeByInclude = 4009
        trIDCmdLineTaskIsImportProperties = 4010
        trIDCmdLineImportProperties = 4011
        trIDCmdLineReplacingData = 4012
        trIDCmdLineGenerateSinglePageModel = 4013
        trIDCmdLineRefreshLevels = 4014
        trIDCmdLineChangeOverallApprovalStatus = 4015
        trIDCmdLineSimulate = 4016
        trIDCmdLineLoadAllMaps = 4017
        trIDCmdLineRefreshInheritance = 4018
        trIDCmdLineLockForApproval = 4019
        trIDCmdLineDisplayProperties = 4020
        trIDCmdLineSynchroniseDataManager = 4021
        trIDCmdLineRefreshProcessMetrics = 4022
        trIDCmdLineResetLibraryFiles = 4023

        'frmMain menu captions (numbers as the c_mintmnu constants of frmMain)
        trIdMnuFileCaption = 1002
        trIdMnuDatabaseCaption = 1006
        trIdMnuXMLHierarchy = 1008
        trIdMnuFileExitCaption = 1010
        trIdMnuViewCaption = 1011
        trIdMnuMultiMapCaption = 1019
        trIdMnuMultiMapRefreshCaption = 1021
        trIdMnuToolsCaption = 1030
        trIdMnuToolsOptionCaption = 1031
        trIdMnuHelpCaption = 1032
        trIdMnuHelpAboutCaption = 1034
        trIdMnuToolsRunTaskFileCaption = 1039
        trIdMnuExportCaption = 1062
        trIdMnuHTMLWizardCaption = 1063
        trIdMnuAEHelpCaption = 1067
        trIdMnuCheckUpdateCaption = 1068
        trIdMnuSupportHome = 1072
        trIdMnuFAQs = 1073
        trIdMnuEditCaption = 1076
        trIdMnuEditReplaceHyperlinkCaption = 1077
        trIdMnuViewRefreshCaption = 1079
        trIdMnuEditReplaceDataCaption = 1080
        trIdMnuEditReplaceShapeCaption = 1081
        trIdMnuExcelXML = 1082
        trIdMnuSingleExcelXML = 1083
        trIdMnuImport = 1084
        trIdMnuGenerateMapsFromXMLCatalogue = 1085
        trIdMnuRefreshExcelHierarchy = 1086
        trIdMnuRefreshVisioFiles = 1087
        trIdMnuActivationStatus = 1502
        trIdMnuGenerateNextLevelCaption = 1503
        trIdMnuGenerateProcessHierarchyCaption = 1504
        trIdMnuXMLCatalogue = 1505
        trIdMnuProjectXML = 1506
        trIdMnuEditInMappingEdition = 1507
        trIdMnuPrintInMappingEdition = 1508
        trIdMnuRemoveFromList = 1509
        trIdMnuSelectAll = 1510
        trIdMnuDeleteallOffPageConnectors = 1511

        'frmMain tool bar tool tips
        trIdO14HReplaceHyperlinkToolTipString = 1201
        trIdO14HReplaceDataToolTipString = 1202
        trIDO15HOptionsToolTipString = 1203
        trIDO15hMappingOptionsToolTipString = 1204
        trIDO15hRefreshOffPageConnectorsToolTipString = 1205
        trIDO15hGenerateNextLevelToolTipString = 1206
        trIDO15hGenerateProcessHierarchyToolTipString = 1207
        trIDO15hExportToDatabaseToolTipString = 1208
        trIDO15HExportToHTMLToolTipString = 1209
        trIDO15hExportToXMLHierarchyToolTipString = 1210
        trIDO15hExportToXMLCatalogueToolTipString = 1211
        trIDO15hExportToProjectToolTipString = 1212
        trIDO15HOtherReportToolTipString = 1213
        trIDO15HHelpToolTipString = 1214
        trIDO15HCheckForUpdatesToolTipString = 1215
        trIdO18HNewVisioProcessToolTipString = 1216
        trIDO19hNewExcelProcessToolTipString = 1217
        trIdO4HReplaceShapesToolTipString = 1218
        trIDO301GeneratePlanningChartToolTipString = 1219
        trIDO303ExportToMultipleExcelToolTipString = 1220
        trIDO303ExportToSingleExcelToolTipString = 1221
        trIDO303ExportToVisioToolTipString = 1222
        trIDO303ImportXMLCatalogueToolTipString = 1223
        trIDO303ImportXMLExcelToolTipString = 1224
        trIdO303ImportPropertiesToolTipString = 1225
        trIDO303ImportXMLFromVSDVisioToolTipString = 1226

        'messages
        trIdo2DScr1Info5pt2Caption = 2240
        trIdDRMValidMapFileMsg = 2487
        trIDMainMsgAProcessObjectsNotInstalled = 2605
        trIdO4HMapsDocumentsMissingMsg = 2606
        trIdO15HSelectMapsMsg = 2607
        ''' <summary>
        ''' 1101 and 1102 are also the values of the Short return codes
        ''' c_gintProcessObjectsNotRunning and c_gintOPCNotEnoughMaps. A numeric comparison cannot
        ''' tell these string IDs from those codes.
        ''' </summary>
        trMapsNotAvailable = 1101
        trNoMapsLoaded = 1102

    End Enum

#End Region

#Region "Constants"
    'OPC return codes
    Friend Const c_gintProcessObjectsNotRunning As Short = 1101
    Friend Const c_gintOPCNotEnoughMaps As Short = 1102

    Friend Const c_gstrGNLTarget As String = "Generate Next Level Target"

    '//HTML Export
    Friend Const c_gstrReportsPath As String = "Reports"
    Friend Const c_gstrHTMLBackup As String = "HTML Backup"
    Friend Const c_gstrHTMLBackupRoot As String = "HTML Backup Root"
    Friend Const c_gstrLogging As String = "Logging"
    Friend Const c_gstrLogFile As String = "Log File"
    Friend Const c_gstrSaveReports As String = "Save Reports"
    Friend Const c_gstrReportsLocation As String = "Reports"
    'c_gstrFieldSpecFile no longer referred to anywhere. Use "Field Spec Definitions" from database prefs.
    Friend Const c_gstrFieldSpecFile As String = "Field Spec File"
    Friend Const c_gstrTaskDefinitionFile As String = "Task Definition File"
    Friend Const c_gstrLogArchiveLocation As String = "Log Archive Location"
    ''' <summary>
    ''' Joined to a folder with c_gstrBackSlash, this yields a path such as folder\Tasks.xml.
    ''' </summary>
    Friend Const c_gstrDefaultTaskDefinitionFileTextFile As String = "Tasks.xml"
    'c_gstrStyleSheetFile is the key in the INI file for the style sheet file
    Friend Const c_gstrStyleSheetFile As String = "Style Sheet File"
    Friend Const c_gstrUseRelativePath As String = "Use Relative Path"
    Friend Const c_gstrDatabaseFile As String = "Database File"
    ''' <summary>
    ''' Keys of this kind sit beside a constant ending in Default whose type fits the setting. Here
    ''' the match-case setting pairs with a Boolean False, and the update-all-instances setting
    ''' pairs with True.
    ''' </summary>
    Friend Const c_gstrHyperlinkReplaceMatchCase As String = "Hyperlinks Match Case"
    Friend Const c_gblnHyperlinkReplaceMatchCaseDefault As Boolean = False
    Friend Const c_gstrFormatShapeAllShapes As String = "Update All Instances"
    Friend Const c_gblnFormatShapeAllShapesDefault As Boolean = True
    ''' <summary>
    ''' Neither this constant nor its Default partner has an As clause. Each takes the type of its
    ''' initializer, so the key is a String and c_gblnMEAutoShadowDefault is a Boolean.
    ''' </summary>
    Friend Const c_gstrMEAutoShadow = "Auto Add Shadow"
    Friend Const c_gblnMEAutoShadowDefault = True
    Friend Const c_gstrOPCStyle As String = "OPC Style"
    ''' <summary>
    ''' The enumeration member converts to Integer, so this constant holds 1.
    ''' </summary>
    Friend Const c_gintOPCStyleDefault As Integer = enumOPCStyle.trSingleOPC
    Friend Const c_gstrShowReplaceShape As String = "Show Replace Shape"
    ''' <summary>
    ''' With no As clause, this default takes its type from the literal and is a Boolean.
    ''' </summary>
    Friend Const c_gblnShowReplaceShapeDefault = False

    Friend Const c_gstrShowVSTMUpgrade As String = "Show VSTM Upgrade"
    Friend Const c_gblnShowVSTMUpgradeDefault As Boolean = False
    Friend Const c_gstrLastReplaceShapePath As String = "Last Replace Shape Path"
    Friend Const c_gstrLastNextLevelPath As String = "Last Next Level Path"
    Friend Const c_gstrLastProcessHierarchyPath As String = "Last Process Hierarchy Path"
    Friend Const c_gstrLastPlanningChartPath As String = "Last Planning Chart Path"
    Friend Const c_gstrLastDataManagerPath As String = "Last Data Manager Path"
    Friend Const c_gstrLastE2EDiagramPath As String = "Last End-to-End Process Diagram Path"
    Friend Const c_gstrLastSinglePageModelDiagramPath As String = "Last Single Page Model Diagram Path"
    Friend Const c_gstrLastDatabaseBackupPath As String = "Last Database Backup Path"
    Friend Const c_gstrLastDatabaseFilePath As String = "Last Database File Path"
    Friend Const c_gstrLastXMLHierarchyPath As String = "Last XML Hierarchy Path"
    Friend Const c_gstrLastXMLCataloguePath As String = "Last XML Catalogue Path"
    Friend Const c_gstrLastExportToProjectSourcePath As String = "Last Export To Project Source Path"
    Friend Const c_gstrLastExportToProjectTargetPath As String = "Last Export To Project Target Path"
    Friend Const c_gstrLastExportToSingleExcelPath As String = "Last Export To Single Excel Path"
    Friend Const c_gstrLastImportFromCataloguePath As String = "Last Import From Catalogue Path"
    Friend Const c_gstrLastImportPropertiesExcelPath As String = "Last Import Properties Excel Path"
    Friend Const c_gstrLastOtherReportsCataloguePath As String = "Last Other Reports Catalogue Path"
    Friend Const c_gstrLastHTMLTargetPath As String = "Last HTML Target Path"
    Friend Const c_gstrLastHTMLTargetBackupPath As String = "Last HTML Target Backup Path"
    Friend Const c_gstrLastHTMLFooterPath As String = "Last HTML Footer Path"
    Friend Const c_gstrLastHTMLHeaderPath As String = "Last HTML Header Path"
    Friend Const c_gstrWhiteSpaceIsSignificant As String = "Import Properties White Space is Significant"
    Friend Const c_gstrCreateLabel As String = "Create Label and Prompt"
    Friend Const c_gstrOneFeedbackEmail As String = "Allow Only 1 Feedback E-mail"
    Friend Const c_gstrLastRunTaskSet As String = "Last Task Set"
    Friend Const c_gstrVSDMUpgradeArchive As String = "VSDM Upgrade Archive"
    'NOTE - false and true reversed to make "true" more like the default
    Friend Const c_gstrVSDMUpgradeArchiveDefault As String = "True"
    Friend Const c_gstrVSDMUpgradeArchivePath As String = "VSDM Upgrade Archive Path"
    ''' <summary>
    ''' A relative path with no drive or leading separator. Whatever base folder it is resolved
    ''' against must be supplied by the code that uses it.
    ''' </summary>
    Friend Const c_gstrVSDMUpgradeArchivePathDefault As String = "Process Navigator\Archived VDX files"
    Friend Const c_gstrVSDMUpgradeOverwrite As String = "VSDM Upgrade Overwrite"
    ''' <summary>
    ''' Typed as the enumeration rather than Integer, so it carries Newer, whose value is 2.
    ''' </summary>
    Friend Const VSDMUpgradeOverwriteDefault As VSDMUpgradeOverwrite = VSDMUpgradeOverwrite.Newer

    ' common dialog titles
    Friend Const c_gstrLogFileTitle As String = "Select the log file"
    Friend Const c_gstrFieldSpecTitle As String = "Select the field specification file"
    Friend Const c_gstrStyleSheetTitle As String = "Select the style sheet file"
    Friend Const c_gstrDatabaseTitle As String = "Save Database as"
    Friend Const c_gstrStencilTitle As String = "Select the Stencil"
    Friend Const c_gstrProcessMetricsTitle As String = "Select the Process Metrics xml file"
    Friend Const c_gstrTemplateTitle As String = "Select the Template"
    Friend Const c_gstrMatchingRulesTitle As String = "Select the Matching Rules xml file"


    ' common parameters on passing info to report
    Friend Const c_strVisioXMLNamespace As String = "visio"

    ''' <summary>
    ''' These keys name the stored database settings: the file format, a key for each table name,
    ''' the backup path, the prefix choice and the action on failure.
    ''' </summary>
    Friend Const c_gstrDatabaseFileFormat As String = "Database format"

    Friend Const c_gstrTableActivity As String = "Database Activity"
    Friend Const c_gstrTableDeliverable As String = "Database Deliverable"
    Friend Const c_gstrTableInput As String = "Database Input"
    Friend Const c_gstrTableOutput As String = "Database Output"
    Friend Const c_gstrTableNode As String = "Database Node"
    Friend Const c_gstrDatabaseBackUppath As String = "Database BackupPath"
    Friend Const c_gstrDatabaseUsePrefix As String = "Database UsePrefix"
    Friend Const c_gstrDatabaseFailAction As String = "Database FailAction"

    ''' <summary>
    ''' Folder name used for HTML output, beside the header, footer, metadata and mouse-over setting
    ''' keys that follow. Each Boolean setting has a Default partner.
    ''' </summary>
    Friend Const c_gstrHTMLFolderName As String = "Intranet"
    Friend Const c_gstrHTMLAddHeaderAndFooter As String = "HTML AddHeaderAndFooter"
    Friend Const c_gstrHTMLHeaderFile As String = "HTML Header file"
    Friend Const c_gstrHTMLFooterFile As String = "HTML Footer file"
    Friend Const c_gstrHTMLAddPNMetadata As String = "HTML Add Metadata"
    Friend Const c_gblnHTMLAddPNMetadataDefault As Boolean = False
    Friend Const c_gstrHTMLIncludeProperties As String = "HTML Include Properties"
    Friend Const c_gblnHTMLIncludePropertiesDefault As Boolean = False
    Friend Const c_gstrHTMLUseVisio2002MouseOver As String = "HTML Use Visio 2002 Mouse Over"
    Friend Const c_gblnHTMLUseVisio2002MouseOverDefault As Boolean = True
    Friend Const c_gstrHTMLUseDescriptionMouseOver As String = "HTML Use Description Mouse Over"
    Friend Const c_gblnHTMLUseDescriptionMouseOverDefault As Boolean = False
    Friend Const c_gstrHTMLExportModifiedFilesOnly As String = "HTML Export Modified Files Only"
    Friend Const c_gblnHTMLExportModifiedFilesOnlyDefault As Boolean = True
    ''' <summary>
    ''' Declared As Integer, which is 32 bits in .NET, and numbered to match the report members 2000
    ''' to 2010 of enumResourceStringID.
    ''' </summary>
    Friend Const c_glngReportActivityGeneral As Integer = 2000
    Friend Const c_glngReportActivityMetrics As Integer = 2001
    Friend Const c_glngReportActivityHealthAndSafety As Integer = 2002
    Friend Const c_glngReportActivityControls As Integer = 2003
    Friend Const c_glngReportActivityIndicators As Integer = 2004
    Friend Const c_glngReportActivityOpportunities As Integer = 2005
    Friend Const c_glngReportDeliverableGeneral As Integer = 2006
    Friend Const c_glngReportDeliverableQualityAndTimeliness As Integer = 2007
    Friend Const c_glngReportDeliverableOpinionMismatch As Integer = 2008
    Friend Const c_glngReportDeliverableUnusedOutputs As Integer = 2009
    Friend Const c_glngReportDeliverableUnproducedInputs As Integer = 2010
    ''' <summary>
    ''' 2011 continues the report numbering but has no matching member in enumResourceStringID.
    ''' </summary>
    Friend Const c_glngReportCustom As Integer = 2011
    ''' <summary>
    ''' The prefix is 8 characters long, so the text after it starts at index 8.
    ''' </summary>
    Friend Const c_gstrHTMLFileLinkPrefix As String = "file:///"

    'Wizard Const declarations
    Friend Const c_glngO2DScr1Info5_1Caption As Integer = 2240    'for frmO2DScr1_Info5_1
    ''' <summary>
    ''' Same value as trIdGNLFile, so the two must change together.
    ''' </summary>
    Friend Const c_glngGNLFile As Integer = 2472

    'GenerateNextLevel
    Friend Const c_glngGNLNonPNFilePrompt As Integer = 2487

    'HTML Export
    Friend Const c_mstrDefaultStyleSheetFile As String = "styles.css"
    'path separator used in the assembly for file names
    Friend Const c_gstrBackSlash As String = "\"

#Region "Constants for command line"
    ''' <summary>
    ''' Each switch ending in a colon has its value written straight after it. "/TaskSet:" is 9
    ''' characters, so in "/TaskSet:Daily" the value starts at index 9. "/TaskFile:" is 10
    ''' characters, and "/P:", "/A:" and "/T:" are 3 each.
    ''' </summary>
    Friend Const c_gstrTaskSetSwitch As String = "/TaskSet:"
    Friend Const c_gstrTaskFileSwitch As String = "/TaskFile:"
    ''' <summary>
    ''' No colon, so this switch carries no value; the same holds for the two upper-case switches
    ''' below.
    ''' </summary>
    Friend Const c_gstrESwitch As String = "/E"
    Friend Const c_gstrPSwitch As String = "/P:"
    Friend Const c_gstrASwitch As String = "/A:"
    Friend Const c_gstrTSwitch As String = "/T:"

    Friend Const c_gstrNewVisioSwitch As String = "/NEWVISIOPROCESS"
    Friend Const c_gstrNewExcelSwitch As String = "/NEWEXCELPROCESS"
#End Region

#Region "Registry Root Node"
    ''' <summary>
    ''' A registry subkey path with no hive in it and no As clause, so it is a String. Callers must
    ''' open it under a hive, for example with Registry.CurrentUser.OpenSubKey.
    ''' </summary>
    Friend Const c_gstrAnalystEditionCURoot = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"
#End Region

#End Region

End Class
