' Two diagram element classes that live either on a live Visio shape or in a solution XML node,
' and can serialise themselves back to solution XML. HyperlinkCircle walks a stored shape version
' forward one step at a time, writing each new version into the "ShapeVersion" property. It can
' also copy itself onto a generated map page. Lane belongs to a Flexilane and answers each
' property from one of two places: the fields filled from XML when the parent map's source type is
' trSolutionXML, and otherwise the shape's ShapeSheet cells. Lane widths are held as percentages
' of the containing shape and are written back through the Flexilane's Controls.X cells.
Imports System.Xml
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess.VisioFileInterface
Imports System.Text
Imports System.Drawing

Public Class HyperlinkCircle
    Inherits ElementBase
#Region " Constants "
    ''' <summary>
    ''' Child shape name that the TextShape property looks up first, and the name it gives to a
    ''' matching child it finds by scanning.
    ''' </summary>
    Private Const c_mstrTextShapeName As String = "TextShape"

    ''' <summary>
    ''' Upgrade targets, listed in ascending order; Upgrade compares each one with the shape's
    ''' current version and runs the step for every target newer than it.
    ''' </summary>
    Private Const c_mstrHyperlinkCircleVersion2_4_1 As String = "2.4.1"
    Private Const c_mstrHyperlinkCircleVersion2_5_0 As String = "2.5.0"
    Private Const c_mstrHyperlinkCircleVersion2_5_1 As String = "2.5.1"
    Private Const c_mstrHyperlinkCircleVersion2_5_2 As String = "2.5.2"
    Private Const c_mstrHyperlinkCircleVersion2_6_0 As String = "2.6.0"
    Private Const c_mstrHyperlinkCircleVersion2_7_0 As String = "2.7.0"
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Wraps an existing Visio shape on a given map page. When blnEnableUpgrade is set, the shape
    ''' is brought to the latest version as soon as the base class has attached it.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingMapPage)

        If blnEnableUpgrade Then
            Upgrade()
        End If
    End Sub

    ''' <summary>
    ''' Wraps a shape using only the parent map; the base constructor receives the map rather than a
    ''' page, and no upgrade is attempted.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map)
        MyBase.New(shpArg, objParentMap)
    End Sub

    ''' <summary>
    ''' Builds a circle with no Visio shape or XML behind it, identified only by the supplied unique
    ''' ID, and gives it a fresh Properties collection.
    ''' </summary>
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)

        Me.UniqueID = strUniqueID

        '  Create the properties of the object.
        mobjProperties = New Properties(Me)
    End Sub

    ''' <summary>
    ''' Loads the circle from a solution XML node through the base class; if no style was read, the
    ''' default "Hyperlink circle 1" style is assigned.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeHyperlinkCircle As XmlNode, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        MyBase.New(xmlnodeHyperlinkCircle, objContainingMapPage)

        '  Added this check as areas that have not been formatted with conditional formatting (status colouring) can not be read for shape format //TTP 7999
        If Style Is Nothing Then Style = "Hyperlink circle 1"
    End Sub

#End Region

#Region " Public Properties "

    Public Overrides ReadOnly Property ElementType As ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trHyperlinkCircle
        End Get
    End Property

    ''' <summary>
    ''' Reads the "IconType" entry of the Properties collection, so that entry must exist for the
    ''' lookup to succeed.
    ''' </summary>
    Public ReadOnly Property IconType As String
        Get
            Return Properties("IconType").Value
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Upgrade steps run in ascending version order and stop at the first step that returns False.
    ''' Each comparison is made against the version read once at the start, not against the version
    ''' written by the previous step. For example, a shape at 2.5.0 skips 2.4.1 and 2.5.0 (the
    ''' target is not greater), then runs 2.5.1, 2.5.2, 2.6.0 and 2.7.0 in turn.
    ''' </summary>
    Public Overrides Sub Upgrade()
        '  Only upgrade if the supplied shape is a Hyperlink Circle
        If Not VisioSupport.IsRenvarexShape(Me.Source) Then Exit Sub

        Dim strNewVersion As Version
        Dim strOldVersion As Version = Nothing
        Dim blnStatus As Boolean = True

        ' If the version cannot be read, an anticipated exception is reported instead of thrown,
        ' and blnStatus is cleared so that no upgrade step runs.
        Try
            strOldVersion = ShapeVersion
        Catch objException As Exception
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A Hyperlink Circle could not be upgraded.", "There was a problem reading the Hyperlink Circle's version.")
            blnStatus = False
        End Try

        If blnStatus Then
            'Upgrade 2.4.0
            strNewVersion = New Version(c_mstrHyperlinkCircleVersion2_4_1)
            ' Version.CompareTo returns a positive value when the old version is older or Nothing,
            ' so a shape without a stored version receives every step.
            If strNewVersion.CompareTo(strOldVersion) > 0 Then
                blnStatus = UpgradeHyperlinkCircleTo2_4_1()
            End If
        End If

        If blnStatus Then
            '  Added 2.5 . //TTP8313
            strNewVersion = New Version(c_mstrHyperlinkCircleVersion2_5_0)
            If strNewVersion.CompareTo(strOldVersion) > 0 Then
                blnStatus = UpgradeHyperlinkCircleTo2_5_0()
            End If
        End If

        If blnStatus Then
            '  Added Code //TTP8356
            strNewVersion = New Version(c_mstrHyperlinkCircleVersion2_5_1)
            If strNewVersion.CompareTo(strOldVersion) > 0 Then
                blnStatus = UpgradeHyperlinkCircleTo2_5_1()
            End If
        End If

        If blnStatus Then
            strNewVersion = New Version(c_mstrHyperlinkCircleVersion2_5_2)
            If strNewVersion.CompareTo(strOldVersion) > 0 Then
                blnStatus = UpgradeHyperlinkCircleTo2_5_2()
            End If
        End If

        If blnStatus Then
            strNewVersion = New Version(c_mstrHyperlinkCircleVersion2_6_0)
            If strNewVersion.CompareTo(strOldVersion) > 0 Then
                blnStatus = UpgradeHyperlinkCircleTo2_6_0()
            End If
        End If

        If blnStatus Then
            strNewVersion = New Version(c_mstrHyperlinkCircleVersion2_7_0)
            If strNewVersion.CompareTo(strOldVersion) > 0 Then
                blnStatus = UpgradeHyperlinkCircleTo2_7_0()
            End If
        End If
    End Sub

#End Region

#Region " Friend Properties "

'   get the xml for this hyperlinkcircle
    Default Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            ' Every child element carries an "MR" attribute. It holds MatchingReference when one
            ' is set; otherwise it holds the HTML-encoded map path, "#" and the UniqueID, e.g.
            ' "Map.vsd#42".
            Dim strXMLString As New StringBuilder

            '  Build an element for the Hyperlink Circle
            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementOpenWithAttributes(c_strHyperlinkCircleTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementOpenWithAttributes(c_strHyperlinkCircleTagName, c_strUniqueIDTagName, MatchingReference))
            End If

            '  Index the source
            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", MatchingReference))
            End If

            '  Now the Hyperlinks
            strXMLString.AppendLine()
            ' Hyperlink XML is produced by the Hyperlinks collection using the same save type,
            ' after a line break.
            strXMLString.Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))

            '  Name
            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", MatchingReference))
            End If

            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", MatchingReference))
            End If

            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", MatchingReference))
            End If

            ' The Properties block is written only for save types ordered at or after
            ' trSingleFileCatalogue in the enum; lower save types omit it entirely.
            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                If Me.MatchingReference Is Nothing Then
                    strXMLString.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    strXMLString.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, Me.MatchingReference))
                End If

                '  The list of properties
                For Each objProperty As [Property] In Me.Properties
                    If Me.MatchingReference Is Nothing Then
                        ' Each property renders its own XML through its default indexer, receiving
                        ' the same reference value that the surrounding elements use.
                        strXMLString.Append(objProperty(HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    Else
                        strXMLString.Append(objProperty(Me.MatchingReference))
                    End If
                Next objProperty

                '  The closing properties tag. 
                strXMLString.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            If Me.MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", Me.MatchingReference))
            End If

            '  Save the source and unique ID's
            strXMLString.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            strXMLString.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            ' The MatchingReference element appears only when a reference exists; without one, the
            ' path-based reference in the attributes stands in for it.
            If Not Me.MatchingReference Is Nothing Then strXMLString.Append(GetXMLElement(c_strMatchingReference, Me.MatchingReference))

            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", Me.MatchingReference))
            End If

            '  Close off this element
            strXMLString.Append(GetXMLElementClose(c_strHyperlinkCircleTagName))

            Return strXMLString.ToString

        End Get
    End Property

#End Region

#Region " Friend Methods "

    ''' <summary>
    ''' Creates a matching circle at the generated page's next drop position and passes it to the
    ''' base OutputTo.
    ''' </summary>
    Friend Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
        '   Add a shape of the same master
        '   Get the next drop position

        Dim ptNextDropPosition As Point = objGeneratedMapPage.NextDropPosition

        Dim objNewHyperlinkCircle As HyperlinkCircle

        ' The first attempt asks for the same style. If the page reports that no master exists for
        ' that style, the overload without a style is used instead, with the drop coordinates
        ' converted to Double.
        Try
            objNewHyperlinkCircle = objGeneratedMapPage.CreateHyperlinkCircle(Name, Style, ptNextDropPosition.X, ptNextDropPosition.Y)
        Catch oExcept As HyperlinkCircleMasterNotFoundException
            objNewHyperlinkCircle = objGeneratedMapPage.CreateHyperlinkCircle(Name, CDbl(ptNextDropPosition.X), CDbl(ptNextDropPosition.Y))
        End Try

        MyBase.OutputTo(objNewHyperlinkCircle)
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Adds the hyperlink circle type tag to the shape and records 2.4.1 as its version; it always
    ''' reports success.
    ''' </summary>
    Private Function UpgradeHyperlinkCircleTo2_4_1() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.4.0", ProcessNavigatorConstants.MessageStatus.trHigh)
        Dim blnStatus As Boolean = False

        '  Add Type tag
        VisioSupport.AddShapeType(Me.Source, c_strHyperlinkCircleTagName)

        '  Update the version property
        Properties("ShapeVersion").Value = c_mstrHyperlinkCircleVersion2_4_1

        blnStatus = True

        Return blnStatus
    End Function

    ''' <summary>
    ''' Changes nothing on the shape except recording version 2.5.0.
    ''' </summary>
    Private Function UpgradeHyperlinkCircleTo2_5_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.4.1", ProcessNavigatorConstants.MessageStatus.trHigh) '  Modified to match version //TTP8313
        Dim blnStatus As Boolean = False

        '  No changes required as Version 2.4 just had changes to trigger the process model

        '  Update the version property
        Properties("ShapeVersion").Value = c_mstrHyperlinkCircleVersion2_5_0

        blnStatus = True

        Return blnStatus
    End Function

    ''' <summary>
    ''' Only records version 2.5.1; it always returns True.
    ''' </summary>
    Private Function UpgradeHyperlinkCircleTo2_5_1() As Boolean
        Dim blnStatus As Boolean = False

        '  Version 2.5.1 can now create Height and Width cells if missing //TTP8356
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.5.0", ProcessNavigatorConstants.MessageStatus.trHigh) '  Modified to match version //TTP8313 // Remove _FL 8228

        '  Update the version property
        Properties("ShapeVersion").Value = c_mstrHyperlinkCircleVersion2_5_1

        blnStatus = True

        Return blnStatus
    End Function

    ''' <summary>
    ''' Records version 2.6.0. Upgrade calls it after the 2.5.2 step, even though it is defined
    ''' above that step here.
    ''' </summary>
    Private Function UpgradeHyperlinkCircleTo2_6_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.5.1", ProcessNavigatorConstants.MessageStatus.trHigh)
        Dim blnStatus As Boolean = False

        '  Update the version property
        Properties("ShapeVersion").Value = c_mstrHyperlinkCircleVersion2_6_0

        blnStatus = True

        Return blnStatus
    End Function

    ''' <summary>
    ''' Records version 2.5.2 and reports success; Upgrade runs this step before the 2.6.0 step.
    ''' </summary>
    Private Function UpgradeHyperlinkCircleTo2_5_2() As Boolean
        Dim blnStatus As Boolean = False

        '  Version 2.5.2 now stores Icon Type for HLC //TTP8352
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.5.1", ProcessNavigatorConstants.MessageStatus.trHigh) '  Modified to match version // Remove _FL 8228

        '  Update the version property
        Properties("ShapeVersion").Value = c_mstrHyperlinkCircleVersion2_5_2

        blnStatus = True

        Return blnStatus
    End Function

    ''' <summary>
    ''' Records version 2.7.0, the last step in the chain.
    ''' </summary>
    Private Function UpgradeHyperlinkCircleTo2_7_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.6.0", ProcessNavigatorConstants.MessageStatus.trHigh)
        Dim blnStatus As Boolean = False

        '  Update the version property
        Properties("ShapeVersion").Value = c_mstrHyperlinkCircleVersion2_7_0

        blnStatus = True

        Return blnStatus
    End Function

#End Region

#Region " Private Properties "

    ''' <summary>
    ''' Locates the circle's text child shape, or returns Nothing when none qualifies. A direct
    ''' lookup by name is tried first; if that fails, the children are scanned and the match is
    ''' renamed so that later lookups by name succeed.
    ''' </summary>
    Private ReadOnly Property TextShape As Microsoft.Office.Interop.Visio.Shape
        Get
            Dim shpText As Microsoft.Office.Interop.Visio.Shape = Nothing
            Dim blnTextFieldFound As Boolean = False

            '  Get the text field
            Try
                shpText = Me.Source.Shapes.Item(c_mstrTextShapeName)
                blnTextFieldFound = True

            Catch oException As Runtime.InteropServices.COMException
                ' The listed COM error code is treated as "no child with that name"; any other COM
                ' error is rethrown unchanged.
                Select Case oException.ErrorCode
                    '  This occurs if the shape cannot be found.  
                    Case -2032465660
                        blnTextFieldFound = False
                    Case Else
                        Throw oException
                End Select
            End Try

            '  if the TextField is not locked then a Hyperlink circles text shape exists
            If Not blnTextFieldFound Then
                With Source
                    ' The scan runs from the last child down to index 1 and stops at the first
                    ' child whose LockTextEdit cell evaluates to integer 0. A shape with no
                    ' children skips the loop and yields Nothing.
                    Dim lngShapeItem As Integer = .Shapes.Count

                    Do Until blnTextFieldFound OrElse (lngShapeItem < 1)
                        shpText = .Shapes.Item(lngShapeItem)

                        '  If the label is locked then this is the shape we want
                        Dim crLabelLock As Microsoft.Office.Interop.Visio.Cell = shpText.Cells("LockTextEdit")
                        If crLabelLock.ResultInt(Microsoft.Office.Interop.Visio.VisUnitCodes.visNoCast, 0) = 0 Then blnTextFieldFound = True

                        lngShapeItem -= 1
                    Loop

                    If blnTextFieldFound Then
                        ' Renaming the found child makes the next call succeed on the direct name
                        ' lookup and skip the scan.
                        shpText.Name = c_mstrTextShapeName
                    Else
                        shpText = Nothing
                    End If
                End With
            End If

            Return shpText
        End Get
    End Property

#End Region

End Class


''' <summary>
''' A single lane inside a Flexilane. In solution XML mode, its number, text and width come from
''' private fields; otherwise they are read from and written to Visio cells on the shape and its
''' Flexilane.
''' </summary>
Public Class Lane
    Inherits ElementBase
    Private Const c_strLaneTagName As String = "Lane"
    Private Const c_strLaneNumberTagName As String = "LaneNumber"
    Private Const c_strLaneTextTagName As String = "LaneText"

    ''' <summary>
    ''' Owning Flexilane, set by every constructor. The Width setter relies on it to reach the
    ''' Controls cells.
    ''' </summary>
    Private mobjFlexilane As Flexilane
    Private mintLaneNumber As Integer
    Private mstrLaneText As String
    ''' <summary>
    ''' Lane width in XML mode, stored as a percentage of the containing shape's width, matching
    ''' what the Visio-mode getter returns.
    ''' </summary>
    Private mdblWidth As Double

#Region " Public Properties "

    Public ReadOnly Property LaneNumber As Integer
        Get
            ' In XML mode, the number read from or given to the constructor is returned; otherwise
            ' the shape's Prop.Lane cell is read as an integer.
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Return mintLaneNumber
            Else
                Return DirectCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Cells("Prop.Lane").ResultInt(Microsoft.Office.Interop.Visio.VisUnitCodes.visNoCast, -1)
            End If
        End Get
    End Property

    Public Property Width As Double
        Get
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Return mdblWidth
            Else
                ' The width is the lane shape's Width divided by its containing shape's Width,
                ' times 100. For example, 2.5 in a 10-unit container gives 25. Math.Round uses
                ' banker's rounding, so 12.5 becomes 12, and a zero container width gives Infinity
                ' or NaN instead of an error.
                Dim dblContainerWidth As Double = TryCast(TryCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).ContainingShape, Microsoft.Office.Interop.Visio.IVShape).Cells(c_strWidthTagName).ResultIU
                Dim dblShapeWidth As Double = TryCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Cells(c_strWidthTagName).ResultIU
                Dim dblRelativeMapPageWidth As Double = (dblShapeWidth / dblContainerWidth) * 100

                Return Math.Round(dblRelativeMapPageWidth)
            End If
        End Get
        Set(ByVal value As Double)
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mdblWidth = value
            Else
                Dim dblOriginalPinX As Double
                Dim dblFlexilaneWidth As Double
                Dim shtTransformedPinX As Short
                Dim strMathFormula As String

                ' Lane 1 is assumed to start at the container's left edge, so its right boundary
                ' is simply the width fraction; for value 30, the formula factor is "0.3".
                If Me.LaneNumber = 1 Then
                    strMathFormula = CStr(value / 100)
                Else
                    ' Other lanes add their left position, in percent, to the new width to get the
                    ' right boundary. For example, PinX 4 in a 10-wide Flexilane gives 40; with
                    ' value 25, the factor is (40+25)/100 = 0.65.
                    dblOriginalPinX = DirectCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Cells("PinX").ResultIU
                    dblFlexilaneWidth = DirectCast(Me.Flexilane.Source, Microsoft.Office.Interop.Visio.IVShape).Cells(c_strWidthTagName).ResultIU
                    shtTransformedPinX = CType(Math.Round((dblOriginalPinX / dblFlexilaneWidth) * 100, 0), Short)
                    strMathFormula = CStr((shtTransformedPinX + value) / 100)
                End If

                '   =Flexilane!controls.X3*Flexilane.width
                Dim cell As Microsoft.Office.Interop.Visio.Cell = DirectCast(Me.Flexilane.Source, Microsoft.Office.Interop.Visio.IVShape).Cells("Controls.X" & CStr(Me.LaneNumber + 1))
                VisioSupport.SetFormula(cell, "=Width*" & strMathFormula, False)
            End If
        End Set
    End Property

    Public Property LaneText As String
        Get
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Return mstrLaneText
            Else
                Return DirectCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Text
            End If
        End Get
        Set(ByVal value As String)

            ' In XML mode, only the field changes. In Visio mode, the text is written only when a
            ' source shape exists; otherwise the value is silently dropped.
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mstrLaneText = value

            ElseIf Me.Source IsNot Nothing Then
                Try
                    DirectCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Text = value

                Catch oComExept As Runtime.InteropServices.COMException
                    Select Case oComExept.ErrorCode
                        ' These COM codes are reported as an anticipated read-only failure and not
                        ' rethrown, so the caller continues with the old text still on the shape.
                        Case -2032465766, -2032463809   '  Occurs when the Name field is read only
                            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(Replace("The %Element name could not be set as it is read only", "%Element", c_strLaneTagName), oComExept.Message)
                        Case Else
                            Throw oComExept
                    End Select

                Catch oExcept As Exception
                    Throw oExcept
                End Try

            End If
        End Set
    End Property

    ''' <summary>
    ''' Set only by the constructors; there is no setter, so a lane cannot be moved to another
    ''' Flexilane.
    ''' </summary>
    Public ReadOnly Property Flexilane As Flexilane
        Get
            Return mobjFlexilane
        End Get
    End Property

#End Region

#Region " Friend Properties "

    ''' <summary>
    ''' Writes the lane's number, text, source name, IDs and width. Each element carries the same
    ''' "MR" reference rule as HyperlinkCircle: the MatchingReference if set, otherwise the encoded
    ''' map path, "#" and the UniqueID.
    ''' </summary>
    Default Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strXMLString As New StringBuilder

            '  First the laneNumber
            If Me.MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementOpenWithAttributes(c_strLaneTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementOpenWithAttributes(c_strLaneTagName, c_strUniqueIDTagName, Me.MatchingReference))
            End If

            '  Index the source.
            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strLaneNumberTagName, CStr(Me.LaneNumber), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strLaneNumberTagName, CStr(Me.LaneNumber), "MR", MatchingReference))
            End If

            If MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strLaneTextTagName, CStr(Me.LaneText), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strLaneTextTagName, CStr(Me.LaneText), "MR", MatchingReference))
            End If

            '  Next, the name of the source
            If Me.MatchingReference Is Nothing Then
                strXMLString.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", Me.MatchingReference))
            End If

            '  Save the source and unique ID's
            strXMLString.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            strXMLString.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            If Not Me.MatchingReference Is Nothing Then strXMLString.Append(GetXMLElement(c_strMatchingReference, Me.MatchingReference))

            '  Now the width
            If Me.MatchingReference Is Nothing Then
                ' Width is written as the rounded percentage from the Width getter in Visio mode,
                ' or as the stored field in XML mode.
                strXMLString.Append(GetXMLElementWithAttributes(c_strWidthTagName, CStr(Me.Width), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                strXMLString.Append(GetXMLElementWithAttributes(c_strWidthTagName, CStr(Me.Width), "MR", Me.MatchingReference))
            End If

            '  Close off this element
            strXMLString.Append(GetXMLElementClose(c_strLaneTagName))

            Return strXMLString.ToString
        End Get
    End Property

#End Region

#Region " Friend Methods "

    ''' <summary>
    ''' Ties the width and PinX of lanes 2 to 9 to the containing Flexilane's control points; lane 1
    ''' and lanes above 9 are left unchanged. Lanes numbered above CountOfSwimlanes evaluate both
    ''' cells to 0.
    ''' </summary>
    Friend Sub UpgradeFlexilaneTo1_1_3()
        Dim strFlexilaneName As String
        Dim strLaneNumber As String
        Dim myCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim myTextInfo As System.Globalization.TextInfo = myCulture.TextInfo

        ' NameID of the containing shape is used as the sheet prefix in the formulas, e.g.
        ' "Sheet.5!Controls.X3".
        strFlexilaneName = TryCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).ContainingShape.NameID
        strLaneNumber = CStr(Me.LaneNumber)
        If CDbl(strLaneNumber) >= 2 And CDbl(strLaneNumber) <= 9 Then
            Dim contResultCell As Microsoft.Office.Interop.Visio.Cell

            '   SET formula for width
            contResultCell = DirectCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Cells(c_strWidthTagName)
            ' For lane 3 with a comma list separator, the result is
            ' =GUARD(IF(Sheet.5!Prop.CountOfSwimlanes<Prop.Lane,0,Sheet.5!Controls.X4-Sheet.5!Controls.X3)).
            ' GUARD keeps Visio from replacing the formula when the shape is moved or resized.
            VisioSupport.SetFormula(contResultCell, "=GUARD(IF(" & strFlexilaneName & "!Prop.CountOfSwimlanes" & "<Prop.Lane" & myTextInfo.ListSeparator & "0" & myTextInfo.ListSeparator _
                                         & strFlexilaneName & "!Controls.X" & CStr(CDbl(strLaneNumber) + 1) & "-" _
                                         & strFlexilaneName & "!Controls.X" & strLaneNumber & "))", True)

            'SET formula for pinX
            contResultCell = DirectCast(Me.Source, Microsoft.Office.Interop.Visio.IVShape).Cells("PinX")
            ' PinX is pinned to Controls.X(n), the lane's left boundary, which the Width setter
            ' later reads back as a percentage of the Flexilane width.
            VisioSupport.SetFormula(contResultCell, "=GUARD(IF(" & strFlexilaneName & "!Prop.CountOfSwimlanes" & "<Prop.Lane" & myTextInfo.ListSeparator & "0" & myTextInfo.ListSeparator _
                                         & strFlexilaneName & "!Controls.X" & strLaneNumber & "))", True)

        End If

    End Sub

    ''' <summary>
    ''' Reads LaneNumber, LaneText and Width child elements from the lane node, with the "visio"
    ''' prefix bound to the node's own namespace. A missing child leaves the field at 0 or Nothing.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeLane As XmlNode, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, ByRef objFlexilane As Flexilane)
        MyBase.New(xmlnodeLane, objContainingMapPage)

        '  Set the parent flexilane
        mobjFlexilane = objFlexilane

        Dim xmlnodeItem As XmlNode
        Dim xmlnamespacemanagerVisio As New XmlNamespaceManager(xmlnodeLane.OwnerDocument.NameTable)

        xmlnamespacemanagerVisio.AddNamespace("visio", xmlnodeLane.NamespaceURI)

        xmlnodeItem = xmlnodeLane.SelectSingleNode(UseVisioXMLNamespace(c_strLaneNumberTagName), xmlnamespacemanagerVisio)
        If Not xmlnodeItem Is Nothing Then mintLaneNumber = CInt(xmlnodeItem.InnerText)

        xmlnodeItem = xmlnodeLane.SelectSingleNode(UseVisioXMLNamespace(c_strLaneTextTagName), xmlnamespacemanagerVisio)
        ' Lane text is decoded through the map's SolutionXmlFileInterface. The CType cast throws
        ' if the map's file interface is of another type.
        If Not xmlnodeItem Is Nothing Then mstrLaneText = CType(Me.ParentMap.VisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(xmlnodeItem.InnerText)

        xmlnodeItem = xmlnodeLane.SelectSingleNode(UseVisioXMLNamespace(c_strWidthTagName), xmlnamespacemanagerVisio)
        ' CType parses the text with the current culture, so non-numeric text raises an exception
        ' during construction.
        If Not xmlnodeItem Is Nothing Then mdblWidth = CType(xmlnodeItem.InnerText, Double)

    End Sub

    Friend Sub New(ByRef shpArg As Microsoft.Office.Interop.Visio.Shape, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, ByRef objFlexilane As Flexilane)
        MyBase.New(shpArg, objContainingMapPage)

        '  Set the Flexilane Object.
        mobjFlexilane = objFlexilane

    End Sub

    ''' <summary>
    ''' Builds a lane with no shape or XML behind it, with the number and Flexilane given directly;
    ''' only the XML-mode fields are filled.
    ''' </summary>
    Friend Sub New(ByRef strUniqueID As String, ByVal intLaneNumber As Integer, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, ByRef objFlexilane As Flexilane)
        MyBase.New(objContainingMapPage)

        Me.UniqueID = strUniqueID

        '  Set the Flexilane Object.
        mobjFlexilane = objFlexilane

        '  Set the lane number.
        mintLaneNumber = intLaneNumber
    End Sub

    Public Overrides ReadOnly Property ElementType As ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trLane
        End Get
    End Property

    ''' <summary>
    ''' Copies this lane onto the lane with the same number in a generated Flexilane, which must
    ''' already contain that many lanes. The text is set first and then the width, and in Visio mode
    ''' the width is written through the target's Flexilane control cells.
    ''' </summary>
    Friend Sub OutputTo(ByVal objGeneratedFlexilane As Flexilane)
        '   find the lane with the relevent lane number
        '       the created flexilane had been created with the necessary number of lanes
        Dim objLane As Lane

        objLane = CType(objGeneratedFlexilane.Lanes.Item(Me.LaneNumber), Lane)

        '  set the text
        objLane.LaneText = Me.LaneText
        objLane.Width = Me.Width

    End Sub
    Public Overrides Sub Upgrade()
        '   No Upgrades required yet for Lane
    End Sub
#End Region

End Class
