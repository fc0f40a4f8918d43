' Shared helpers for automating Visio through its interop types and through the Diagram entity
' types. They cover registry-based detection of the installed version and its matching file
' extension, master lookup and shape dropping, custom property and layer handling, page naming,
' hyperlink edits, and opening, closing and releasing documents. Shape classification sits at the
' centre: GetShapeType reads Prop.ShapeType and, failing that, falls back to name, property,
' geometry and XML matching-rule checks. The IsPN..., IsConnectableShape and IsValidRelationship
' predicates build on it, and the connector check calls back into it for each glued end. Many
' classification helpers come as a Diagram overload plus an Obsolete interop overload with the
' same logic. Two shared fields carry state between calls: m_RegisteredVersion caches the detected
' version, and ShapeSourceObj holds the last stencil source opened by GetMasterShape so that
' DropShape and CycleDockedStencils can call CleanUp on it.
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Xml
Imports System.IO
Imports Diagram = Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.Core
Imports System.Reflection
Imports System.Globalization

<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class VisioSupport

    ''' <summary>
    ''' Holds the six on/off layer settings that EnsureLayerMembership writes when it has to create
    ''' a layer; a layer that already exists keeps its own settings. The defaults leave a new layer
    ''' visible, printable, snappable and gluable, but not active and not locked.
    ''' </summary>
    Public Class LayerOptions
        Public Sub New(Optional ByVal visible As Boolean = True, Optional ByVal print As Boolean = True, Optional ByVal active As Boolean = False, Optional ByVal lock As Boolean = False, Optional ByVal snap As Boolean = True, Optional ByVal glue As Boolean = True, Optional ByVal color As Visio.Color = Nothing, Optional ByVal transparency As Short = Nothing)
            Me.Visible = visible
            Me.Print = print
            Me.Active = active
            Me.Lock = lock
            Me.Snap = snap
            Me.Glue = glue
        End Sub
        Property Visible As Boolean
        Property Print As Boolean
        Property Active As Boolean
        Property Lock As Boolean
        Property Snap As Boolean
        Property Glue As Boolean
    End Class

    ''' <summary>
    ''' Custom property cells are addressed as "Prop." plus the row name, so Prop.ShapeType is the
    ''' cell that GetShapeType reads and AddShapeType writes.
    ''' </summary>
    Public Const c_strPropDot As String = "Prop."
    Public Const c_strShapeType As String = "ShapeType"
    ''' <summary>
    ''' AddShapeType cuts the "Prop." prefix back off this combined name, by length, to get the bare
    ''' row name it passes to AddNamedRow.
    ''' </summary>
    Public Const c_strShapeTypePropertyCell As String = c_strPropDot & c_strShapeType
    ''' <summary>
    ''' An underscore stands in for a space, matching the replacement that GetOrMakeCustomProperty
    ''' and UpdateOrMakeCustomProperty make when they turn a property name into a row name: "Owner
    ''' Name" becomes the row Owner_Name.
    ''' </summary>
    Public Const c_gstrSpaceSubstitute As String = "_"
    Public Const c_strShapeOwnerCell As String = "ShapeOwner"
    Public Const c_strRenvarexShapeOwnerValue As String = "Renvarex"
    Public Const c_strType As String = "Type"
    Public Const c_strTypePropertyCell As String = c_strPropDot & c_strType
    ''' <summary>
    ''' The classification paths return this value when they cannot place a shape: the page sheet, a
    ''' master with no shapes, a connector that is not validly glued, and a rule lookup with no
    ''' match. Callers compare against this string, not against Nothing.
    ''' </summary>
    Public Const c_strNotRenvarexShape As String = "Not a known Renvarex shape."
    ''' <summary>
    ''' IsDynamicConnection reads BeginX or EndX, depending on which end of the connector it is
    ''' asked about.
    ''' </summary>
    Public Const c_strBeginXCellName As String = "BeginX"
    Public Const c_strEndXCellName As String = "EndX"
    Public Const c_strBeginYCellName As String = "BeginY"
    Public Const c_strEndYCellName As String = "EndY"

    ''' <summary>
    ''' These are the type values stored in Prop.ShapeType or returned by the matching rules. The
    ''' Select Case lists in IsConnectableShape, IsPNMapElement and IsPNMapShape compare against
    ''' these exact strings.
    ''' </summary>
    Public Const c_strActivity As String = "Activity"
    Public Const c_strDeliverable As String = "Deliverable"
    Public Const c_strExternalDeliverable As String = "External Deliverable"
    Public Const c_strNode As String = "Node"
    Public Const c_strDecision As String = "Decision"
    Public Const c_strLinksPage As String = "LinksPageBorder"
    Public Const c_strProcessBackground As String = "Process Background"
    Public Const c_strSwimlane As String = "Swimlane"
    Public Const c_strFlexilane As String = "Flexilane"
    ''' <summary>
    ''' There are two off-page connector type values: IsPNMapElement counts the one ending in "2",
    ''' and IsPNMapShape also counts the older one.
    ''' </summary>
    Public Const c_strOldOffPageConnector As String = "OffPageConnector"
    Public Const c_strOffPageConnector As String = "OffPageConnector2"
    Public Const c_strDisplayProperties As String = "trDisplayProperties"
    Public Const c_strDisplayPropertiesLayer As String = "Display Properties"
    Public Const c_strShapeTypeBackButton As String = "BackButton"
    Public Const c_strShapeTypeHyperlinkCircle As String = "HyperlinkCircle"
    Public Const c_strShapeTypeFeedbackEmail As String = "FeedbackEmail"
    Public Const c_strShapeTypeUnknownShapePlaceholder As String = "UnknownShapePlaceholder"
    Public Const c_strDynamicConnector As String = "Dynamic Connector"
    Public Const c_strConnector As String = "Connector"
    Public Const c_strProcess As String = "Process"
    Public Const c_strChartElement As String = "ChartElement"
    Public Const c_strApprovalLock As String = "ApprovalLock"
    Public Const c_strE2EP As String = "E2EP"

    'Some of the following master names duplicate the corresponding c_... strings above which are almost identical

    Public Const c_strActivityName As String = "Activity"
    ''' <summary>
    ''' Master names as they appear in a stencil can differ from the type strings above. For
    ''' example, the links page type is written without spaces, while its master name has them.
    ''' </summary>
    Public Const c_strDeliverableName As String = "Deliverable"
    Public Const c_strNodeName As String = "Node"
    Public Const c_strDecisionName As String = "Decision"
    Public Const c_strLinksPageName As String = "Links Page Border"
    Public Const c_strProcessBackgroundName As String = "Process Background"
    Public Const c_strSwimlaneName As String = "Swimlane"
    Public Const c_strFlexilaneName As String = "Swimlane"
    Public Const c_strProcessName As String = "Process"
    Public Const c_strLaneName As String = "Lane"
    Public Const c_strOffPageConnectorName As String = "Off Page Connector"
    Public Const c_strShapeTypeBackButtonName As String = "Back Button"
    Public Const c_strDynamicConnectorName As String = "Dynamic Connector"
    Public Const c_strE2EPName As String = "E2EP"

    ''' <summary>
    ''' Holds the last ShapeSource created by GetMasterShape, which replaces it on every call.
    ''' DropShape and CycleDockedStencils call CleanUp on it right after each lookup, so
    ''' GetMasterShape must have run first; until then the field is Nothing.
    ''' </summary>
    Private Shared ShapeSourceObj As ShapeSource

    ''' <summary>
    ''' These are the selector values for GetCellValue's intType. They are Short constants separate
    ''' from enumCellType: there trString is 0 and would match neither case in GetCellValue, while
    ''' enumCellType.trNumber happens to equal trNumeric.
    ''' </summary>
    Public Const trNumeric As Short = 1
    Public Const trString As Short = 2

    ''' <summary>
    ''' Shape sheet cell names used by ApplyPositionalOverride, CopyCellFormula and
    ''' RemovePositionalFormulaeFromShapes.
    ''' </summary>
    Public Const c_strPinX As String = "PinX"
    Public Const c_strPinY As String = "PinY"
    Public Const c_strWidth As String = "Width"
    Public Const c_strHeight As String = "Height"

    ''' <summary>
    ''' IsShapeAHyperlinkCircle and IsShapeAFeedbackEmail compare these master names, ignoring case,
    ''' against a master name cut at its first dot.
    ''' </summary>
    Public Const c_strNodeMasterName As String = "Node"
    Public Const c_strHyperlinkCircleMasterName As String = "Hyperlink circle 1"
    Public Const c_strFeedbackEmailMasterName As String = "Feedback E-mail"

    Public Const c_gstrDeliverableTypeCellName As String = "DeliverableType"
    Public Const c_gstrShowLevelAndIDCellName As String = "ShowLevelAndID"
    Public Const c_gstrAdditionalInfoCellName As String = "AdditionalInfo"
    Public Const c_gstrContainsNodeCellName As String = "ContainsNode"
    Public Const c_gstrApprovalLockCellName As String = "ApprovalLock"


    ''' <summary>
    ''' The shape cell that SetDoubleClickActionGotoPage fills with a GOTOPAGE formula.
    ''' </summary>
    Friend Const c_strEventDoubleClickCell As String = "EventDblClick"
    ''' <summary>
    ''' Extensions are stored upper-case and without a dot. Callers compare them with the
    ''' upper-cased result of FileSupport.GetExtension, and GetRegisteredVisioDocExtension adds the
    ''' dot only when asked.
    ''' </summary>
    Public Const c_gstrVSDExtension As String = "VSD"
    Public Const c_gstrVSTExtension As String = "VST"
    Public Const c_gstrVDXExtension As String = "VDX"
    Public Const c_gstrVTXExtension As String = "VTX"
    Public Const c_gstrVSDMExtension As String = "VSDM"
    Public Const c_gstrVSTMExtension As String = "VSTM"
    Public Const c_gstrVSDXExtension As String = "VSDX"
    Public Const c_gstrVSTXExtension As String = "VSTX"
    Public Const c_gstrVSSXExtension As String = "VSSX"
    Public Const c_gstrVSSMExtension As String = "VSSM"

    ''' <summary>
    ''' The solution XML element that IsProcessNavigatorDoc checks for. IsProcessNavigatorMap also
    ''' searches for this text in the document keywords.
    ''' </summary>
    Private Const c_strPNSolutionXMLElement As String = "Process Navigator"
    ''' <summary>
    ''' The fallback root name for mapping pages. GetPNMapPageName uses it when the suggested name
    ''' is a default Page-N name or is empty, and then makes it unique.
    ''' </summary>
    Public Const c_gstrPNMapPageNameDefault As String = "Map Page-1"

    ''' <summary>
    ''' Names of the custom property rows that ApplyPositionalOverride reads as Prop.&lt;name&gt;.
    ''' The two Once rows are blanked after they are applied.
    ''' </summary>
    Public Const c_gstrXRelative As String = "XRelative"
    Public Const c_gstrYRelative As String = "YRelative"
    Public Const c_gstrXAbsolute As String = "XAbsolute"
    Public Const c_gstrYAbsolute As String = "YAbsolute"
    Public Const c_gstrXAbsoluteOnce As String = "XAbsoluteOnce"
    Public Const c_gstrYAbsoluteOnce As String = "YAbsoluteOnce"
    Public Const c_gstrXAnchor As String = "XAnchor"
    Public Const c_gstrYAnchor As String = "YAnchor"

    ''' <summary>
    ''' The registry value that decides whether the property helpers also write a Label, plus a
    ''' Prompt in UpdateOrMakeCustomProperty. The read passes True as its fallback.
    ''' </summary>
    Private Const c_gstrCreateLabel As String = "Create Label and Prompt"

    ''' <summary>
    ''' Tells CopyCellFormula how to rebuild a formula the target cell rejects: as a number, a
    ''' quoted string, a measurement string, or a fraction of the source shape's Width (trX) or
    ''' Height (trY).
    ''' </summary>
    Public Enum enumCellType
        trString
        trNumber
        trMeasurement
        trX
        [trY]
    End Enum

    ''' <summary>
    ''' The values rise with each version, and UseRibbonUi and GetRegisteredVisioDocExtension rely
    ''' on this in their &gt;= comparisons. trUnknown is 0, so it compares lower than every known
    ''' version.
    ''' </summary>
    Public Enum enumVisioVersion
        trUnknown
        trVisio5 = 5
        trVisio2000 = 6
        trVisio2002 = 10
        trVisio2003 = 11
        trVisio2007 = 12
        trVisio2010 = 14
        trVisio2013 = 15
        trVisio2016 = 16
    End Enum

    ''' <summary>
    ''' Master type codes passed to Masters.AddEx by CreateMaster; visTypeMaster is 1 and each
    ''' following member counts up by one.
    ''' </summary>
    Public Enum VisMasterTypes
        visTypeMaster = 1
        visTypeFillPattern
        visTypeLinePattern
        visTypeLineEnd
        visTypeDataGraphic
        visTypeThemeColors
        visTypeThemeEffects
    End Enum

    ''' <summary>
    ''' Cache for GetRegisteredVisioVersion. Only a value other than trUnknown stops later probing,
    ''' so an installation that cannot be identified is probed again on every call.
    ''' </summary>
    Private Shared m_RegisteredVersion As enumVisioVersion = enumVisioVersion.trUnknown

    ''' <summary>
    ''' Chooses between BeginX and EndX in IsDynamicConnection.
    ''' </summary>
    Public Enum trEndOfConnector
        trBegin = 1
        trEnd = 2
    End Enum
    ''' <summary>
    ''' Built from the current culture's decimal separator, so it is "0.0000" under a point culture
    ''' and "0,0000" under a comma culture. GetAmendedStringValue, IsRenvarexShape and
    ''' ApplyPositionalOverride use it to spot a string result that is only this zero number.
    ''' </summary>
    Public Shared ReadOnly Property NoFormulaResult As String
        Get
            Dim numberFormat As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
            Return "0" & numberFormat.NumberDecimalSeparator & "0000"
        End Get
    End Property
    ''' <summary>
    ''' With no argument, the registered version is used. Each version from trVisio2002 to
    ''' trVisio2016 reads the per-user "folder" value under its own SaveAsWeb settings key, passing
    ''' 1 as the fallback. trUnknown, trVisio5 and trVisio2000 keep the starting value True.
    ''' </summary>
    Public Shared Function GetHTMLUseSubFolder(Optional ByVal visioVersion As enumVisioVersion? = Nothing) As Boolean
        'Determine setting as to whether Visio 2002 saves webpages
        'Settings\SubfolderName and appends files to that folder
        'or folderless within user designated folder
        Dim blnSubFolder As Boolean = True
        If visioVersion Is Nothing Then
            visioVersion = GetRegisteredVisioVersion()
        End If
        Select Case visioVersion.Value
            Case enumVisioVersion.trVisio2002
                blnSubFolder = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Microsoft\Visio\Solution\SaveAsWeb\Settings", "folder", 1))
            Case enumVisioVersion.trVisio2003
                blnSubFolder = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Microsoft\Office\11.0\Visio\Solution\SaveAsWeb\Settings", "folder", 1))
            Case enumVisioVersion.trVisio2007
                blnSubFolder = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Microsoft\Office\12.0\Visio\Solution\SaveAsWeb\Settings", "folder", 1))
            Case enumVisioVersion.trVisio2010
                blnSubFolder = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Microsoft\Office\14.0\Visio\Solution\SaveAsWeb\Settings", "folder", 1))
            Case enumVisioVersion.trVisio2013
                blnSubFolder = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Microsoft\Office\15.0\Visio\Solution\SaveAsWeb\Settings", "folder", 1))
            Case enumVisioVersion.trVisio2016
                blnSubFolder = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Microsoft\Office\16.0\Visio\Solution\SaveAsWeb\Settings", "folder", 1))
        End Select
        Return blnSubFolder
    End Function
    ''' <summary>
    ''' Matches the sub-shape name ignoring case (the third argument of String.Compare). The first
    ''' match wins, and FirstOrDefault gives Nothing when none match.
    ''' </summary>
    Public Shared Function GetSubShapeByName(ByVal shpObj As Diagram.Shape, ByVal subShapeName As String) As Diagram.Shape
        Return shpObj.Shapes.FirstOrDefault(Function(s) String.Compare(s.Name, subShapeName, True) = 0)
    End Function

    ''' <summary>
    ''' Path.ChangeExtension adds the dot itself, so the extension is requested without one. No
    ''' template name is passed, so the result is VSDM for trVisio2013 and later and VDX otherwise,
    ''' never VSDX. Example: "a.vsd" becomes "a.VSDM".
    ''' </summary>
    Public Shared Function EnsureVisioVersionSpecifcFileExtension(ByVal fileName As String) As String
        Return System.IO.Path.ChangeExtension(fileName, GetRegisteredVisioDocExtension())
    End Function

    ''' <summary>
    ''' Works out the drawing path from a lock file path and returns it through strVisioFile, which
    ''' is left unchanged when the result is False. Names starting "~$$" are mapped by the lock
    ''' file's extension; names starting "~tr" (any case) make the code probe the folder for a
    ''' drawing with .VSDX, .VSDM and then .VDX. Any exception, such as a name shorter than three
    ''' characters, gives False.
    ''' </summary>
    Public Shared Function GetFileFromLockFile(ByRef strVisioFile As String, ByVal strLockFile As String) As Boolean

        Dim blnFileFromLockFile As Boolean = False
        Dim strExtension As String

        Try
            Dim strLockFileName As String = FileSupport.GetFileName(strLockFile)
            Dim strPath As String = FileSupport.EnsurePathWithTrailingSlash(FileSupport.GetPath(strLockFile))
            Dim strVisioFileExtension As String = FileSupport.GetExtension(strLockFileName).ToUpper
            Dim strVisioFileName As String

            ' Example: "~$$Map.~vsdx" has the upper-cased extension "~VSDX" and yields Map.VSDX in
            ' the same folder. Any other "~$$" extension leaves strExtension unset, so the result
            ' is False.
            If strLockFileName.Substring(0, 3) = "~$$" Then
                If strVisioFileExtension = "~VSDX" Then
                    strExtension = c_gstrVSDXExtension
                ElseIf strVisioFileExtension = "~VSDM" Then
                    strExtension = c_gstrVSDMExtension
                ElseIf strVisioFileExtension = "~VDX" Then
                    strExtension = c_gstrVDXExtension
                End If
            ElseIf strLockFileName.Substring(0, 3).ToLower = "~tr" Then
                ' The subtracted length covers the three prefix characters, the dot and the
                ' extension. For "~trMap.tmp" (10 characters, extension 3 characters) this is
                ' Substring(3, 10 - 7), which gives "Map"; the first candidate file that exists
                ' decides the extension.
                strVisioFileName = strPath & strLockFileName.Substring(3, strLockFileName.Length - (4 + strVisioFileExtension.Length))
                If FileSupport.FileExists(strVisioFileName & ".VSDX") Then
                    strExtension = c_gstrVSDXExtension
                ElseIf FileSupport.FileExists(strVisioFileName & ".VSDM") Then
                    strExtension = c_gstrVSDMExtension
                ElseIf FileSupport.FileExists(strVisioFileName & ".VDX") Then
                    strExtension = c_gstrVDXExtension
                End If
            End If
            ' strExtension is assigned only in the branches above, so Nothing here means no prefix
            ' or extension matched and the result stays False.
            If Not strExtension Is Nothing Then
                strVisioFile = strPath & strLockFileName.Substring(3, strLockFileName.Length - (4 + strVisioFileExtension.Length)) & "." & strExtension
                blnFileFromLockFile = True
            End If
        Catch ex As Exception
            ' Nothing.
        End Try
        Return blnFileFromLockFile
    End Function

    ''' <summary>
    ''' Adds a named row to the custom property section and returns that row's Value cell. When the
    ''' row name is already in use, the COM error noted below is absorbed and Nothing is returned;
    ''' any other failure is rethrown. The two property helpers below make sure the section exists
    ''' before they call this.
    ''' </summary>
    Public Shared Function AddCustomProperty(ByVal shpObj As Shape, ByVal strName As String) As Cell
        'Purpose:   To add a custom property to the specified shape using strProperty as the
        '           name of both the property and cell.

        Dim NamedRow As Short
        Dim boolError As Boolean

        Try
            ' The returned row index is kept so that CellsSRC can fetch the new row's Value cell
            ' below.
            NamedRow = shpObj.AddNamedRow(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionProp, strName, 0)
        Catch comException As COMException
            Select Case comException.ErrorCode
                Case -2032464748
                    'System.Runtime.InteropServices.COMException: 'Property name already used for another row'.
                    AddCustomProperty = Nothing
                    boolError = True
                Case Else
                    Throw
            End Select
        Catch ex As Exception
            boolError = True
            Throw ex
        End Try

        If Not boolError Then
            'Add the cell to the formulae and make subsequent changes to the specified cell
            AddCustomProperty = shpObj.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionProp, NamedRow, Microsoft.Office.Interop.Visio.VisCellIndices.visCustPropsValue)
        Else
            AddCustomProperty = Nothing
        End If

    End Function

    Public Shared Function CellExists(ByVal shpObj As Shape, ByVal strCellName As String) As Boolean

        CellExists = shpObj.CellExists(strCellName, 0)

    End Function

    ''' <summary>
    ''' Finds a master and drops an instance at (sngX, sngY) on the page, returning Nothing when no
    ''' master is found. It looks first in the document's own masters, then in each docked stencil,
    ''' then in the named stencil file. If all of these fail and the name contains a dot, the part
    ''' after the last dot is removed and all three are tried again, so "Activity.12" falls back to
    ''' "Activity". A name with no dot gets the docked stencils and the file tried a second time
    ''' unchanged.
    ''' </summary>
    Public Shared Function DropShape(ByVal pageObj As Page, ByVal strStencilName As String, ByVal strShapeName As String, ByVal sngX As Single, ByVal sngY As Single) As Shape

        Dim colMasters As Masters
        Dim shpObj As Shape = Nothing
        Dim mstObj As Master

        colMasters = pageObj.Document.Masters

        'Try and reference the specified shape as if it were a master on the current page
        mstObj = ReferenceSpecifiedShape(colMasters, strShapeName)

        'If not found then look through docked stencils
        If mstObj Is Nothing Then
            mstObj = CycleDockedStencils(pageObj, colMasters, strShapeName)
        End If

        'If not found then try to get the master from the specified file
        If mstObj Is Nothing Then
            ' A master found in a stencil is copied into the document's Masters with Drop, so the
            ' page drop below uses the document's copy.
            mstObj = GetMasterShape(strStencilName, strShapeName, pageObj.Application)
            If Not mstObj Is Nothing Then
                'Add the master to the Masters collection
                mstObj = colMasters.Drop(mstObj, 1, 1)
            End If
            'Forceably flush out the ShapeSource stencil cache
            ShapeSourceObj.CleanUp()
        End If

        If mstObj Is Nothing Then
            If InStr(strShapeName, ".", CompareMethod.Text) > 0 Then
                strShapeName = StripIndexFromMasterName(strShapeName)
                'Attempt to find master with new name
                mstObj = ReferenceSpecifiedShape(colMasters, strShapeName)
            End If
        End If

        'If not found then look through docked stencils
        If mstObj Is Nothing Then
            mstObj = CycleDockedStencils(pageObj, colMasters, strShapeName)
        End If

        'If not found then try to get the master from the specified file
        If mstObj Is Nothing Then
            mstObj = GetMasterShape(strStencilName, strShapeName, pageObj.Application)
            If Not mstObj Is Nothing Then
                'Add the master to the Masters collection
                mstObj = colMasters.Drop(mstObj, 1, 1)
            End If
            'Forceably flush out the ShapeSource stencil cache
            ShapeSourceObj.CleanUp()
        End If


        'We now have a valid master reference so drop it on the page
        If Not mstObj Is Nothing Then
            ' mstObj is Nothing here only when every lookup failed; the page is then left
            ' untouched and Nothing is returned.
            shpObj = pageObj.Drop(mstObj, sngX, sngY)
        End If

        'Return a shape object reference
        DropShape = shpObj

    End Function

    ''' <summary>
    ''' True only for a document with exactly one page and no shapes on it. A document with several
    ''' empty pages gives False.
    ''' </summary>
    Public Shared Function DocIsEmpty(ByVal docObj As Document) As Boolean

        DocIsEmpty = False
        Dim pagsThisDocument As Pages = docObj.Pages
        If pagsThisDocument.Count = 1 Then
            If pagsThisDocument.Item(1).Shapes.Count = 0 Then
                DocIsEmpty = True
            End If
        End If
        pagsThisDocument = Nothing

    End Function

    ''' <summary>
    ''' Scans the open documents, comparing FullName after LCase on both sides, and stops at the
    ''' first match. The argument must therefore be a full path, because FullName includes the
    ''' folder.
    ''' </summary>
    Public Shared Function DocumentIsOpen(ByVal strDocument As String, ByVal appvisio As Visio.Application) As Boolean
        'Purpose:   Test whether the specified document is already open and returns
        '           true or false
        Dim intCounter As Short


        DocumentIsOpen = False
        intCounter = 0

        While intCounter <> appvisio.Documents.Count And DocumentIsOpen = False
            intCounter = intCounter + 1
            'Is the document specified open?
            If LCase(appvisio.Documents.Item(intCounter).FullName) = LCase(strDocument) Then
                DocumentIsOpen = True
            End If
        End While

    End Function

    ''' <summary>
    ''' The TargetArgs comparison is exact. Visio collections start at index 1, hence the loop from
    ''' 1 to Count.
    ''' </summary>
    Public Shared Function EventExists(ByVal evtsList As EventList, ByVal strTargetArgs As String) As Boolean
        Dim counter As Integer

        For counter = 1 To evtsList.Count
            If evtsList.Item(counter).TargetArgs = strTargetArgs Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The "B" format gives 32 hex digits with hyphens, inside braces: 38 characters in all.
    ''' </summary>
    Public Shared Function GenerateNewUniqueID() As String
        '{00000000-0000-0000-0000-000000000000}
        Return System.Guid.NewGuid.ToString("B")
    End Function

    ''' <summary>
    ''' Turns the culture-specific zero from NoFormulaResult into an empty string and passes any
    ''' other value through unchanged, so a cell whose result is only that zero reads as empty text.
    ''' </summary>
    Public Shared Function GetAmendedStringValue(ByVal strString As String) As String
        If strString = VisioSupport.NoFormulaResult Then
            GetAmendedStringValue = String.Empty
        Else
            GetAmendedStringValue = strString
        End If
    End Function

    ''' <summary>
    ''' Delegates to GetDirectionMostConnector, passing the connection-point Y cell and a comparison
    ''' that replaces the current best value when the new value is greater.
    ''' </summary>
    Public Shared Function GetBottomMostConnector(ByRef shpObj As Shape) As Microsoft.Office.Interop.Visio.Cell

        Return GetDirectionMostConnector(shpObj, VisCellIndices.visCnnctY, Function(value, currentMostValue) value > currentMostValue)

    End Function

    ''' <summary>
    ''' Returns a Double for trNumeric (the result in visNumber units) and a String for trString.
    ''' Any other intType, or a missing cell, returns Nothing. With 0 as its second argument,
    ''' CellExists also counts cells inherited from the master.
    ''' </summary>
    Public Shared Function GetCellValue(ByVal shpObj As Shape, ByVal strCellName As String, ByVal intType As Short) As Object
        'Purpose:   Return the cell value
        Dim objValue As Object = Nothing
        Dim cllThisCell As Microsoft.Office.Interop.Visio.Cell

        If shpObj.CellExists(strCellName, 0) Then
            cllThisCell = shpObj.Cells(strCellName)
            Select Case intType
                Case trNumeric
                    objValue = cllThisCell.Result(Microsoft.Office.Interop.Visio.VisUnitCodes.visNumber)
                Case trString
                    objValue = cllThisCell.ResultStr("")
            End Select
        Else
            objValue = Nothing
        End If

        Return objValue
    End Function

    ''' <summary>
    ''' Returns the first application window whose document has the same ID as docObj, skipping
    ''' windows that show no document. Returns Nothing when none matches.
    ''' </summary>
    Public Shared Function GetDocumentsWindow(ByVal docObj As Document) As Window
        Dim winThisWindow As Window = Nothing
        Dim winCheckedWindow As Window = Nothing

        Dim appvisio As Visio.Application = docObj.Application

        Dim wndws As Visio.Windows = docObj.Application.Windows

        Dim boolFound As Boolean

        'Find the window in which this solution is running
        For intCounter As Integer = 1 To wndws.Count
            ' The flag is tested before the next window is fetched, so winThisWindow still holds
            ' the matching window when the loop ends.
            If boolFound Then
                Exit For
            End If

            winThisWindow = wndws.Item(intCounter)
            Dim winWindowsDocument As Document = winThisWindow.Document

            If Not winWindowsDocument Is Nothing Then
                If winWindowsDocument.ID = docObj.ID Then
                    boolFound = True
                End If
            End If
        Next

        If boolFound Then
            GetDocumentsWindow = winThisWindow
        Else
            GetDocumentsWindow = Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the first window of type visDrawing in application window order, whatever document
    ''' it shows, or Nothing.
    ''' </summary>
    Public Shared Function GetDrawingWindow(ByVal appvisio As Visio.Application) As Visio.Window

        Dim wndws As Visio.Windows = Nothing
        Dim winCurrentWindow As Visio.Window = Nothing
        Dim intWindowCount As Short = 0
        Dim boolWindowFound As Boolean = False

        wndws = appvisio.Windows
        While intWindowCount <> wndws.Count And boolWindowFound = False
            intWindowCount = intWindowCount + 1
            winCurrentWindow = wndws.Item(intWindowCount)
            If winCurrentWindow.Type = Microsoft.Office.Interop.Visio.VisWinTypes.visDrawing Then
                boolWindowFound = True
            End If
        End While

        If boolWindowFound Then
            'Return a reference to the current window
            GetDrawingWindow = winCurrentWindow
        Else
            'Return null
            GetDrawingWindow = Nothing
        End If

    End Function

    ''' <summary>
    ''' Reads only the first hyperlink row (row 0). A shape with no hyperlink section, or without
    ''' that row, returns an empty string.
    ''' </summary>
    Public Shared Function GetHyperlinkAddress(ByVal shpObj As Shape) As String
        Dim strAddress As String = ""
        With shpObj
            If .SectionExists(Visio.VisSectionIndices.visSectionHyperlink, 0) Then
                If .RowExists(Visio.VisSectionIndices.visSectionHyperlink, 0, 0) Then
                    strAddress = .CellsSRC(Visio.VisSectionIndices.visSectionHyperlink, 0, Visio.VisCellIndices.visHLinkAddress).ResultStr("")
                End If
            End If
        End With
        Return strAddress
    End Function
    ''' <summary>
    ''' Reading Shape.Hyperlink raises a COM error when the shape has no hyperlink. The two codes
    ''' handled here return Nothing, and EditHyperlink treats the same pair as its cue to add a
    ''' hyperlink. Other errors are rethrown.
    ''' </summary>
    Public Shared Function GetHyperlinkObject(ByRef shpObj As Shape) As Hyperlink
        Dim hlkThisLink As Hyperlink
        hlkThisLink = Nothing
        Try
            hlkThisLink = shpObj.Hyperlink
        Catch objError As COMException
            Select Case objError.ErrorCode
                Case -2032465765, -2032465756
                    GetHyperlinkObject = Nothing
                Case Else
                    Throw objError
            End Select
        Catch objError As Exception
            Throw objError
        End Try
        GetHyperlinkObject = hlkThisLink
    End Function
    ''' <summary>
    ''' Same row rule as GetHyperlinkAddress, but reads the SubAddress cell instead.
    ''' </summary>
    Public Shared Function GetHyperlinkSubAddress(ByVal shpObj As Shape) As String
        Dim strSubAddress As String = ""
        With shpObj
            If .SectionExists(Visio.VisSectionIndices.visSectionHyperlink, 0) Then
                If .RowExists(Visio.VisSectionIndices.visSectionHyperlink, 0, 0) Then
                    strSubAddress = .CellsSRC(Visio.VisSectionIndices.visSectionHyperlink, 0, Visio.VisCellIndices.visHLinkSubAddress).ResultStr("")
                End If
            End If
        End With
        Return strSubAddress
    End Function

    ''' <summary>
    ''' Delegates with the connection-point X cell and a comparison that replaces the current best
    ''' value when the new value is greater.
    ''' </summary>
    Public Shared Function GetLeftMostConnector(ByRef shpObj As Shape) As Microsoft.Office.Interop.Visio.Cell

        Return GetDirectionMostConnector(shpObj, VisCellIndices.visCnnctX, Function(value, currentMostValue) value > currentMostValue)

    End Function

    ''' <summary>
    ''' Creates a new ShapeSource for the stencil, stores it in the shared ShapeSourceObj in place
    ''' of any earlier one, and asks it for the named master. The callers in this class call
    ''' ShapeSourceObj.CleanUp after each use.
    ''' </summary>
    Public Shared Function GetMasterShape(ByVal strStencilName As String, ByVal strMasterName As String, ByVal appvisio As Visio.Application) As Visio.Master

        ShapeSourceObj = New ShapeSource(strStencilName, appvisio)
        Return ShapeSourceObj.MasterShape(strMasterName)

    End Function

    ''' <summary>
    ''' Masters.GetNames fills the array with the document's master names. The loop stops at the
    ''' first name for which String.Compare returns 0, with matchCase passed as String.Compare's
    ''' third argument. An array left as Nothing gives False.
    ''' </summary>
    Public Shared Function MasterExists(ByVal visioDocument As Document, ByVal masterName As String, Optional ByVal matchCase As Boolean = True) As Boolean
        Dim strMasterNames() As String = Nothing
        visioDocument.Masters.GetNames(strMasterNames)
        MasterExists = False
        If strMasterNames IsNot Nothing Then
            For cntCounter As Integer = LBound(strMasterNames) To UBound(strMasterNames)
                If String.Compare(strMasterNames(cntCounter), masterName, matchCase) = 0 Then
                    MasterExists = True
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Adds a master of the given type through Masters.AddEx, then sets its name, its MatchByName
    ''' flag and its prompt before returning it.
    ''' </summary>
    Public Shared Function CreateMaster(ByVal visioDocument As Document, ByVal masterName As String, Optional ByVal masterType As VisMasterTypes = VisMasterTypes.visTypeMaster, Optional ByVal matchByName As Boolean = True, Optional ByVal prompt As String = "") As Master
        Dim mstMaster As Master = visioDocument.Masters.AddEx(masterType)
        mstMaster.Name = masterName
        mstMaster.MatchByName = matchByName
        mstMaster.Prompt = prompt
        Return mstMaster
    End Function

    ''' <summary>
    ''' Adds up Shapes.Count for each page. That collection holds only the shapes at a page's top
    ''' level, so shapes inside groups are not counted.
    ''' </summary>
    Public Shared Function GetNumberOfShapesInDocument(ByVal docObj As Document) As Integer
        'Purpose:   Find the total number of shapes in all pages of the supplied document

        Dim intShapesInDocument As Integer = 0
        With docObj.Pages
            Dim intLoop As Short
            For intLoop = 1 To .Count
                Dim shpsThisPage As Shapes = .Item(intLoop).Shapes
                intShapesInDocument = intShapesInDocument + shpsThisPage.Count
            Next
        End With
        Return intShapesInDocument

    End Function

    ''' <summary>
    ''' Spaces in the name become underscores, so "Owner Name" maps to the cell Prop.Owner_Name. An
    ''' existing cell, local or inherited, is returned untouched. A new cell gets Verify and
    ''' Invisible from the arguments and, when the registry setting allows, a Label equal to the row
    ''' name. Returns Nothing after a name clash in AddCustomProperty; the one invalid-name COM code
    ''' becomes a PropertyNameInvalidException.
    ''' </summary>
    Public Shared Function GetOrMakeCustomProperty(ByVal shpSource As Shape, ByVal strProperty As String, Optional ByVal newInvisible As Boolean = True, Optional ByVal newVerify As Boolean = False) As Cell
        'Purpose:   To make a custom property from the object and return a
        '           reference to the cell

        Dim objResultCell As Cell
        Dim strPropertyName As String = Nothing

        Try
            strPropertyName = Replace(strProperty, " ", "_", , , CompareMethod.Text)
            If shpSource.CellExists(c_strPropDot & strPropertyName, 0) Then
                'The cell already exists, so return a reference to that cell
                objResultCell = shpSource.Cells(c_strPropDot & strPropertyName)
            Else
                'The property does not exist so create it as it should be done
                'First ensure that the custom property section exists
                If shpSource.SectionExists(243, 0) = 0 Then
                    '"243" is the index of the user/custom property section
                    shpSource.AddSection(243) '243 is the user section
                End If
                'Now, the section definitely exists
                'Add a custom property to the shape
                objResultCell = AddCustomProperty(shpSource, strPropertyName)
                ' Skipped when AddCustomProperty reported a clash, so the caller gets Nothing and
                ' no attribute cells are written.
                If Not objResultCell Is Nothing Then
                    'Set the new properties invisible status
                    SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Verify"), "=" & newVerify, False)
                    ' Joining "=" with a Boolean gives "=True" or "=False". The write is not
                    ' forced, so a cell guarded with GUARD keeps its formula.
                    SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Invisible"), "=" & newInvisible, False)
                    'Handle any additional label
                    If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", c_gstrCreateLabel, True)) Then
                        SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Label"), ("=" & Chr(34) & strPropertyName & Chr(34)), False)
                    End If
                End If
            End If
        Catch objExc As COMException
            'Handle the exceptions we know will be thrown if the property name does not
            'conform to the standards dictated by the Visio definitions and re
            Select Case objExc.ErrorCode
                Case -2032466967
                    Throw New PropertyNameInvalidException("The property " & strPropertyName & _
                                                            " is invalid. It may be too long or contain " & _
                                                            "invalid characters - its name can be changed by editing Properties.xml. " & _
                                                            "The value will not be stored.")
                Case Else
                    Throw objExc
            End Select
        End Try

        Return objResultCell

    End Function

    ''' <summary>
    ''' Reads PageWidth from the page sheet "ThePage" in visNumber units and takes half of it. If
    ''' the cell is missing, GetCellValue returns Nothing, which converts to 0 and gives a centre of
    ''' 0.
    ''' </summary>
    Public Shared Function GetPageCentreX(ByVal pageObj As Page) As Single
        'Purpose:   To return the x co-ordinate which marks 50% of the pages width
        Dim shpThePage As Shape = pageObj.Shapes("ThePage")
        GetPageCentreX = CType(GetCellValue(shpThePage, "PageWidth", trNumeric), Single) * 0.5

    End Function

    ''' <summary>
    ''' Same steps as GetPageCentreX, using PageHeight.
    ''' </summary>
    Public Shared Function GetPageCentreY(ByVal pageObj As Page) As Single
        'Purpose:   To return the y co-ordinate which marks 50% of the pages height

        Dim shpThePage As Shape = pageObj.Shapes("ThePage")
        GetPageCentreY = CSng(CType(GetCellValue(shpThePage, "PageHeight", trNumeric), Single) * 0.5)

    End Function

    ''' <summary>
    ''' Overload for an existing page: the name is made unique only if it had to be changed.
    ''' </summary>
    Public Shared Function GetPNMapPageName(ByVal strSuggestedPageName As String, ByVal docObj As Document) As String
        Return GetPNMapPageName(strSuggestedPageName, docObj, False)
    End Function

    ''' <summary>
    ''' Turns a suggested page name into a mapping page name. A default name of the form Page-N is
    ''' replaced by c_gstrPNMapPageNameDefault. Otherwise every character that is not a letter,
    ''' digit, hyphen or space becomes a space, so "Sales/Ops" becomes "Sales Ops". The name is
    ''' passed to GetUniquePageName when it was changed or blnNewPage is set; an unchanged name for
    ''' an existing page is returned without a uniqueness check.
    ''' </summary>
    Public Shared Function GetPNMapPageName(ByVal strSuggestedPageName As String, ByVal docObj As Document, ByVal blnNewPage As Boolean) As String
        Dim strPageName As String
        Dim intChar As Integer
        Dim intCounter As Integer

        strPageName = strSuggestedPageName
        If PageNameInVisioFormat(strPageName) Then
            'Visio has been unable to suggest a unique name and has defaulted to a standard Visio
            'based identifier - e.g. 'Page-1'. We do not want a separate mapping page for each actual
            'Visio page (in the selected document) so we reset the suggested name before deriving a
            'unique name based on the root name.
            strPageName = VisioSupport.c_gstrPNMapPageNameDefault
        Else
            'check for invalid characters in the incoming page name
            For intCounter = 1 To Len(strPageName)
                ' The allowed codes are 48-57 (digits), 65-90 and 97-122 (ASCII letters), 45
                ' (hyphen) and 32 (space). Accented letters fall outside these ranges and are also
                ' replaced.
                intChar = Asc(Mid(strPageName, intCounter, 1))
                If (intChar >= 48 And intChar <= 57) _
                   Or (intChar >= 65 And intChar <= 90) _
                   Or (intChar >= 97 And intChar <= 122) _
                   Or intChar = 45 _
                   Or intChar = 32 Then
                    'Character is valid (space, '-', '0-9', 'A-Z', 'a-z') - the allowed range.
                Else
                    'Character is invalid. Replace it with a space.
                    intChar = 32
                    ' The string is rebuilt around position intCounter with one character swapped,
                    ' so its length does not change and the loop bound stays valid.
                    strPageName = Left(strPageName, intCounter - 1) & Chr(intChar) & Microsoft.VisualBasic.Right(strPageName, Len(strPageName) - (intCounter))
                End If
            Next
            ' Only an empty suggestion reaches this branch, because the replacement above never
            ' shortens the name.
            If strPageName = "" Then
                strPageName = VisioSupport.c_gstrPNMapPageNameDefault
            End If
        End If

        ' A Page-N suggestion always differs from the default root at this point, so it is always
        ' made unique.
        If strSuggestedPageName <> strPageName Or blnNewPage Then
            strPageName = GetUniquePageName(strPageName, docObj)
        End If

        Return strPageName

    End Function

    ''' <summary>
    ''' Reads HKEY_CLASSES_ROOT to find the ProgID registered for .vsd, repeating the read in the
    ''' 32-bit registry view when the first read gives an empty string, and maps the ProgID to
    ''' enumVisioVersion. Visio.Drawing.6 is split by the executable named in the open command, and
    ''' Visio.Drawing.11 by the default file data format and then by Visio.Drawing\CurVer. The
    ''' result is cached in m_RegisteredVersion.
    ''' </summary>
    Public Shared Function GetRegisteredVisioVersion() As enumVisioVersion
        'Purpose:   To return the version number of the registered application for Visio drawings in the registry.
        '           This is required because Visio will throw ActiveX errors if you use the wrong version of the
        '           interop.visio.dll assembly to automate a Visio drawing in the incorrect version.

        If m_RegisteredVersion = enumVisioVersion.trUnknown Then
            'The version has not yet been checked - check it now.

            Dim strVisioDrawingInterface As String
            Dim trVisioVersion As enumVisioVersion = enumVisioVersion.trUnknown

            strVisioDrawingInterface = CType(RegistryInterface.ReadValue(Registry.ClassesRoot, ".vsd", "", ""), String)
            ' An empty result from the default view triggers a second read from the 32-bit view of
            ' HKEY_CLASSES_ROOT.
            If strVisioDrawingInterface = "" Then
                strVisioDrawingInterface = CType(RegistryInterface.ReadValue(RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry32), ".vsd", "", ""), String)
            End If
            ' Upper-cased so that the Case strings match however the ProgID is cased in the
            ' registry.
            strVisioDrawingInterface = UCase(strVisioDrawingInterface)

            Select Case strVisioDrawingInterface
                ' This branch jumps straight to the exit label and never stores
                ' m_RegisteredVersion, so trVisio5 is probed again on every call.
                Case "VISIO.DRAWING.5"
                    GetRegisteredVisioVersion = enumVisioVersion.trVisio5
                    GoTo ExitWithValue
                Case "VISIO.DRAWING.6"
                    Dim strClassesRoot As String = CType(RegistryInterface.ReadValue(Registry.ClassesRoot, strVisioDrawingInterface & "\Shell\Open\Command", "", ""), String)
                    strClassesRoot = UCase(strClassesRoot)
                    ' VISIO32.EXE is tested first; the two tests cannot overlap, because
                    ' "VISIO.EXE" is not a substring of "VISIO32.EXE".
                    If strClassesRoot.IndexOf("VISIO32.EXE") > -1 Then
                        trVisioVersion = enumVisioVersion.trVisio2000
                        GoTo ExitFromSelect
                    ElseIf strClassesRoot.IndexOf("VISIO.EXE") > -1 Then
                        trVisioVersion = enumVisioVersion.trVisio2002
                        GoTo ExitFromSelect
                    Else
                        trVisioVersion = enumVisioVersion.trUnknown
                        GoTo ExitFromSelect
                    End If
                Case "VISIO.DRAWING.11"
                    Dim strCLSID As String = CType(RegistryInterface.ReadValue(Registry.ClassesRoot, strVisioDrawingInterface & "\CLSID", "", ""), String)

                    If strCLSID = "" Then
                        strCLSID = CType(RegistryInterface.ReadValue(RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry32), strVisioDrawingInterface & "\CLSID", "", ""), String)
                    End If

                    Dim strDataFormat As String = CType(RegistryInterface.ReadValue(Registry.ClassesRoot, "CLSID\" & strCLSID & "\DataFormats\DefaultFile", "", ""), String)
                    If strDataFormat = "" Then
                        strDataFormat = CType(RegistryInterface.ReadValue(RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry32), "CLSID\" & strCLSID & "\DataFormats\DefaultFile", "", ""), String)
                    End If
                    ' When the format is 11.0 but CurVer names neither .11 nor .15, no branch
                    ' jumps, and control leaves the Select and reaches ExitFromSelect with
                    ' trUnknown.
                    If String.Compare(strDataFormat, "Visio 11.0 Shapes", True) = 0 Then
                        ' Confirmed as Visio 2003 installation. But made sure the Visio2007-specific
                        ' ClassID corresponds to Visio.Drawing.11, not Visio.Drawing.12 (shared family interface;
                        ' an installation of 2003 can (in a sense) be changed to 2007 etc).

                        Dim strCurVer As String = CStr(RegistryInterface.ReadValue(Registry.ClassesRoot, "Visio.Drawing\CurVer", "", ""))

                        If strCurVer = "" Then
                            strCurVer = CType(RegistryInterface.ReadValue(RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry32), "Visio.Drawing\CurVer", "", ""), String)
                        End If
                        If String.Compare(strCurVer, "Visio.Drawing.11", True) = 0 Then
                            trVisioVersion = enumVisioVersion.trVisio2003
                            GoTo ExitFromSelect
                        ElseIf String.Compare(strCurVer, "Visio.Drawing.15", True) = 0 Then
                            trVisioVersion = enumVisioVersion.trVisio2013
                            GoTo ExitFromSelect
                        End If
                    ElseIf String.Compare(strDataFormat, "Visio 12.0 Shapes", True) = 0 Then
                        trVisioVersion = enumVisioVersion.trVisio2007
                        GoTo ExitFromSelect
                    ElseIf String.Compare(strDataFormat, "Visio 14.0 Shapes", True) = 0 Then
                        trVisioVersion = enumVisioVersion.trVisio2010
                        GoTo ExitFromSelect
                    Else
                        trVisioVersion = enumVisioVersion.trUnknown
                        GoTo ExitFromSelect
                    End If
                Case Else
                    trVisioVersion = enumVisioVersion.trUnknown
                    GoTo ExitFromSelect
            End Select

            'Go the the exit from select
ExitFromSelect:
            ' A last try for an unidentified result: a CurVer of Visio.Drawing.15 that reaches
            ' this point is reported as trVisio2016. Example: a .vsd ProgID of VISIO.DRAWING.15
            ' goes through Case Else and ends up here.
            If trVisioVersion = enumVisioVersion.trUnknown Then
                Dim strCurVer As String = CType(RegistryInterface.ReadValue(Registry.ClassesRoot, "Visio.Drawing\CurVer", "", ""), String)
                If strCurVer = "" Then
                    strCurVer = CType(RegistryInterface.ReadValue(RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry32), "Visio.Drawing\CurVer", "", ""), String)
                End If
                If String.Compare(strCurVer, "Visio.Drawing.15", True) = 0 Then
                    trVisioVersion = enumVisioVersion.trVisio2016
                End If
            End If
            ' trUnknown is stored too, which leaves the cache in its unchecked state for the next
            ' call.
            m_RegisteredVersion = trVisioVersion
        End If

        'Exit with the value
        GetRegisteredVisioVersion = m_RegisteredVersion

' Only the Visio 5 branch jumps here, with the return value already set, skipping the assignment
' from the cache above.
ExitWithValue:
        Exit Function

    End Function

    ''' <summary>
    ''' True for trVisio2010 and later, relying on the rising enum values; trUnknown (0) gives
    ''' False.
    ''' </summary>
    Public Shared Function UseRibbonUi() As Boolean
        UseRibbonUi = GetRegisteredVisioVersion() >= enumVisioVersion.trVisio2010
    End Function

    ''' <summary>
    ''' Example: with trVisio2013 or later, a template "x.vstx" gives "VSDX", and any other or empty
    ''' template name gives "VSDM". Earlier or unknown versions give "VDX". WithDot puts a dot in
    ''' front.
    ''' </summary>
    Public Shared Function GetRegisteredVisioDocExtension(Optional ByVal WithDot As Boolean = False, Optional templateFileName As String = "") As String
        If GetRegisteredVisioVersion() >= enumVisioVersion.trVisio2013 Then
            If UCase(FileSupport.GetExtension(templateFileName)) = c_gstrVSTXExtension Then
                GetRegisteredVisioDocExtension = c_gstrVSDXExtension
            Else
                GetRegisteredVisioDocExtension = c_gstrVSDMExtension
            End If
        Else
            GetRegisteredVisioDocExtension = c_gstrVDXExtension
        End If
        If WithDot Then
            GetRegisteredVisioDocExtension = "." & GetRegisteredVisioDocExtension
        End If
    End Function

    ''' <summary>
    ''' Delegates with the connection-point X cell and a comparison that replaces the current best
    ''' value when the new value is smaller.
    ''' </summary>
    Public Shared Function GetRightMostConnector(ByRef shpObj As Shape) As Microsoft.Office.Interop.Visio.Cell

        Return GetDirectionMostConnector(shpObj, VisCellIndices.visCnnctX, Function(value, currentMostValue) value < currentMostValue)

    End Function

    ''' <summary>
    ''' Classifies a master by its first shape, using the master's own name for the name-based
    ''' checks. A master with no shapes gets the not-known constant.
    ''' </summary>
    Public Shared Function GetShapeType(ByVal master As Diagram.Master) As String
        Dim shapeTypeToReturn As String = c_strNotRenvarexShape

        If master.Shapes.Count > 0 Then
            shapeTypeToReturn = GetShapeType(master.Shapes(1), master.Name)
        End If

        Return shapeTypeToReturn

    End Function

    ''' <summary>
    ''' The null-conditional operator passes Nothing for a shape without a master, and the private
    ''' overload treats that as having no master name.
    ''' </summary>
    Public Shared Function GetShapeType(ByVal shape As Diagram.Shape) As String
        Return GetShapeType(shape, shape.Master?.Name)
    End Function

    ''' <summary>
    ''' Classifies a shape by its Prop.ShapeType result, falling back to its master name, its
    ''' properties and its geometry. The page sheet "ThePage" is never a Renvarex shape.
    ''' </summary>
    Private Shared Function GetShapeType(ByVal shape As Diagram.Shape, ByVal masterName As String) As String
        Dim strTempShapeType As String

        ' The match is by name, so any shape named ThePage is excluded.
        If shape.Name = "ThePage" Then
            Return (c_strNotRenvarexShape)
        End If

        strTempShapeType = Nothing

        Dim shapeTypeCell As Diagram.Cell = Nothing
        ' A Nothing cell leaves the type unset and sends the shape down the fallback checks below.
        shapeTypeCell = shape.Cells(c_strShapeTypePropertyCell)
        If Not shapeTypeCell Is Nothing Then
            strTempShapeType = shapeTypeCell.ResultStr("")
        End If

        ' A result of two characters or fewer, or the literal "0.0000", counts as unset. The
        ' fallbacks then run in order and stop at the first hit: hyperlink circle, feedback email,
        ' connector geometry, and finally the matching rules.
        If strTempShapeType Is Nothing OrElse strTempShapeType.Length <= 2 OrElse strTempShapeType = "0.0000" Then
            ' Deprecated exception mechanism. Replaced with shape type matching rules solution.
            ' User changing master names of pre-existing shapes from their original (as supplied) values
            ' Should not lose that shape's shape type membership.

            If IsShapeAHyperlinkCircle(shape, masterName) Then
                strTempShapeType = c_strShapeTypeHyperlinkCircle
            ElseIf IsShapeAFeedbackEmail(shape, masterName) Then
                strTempShapeType = c_strShapeTypeFeedbackEmail
            ElseIf IsConnector(shape) Then
                strTempShapeType = c_strConnector
            Else
                strTempShapeType = c_strNotRenvarexShape
                ' Any exception from the rule lookup is ignored, leaving the not-known constant in
                ' place.
                Try
                    strTempShapeType = GetShapeTypeUsingMatchingRules(masterName)
                Catch ex As Exception

                End Try
            End If
        End If

        ' Applies however the type was found, including an explicit Connector value in
        ' Prop.ShapeType. IsValidRelationship classifies both glued shapes with GetShapeType, so
        ' this call recurses once for each connector end.
        If String.Compare(strTempShapeType, c_strConnector) = 0 Then
            If IsValidRelationship(shape) = False Then
                'Phantom connector - no connection from or to an activity or deliverable
                strTempShapeType = c_strNotRenvarexShape
            End If
        End If

        Return strTempShapeType
    End Function

    ''' <summary>
    ''' Interop counterpart of the Diagram.Master overload. The first shape is classified through
    ''' the interop GetShapeType, which finds the shape's master by itself.
    ''' </summary>
    <Obsolete>
    Public Shared Function GetShapeType(ByVal mstObj As Master) As String
        GetShapeType = c_strNotRenvarexShape
        If mstObj.Shapes.Count > 0 Then
            GetShapeType = GetShapeType(mstObj.Shapes(1))
        End If

    End Function

    ''' <summary>
    ''' The fallback splits differently in this interop version. If reading Prop.ShapeType throws,
    ''' for example because the cell is missing, the full chain of hyperlink circle, feedback email,
    ''' connector and rules runs. If the cell reads but is too short or equals "0.0000", only the
    ''' matching rules are consulted.
    ''' </summary>
    <Obsolete>
    Public Shared Function GetShapeType(ByVal shpObj As Shape) As String

        If shpObj.Name = "ThePage" Then
            Return (c_strNotRenvarexShape)
        End If

        Dim strTempShapeType As String = Nothing

        Try
            strTempShapeType = shpObj.Cells(c_strShapeTypePropertyCell).ResultStr("")
            If strTempShapeType.Length <= 2 OrElse strTempShapeType = "0.0000" Then
                strTempShapeType = GetShapeTypeUsingMatchingRules(shpObj)
            End If
        Catch
            ' Deprecated exception mechanism. Replaced with shape type matching rules solution.
            ' User changing master names of pre-existing shapes from their original (as supplied) values
            ' Should not lose that shape's shape type membership.

            If IsShapeAHyperlinkCircle(shpObj) Then
                strTempShapeType = c_strShapeTypeHyperlinkCircle
            ElseIf IsShapeAFeedbackEmail(shpObj) Then
                strTempShapeType = c_strShapeTypeFeedbackEmail
            ElseIf IsConnector(shpObj) Then
                strTempShapeType = c_strConnector
            Else
                strTempShapeType = c_strNotRenvarexShape
                Try
                    strTempShapeType = GetShapeTypeUsingMatchingRules(shpObj)
                Catch ex As Exception

                End Try
            End If
        End Try

        If String.Compare(strTempShapeType, c_strConnector) = 0 Then
            If IsValidRelationship(shpObj) = False Then
                'Phantom connector - no connection from or to an activity or deliverable
                strTempShapeType = c_strNotRenvarexShape
            End If
        End If

        Return strTempShapeType

    End Function

    ''' <summary>
    ''' Rules are read from MatchingRulesFileName on every call, with the built-in default XML
    ''' used when the file cannot be loaded. The first rule and MasterName, in document order,
    ''' whose test passes and which has a MatchWith element decides the result; with no match,
    ''' or any failure outside a rule, the result is "Not a known Renvarex shape.".
    ''' </summary>
    Private Shared Function GetShapeTypeUsingMatchingRules(ByVal masterName As String) As String

        Dim strTempShapeType As String = c_strNotRenvarexShape

        Dim strMasterName As String = Nothing
        ' A shape with no master is matched under the lower-case name "trnomaster", so a rule can
        ' list that name to classify such shapes. Real names are lower-cased to match the
        ' lower-cased rule names.
        If String.IsNullOrEmpty(masterName) Then
            strMasterName = "trnomaster"
        Else
            strMasterName = masterName.ToLower()
        End If

        Try
            Dim stencilMatchingRulesFile As New XmlDocument()
            Try
                stencilMatchingRulesFile.Load(ProcessNavigatorSupport.MatchingRulesFileName)
            Catch ex As Exception
                stencilMatchingRulesFile.LoadXml(ProcessNavigatorSupport.DefaultMatchingRulesXML)
            End Try

            Dim matchingRuleNodes As XmlNodeList = stencilMatchingRulesFile.SelectNodes("ProcessNavigator/MatchingRules/MatchingRule")
            For Each matchingRule As XmlNode In matchingRuleNodes
                ' A failure inside one rule is swallowed, so the remaining rules are still tried.
                Try
                    Dim defaultMatchType As String = "contains"
                    Dim masterNameNodes As XmlNodeList = matchingRule.SelectNodes("MasterName")
                    Dim ruleMasterName As String
                    matchingRule.SelectSingleNode("MasterName")
                    Dim matchTypeNode As XmlNode = matchingRule.SelectSingleNode("MatchType")
                    ' Each rule sets its own MatchType, defaulting to "contains". Any value other
                    ' than "exact" or "starts with", in any case, also acts as "contains".
                    If matchTypeNode IsNot Nothing Then defaultMatchType = matchTypeNode.InnerText

                    ' A rule may list several MasterName elements, and each one is trimmed and
                    ' lower-cased. An empty MasterName matches every name under "contains" or
                    ' "starts with", since every string contains, and starts with, the empty
                    ' string. Example: the master "Activity.23" matches a contains rule naming
                    ' "Activity" and returns that rule's MatchWith text.
                    For Each masterNameToProcess As XmlNode In masterNameNodes
                        ruleMasterName = masterNameToProcess.InnerText

                        Select Case defaultMatchType.ToLower()
                            Case "exact"
                                If strMasterName = ruleMasterName.Trim().ToLower() Then
                                    Dim matchWithNode As XmlNode = matchingRule.SelectSingleNode("MatchWith")
                                    If matchWithNode IsNot Nothing Then
                                        Return matchWithNode.InnerText
                                    End If
                                End If

                            Case "starts with"
                                If strMasterName.StartsWith(ruleMasterName.Trim().ToLower()) Then
                                    Dim matchWithNode As XmlNode = matchingRule.SelectSingleNode("MatchWith")
                                    If matchWithNode IsNot Nothing Then
                                        Return matchWithNode.InnerText
                                    End If
                                End If

                            Case Else 'contains
                                If strMasterName.Contains(ruleMasterName.Trim().ToLower()) Then
                                    Dim matchWithNode As XmlNode = matchingRule.SelectSingleNode("MatchWith")
                                    If matchWithNode IsNot Nothing Then
                                        Return matchWithNode.InnerText
                                    End If
                                End If
                        End Select

                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Return strTempShapeType

    End Function

    ''' <summary>
    ''' Walks the rules the same way as the private overload, but takes the master name from the
    ''' shape's own Master, lower-cased, or uses "trnomaster" when the shape has none.
    ''' </summary>
    <Obsolete>
    Public Shared Function GetShapeTypeUsingMatchingRules(ByVal shpObj As Shape) As String

        Dim strTempShapeType As String = c_strNotRenvarexShape
        Dim strMasterName As String
        If Not shpObj.Master Is Nothing Then
            strMasterName = shpObj.Master.Name.ToLower
        Else
            'shape doesn't have master (Quick Shape type shape)
            strMasterName = "trnomaster"
        End If

        Try
            Dim stencilMatchingRulesFile As New XmlDocument()
            Try
                stencilMatchingRulesFile.Load(ProcessNavigatorSupport.MatchingRulesFileName)
            Catch ex As Exception
                stencilMatchingRulesFile.LoadXml(ProcessNavigatorSupport.DefaultMatchingRulesXML)
            End Try

            Dim matchingRuleNodes As XmlNodeList = stencilMatchingRulesFile.SelectNodes("ProcessNavigator/MatchingRules/MatchingRule")
            For Each matchingRule As XmlNode In matchingRuleNodes
                Try
                    Dim defaultMatchType As String = "contains"
                    Dim masterNameNodes As XmlNodeList = matchingRule.SelectNodes("MasterName")
                    Dim masterName As String
                    matchingRule.SelectSingleNode("MasterName")
                    Dim matchTypeNode As XmlNode = matchingRule.SelectSingleNode("MatchType")
                    If matchTypeNode IsNot Nothing Then defaultMatchType = matchTypeNode.InnerText

                    For Each masterNameToProcess As XmlNode In masterNameNodes
                        masterName = masterNameToProcess.InnerText

                        Select Case defaultMatchType.ToLower()
                            Case "exact"
                                If strMasterName = masterName.Trim().ToLower() Then
                                    Dim matchWithNode As XmlNode = matchingRule.SelectSingleNode("MatchWith")
                                    If matchWithNode IsNot Nothing Then
                                        Return matchWithNode.InnerText
                                    End If
                                End If

                            Case "starts with"
                                If strMasterName.StartsWith(masterName.Trim().ToLower()) Then
                                    Dim matchWithNode As XmlNode = matchingRule.SelectSingleNode("MatchWith")
                                    If matchWithNode IsNot Nothing Then
                                        Return matchWithNode.InnerText
                                    End If
                                End If

                            Case Else 'contains
                                If strMasterName.Contains(masterName.Trim().ToLower()) Then
                                    Dim matchWithNode As XmlNode = matchingRule.SelectSingleNode("MatchWith")
                                    If matchWithNode IsNot Nothing Then
                                        Return matchWithNode.InnerText
                                    End If
                                End If
                        End Select

                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Return strTempShapeType

    End Function

    ''' <summary>
    ''' Delegates with the connection-point Y cell and a comparison that replaces the current best
    ''' value when the new value is smaller.
    ''' </summary>
    Public Shared Function GetTopMostConnector(ByRef shpObj As Shape) As Microsoft.Office.Interop.Visio.Cell

        Return GetDirectionMostConnector(shpObj, VisCellIndices.visCnnctY, Function(value, currentMostValue) value < currentMostValue)

    End Function

    ''' <summary>
    ''' Cuts the name to 31 characters and trims it, then appends -1, -2 and so on until
    ''' PageNameIsUnique passes. On the first clash any numeric suffix is removed with
    ''' GetPageNameRoot, so if "Sales-3" is taken, "Sales-1" is tried, then "Sales-2", and so on. A
    ''' name that is already unique comes back after only the cut and the trim.
    ''' </summary>
    Private Shared Function GetUniquePageName(ByVal strSuggestedPageName As String, ByVal docObj As Document) As String

        Dim strPageName As String
        Dim intLengthOfPageName As Integer
        Dim intIncrement As Integer
        Dim strUniquePageName As String

        strPageName = strSuggestedPageName
        intLengthOfPageName = Len(strPageName)
        If intLengthOfPageName > 31 Then
            strPageName = Left(strSuggestedPageName, 31)
        End If

        strPageName = strPageName.Trim()
        intLengthOfPageName = Len(strPageName)

        'Ensure uniqueness by appending -1 to name and then incrementing on each cycle of the loop
        intIncrement = 0

        strUniquePageName = strPageName
        While Not PageNameIsUnique(strUniquePageName, docObj)
            intIncrement = intIncrement + 1
            If intIncrement = 1 Then
                strPageName = GetPageNameRoot(strPageName)
            End If
            ' intLengthOfPageName is the trimmed length taken before the root was removed. While
            ' that length leaves room for "-" plus the digits of intIncrement, the suffix is
            ' simply appended; otherwise the root is cut to that length minus the suffix. Example:
            ' a 31-character name with suffix 1 keeps 29 characters and becomes 31 characters with
            ' "-1".
            If intLengthOfPageName <= 31 - (Len(CStr(intIncrement)) + 1) Then
                strUniquePageName = strPageName & "-" & intIncrement
            Else
                strUniquePageName = Left(strPageName, (intLengthOfPageName) - (Len(CStr(intIncrement)) + 1)) & "-" & intIncrement
            End If
        End While

        GetUniquePageName = strUniquePageName

    End Function

    ''' <summary>
    ''' Works like GetOrMakeCustomProperty but is driven by a PropertiesXMLProperty. A new cell gets
    ''' the property's DefaultValue as a quoted string. New and existing cells alike then get the
    ''' calculated formula when it differs, Verify and Invisible, an optional Label and Prompt, and
    ''' the Type cell from VisioDataType. Returns Nothing after a name clash.
    ''' </summary>
    Public Shared Function UpdateOrMakeCustomProperty(ByVal shpSource As Shape, ByVal objProperty As PropertiesXMLProperty, Optional ByVal newInvisible As Boolean = True, Optional ByVal newVerify As Boolean = False) As Cell
        'Purpose:   To make a custom property from the object and return a
        '           reference to the cell

        Dim objResultCell As Cell
        Dim strPropertyName As String = objProperty.Name

        Try
            strPropertyName = Replace(objProperty.Name, " ", "_", , , CompareMethod.Text)
            If shpSource.CellExists(c_strPropDot & strPropertyName, 0) Then
                'The cell already exists, so return a reference to that cell
                objResultCell = shpSource.Cells(c_strPropDot & strPropertyName)
            Else
                'The property does not exist so create it as it should be done
                'First ensure that the custom property section exists
                If shpSource.SectionExists(243, 0) = 0 Then
                    '"243" is the index of the user/custom property section
                    shpSource.AddSection(243) '243 is the user section
                End If
                'Now, the section definitely exists
                'Add a custom property to the shape
                objResultCell = AddCustomProperty(shpSource, strPropertyName)
                ' The DefaultValue is written as a quoted string whatever the data type. A value
                ' the cell rejects is dropped without notice, and the property stays empty.
                If objProperty.DefaultValue.Length > 0 Then
                    Try
                        SetFormula(objResultCell, "=" & Chr(34) & objProperty.DefaultValue & Chr(34), False)
                    Catch ex As Exception
                        'e.g. 'Prop.Date was initialised with an invalid value ('23/04/2010' for a Date with VisDataFormat '#/#/#=Month/Day/Year;#/#/#=Year-Month-Day;'). No property value stored.'
                    End Try
                End If
            End If

            If Not objResultCell Is Nothing Then
                If objProperty.Calculated Then
                    ' The formulas are compared ignoring case, and the new one is written only
                    ' when they differ. The write is forced, so even a GUARD formula is replaced.
                    If objResultCell.Formula.ToLower <> objProperty.Formula.ToLower Then
                        SetFormula(objResultCell, objProperty.Formula, True)
                    End If
                End If

                'Set the new properties invisible status
                SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Verify"), "=" & newVerify, False)
                SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Invisible"), "=" & newInvisible, False)
                'Handle any additional label
                If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", c_gstrCreateLabel, True)) Then
                    Dim strLabel As String
                    ' The caption wins over the row name; for example, the caption "Owner" on the
                    ' row Owner_Name gives a Label and Prompt of "Owner".
                    If Not String.IsNullOrEmpty(objProperty.Caption) Then
                        strLabel = objProperty.Caption
                    Else
                        strLabel = strPropertyName
                    End If
                    SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Label"), "=" & Chr(34) & strLabel & Chr(34), False)
                    SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Prompt"), "=" & Chr(34) & strLabel & Chr(34), False)
                End If
                ' Written on every call, not only when the cell is created. The write is not
                ' forced, so a guarded Type cell keeps its formula.
                SetFormula(shpSource.Cells(c_strPropDot & strPropertyName & ".Type"), "=" & objProperty.VisioDataType, False)


            End If

        Catch objExc As COMException
            'Handle the exceptions we know will be thrown if the property name does not
            'conform to the standards dictated by the Visio definitions and re
            Select Case objExc.ErrorCode
                Case -2032466967
                    Throw New PropertyNameInvalidException("The Property " & strPropertyName & _
                             " Is invalid. It may be too Long Or contain invalid characters - its name can be changed by editing Properties.xml. " & _
                             "The value will Not be stored.")
                Case Else
                    Throw objExc
            End Select
        End Try

        Return objResultCell

    End Function

    ''' <summary>
    ''' Removes a trailing "-N", where N must come back unchanged after CInt and ToString. "Sales-2"
    ''' gives "Sales", while "Sales-02", "Sales-1.5" and "Q-A" are returned unchanged. A suffix
    ''' outside the Integer range makes CInt throw.
    ''' </summary>
    Private Shared Function GetPageNameRoot(ByVal strPageName As String) As String
        Dim intPosition As Integer
        Dim strRepPart As String
        Dim strTempPageName As String

        strTempPageName = strPageName

        'We want to establish the Name up to the point where the first '-' followed by
        'a number occurs

        'Find the last occurence of '-'
        intPosition = InStrRev(strPageName, "-", , CompareMethod.Text)
        If intPosition > 0 Then
            'We have found a hyphen
            'Assume that the rest of the string contains the 'repeating number'
            strRepPart = Right(strPageName, Len(strPageName) - intPosition)
            If strRepPart <> "" Then
                'There is a repeating part - it may be a number though
                If IsNumeric(strRepPart) Then
                    'It is a number but may not be an integer
                    If CInt(strRepPart).ToString = strRepPart Then
                        'this is a repeating element
                        strTempPageName = Left(strPageName, intPosition - 1)
                    End If
                End If
            End If
        End If

        'Exit with result

        GetPageNameRoot = strTempPageName

    End Function

    ''' <summary>
    ''' True for "Page-" in any case followed by an integer that comes back unchanged after CInt and
    ''' ToString: "page-3" and "Page-12" pass, while "Page-", "Page-03" and "Page-x" do not.
    ''' </summary>
    Private Shared Function PageNameInVisioFormat(ByVal strPageName As String) As Boolean
        Dim strRepPart As String
        Dim intLenPageName As Integer

        PageNameInVisioFormat = False
        If Left(strPageName, Len("Page-")).ToUpper = "Page-".ToUpper Then

            intLenPageName = Len(strPageName)

            'remainder of page name
            strRepPart = Right(strPageName, intLenPageName - Len("Page-"))
            If strRepPart <> "" Then
                If IsNumeric(strRepPart) Then
                    If CInt(strRepPart).ToString = strRepPart Then
                        PageNameInVisioFormat = True
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' True only when GetDocumentsWindow finds a drawing window for the document and either the
    ''' upper-cased template path ends with one of the two template file names tested, or the
    ''' Keywords contain the solution element name in any case. A document with no window gives
    ''' False whatever its template.
    ''' </summary>
    Public Shared Function IsProcessNavigatorMap(ByRef docObj As Document) As Boolean
        'ensure that this drawing is the specified type (e.g. Map).
        Dim windDocumentWindow As Window

        IsProcessNavigatorMap = False

        windDocumentWindow = GetDocumentsWindow(docObj)

        If Not windDocumentWindow Is Nothing Then

            If windDocumentWindow.Type = Microsoft.Office.Interop.Visio.VisWinTypes.visDrawing Then

                Dim strTemplateName As String
                strTemplateName = UCase(docObj.Template)
                If Microsoft.VisualBasic.Right(strTemplateName, 21) = "PROCESS NAVIGATOR.VST" Then
                    'This is the Parent Map
                    IsProcessNavigatorMap = True
                End If
                If Microsoft.VisualBasic.Right(strTemplateName, 19) = "MAPPING EDITION.VST" Then
                    'This is the Parent Map
                    IsProcessNavigatorMap = True
                End If

                'Added check for document solution element. This code is repeated in relevant
                'document events.
                If InStr(docObj.Keywords, c_strPNSolutionXMLElement, CompareMethod.Text) > 0 Then
                    IsProcessNavigatorMap = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies the page names, in page order, into an array indexed from 0 (pages are indexed from
    ''' 1). The array is meant to be passed back to SetPageNames.
    ''' </summary>
    Public Shared Function GetPageNames(ByVal docObj As Document) As String()
        Dim arrPageNames As String() = New String(docObj.Pages.Count() - 1) {}
        For intPage As Integer = 1 To docObj.Pages.Count()
            arrPageNames(intPage - 1) = docObj.Pages.Item(intPage).Name()
        Next
        Return arrPageNames
    End Function

    ''' <summary>
    ''' Writes names back by position: element i goes to page i+1, and a page whose name already
    ''' matches is not touched. The array must not be longer than the page count; a shorter array
    ''' leaves the remaining pages as they are.
    ''' </summary>
    Public Shared Sub SetPageNames(ByVal docObj As Document, ByVal strPageNames As String())
        Dim strName As String
        With docObj.Pages
            For intPage As Integer = 1 To strPageNames.GetUpperBound(0) + 1
                With .Item(intPage)
                    strName = strPageNames(intPage - 1)
                    If .Name <> strName Then
                        .Name = strName
                    End If
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Deletes every line of the ThisDocument code module through late binding, then restores the
    ''' Saved flag so the edit does not leave the document marked as changed. This needs access to
    ''' the document's VBA project.
    ''' </summary>
    Public Shared Sub RemoveVBA(ByVal docObj As Document)
        Dim blnDocIsSaved As Boolean = docObj.Saved

        Dim vbcToRemove As Object
        vbcToRemove = docObj.VBProject.VBComponents.Item("ThisDocument").CodeModule

        vbcToRemove.DeleteLines(1, vbcToRemove.CountOfLines)
        vbcToRemove = Nothing

        docObj.Saved = blnDocIsSaved

    End Sub

    ''' <summary>
    ''' Creates a document from the template and saves it at once under fileName with the
    ''' visSaveAsWS flag, then returns the open document.
    ''' </summary>
    Public Shared Function CreateDocument(ByVal appVisio As Visio.Application, ByVal templateFileName As String, ByVal fileName As String) As Document
        Dim docObj As Visio.Document = appVisio.Documents.Add(templateFileName)
        docObj.SaveAsEx(fileName, Visio.VisOpenSaveArgs.visSaveAsWS)
        Return docObj
    End Function

    ''' <summary>
    ''' Opens the document with macros enabled.
    ''' </summary>
    Public Shared Function OpenDocument(ByVal appVisio As Visio.Application, ByVal strFileName As String) As Visio.Document
        Return OpenDocument(appVisio, strFileName, True)
    End Function

    ''' <summary>
    ''' With blnEnableVBA False, the file is opened through OpenEx with visOpenMacrosDisabled. The
    ''' one COM code handled returns Nothing, so the caller can report the failure; other errors are
    ''' rethrown. The Documents collection reference is released through NullAndRelease before the
    ''' function returns.
    ''' </summary>
    Public Shared Function OpenDocument(ByVal appVisio As Visio.Application, ByVal strFileName As String, ByVal blnEnableVBA As Boolean) As Visio.Document

        'Purpose:   To open a visio document or report failure to do so

        Dim docsVisio As Visio.Documents = appVisio.Documents
        Dim docDocument As Visio.Document = Nothing
        Dim blnError As Boolean = False

        With docsVisio
            Try
                If blnEnableVBA = True Then
                    docDocument = .Open(strFileName)
                Else
                    docDocument = .OpenEx(strFileName, Visio.VisOpenSaveArgs.visOpenMacrosDisabled)
                End If
            Catch objError As COMException
                Select Case objError.ErrorCode
                    Case -2032465551
                        blnError = True
                    Case Else
                        Throw objError
                End Select
            End Try
        End With

        VisioSupport.NullAndRelease(docsVisio)

        'Let the calling routine deal with the display of error messages
        If blnError = False Then
            OpenDocument = docDocument
        Else
            OpenDocument = Nothing
        End If

    End Function

    ''' <summary>
    ''' Closes every stencil window whose ID, as a string, is missing from the snapshot made by
    ''' BuildStencilWindowIDCollection. The windows are walked from the end because closing one
    ''' shifts the indexes of the windows after it.
    ''' </summary>
    Public Shared Sub CloseRogueStencilWindows(ByVal appVisio As Visio.Application, ByVal encAlreadyOpenStencilIDs As Encyclopaedia)
        Dim wndws As Visio.Windows = appVisio.Windows
        For intCount As Short = wndws.Count To 1 Step -1
            Dim wndwThisWindow As Visio.Window = wndws.Item(intCount)
            If wndwThisWindow.Type = Visio.VisWinTypes.visStencil Then
                If Not encAlreadyOpenStencilIDs.Contains(CStr(wndwThisWindow.ID)) Then
                    wndwThisWindow.Close()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes a snapshot of the IDs of all open stencil windows. Each ID is added with its string
    ''' form as the second argument, the same form that CloseRogueStencilWindows later passes to
    ''' Contains.
    ''' </summary>
    Public Shared Function BuildStencilWindowIDCollection(ByVal appVisio As Visio.Application) As Encyclopaedia
        Dim wndws As Visio.Windows = appVisio.Windows
        Dim encAlreadyOpenStencilIDs As New Encyclopaedia
        For intCount As Short = 1 To wndws.Count
            Dim wndwThisWindow As Visio.Window = wndws.Item(intCount)
            If wndwThisWindow.Type = Visio.VisWinTypes.visStencil Then
                encAlreadyOpenStencilIDs.Add(wndwThisWindow.ID, CStr(wndwThisWindow.ID))
            End If
        Next
        Return encAlreadyOpenStencilIDs
    End Function

    ''' <summary>
    ''' True when the document carries the solution XML element and is either unsaved (empty Path)
    ''' or has the extension VDX, VTX, VSDM, VSTM, VSDX or VSTX. A VSD or VST file with the element
    ''' gives False, and so does Nothing.
    ''' </summary>
    Public Shared Function IsProcessNavigatorDoc(ByVal docObj As Document) As Boolean

        'Purpose:   Test whether the specified document is a Process Navigator document and returns
        '           true or false

        IsProcessNavigatorDoc = False

        If Not docObj Is Nothing Then
            If docObj.SolutionXMLElementExists(c_strPNSolutionXMLElement) Then
                If docObj.Path = "" Then
                    IsProcessNavigatorDoc = True
                Else
                    Dim strFileExt As String = UCase(FileSupport.GetExtension(docObj.FullName))
                    If strFileExt = c_gstrVDXExtension _
                      Or strFileExt = c_gstrVTXExtension _
                      Or strFileExt = c_gstrVSDMExtension _
                      Or strFileExt = c_gstrVSTMExtension _
                      Or strFileExt = c_gstrVSDXExtension _
                      Or strFileExt = c_gstrVSTXExtension Then
                        IsProcessNavigatorDoc = True
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' First the name rule: the master name up to its first dot must equal the hyperlink circle
    ''' master name, ignoring case, so "Hyperlink circle 1.7" matches. Failing that, the shape still
    ''' counts if it has the icon-type list but lacks the Address and Subject properties, which
    ''' keeps it apart from a feedback email.
    ''' </summary>
    Private Shared Function IsShapeAHyperlinkCircle(ByVal shape As Diagram.Shape, ByVal masterName As String) As Boolean
        Dim blnIsHyperlinkCircle As Boolean = False

        If Not String.IsNullOrEmpty(masterName) Then
            Dim strMasterName As String = masterName
            Dim intPosition As Short = CShort(InStr(1, strMasterName, ".", CompareMethod.Binary))
            If intPosition <> 0 Then
                strMasterName = Left(strMasterName, intPosition - 1)
            End If
            If strMasterName.ToUpper = c_strHyperlinkCircleMasterName.ToUpper Then
                blnIsHyperlinkCircle = True
            End If
        End If

        If Not blnIsHyperlinkCircle AndAlso AdditionalHyperlinkCircleCheck(shape) AndAlso Not AdditionalFeedbackEmailCheck(shape) Then
            blnIsHyperlinkCircle = True
        End If

        Return blnIsHyperlinkCircle
    End Function

    ''' <summary>
    ''' Interop version: the master is the shape's Master, or failing that its ContainingMaster. An
    ''' error while reading either one skips the name check.
    ''' </summary>
    <Obsolete>
    Private Shared Function IsShapeAHyperlinkCircle(ByVal shpObj As Shape) As Boolean
        Dim blnIsHyperlinkCircle As Boolean = False
        Dim strMasterName As String
        Dim intPosition As Short
        Dim mstObj As Master

        Try
            If Not shpObj.Master Is Nothing Then
                mstObj = shpObj.Master
            Else
                mstObj = shpObj.ContainingMaster
            End If
        Catch ex As Exception
            mstObj = Nothing
        End Try

        If Not mstObj Is Nothing Then
            strMasterName = mstObj.Name
            intPosition = CShort(InStr(1, strMasterName, ".", CompareMethod.Binary))
            If intPosition <> 0 Then
                strMasterName = Left(strMasterName, intPosition - 1)
            End If
            If strMasterName.ToUpper = c_strHyperlinkCircleMasterName.ToUpper Then
                blnIsHyperlinkCircle = True
            End If
        End If

        If Not blnIsHyperlinkCircle AndAlso AdditionalHyperlinkCircleCheck(shpObj) AndAlso Not AdditionalFeedbackEmailCheck(shpObj) Then
            blnIsHyperlinkCircle = True
        End If

        Return blnIsHyperlinkCircle
    End Function

    ''' <summary>
    ''' Mirror image of IsShapeAHyperlinkCircle: a name match against the feedback e-mail master, or
    ''' the icon-type list together with both the Address and Subject properties.
    ''' </summary>
    Private Shared Function IsShapeAFeedbackEmail(ByVal shape As Diagram.Shape, ByVal masterName As String) As Boolean
        Dim blnIsFeedbackEmail As Boolean = False

        If Not String.IsNullOrEmpty(masterName) Then
            Dim strMasterName As String = masterName
            Dim intPosition As Short = CShort(InStr(1, strMasterName, ".", CompareMethod.Binary))
            If intPosition <> 0 Then
                strMasterName = Left(strMasterName, intPosition - 1)
            End If
            If strMasterName.ToUpper = c_strFeedbackEmailMasterName.ToUpper Then
                blnIsFeedbackEmail = True
            End If
        End If

        If Not blnIsFeedbackEmail AndAlso AdditionalHyperlinkCircleCheck(shape) AndAlso AdditionalFeedbackEmailCheck(shape) Then
            blnIsFeedbackEmail = True
        End If

        Return blnIsFeedbackEmail
    End Function

    ''' <summary>
    ''' Interop version that takes the master from Master or ContainingMaster, as the hyperlink
    ''' circle check does.
    ''' </summary>
    <Obsolete>
    Private Shared Function IsShapeAFeedbackEmail(ByVal shpObj As Shape) As Boolean
        Dim blnIsFeedbackEmail As Boolean = False
        Dim strMasterName As String
        Dim intPosition As Short
        Dim mstObj As Master

        Try
            If Not shpObj.Master Is Nothing Then
                mstObj = shpObj.Master
            Else
                mstObj = shpObj.ContainingMaster
            End If
        Catch ex As Exception
            mstObj = Nothing
        End Try

        If Not mstObj Is Nothing Then
            strMasterName = mstObj.Name
            intPosition = CShort(InStr(1, strMasterName, ".", CompareMethod.Binary))
            If intPosition <> 0 Then
                strMasterName = Left(strMasterName, intPosition - 1)
            End If
            If strMasterName.ToUpper = c_strFeedbackEmailMasterName.ToUpper Then
                blnIsFeedbackEmail = True
            End If
        End If

        If Not blnIsFeedbackEmail AndAlso AdditionalHyperlinkCircleCheck(shpObj) AndAlso AdditionalFeedbackEmailCheck(shpObj) Then
            blnIsFeedbackEmail = True
        End If

        Return blnIsFeedbackEmail
    End Function

    ''' <summary>
    ''' Recognises the icon-type property by a fixed fragment of its Format list. The formula text
    ''' is searched for the fragment, so a format with extra items before or after it still matches.
    ''' </summary>
    Private Shared Function AdditionalHyperlinkCircleCheck(ByVal shpObj As Diagram.Shape) As Boolean
        Dim blnResult As Boolean = False
        If shpObj.CellExists("Prop.IconType.Format") AndAlso shpObj.Cells("Prop.IconType.Format").Formula.IndexOf("None;Home;Mail;Forward;Back;Up;Down;Help;Info;Search;Directory;Photo") > -1 Then
            blnResult = True
        End If
        Return blnResult
    End Function

    <Obsolete>
    Private Shared Function AdditionalHyperlinkCircleCheck(ByVal shpObj As Shape) As Boolean
        Dim blnResult As Boolean = False
        If shpObj.CellExists("Prop.IconType.Format", 0) <> 0 AndAlso shpObj.Cells("Prop.IconType.Format").Formula.IndexOf("None;Home;Mail;Forward;Back;Up;Down;Help;Info;Search;Directory;Photo") > -1 Then
            blnResult = True
        End If
        Return blnResult
    End Function

    ''' <summary>
    ''' Both Prop.Address and Prop.Subject must exist.
    ''' </summary>
    Private Shared Function AdditionalFeedbackEmailCheck(ByVal shpObj As Diagram.Shape) As Boolean
        Dim blnResult As Boolean = False
        If shpObj.CellExists("Prop.Address") AndAlso shpObj.CellExists("Prop.Subject") Then
            blnResult = True
        End If
        Return blnResult
    End Function

    <Obsolete>
    Private Shared Function AdditionalFeedbackEmailCheck(ByVal shpObj As Shape) As Boolean
        Dim blnResult As Boolean = False
        If shpObj.CellExists("Prop.Address", 0) <> 0 AndAlso shpObj.CellExists("Prop.Subject", 0) <> 0 Then
            blnResult = True
        End If
        Return blnResult
    End Function

    ''' <summary>
    ''' True for a one-dimensional shape with exactly one geometry section whose NoFill cell is
    ''' non-zero.
    ''' </summary>
    Public Shared Function IsConnector(ByRef shape As Diagram.Shape) As Boolean
        Dim blnIsConnector As Boolean = False
        If shape.OneD AndAlso shape.GeometryCount = 1 AndAlso Not (shape.CellsSRC(Diagram.SectionIndices.visSectionFirstComponent, Diagram.RowIndices.visRowComponent, Diagram.CellIndices.visCompNoFill).Result(Diagram.UnitCodes.visNumber) = 0) Then
            blnIsConnector = True
        End If
        Return blnIsConnector
    End Function

    ''' <summary>
    ''' Interop version; OneD is compared with -1, the COM value for True.
    ''' </summary>
    <Obsolete>
    Public Shared Function IsConnector(ByRef shpObj As Shape) As Boolean
        Dim blnIsConnector As Boolean = False
        If shpObj.OneD = -1 AndAlso shpObj.GeometryCount = 1 AndAlso Not (shpObj.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoFill).Result(VisUnitCodes.visNumber) = 0) Then
            blnIsConnector = True
        End If
        Return blnIsConnector
    End Function

    ''' <summary>
    ''' A master is judged by its first shape; a master with no shapes gives False.
    ''' </summary>
    <Obsolete>
    Public Shared Function IsConnector(ByRef mstObj As Master) As Boolean
        Dim shpsMaster As Shapes = mstObj.Shapes
        Dim blnIsConnector As Boolean = False
        If shpsMaster.Count > 0 Then
            Dim shpFirst As Shape = shpsMaster.Item(1)
            blnIsConnector = IsConnector(shpFirst)
        End If
        Return blnIsConnector
    End Function

    ''' <summary>
    ''' Both ends must be glued. The begin end is checked first, and the end only if the begin
    ''' passed. Each glued shape must be classified as Activity, Deliverable or
    ''' UnknownShapePlaceholder. Example: a connector from an activity to a swimlane fails, so
    ''' GetShapeType reports it as not known.
    ''' </summary>
    Public Shared Function IsValidRelationship(ByRef connectorShape As Diagram.Shape) As Boolean
        Dim blnValid As Boolean = True
        Dim cnctObj As Diagram.Connect = GetConnect(connectorShape, Diagram.FromParts.visBegin)
        If cnctObj Is Nothing Then
            blnValid = False
        Else
            Dim shpToSheet As Diagram.Shape = cnctObj.ToSheet
            blnValid = IsConnectableShape(shpToSheet)
        End If
        If blnValid Then
            cnctObj = GetConnect(connectorShape, Diagram.FromParts.visEnd)
            If cnctObj Is Nothing Then
                blnValid = False
            Else
                Dim shpToSheet As Diagram.Shape = cnctObj.ToSheet
                blnValid = IsConnectableShape(shpToSheet)
            End If
        End If
        Return blnValid
    End Function

    <Obsolete>
    Public Shared Function IsValidRelationship(ByRef shpConnector As Shape) As Boolean
        Dim blnValid As Boolean = True
        Dim cnctObj As Connect = GetConnect(shpConnector, VisFromParts.visBegin)
        If cnctObj Is Nothing Then
            blnValid = False
        Else
            Dim shpToSheet As Shape = cnctObj.ToSheet
            blnValid = IsConnectableShape(shpToSheet)
        End If
        If blnValid Then
            cnctObj = GetConnect(shpConnector, VisFromParts.visEnd)
            If cnctObj Is Nothing Then
                blnValid = False
            Else
                Dim shpToSheet As Shape = cnctObj.ToSheet
                blnValid = IsConnectableShape(shpToSheet)
            End If
        End If
        Return blnValid
    End Function

    ''' <summary>
    ''' Classifies the shape and checks its type string with the overload below.
    ''' </summary>
    Public Shared Function IsConnectableShape(ByRef shape As Diagram.Shape) As Boolean
        Return IsConnectableShape(GetShapeType(shape))
    End Function

    <Obsolete>
    Public Shared Function IsConnectableShape(ByRef shpObj As Shape) As Boolean
        Return IsConnectableShape(GetShapeType(shpObj))
    End Function

    ''' <summary>
    ''' Only these three type strings accept connectors. Every other value, including the not-known
    ''' constant, gives False.
    ''' </summary>
    Public Shared Function IsConnectableShape(ByVal strShapeType As String) As Boolean
        Dim blnConnectable As Boolean = False
        Select Case strShapeType
            Case c_strActivity, c_strDeliverable, c_strShapeTypeUnknownShapePlaceholder
                blnConnectable = True
            Case Else
                blnConnectable = False
        End Select
        Return blnConnectable
    End Function

    ''' <summary>
    ''' Returns the first connection record whose FromPart equals the requested end, or Nothing when
    ''' that end is not glued.
    ''' </summary>
    Public Shared Function GetConnect(ByVal connectorShape As Diagram.Shape, ByVal fromPart As Diagram.FromParts) As Diagram.Connect
        Return connectorShape.Connects.FirstOrDefault(Function(c) c.FromPart = fromPart)
    End Function

    ''' <summary>
    ''' Interop version: walks Connects from index 1 and stops at the first match.
    ''' </summary>
    <Obsolete>
    Public Shared Function GetConnect(ByVal shpSource As Shape, ByVal intFromPart As VisFromParts) As Connect
        Dim cnctFound As Connect = Nothing
        Dim cnctsSource As Connects = shpSource.Connects
        Dim cnctThis As Connect = Nothing
        Dim intCounter As Integer = 1
        While intCounter <= cnctsSource.Count AndAlso cnctFound Is Nothing
            cnctThis = cnctsSource.Item(intCounter)
            If cnctThis.FromPart = intFromPart Then
                cnctFound = cnctThis
            End If
            intCounter = intCounter + 1
        End While
        Return cnctFound
    End Function

    ''' <summary>
    ''' A connector end counts as dynamic when its BeginX or EndX formula contains _WALKGLUE, in any
    ''' case.
    ''' </summary>
    Public Shared Function IsDynamicConnection(ByRef shpConnector As Shape, ByRef lngConnectorSide As trEndOfConnector) As Boolean
        Dim strCellName As String = Nothing
        Dim blnIsDynamic As Boolean = False
        Select Case lngConnectorSide
            Case trEndOfConnector.trBegin
                strCellName = c_strBeginXCellName
            Case trEndOfConnector.trEnd
                strCellName = c_strEndXCellName
        End Select
        Dim cllThisCell As Cell = shpConnector.Cells(strCellName)
        If InStr(1, UCase(cllThisCell.Formula), "_WALKGLUE", CompareMethod.Text) > 0 Then
            blnIsDynamic = True
        End If
        Return blnIsDynamic
    End Function

    ''' <summary>
    ''' Map shapes are all map elements plus the older off-page connector, the back button, the
    ''' process background and the approval lock.
    ''' </summary>
    Public Shared Function IsPNMapShape(ByVal shpObj As Diagram.Shape) As Boolean
        Dim blnIsMapShape As Boolean = False
        If IsPNMapElement(shpObj) Then
            blnIsMapShape = True
        Else
            Select Case GetShapeType(shpObj)
                Case c_strOldOffPageConnector, c_strShapeTypeBackButton, c_strProcessBackground, c_strApprovalLock
                    blnIsMapShape = True
            End Select
        End If
        Return blnIsMapShape
    End Function

    ''' <summary>
    ''' Interop version with the same two lists.
    ''' </summary>
    <Obsolete>
    Public Shared Function IsPNMapShape(ByVal shpObj As Shape) As Boolean
        Dim blnIsMapShape As Boolean = False
        If IsPNMapElement(shpObj) Then
            blnIsMapShape = True
        Else
            Select Case GetShapeType(shpObj)
                Case c_strOldOffPageConnector, c_strShapeTypeBackButton, c_strProcessBackground, c_strApprovalLock
                    blnIsMapShape = True
            End Select
        End If
        Return blnIsMapShape
    End Function

    <Obsolete>
    Public Shared Function IsPNMapShape(ByVal mstObj As Master) As Boolean
        Dim blnIsMapShape As Boolean = False
        Dim shpsMaster As Shapes = mstObj.Shapes
        If shpsMaster.Count > 0 Then
            blnIsMapShape = IsPNMapShape(shpsMaster.Item(1))
        End If
        Return blnIsMapShape
    End Function

    ''' <summary>
    ''' These thirteen type strings count as map elements.
    ''' </summary>
    Public Shared Function IsPNMapElement(ByVal shpObj As Diagram.Shape) As Boolean
        Dim blnIsMapElement As Boolean = False
        Select Case GetShapeType(shpObj)
            Case c_strActivity, c_strDeliverable, c_strNode, c_strDecision, c_strLinksPage, c_strSwimlane, c_strFlexilane,
                 c_strShapeTypeHyperlinkCircle, c_strShapeTypeFeedbackEmail, c_strOffPageConnector,
                 c_strShapeTypeUnknownShapePlaceholder, c_strConnector, c_strE2EP
                blnIsMapElement = True
        End Select
        Return blnIsMapElement
    End Function

    <Obsolete>
    Public Shared Function IsPNMapElement(ByVal shpObj As Shape) As Boolean
        Dim blnIsMapElement As Boolean = False
        Select Case GetShapeType(shpObj)
            Case c_strActivity, c_strDeliverable, c_strNode, c_strDecision, c_strLinksPage, c_strSwimlane, c_strFlexilane,
                 c_strShapeTypeHyperlinkCircle, c_strShapeTypeFeedbackEmail, c_strOffPageConnector,
                 c_strShapeTypeUnknownShapePlaceholder, c_strConnector, c_strE2EP
                blnIsMapElement = True
        End Select
        Return blnIsMapElement
    End Function

    <Obsolete>
    Public Shared Function IsPNMapElement(ByVal mstObj As Master) As Boolean
        Dim blnIsMapElement As Boolean = False
        Dim shpsMaster As Shapes = mstObj.Shapes
        If shpsMaster.Count > 0 Then
            blnIsMapElement = IsPNMapElement(shpsMaster.Item(1))
        End If
        Return blnIsMapElement
    End Function

    ''' <summary>
    ''' Compares the classified type with the Process type string.
    ''' </summary>
    Public Shared Function IsPNProcessHierarchyShape(ByVal shpObj As Diagram.Shape) As Boolean
        If GetShapeType(shpObj) = c_strProcess Then
            Return True
        Else
            Return False
        End If
    End Function

    <Obsolete>
    Public Shared Function IsPNProcessHierarchyShape(ByVal shpObj As Shape) As Boolean
        If GetShapeType(shpObj) = c_strProcess Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares the classified type with the chart element type string.
    ''' </summary>
    Public Shared Function IsPNPlanningChartShape(ByVal shpObj As Diagram.Shape) As Boolean
        If GetShapeType(shpObj) = c_strChartElement Then
            Return True
        Else
            Return False
        End If
    End Function

    <Obsolete>
    Public Shared Function IsPNPlanningChartShape(ByVal shpObj As Shape) As Boolean
        If GetShapeType(shpObj) = c_strChartElement Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Needs the owner property (an inherited one counts) and compares its string result with the
    ''' owner constant, ignoring case; a NoFormulaResult value turns into an empty string and fails.
    ''' The cell is fetched through GetOrMakeCustomProperty, and the document's Saved flag is
    ''' restored afterwards so the check does not mark the document as changed.
    ''' </summary>
    Public Shared Function IsRenvarexShape(ByVal shpObj As Shape) As Boolean
        Dim blnIsRenvarexShape As Boolean = False
        Dim blnSaved As Boolean
        Dim docObj As Document = shpObj.Document
        blnSaved = docObj.Saved
        If shpObj.CellExists("Prop.ShapeOwner", 0) Then
            Dim cllOwner As Cell = GetOrMakeCustomProperty(shpObj, c_strShapeOwnerCell, True, False)
            docObj.Saved = blnSaved
            If UCase(GetAmendedStringValue(cllOwner.ResultStr(""))) = UCase(c_strRenvarexShapeOwnerValue) Then
                blnIsRenvarexShape = True
            Else
                blnIsRenvarexShape = False
            End If
        End If
        Return blnIsRenvarexShape
    End Function

    ''' <summary>
    ''' A master without shapes is not a Renvarex shape; otherwise its first shape decides.
    ''' </summary>
    Public Shared Function IsRenvarexShape(ByVal mstObj As Master) As Boolean
        Dim blnIsRenvarexShape As Boolean = False
        Dim shpsMaster As Shapes = mstObj.Shapes
        If shpsMaster.Count > 0 Then
            blnIsRenvarexShape = IsRenvarexShape(shpsMaster.Item(1))
        End If
        Return blnIsRenvarexShape
    End Function

    ''' <summary>
    ''' Compares with every page name, ignoring case, and stops at the first clash. The loop reads
    ''' Item(1) before it tests Count, so the document must have at least one page.
    ''' </summary>
    Public Shared Function PageNameIsUnique(ByVal strPageName As String, ByVal docObj As Document) As Boolean
        Dim pagsThisDocument As Pages = docObj.Pages
        Dim intCounter As Short = 0
        Dim blnUnique As Boolean = True
        Do
            intCounter = CShort(intCounter + 1)
            If UCase(pagsThisDocument.Item(intCounter).Name) = UCase(strPageName) Then
                blnUnique = False
            End If
        Loop Until Not blnUnique Or intCounter = pagsThisDocument.Count
        Return blnUnique
    End Function

    ''' <summary>
    ''' Every process named VISIO that is not in the snapshot is killed, including instances
    ''' started after the snapshot was taken. Passing Nothing kills every Visio process but the
    ''' current one (Visio may run in this process).
    ''' Failures to kill, wait or dispose are ignored, so a process that has already exited does
    ''' not stop the loop.
    ''' </summary>
    Public Shared Sub KillVisios(ByVal visioProcessesAlreadyRunning As Process())
        Dim processesVisio As Process() = Process.GetProcessesByName("VISIO")
        For Each processVisio In processesVisio
            Dim okToKill As Boolean = processVisio.Id <> Process.GetCurrentProcess().Id
            If visioProcessesAlreadyRunning IsNot Nothing Then
                For Each processAlreadyRunning In visioProcessesAlreadyRunning
                    If processVisio.Id = processAlreadyRunning.Id Then
                        okToKill = False
                    End If
                Next
            End If
            If okToKill Then
                Try
                    processVisio.Kill()
                    ' WaitForExit blocks until the killed process has ended, before the loop moves
                    ' on to the next one.
                    processVisio.WaitForExit()
                    processVisio.Dispose()
                Catch
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Layers are matched by identity rather than by reference. A membership matches when its
    ''' document FullName (ignoring case), its owner (the page ID, or the master's UniqueID for a
    ''' master layer) and its Index all equal those of layer.
    ''' </summary>
    Public Shared Function LayerContainsShape(ByVal layer As Visio.Layer, ByVal shape As Visio.Shape) As Boolean
        Dim blnContainsShape As Boolean = False
        For intLayerIndex As Short = 1 To shape.LayerCount()
            Dim layerMembershipIterator As Visio.Layer = shape.Layer(intLayerIndex)
            Dim iterationDoc As Visio.Document = layerMembershipIterator.Document

            If String.Compare(layer.Document.FullName, iterationDoc.FullName, True) = 0 Then
                Dim layerPage As Visio.Page = layer.Page
                Dim layerMaster As Visio.Master = layer.Master
                Dim layerMembershipIteratorPage As Visio.Page = layerMembershipIterator.Page
                Dim layerMembershipIteratorMaster As Visio.Master = layerMembershipIterator.Master
                Dim layerPageOrMasterId As String = CStr(If(layerPage IsNot Nothing, CObj(layerPage.ID), layerMaster.UniqueID))
                Dim layerMembershipIteratorPageOrMasterId As String = CStr(If(layerMembershipIteratorPage IsNot Nothing, CObj(layerMembershipIteratorPage.ID), layerMembershipIteratorMaster.UniqueID))
                If String.Compare(layerPageOrMasterId, layerMembershipIteratorPageOrMasterId, True) = 0 Then
                    If layer.Index = layerMembershipIterator.Index() Then
                        blnContainsShape = True
                    End If
                End If
            End If
        Next
        Return blnContainsShape
    End Function

    Public Shared Function LayerExists(ByVal master As Visio.Master, ByVal layerName As String) As Boolean
        Return LayerExists(master.Layers, layerName)
    End Function

    Public Shared Function LayerExists(ByVal page As Visio.Page, ByVal layerName As String) As Boolean
        Return LayerExists(page.Layers, layerName)
    End Function

    ''' <summary>
    ''' Layers.Item throws for an unknown name, and any exception is treated as a missing layer.
    ''' </summary>
    Public Shared Function LayerExists(ByVal layers As Visio.Layers, ByVal layerName As String) As Boolean
        Dim layer As Visio.Layer = Nothing
        Try
            layer = layers.Item(layerName)
        Catch e As Exception
            layer = Nothing
        End Try
        Return layer IsNot Nothing
    End Function

    ''' <summary>
    ''' Sets Visible and Print to the same value, with forced formulas such as "=True". A missing
    ''' layer, or any other failure, is ignored.
    ''' </summary>
    Public Shared Sub SetLayerVisibilityAndPrint(ByVal strLayerName As String, ByVal bolVisible As Boolean, ByVal objPage As Visio.Page)
        Try
            Dim layer As Visio.Layer = objPage.Layers.Item(strLayerName)
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerVisible)).FormulaForce = String.Format("={0}", bolVisible)
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerPrint)).FormulaForce = String.Format("={0}", bolVisible)
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the source formula with force. When the target rejects it with one of the two handled
    ''' COM codes, a value chosen by intCellType is written instead; other codes are rethrown. For
    ''' trX and trY the value is made relative to the source shape's Width or Height.
    ''' </summary>
    Public Shared Sub CopyCellFormula(ByVal cellTarget As Visio.Cell, ByVal cellSource As Cell, ByVal shpSource As Shape, ByVal intCellType As enumCellType)

        Dim dblWidth As Double
        Dim dblHeight As Double
        Dim dblXSourceUnits As Double
        Dim dblYSourceUnits As Double
        Dim dblXValue As Double
        Dim dblYValue As Double

        'Copy the cell details
        Try
            cellTarget.FormulaForce = cellSource.Formula
        Catch objExc As COMException
            'The cell formula is illegal on the new page
            Select Case objExc.ErrorCode
                Case -2032466907, -2032466650
                    'Corrupt formulae
                    Select Case intCellType
                        Case enumCellType.trNumber
                            'Extract the value and discard the illegal formula (e.g. in a locked
                            'BACKGROUND layer
                            cellTarget.FormulaForce = cellSource.Result(cellSource.Units)
                        Case enumCellType.trString
                            'Extract the value and discard the illegal formula (e.g. in a locked
                            'BACKGROUND layer
                            cellTarget.FormulaForce = Chr(34) & cellSource.ResultStr(VisUnitCodes.visNoCast) & Chr(34)
                        ' ResultStr in the source units gives a number followed by its unit, and
                        ' that text becomes the formula.
                        Case enumCellType.trMeasurement
                            cellTarget.FormulaForce = cellSource.ResultStr(cellSource.Units)
                        ' Example: a result of -1.5 with a Width of 3 gives 0.5, then -0.5, and so
                        ' the formula Width*-0.5.
                        Case enumCellType.trX
                            'Calculate the relative formulae
                            dblWidth = shpSource.Cells(c_strWidth).Result(Visio.VisUnitCodes.visPageUnits)
                            'Must handle both +ve and -ve values in this calculation
                            dblXSourceUnits = cellSource.Result(Visio.VisUnitCodes.visPageUnits)
                            ' The sign is removed before dividing and put back afterwards, and
                            ' a zero width writes 0 rather than dividing by zero.
                            If dblXSourceUnits < 0 Then
                                'Make dblXSourceUnits a +ve value
                                dblXSourceUnits = dblXSourceUnits * -1
                                dblXValue = CDbl(IIf(dblWidth = 0, 0, dblXSourceUnits / dblWidth))
                                'Now make the dblXValue a -ve value
                                dblXValue = dblXValue * -1
                            Else
                                dblXValue = CDbl(IIf(dblWidth = 0, 0, dblXSourceUnits / dblWidth))
                            End If
                            cellTarget.FormulaForce = "Width*" & dblXValue
                        Case enumCellType.trY
                            'Calculate the relative formulae
                            dblHeight = shpSource.Cells(c_strHeight).Result(Visio.VisUnitCodes.visPageUnits)
                            'Must handle both +ve and -ve values in this calculation
                            dblYSourceUnits = cellSource.Result(Visio.VisUnitCodes.visPageUnits)
                            If dblYSourceUnits < 0 Then
                                'Make dblYSourceUnits a +ve value
                                dblYSourceUnits = dblYSourceUnits * -1
                                dblYValue = CDbl(IIf(dblHeight = 0, 0, dblYSourceUnits / dblHeight))
                                'Now make the dblYValue a -ve value
                                dblYValue = dblYValue * -1
                            Else
                                dblYValue = CDbl(IIf(dblHeight = 0, 0, dblYSourceUnits / dblHeight))
                            End If
                            cellTarget.FormulaForce = "Height*" & dblYValue
                        ' For any other cell type, the target is left as it was after the failed
                        ' copy.
                        Case Else
                            'Nothing
                    End Select
                Case Else
                    'Re-throw the exception - we do not know how to handle this
                    Throw
            End Select
        End Try

    End Sub

    ''' <summary>
    ''' Uses the page's layers, or the containing master's layers when the shape is not on a page. A
    ''' missing layer is created, and its six flags are set from newLayerOptions (visible,
    ''' printable, snap and glue on when none is given); its colour is set to 255 and its
    ''' transparency formula is blanked. An existing layer is left alone. The shape is then added as
    ''' a primary member unless LayerContainsShape already finds it there.
    ''' </summary>
    Public Shared Sub EnsureLayerMembership(ByVal shape As Visio.Shape, ByVal layerName As String, Optional ByVal newLayerOptions As LayerOptions = Nothing)
        Dim layers As Visio.Layers = Nothing
        Dim page As Visio.Page = shape.ContainingPage
        If page IsNot Nothing Then
            layers = page.Layers
        Else
            'In case the shape is on a master - e.g. as a component of another shape created in a stencil.
            layers = shape.ContainingMaster.Layers
        End If

        Dim layer As Visio.Layer = Nothing
        Try
            layer = layers.Item(layerName)
        Catch e As Exception
            layer = Nothing
        End Try
        If layer Is Nothing Then
            layer = layers.Add(layerName)
            If newLayerOptions Is Nothing Then
                newLayerOptions = New LayerOptions(True, True, False, False, True, True)
            End If
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerVisible)).FormulaForce = String.Format("={0}", If(newLayerOptions.Visible, 1, 0))
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerPrint)).FormulaForce = String.Format("={0}", If(newLayerOptions.Print, 1, 0))
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerActive)).FormulaForce = String.Format("={0}", If(newLayerOptions.Active, 1, 0))
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerLock)).FormulaForce = String.Format("={0}", If(newLayerOptions.Lock, 1, 0))
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerSnap)).FormulaForce = String.Format("={0}", If(newLayerOptions.Snap, 1, 0))
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerGlue)).FormulaForce = String.Format("={0}", If(newLayerOptions.Glue, 1, 0))
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerColor)).FormulaForce = "=255"
            layer.CellsC(CInt(Visio.VisLayerCellIndices.visLayerColorTrans)).FormulaForce = "="
        End If

        If Not LayerContainsShape(layer, shape) Then
            layer.Add(shape, Visio.VisLayerMemberFlags.visLayerMemberPrimary)
        End If
    End Sub

    ''' <summary>
    ''' Unless memberships are kept, the shape is first removed from each of its layers, walking
    ''' from the last index because each removal shortens the list. The target layer is found with
    ''' ReferenceLayer, or created on the page with forced formulas that set visible, print, snap
    ''' and glue on and active and lock off. The final Add passes -1 or 0, taken from the preserve
    ''' flag.
    ''' </summary>
    Public Shared Sub AddShapeToSpecifiedLayer(ByRef pagObj As Visio.Page, ByRef shpObj As Visio.Shape, ByVal strLayerName As String, ByVal blnPreserveExistingLayerMemberships As Boolean)
        'Change to primary rather than just added.
        'Previously if Flexilane secondary did not get removed from existing layer memberships.

        'Purpose:       To place the supplied shape on the specified layer
        '               first removing any layer membership the shape already has

        Dim layLayerName As Visio.Layer = Nothing
        Dim intLayerCounter As Long
        Dim boolLayerExists As Boolean

        'Get the current layer memberships and remove the shape from them
        If Not blnPreserveExistingLayerMemberships Then
            For intLayerCounter = shpObj.LayerCount To 1 Step -1
                layLayerName = shpObj.Layer(CType(intLayerCounter, Short))
                layLayerName.Remove(shpObj, 0)
            Next
        End If

        ' ReferenceLayer also assigns layLayerName, replacing whatever layer the removal loop left
        ' in that variable.
        boolLayerExists = ReferenceLayer(strLayerName, pagObj, layLayerName)

        'if the layer does not exist then create it using the specified name
        If Not boolLayerExists Then
            layLayerName = pagObj.Layers.Add(strLayerName)
            With layLayerName
                SetFormula(.CellsC(CInt(Visio.VisLayerCellIndices.visLayerVisible)), "=1", True)
                SetFormula(.CellsC(CInt(Visio.VisLayerCellIndices.visLayerPrint)), "=1", True)
                SetFormula(.CellsC(CInt(Visio.VisLayerCellIndices.visLayerActive)), "=0", True)
                SetFormula(.CellsC(CInt(Visio.VisLayerCellIndices.visLayerLock)), "=0", True)
                SetFormula(.CellsC(CInt(Visio.VisLayerCellIndices.visLayerSnap)), "=1", True)
                SetFormula(.CellsC(CInt(Visio.VisLayerCellIndices.visLayerGlue)), "=1", True)
            End With
        End If

        'Add our shape to the layer specified
        layLayerName.Add(shpObj, CShort(blnPreserveExistingLayerMemberships))

    End Sub

    ''' <summary>
    ''' Creates the ShapeType row when it is missing, then writes the type as a quoted string, with
    ''' Invisible set to True and Verify set to False. All three writes are unforced, so a guarded
    ''' cell keeps its formula.
    ''' </summary>
    Public Shared Sub AddShapeType(ByVal shpObj As Shape, ByVal strType As String)
        'Purpose:   Add the specific property value for shape type
        Dim strShapeTypeCell As String
        If Not shpObj.CellExists(c_strShapeTypePropertyCell, 0) Then
            strShapeTypeCell = Right(c_strShapeTypePropertyCell, Len(c_strShapeTypePropertyCell) - Len(c_strPropDot))
            shpObj.AddNamedRow(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionProp, strShapeTypeCell, 0)
        End If

        'Now update the results cell with the type
        SetFormula(shpObj.Cells(c_strShapeTypePropertyCell), """" & strType & """")

        'Set the cell so that it does not show in the user defined cell list and
        'does not get approved when this is verified before approving a map.
        SetFormula(shpObj.Cells("Prop.ShapeType.Invisible"), True)
        SetFormula(shpObj.Cells("Prop.ShapeType.Verify"), False)

    End Sub

    ''' <summary>
    ''' X and Y are handled independently, each with the same order of precedence. The Once absolute
    ''' wins and is then blanked so that it applies only once; next comes the absolute value; last
    ''' comes the relative value added to the anchor's pin. A value that is empty, "0" or
    ''' NoFormulaResult counts as unset. All pin writes are forced.
    ''' </summary>
    Public Shared Sub ApplyPositionalOverride(ByVal shpObj As Shape)
        'Purpose:   Position the plan using the user overwrite positions

        Dim strXAnchor As String
        Dim strYAnchor As String
        Dim strTempVal As String
        Dim strXAbsolute As String = Nothing
        Dim strYAbsolute As String = Nothing

        'Set the Pin X value if required
        With shpObj
            If .CellExists("Prop.XAbsoluteOnce", 0) Then
                'value
                strTempVal = .Cells("Prop.XAbsoluteOnce").ResultStr("")
                strTempVal = strTempVal.Trim()
                If strTempVal <> "" And strTempVal <> VisioSupport.NoFormulaResult And strTempVal <> "0" Then
                    strXAbsolute = "=" & strTempVal & ""
                    SetFormula(.Cells(c_strPinX), strXAbsolute, True)
                    'suppress once formulae
                    SetFormula(.Cells("Prop.XAbsoluteOnce"), "=", True)
                End If
            End If
            ' strXAbsolute starts as Nothing, and VB string equality treats Nothing as equal to
            ' "", so this test passes when no Once value was applied.
            If strXAbsolute = "" Then
                If .CellExists("Prop.XAbsolute", 0) Then
                    strTempVal = .Cells("Prop.XAbsolute").ResultStr("")
                    strTempVal = strTempVal.Trim()
                    If strTempVal <> "" And strTempVal <> VisioSupport.NoFormulaResult And strTempVal <> "0" Then
                        strXAbsolute = ("=" & strTempVal) & ""
                        SetFormula(.Cells(c_strPinX), strXAbsolute, True)
                    End If
                End If
            End If
            If strXAbsolute = "" Then
                If .CellExists("Prop.XRelative", 0) Then
                    strTempVal = .Cells("Prop.XRelative").ResultStr("")
                    strTempVal = strTempVal.Trim()
                    If strTempVal <> "" And strTempVal <> VisioSupport.NoFormulaResult And strTempVal <> "0" Then
                        If .CellExists("Prop.XAnchor", 0) Then
                            'anchors must have the name of the document and a page name
                            strXAnchor = .Cells("Prop.XAnchor").ResultStr("")
                            strXAnchor = strXAnchor.Trim()
                            'start the pageid and name replacement hack from here
                            If strXAnchor <> "" And strXAnchor <> VisioSupport.NoFormulaResult Then
                                ' Example: the anchor Sheet.5 with a relative value of 1.25 gives
                                ' the formula ='Sheet.5'!PinX+1.25, which ties this pin to the
                                ' anchor's pin.
                                strXAbsolute = ("='" & strXAnchor & "'!PinX" & "+" & strTempVal) & ""
                                SetFormula(.Cells(c_strPinX), strXAbsolute, True)
                            End If
                        End If
                    End If
                End If
            End If
            'Once off absolutes take precedence over all
            'set the single use absolue
            If .CellExists("Prop.YAbsoluteOnce", 0) Then
                strTempVal = .Cells("Prop.YAbsoluteOnce").ResultStr("")
                strTempVal = strTempVal.Trim()
                If strTempVal <> "" And strTempVal <> VisioSupport.NoFormulaResult And strTempVal <> "0" Then
                    strYAbsolute = "=" & strTempVal & ""
                    SetFormula(.Cells(c_strPinY), strYAbsolute, True)
                    'suppress once formulae
                    SetFormula(.Cells("Prop.YAbsoluteOnce"), "=", True)
                End If
            End If

            If strYAbsolute = "" Then
                If .CellExists("Prop.YAbsolute", 0) Then
                    strTempVal = .Cells("Prop.YAbsolute").ResultStr("")
                    strTempVal = strTempVal.Trim()
                    If strTempVal <> "" And strTempVal <> VisioSupport.NoFormulaResult And strTempVal <> "0" Then
                        strYAbsolute = ("=" & strTempVal) & ""
                        SetFormula(.Cells(c_strPinY), strYAbsolute, True)

                    End If
                End If
            End If
            If strYAbsolute = "" Then
                If .CellExists("Prop.YRelative", 0) Then
                    strTempVal = .Cells("Prop.YRelative").ResultStr("")
                    strTempVal = strTempVal.Trim()
                    If strTempVal <> "" And strTempVal <> VisioSupport.NoFormulaResult And strTempVal <> "0" Then
                        If .CellExists("Prop.YAnchor", 0) Then
                            strYAnchor = .Cells("Prop.YAnchor").ResultStr("")
                            strYAnchor = strYAnchor.Trim()
                            'start the pageid and name replacement hack from here
                            If strYAnchor <> "" And strYAnchor <> VisioSupport.NoFormulaResult Then
                                strYAbsolute = ("='" & strYAnchor & "'!PinY" & "+" & strTempVal) & ""
                                SetFormula(.Cells(c_strPinY), strYAbsolute, True)
                            End If
                        End If
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Sets AlertResponse so that any alert raised while closing is answered with mbrAlertResponse
    ''' instead of being shown, then sets it back to 0. On one of the three listed COM codes the sub
    ''' returns at once; other errors are rethrown.
    ''' </summary>
    Public Shared Sub CloseDocument(ByRef docObj As Document, ByVal mbrAlertResponse As MsgBoxResult)
        Dim appVisio As Visio.Application = docObj.Application
        Try
            appVisio.AlertResponse = mbrAlertResponse
            CloseDocument(docObj)
            appVisio.AlertResponse = 0
        Catch objError As COMException
            Select Case objError.ErrorCode
                Case -2147023898, -2032465767, -1073741571
                    Exit Sub
                Case Else
                    Throw objError
            End Select
        Catch objError As Exception
            Throw objError
        End Try
    End Sub

    ''' <summary>
    ''' Closes and then releases the document, setting the caller's variable to Nothing because it
    ''' is passed ByRef. The three listed COM codes are ignored, and they also skip the release.
    ''' </summary>
    Public Shared Sub CloseDocument(ByRef docObj As Document)
        'Purpose:   To close the specified document
        Try
            docObj.Close()
            VisioSupport.NullAndRelease(docObj)
        Catch objError As COMException
            Select Case objError.ErrorCode
                Case -2147023898, -2032465767, -1073741571
                Case Else
                    Throw objError
            End Select
        Catch objError As Exception
            Throw objError
        End Try
    End Sub

    ''' <summary>
    ''' Any failure to delete is ignored.
    ''' </summary>
    Public Shared Sub DeleteShape(ByVal shpObj As Diagram.Shape)
        Try
            shpObj.Delete()
        Catch objError As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the shape, then releases the COM object and clears the caller's variable. A failure
    ''' is ignored and also skips the release.
    ''' </summary>
    Public Shared Sub DeleteShape(ByRef shpObj As Visio.Shape)

        Try
            shpObj.Delete()
            VisioSupport.NullAndRelease(shpObj)
        Catch objError As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Uses the shape's existing hyperlink or, on the same two COM codes that GetHyperlinkObject
    ''' handles, adds a new one. It then writes strAddress to SubAddress when blnSubAddress is True,
    ''' and to Address otherwise. A Nothing shape is left alone.
    ''' </summary>
    Public Shared Sub EditHyperlink(ByVal shpObj As Shape, ByVal strAddress As String, ByVal blnSubAddress As Boolean)

        If shpObj Is Nothing = False Then
            Dim hlkThisLink As Hyperlink
            Try
                hlkThisLink = shpObj.Hyperlink
            Catch objError As COMException
                If objError.ErrorCode = -2032465756 Or objError.ErrorCode = -2032465765 Then
                    hlkThisLink = shpObj.AddHyperlink()
                Else
                    Throw objError
                End If
            End Try

            'Set the subAddress value is necessary
            If blnSubAddress = True Then
                hlkThisLink.SubAddress = strAddress
            Else
                hlkThisLink.Address = strAddress
            End If

        End If

    End Sub

    ''' <summary>
    ''' For each top-level shape on each page, the GUID is deleted and then requested with
    ''' visGetOrMakeGUID, which creates a fresh one.
    ''' </summary>
    Public Shared Sub RefreshShapeUniqueIDs(ByVal docObj As Document)
        'Loop through all shapes in all pages of the specified drawing and refresh their
        'GUID UniqueIDs. Change added in order to prevent references to approved masters
        'when dragging shapes created prior to module approval.

        Dim intPagesCounter As Integer

        With docObj.Pages
            For intPagesCounter = 1 To .Count
                Dim shpsThisPage As Shapes = .Item(intPagesCounter).Shapes
                For intShapeIterator As Integer = 1 To shpsThisPage.Count
                    Dim shpThisShape As Shape = shpsThisPage.Item(intShapeIterator)
                    Dim strNewID As String = shpThisShape.UniqueID(VisUniqueIDArgs.visDeleteGUID)
                    strNewID = shpThisShape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                Next
            Next
        End With

    End Sub


    ''' <summary>
    ''' FinalReleaseComObject drops the wrapper's reference count to zero; an object that is not a
    ''' COM object is only cleared. The caller's variable is set to Nothing through ByRef, and two
    ''' rounds of collecting and waiting let the finalizers of other unreferenced wrappers run.
    ''' </summary>
    Public Shared Sub NullAndRelease(Of T As Class)(ByRef runtimeObject As T)
        If runtimeObject IsNot Nothing Then
            'Release the interface here as is the final chance
            If Marshal.IsComObject(runtimeObject) Then
                Marshal.FinalReleaseComObject(runtimeObject)
            End If
            runtimeObject = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

    ''' <summary>
    ''' Runs the same steps as NullAndRelease.
    ''' </summary>
    Public Shared Sub NullAndReleaseVisioAppObjectOnly(Of T As Class)(ByRef runtimeObject As T)
        'Used when visio app server kept alive but unused.
        If runtimeObject IsNot Nothing Then
            'Release the interface here as is the final chance
            If Marshal.IsComObject(runtimeObject) Then
                Marshal.FinalReleaseComObject(runtimeObject)
            End If
            runtimeObject = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

    ''' <summary>
    ''' Builds a double-click formula from the name of the first hyperlink row. Example: the row
    ''' Row_1 gives =GOTOPAGE(Hyperlink.Row_1.Address&amp;"#"&amp;Hyperlink.Row_1.SubAddress). The
    ''' shape needs hyperlink row 0 and an EventDblClick cell, and the write is unforced.
    ''' </summary>
    Public Shared Sub SetDoubleClickActionGotoPage(ByRef shpObj As Shape)
        'Purpose:   To set the set double click action in shape

        Dim cllThisCell As Cell
        Dim strExpression As String
        Dim strRow As String

        'Get the cell
        cllThisCell = shpObj.CellsSRC(Visio.VisSectionIndices.visSectionHyperlink, 0, Visio.VisCellIndices.visHLinkAddress)

        strRow = cllThisCell.RowName

        'Set the EventDblClick cell
        cllThisCell = shpObj.Cells(c_strEventDoubleClickCell)

        strExpression = "=GOTOPAGE(Hyperlink." & strRow & ".Address&""#""&Hyperlink." & strRow & ".SubAddress)"

        SetFormula(cllThisCell, strExpression)

    End Sub

    ''' <summary>
    ''' A forced write always replaces the formula. An unforced write leaves a cell whose formula
    ''' starts with "guard(", in any case, unchanged and raises no error. The one listed COM code is
    ''' ignored; other errors are rethrown.
    ''' </summary>
    Public Shared Sub SetFormula(ByVal cellObj As Visio.Cell, ByVal strFormula As String, Optional ByVal blnForceFormula As Boolean = False)

        Try
            With cellObj
                If blnForceFormula Then
                    .FormulaForce = strFormula
                Else
                    If Not .Formula.ToLower.StartsWith("guard(") Then
                        .Formula = strFormula
                    End If
                End If
            End With
        Catch objExc As COMException
            'The cell formula is illegal on the new page
            Select Case objExc.ErrorCode
                Case -2032464748

                Case Else
                    'Re-throw the exception - we do not know how to handle this
                    Throw objExc
            End Select
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Only the Address cell of each hyperlink row is updated, and only when the section exists
    ''' locally on the shape (the -1 flag).
    ''' </summary>
    Public Shared Sub UpdateShapeHyperlinks(ByRef shpObj As Visio.Shape, ByVal strFind As String, ByVal strReplace As String, ByVal blnCaseSensitive As Boolean)
        'This routine removes all vestiges of the old page name from within cells
        'within all hyperlink rows following a page rename
        'Get number of hyperlink rows

        Dim intRowCount As Integer
        Dim strCellName As String
        Dim intRowCounter As Integer

        If shpObj.SectionExists(Visio.VisSectionIndices.visSectionHyperlink, -1) Then

            intRowCount = shpObj.RowCount(Visio.VisSectionIndices.visSectionHyperlink)

            If intRowCount > 0 Then
                For intRowCounter = 0 To intRowCount - 1
                    'Get text cell name
                    strCellName = shpObj.CellsSRC(Visio.VisSectionIndices.visSectionHyperlink, CShort(intRowCounter), Visio.VisCellIndices.visHLinkAddress).Name
                    UpdateShapeCell(shpObj, strCellName, strFind, strReplace, blnCaseSensitive)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces the first occurrence of strFind in the cell's formula. When asked, the search
    ''' ignores case, but the replacement is spliced into the original text. Example: in the formula
    ''' ="Old.vsd", finding Old and replacing it with New gives a match at 3, a left part of =" and
    ''' a right part of the last 5 characters .vsd", so the result is ="New.vsd". Only a local cell
    ''' is changed, and the write is forced.
    ''' </summary>
    Public Shared Sub UpdateShapeCell(ByRef shpObj As Visio.Shape, ByVal strCellName As String, ByVal strFind As String, ByVal strReplace As String, ByVal blnCaseSensitive As Boolean)

        Dim varInStrResult As String
        Dim strRepLength As String
        Dim shcCellObj As Visio.Cell
        Dim strFormulaName As String

        strRepLength = Len(strFind)

        If shpObj.CellExists(strCellName, -1) Then
            shcCellObj = shpObj.Cells(strCellName)
            strFormulaName = shcCellObj.Formula

            If blnCaseSensitive Then
                varInStrResult = InStr(1, strFormulaName, strFind)
            Else
                varInStrResult = InStr(1, UCase(strFormulaName), UCase(strFind))
            End If

            If varInStrResult <> 0 Then

                shcCellObj.FormulaForce = Left(strFormulaName, varInStrResult - 1) & strReplace & Right(strFormulaName, Len(strFormulaName) - (varInStrResult - 1 + strRepLength))

            End If
        End If

    End Sub

    ''' <summary>
    ''' Tries each stencil docked in the document's window in order, stopping at the first one that
    ''' yields the master, which is then copied into the document's Masters. The shared ShapeSource
    ''' is cleaned up after every attempt. The document must have a window, because
    ''' GetDocumentsWindow's result is used directly.
    ''' </summary>
    Private Shared Function CycleDockedStencils(ByVal pageObj As Page, ByVal colMasters As Masters, ByVal strShapeName As String) As Master

        Dim wndwCurrentWindow As Window
        Dim intNumberOfStencils As Integer
        Dim strStencils() As String = Nothing
        Dim intCounter As Integer
        Dim boolFoundShape As Boolean
        Dim mstSourceMaster As Master = Nothing

        wndwCurrentWindow = GetDocumentsWindow(pageObj.Document)
        wndwCurrentWindow.DockedStencils(strStencils)

        intCounter = LBound(strStencils)
        intNumberOfStencils = UBound(strStencils)
        boolFoundShape = False

        While intCounter <= intNumberOfStencils And boolFoundShape = False
            mstSourceMaster = GetMasterShape(strStencils(intCounter), strShapeName, pageObj.Application)
            If Not mstSourceMaster Is Nothing Then
                'Add the master to the Masters collection
                mstSourceMaster = colMasters.Drop(mstSourceMaster, 1, 1)
            End If
            'Forceably flush out the ShapeSource stencil cache
            ShapeSourceObj.CleanUp()
            If Not mstSourceMaster Is Nothing Then
                boolFoundShape = True
            Else
                intCounter = intCounter + 1
            End If
        End While

        If boolFoundShape Then
            CycleDockedStencils = mstSourceMaster
        Else
            CycleDockedStencils = Nothing
        End If

    End Function

    ''' <summary>
    ''' The one handled COM code means there is no master of that name, and Nothing is returned;
    ''' other errors are rethrown.
    ''' </summary>
    Private Shared Function ReferenceSpecifiedShape(ByVal colMasters As Masters, ByVal strShapeName As String) As Master
        Dim shpReturned As Master

        Try
            'Try to reference the specified shape
            shpReturned = colMasters.Item(strShapeName)
        Catch objError As COMException
            Select Case objError.ErrorCode
                Case -2032465660
                    shpReturned = Nothing
                Case Else
                    Throw objError
            End Select
        Catch objError As Exception
            Throw objError
        End Try

        Return shpReturned

    End Function

    ''' <summary>
    ''' Cuts at the last dot, so "A.B.3" gives "A.B". StripNumberSuffixFromMasterName cuts at the
    ''' first dot instead and gives "A".
    ''' </summary>
    Private Shared Function StripIndexFromMasterName(ByVal strMasterName As String) As String
        Dim intCharPos As Integer
        Dim strName As String
        intCharPos = InStrRev(strMasterName, ".", , CompareMethod.Text)
        If intCharPos > 0 Then
            strName = Left(strMasterName, intCharPos - 1)
            Return strName
        Else
            Return strMasterName
        End If
    End Function

    ''' <summary>
    ''' Splits "/name=value /name=value" text into pairs. Example: "/doc=1 /page=2" loses its
    ''' leading slash and is split on " /" into "doc=1" and "page=2". Each part is then split at its
    ''' first "=" only, so "x=a=b" keeps the value "a=b". Each pair is added with the value first
    ''' and the name second. Nothing or empty input gives an empty collection.
    ''' </summary>
    Public Shared Function ParseEventInfo(ByVal strEventInfo As String) As Encyclopaedia
        Dim strArguments() As String
        Dim strSingleArg() As String
        Dim encEventComponents As New Encyclopaedia
        Dim intArg As Integer

        If Not (strEventInfo Is Nothing) Then
            If strEventInfo.Length > 0 Then

                'Remove the first / if it exists
                If Strings.Left(strEventInfo, 1) = "/" Then
                    strEventInfo = Strings.Right(strEventInfo, strEventInfo.Length - 1)
                End If

                'Split into an array of arguments
                strArguments = Strings.Split(strEventInfo, " /", , CompareMethod.Text)

                'Extract the
                For intArg = strArguments.GetLowerBound(0) To strArguments.GetUpperBound(0)
                    strSingleArg = Strings.Split(strArguments(intArg), "=", 2, CompareMethod.Text)
                    encEventComponents.Add(strSingleArg(1), strSingleArg(0))
                Next

            End If
        End If

        Return encEventComponents

    End Function

    ''' <summary>
    ''' Forces the Lock cell of every layer on the page to 0.
    ''' </summary>
    Public Shared Sub RemoveLayerLocks(ByVal sourcePage As Visio.Page)
        Dim layers As Visio.Layers = sourcePage.Layers
        For intLayerIndex As Integer = 1 To layers.Count()
            VisioSupport.SetFormula(layers.Item(intLayerIndex).CellsC(Visio.VisLayerCellIndices.visLayerLock), "=0", True)
        Next
    End Sub

    ''' <summary>
    ''' For each shape, the pin and size cells are overwritten with their current values in internal
    ''' units, which replaces their formulas with constants, and the layer section is deleted; a
    ''' failure on one shape is ignored. The sub-shapes of approval lock shapes are processed
    ''' recursively.
    ''' </summary>
    Public Shared Sub RemovePositionalFormulaeFromShapes(ByRef shapes As Visio.Shapes)

        For Each shape As Visio.Shape In shapes
            With shape
                Try
                    'There are a number of PinX type formulae and their 'results' strings
                    'Force the results string into the result cell and then remove those cells
                    .Cells(c_strPinX).ResultIUForce = .Cells(c_strPinX).ResultIU
                    .Cells(c_strPinY).ResultIUForce = .Cells(c_strPinY).ResultIU
                    .Cells(c_strHeight).ResultIUForce = .Cells(c_strHeight).ResultIU
                    .Cells(c_strWidth).ResultIUForce = .Cells(c_strWidth).ResultIU
                    .DeleteSection(VisSectionIndices.visSectionLayer)

                Catch

                End Try

                'If this is an approval lock then we must modify the shapes contained within
                If GetShapeType(shape) = VisioSupport.c_strApprovalLock Then
                    Dim shChildren As Visio.Shapes = shape.Shapes
                    RemovePositionalFormulaeFromShapes(shChildren)
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Any exception from Layers.Item is taken to mean the layer does not exist: layReturned is set
    ''' to Nothing and False is returned.
    ''' </summary>
    Public Shared Function ReferenceLayer(ByVal strLayerName As String, ByVal pageObj As Page, ByRef layReturned As Visio.Layer) As Boolean

        'Purpose:       To find a reference to a layer object with the Name matching
        '               the name supplied

        'Assume that the layer exists
        Dim layersThisPage As Visio.Layers = pageObj.Layers
        Dim lay As Visio.Layer
        Dim boolItemExists As Boolean

        Try
            'Attempt to reference the layer whose name was passed in
            lay = layersThisPage.Item(strLayerName)
            'No error, so we have a layer reference
            boolItemExists = True
            layReturned = lay
        Catch objError As Exception
            'Error, layer does not exist
            boolItemExists = False
            layReturned = Nothing
        End Try

        'Return the result of the search
        Return boolItemExists

    End Function

    ''' <summary>
    ''' Looks the shape up with Shapes.Item using the given string; no search of shape text is made.
    ''' A missing shape sets shpReturned to Nothing and returns False.
    ''' </summary>
    Public Shared Function ReferenceShape(ByVal strShapeName As String, ByVal pageObj As Page, ByRef shpReturned As Visio.Shape) As Boolean
        'Purpose:       To find a reference to a shape object whose text matches or contains
        '               the string value of the variant supplied


        'Objects
        Dim shpThisPage As Visio.Shapes
        Dim shp As Visio.Shape
        Dim boolItemExists As Boolean

        'References the freshly dropped shape in the correct location

        shpThisPage = pageObj.Shapes

        Try
            'Try to reference the supplied shape name
            shp = shpThisPage.Item(strShapeName)
            'If there is no error then the shape exists on the page
            boolItemExists = True
            shpReturned = shp
        Catch objError As Exception
            boolItemExists = False
            shpReturned = Nothing
        End Try

        'Return a value depending on whether the shape exists or not
        Return boolItemExists

    End Function

    ''' <summary>
    ''' Compares only the file name part with each open document's Name, ignoring case. Any open
    ''' document with that file name counts, whatever its folder or type.
    ''' </summary>
    Public Shared Function StencilIsOpen(ByVal strStencil As String, ByVal appvisio As Visio.Application) As Boolean
        'Purpose:   Test whether the specified stencil is already open and returns
        '           true or false

        Dim intCounter As Short


        'Init
        StencilIsOpen = False
        intCounter = 0
        Dim strStencilFileName As String = FileSupport.GetFileName(strStencil)

        'check the stencil
        While intCounter <> appvisio.Documents.Count And StencilIsOpen = False
            intCounter = intCounter + 1
            'Is the stencil specified open?
            If String.Compare(appvisio.Documents.Item(intCounter).Name, strStencilFileName, True) = 0 Then
                StencilIsOpen = True
            End If
        End While

    End Function

    ''' <summary>
    ''' Cuts at the first dot, so "Task.2" gives "Task" and "A.B.3" gives "A".
    ''' </summary>
    Public Shared Function StripNumberSuffixFromMasterName(ByVal strMasterName As String) As String
        'Remove the '.1' added by Visio to duplicate master names
        Dim intPosition As Integer
        intPosition = InStr(1, strMasterName, ".", CompareMethod.Binary)
        If intPosition <> 0 Then
            StripNumberSuffixFromMasterName = Left(strMasterName, intPosition - 1)
        Else
            StripNumberSuffixFromMasterName = strMasterName
        End If
    End Function

End Class
