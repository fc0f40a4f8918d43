' Represents a swimlane container shape whose data comes either from a live Visio shape or from a
' saved solution XML node, chosen on each call by ParentMap.SourceType. In XML mode each property
' reads and writes a private field. Otherwise it reads and writes ShapeSheet cells and shape data
' through Source and VisioSupport.SetFormula. Child Lane objects are gathered into one Collection,
' built once from sub-shapes, from XML child elements, or as nine fresh lanes. SolutionXML2
' serialises this state, OutputTo replays it onto a new shape on a generated page, and Upgrade
' walks a shape through ordered version steps, each of which stamps ShapeVersion.
Option Strict On
Option Explicit On
Option Infer Off

Imports Renvarex.Infrastructure
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Office.Interop
Imports System.Globalization

Public Class Flexilane
    Inherits ElementBase

#Region " Private Class Constants "
    ''' <summary>
    ''' Version targets for Upgrade, compared as System.Version values in ascending order; each
    ''' upgrade step writes its own constant back to the ShapeVersion property once its changes are
    ''' made.
    ''' </summary>
    Private Const c_mstrFlexilaneVersion1_1_2 As String = "1.1.2"
    Private Const c_mstrFlexilaneVersion1_1_3 As String = "1.1.3"
    Private Const c_mstrFlexilaneVersion1_2_0 As String = "1.2.0"
    Private Const c_mstrFlexilaneVersion1_2_1 As String = "1.2.1"
    Private Const c_mstrFlexilaneVersion1_3_0 As String = "1.3.0"

    ''' <summary>
    ''' Formulas that size and centre the flexilane on its page. The placeholders are replaced by
    ''' the page reference, the list separator and the decimal separator before use.
    ''' </summary>
    Private Const c_strSearchStringThePage As String = "<PAGE>"
    Private Const c_strSearchStringGroup As String = "<GROUP>"
    Private Const c_strSearchStringDecimal As String = "<DECIMAL>"
    ''' <summary>
    ''' ThePage and Sheet.0 are the two page references a centred shape's formulas may contain;
    ''' SizedToPage accepts either form, while SizeToPage always writes ThePage.
    ''' </summary>
    Private Const c_strThePage As String = "ThePage"
    Private Const c_strSheetDotZero As String = "Sheet.0"
    ''' <summary>
    ''' Keeps the chosen dimension half an inch under the page's, never below 1 in; where the list
    ''' separator is a comma and the decimal separator a full stop this becomes =MAX(1
    ''' in,ThePage!PageWidth-0.5 in), so an 8.5 in page gives 8 in.
    ''' </summary>
    Private Const c_strCenteredWidth As String = "=MAX(1 in<GROUP><PAGE>!PageWidth-0<DECIMAL>5 in)"
    Private Const c_strCenteredHeight As String = "=MAX(1 in<GROUP><PAGE>!PageHeight-0<DECIMAL>5 in)"
    ''' <summary>
    ''' Pins the shape at the page centre; these formulas contain no separators, so only the page
    ''' placeholder is ever substituted.
    ''' </summary>
    Private Const c_strCenteredPinX As String = "=<PAGE>!PageWidth/2"
    Private Const c_strCenteredPinY As String = "=<PAGE>!PageHeight/2"
#End Region

#Region " Private Class Variables "
    ''' <summary>
    ''' Backing field for Layout in XML mode; the label height, lane colour, visible count and
    ''' sized-to-page fields below play the same role for their properties, which in Visio mode go
    ''' to the shape's cells instead.
    ''' </summary>
    Private mintLayout As Swimlane.trSwimlaneLayout
    Private mshtLabelHeight As Short
    ''' <summary>
    ''' Lane objects keyed by trimmed lane number, or by UniqueID for lanes made by the ID-only
    ''' constructor; Lanes returns this same instance rather than a copy.
    ''' </summary>
    Private mcolLanes As Collection
    Private mblnLaneColour As Boolean
    Private mintVisibleLanesCount As Integer
    Private mblnSizedToPage As Boolean
    ''' <summary>
    ''' Set once the Visio sub-shapes have been wrapped, so Lanes builds its collection only on the
    ''' first call in Visio mode; sub-shapes added or removed later are not picked up.
    ''' </summary>
    Private mblnCalledLanes As Boolean = False
#End Region

#Region " Class Constructor "
    ''' <summary>
    ''' Gives each constructor that calls it an empty lane collection before any lanes are read from
    ''' XML or sub-shapes.
    ''' </summary>
    Private Sub Class_Inintialized_Renamed()
        mcolLanes = New Collection
    End Sub
#End Region

#Region " Class Properties "
    Public Property Layout() As Swimlane.trSwimlaneLayout
        Get
            Dim eLayout As Swimlane.trSwimlaneLayout
            Dim varLayout As String

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                eLayout = mintLayout
            Else
                ' Layout is read from shape data rather than a cell; an empty value is treated as
                ' 0, and a number matching neither layout leaves eLayout at the enumeration's
                ' default value.
                varLayout = Properties(c_strLayoutTagName).Value

                Select Case CInt(IIf(varLayout = "", 0, varLayout))
                    Case CInt(Swimlane.trSwimlaneLayout.trHorizontal)
                        eLayout = Swimlane.trSwimlaneLayout.trHorizontal
                    Case CInt(Swimlane.trSwimlaneLayout.trVertical)
                        eLayout = Swimlane.trSwimlaneLayout.trVertical
                End Select
            End If
            Layout = eLayout
        End Get
        Set(ByVal value As Swimlane.trSwimlaneLayout)
            Dim cellHeight As Visio.Cell
            Dim cellWidth As Visio.Cell
            Dim strHeight As String
            Dim strWidth As String
            Dim cellArg As Visio.Cell

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mintLayout = value
            Else
                ' Setting the current layout again returns early, so the height and width formulas
                ' are left alone when nothing changes.
                If value = Layout Then Exit Property
                ' A layout change turns the shape through a right angle by exchanging the Height
                ' and Width formulas: with Height 273mm and Width 146mm, Height becomes 146mm and
                ' Width 273mm. Both formulas are read before either is written, because writing
                ' one first would overwrite the text the other cell needs.
                cellHeight = Source.Cells("Height")
                cellWidth = Source.Cells("Width")
                strHeight = cellHeight.Formula
                strWidth = cellWidth.Formula
                If strHeight = "273mm" And strWidth = "146mm" Or
                    strWidth = "IF(ThePage!Prop.ContainsNode,ThePage!PageWidth-24 mm,ThePage!PageWidth-0.8 in)" And strHeight = "IF(ThePage!Prop.ContainsNode,ThePage!PageHeight-64 mm,ThePage!PageHeight-0.8 in)" Then
                    VisioSupport.SetFormula(cellHeight, strWidth, False)
                    VisioSupport.SetFormula(cellWidth, strHeight, False)
                Else
                    VisioSupport.SetFormula(cellHeight, strWidth, False)
                    VisioSupport.SetFormula(cellWidth, strHeight, False)
                End If
                ' Prop.Layout receives the enumeration's integer value as a constant formula after
                ' the dimensions have been exchanged.
                cellArg = Source.Cells("Prop.Layout")

                VisioSupport.SetFormula(cellArg, "=" & CInt(value), False)
            End If
        End Set
    End Property

    Public Property LabelHeight() As Short
        Get
            Dim sngHeight As Double
            Dim sngY1 As Double
            Dim sngY1Value As Double

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                LabelHeight = mshtLabelHeight
            Else
                'Ensure that if any change has been made then they are taken account of
                'before reading back the value
                sngY1 = CDbl(Source.Cells("Controls.Y1").ResultIU)
                sngHeight = CDbl(Source.Cells("Height").ResultIU)
                ' Controls.Y1 marks the top of the lanes section as a share of Height and the
                ' label takes the rest: Height 200 and Y1 170 give 85, so the label height is 100
                ' - 85 = 15 per cent.
                sngY1Value = (sngY1 / sngHeight) * 100D
                ' Rounded to a whole percentage before narrowing to Short, so a label share of
                ' 14.6 reads back as 15.
                LabelHeight = CShort(System.Math.Round(100D - sngY1Value, 0))
            End If
        End Get
        Set(ByVal value As Short)
            Dim strNewValue As String
            Dim cellArg As Visio.Cell

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mshtLabelHeight = value
            Else
                'value = percentage multiplier for height of LABEL section
                'Y1 = percentage multiplier for height of SWIMLANES section 
                strNewValue = CStr((100 - value) / 100D)
                cellArg = Source.Cells("Controls.Y1")
                ' Y1 becomes a formula tied to Height, so the split keeps its proportion when the
                ' shape is resized; where the decimal separator is a full stop, a value of 15
                ' writes =Height*0.85.
                VisioSupport.SetFormula(cellArg, "=Height*" & strNewValue, False)
            End If
        End Set
    End Property

    Public ReadOnly Property Lanes() As Collection 'Read only, array of swimlanes giving access to VisibleLaneCount, if writeable then we have to change the number of visible lanes
        Get
            Dim intCount As Integer
            Dim intMaxCount As Integer
            Dim objChildLane As Lane


            ' Only Visio mode rebuilds the collection; in XML mode the collection filled by the
            ' constructor is returned as it stands.
            If mblnCalledLanes = False And ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                mcolLanes = New Collection
                intMaxCount = Source.Shapes.Count
                For intCount = 1 To intMaxCount
                    ' Each sub-shape of the flexilane is wrapped as a Lane, in the shape's own
                    ' sub-shape order, sharing this flexilane's map and page.
                    objChildLane = New Lane(Source.Shapes.Item(intCount), ParentMap, Me.MapPage, Me)
                    ' Keys are the trimmed lane number, so two sub-shapes reporting the same
                    ' number make Collection.Add throw an ArgumentException.
                    mcolLanes.Add(objChildLane, Trim(CStr(objChildLane.LaneNumber)))
                Next

                mblnCalledLanes = True

            End If
            Lanes = mcolLanes
        End Get
    End Property
    Public Property LaneColour() As Boolean
        Get
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                LaneColour = mblnLaneColour
            Else
                ' Any nonzero integer result of Actions.C3 reads as True and zero as False.
                LaneColour = CBool(Source.Cells("Actions.C3").ResultInt(Visio.VisUnitCodes.visNoCast, 0))
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim cellArg As Visio.Cell

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mblnLaneColour = value
            Else
                cellArg = Source.Cells("Actions.C3")

                ' CStr gives True or False, so the cell receives the constant formula =True or
                ' =False.
                VisioSupport.SetFormula(cellArg, "=" & CStr(value), False)
            End If
        End Set
    End Property


    Public Property VisibleLanesCount() As Integer
        Get
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                VisibleLanesCount = mintVisibleLanesCount
            Else
                ' The count lives in the Prop.CountOfSwimlanes shape-data cell; CInt rounds its
                ' internal-unit result to the nearest integer.
                VisibleLanesCount = CInt(Source.Cells("Prop.CountOfSwimlanes").ResultIU)
            End If
        End Get
        Set(ByVal value As Integer)
            Dim cellArg As Visio.Cell

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mintVisibleLanesCount = value
            Else
                cellArg = Source.Cells("Prop.CountOfSwimlanes")
                VisioSupport.SetFormula(cellArg, "=" & CStr(value), False)
            End If
        End Set
    End Property

    Public Property SizedToPage() As Boolean
        Get
            Dim objCurrentCulture As CultureInfo = CultureInfo.CurrentCulture
            Dim objTextInfo As TextInfo = objCurrentCulture.TextInfo
            Dim objNumberFormat As NumberFormatInfo = objCurrentCulture.NumberFormat
            Dim strCellFormula As String
            Dim strHeight As String = Nothing
            Dim strWidth As String = Nothing
            Dim strCellState As String

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                SizedToPage = mblnSizedToPage
            Else
                ' Vertical layout checks Width against the page-width formula and Height against
                ' the page-height formula; horizontal layout swaps the two cells, matching the
                ' exchange the Layout setter makes.
                Select Case Layout
                    Case Swimlane.trSwimlaneLayout.trVertical
                        strWidth = "Width"
                        strHeight = "Height"
                    Case Swimlane.trSwimlaneLayout.trHorizontal
                        strWidth = "Height"
                        strHeight = "Width"
                End Select

                With Source
                    strCellFormula = .Cells(strWidth).Formula

                    ' The template is localised in the same order SizeToPage uses, list separator
                    ' first and then decimal separator, so with ; and , the expected width formula
                    ' is =MAX(1 in;ThePage!PageWidth-0,5 in).
                    strCellState = Replace(c_strCenteredWidth, c_strSearchStringGroup, objTextInfo.ListSeparator, , , CompareMethod.Text)
                    strCellState = Replace(strCellState, c_strSearchStringDecimal, objNumberFormat.NumberDecimalSeparator, , , CompareMethod.Text)
                    ' Either page reference counts, so a formula stored with Sheet.0!PageWidth
                    ' matches just as one using ThePage does.
                    If strCellFormula = Replace(strCellState, c_strSearchStringThePage, c_strSheetDotZero, , , CompareMethod.Text) _
                                    Or strCellFormula = Replace(strCellState, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text) Then
                        strCellFormula = .Cells(strHeight).Formula
                        strCellState = Replace(c_strCenteredHeight, c_strSearchStringGroup, objTextInfo.ListSeparator, , , CompareMethod.Text)
                        strCellState = Replace(strCellState, c_strSearchStringDecimal, objNumberFormat.NumberDecimalSeparator, , , CompareMethod.Text)
                        If strCellFormula = Replace(strCellState, c_strSearchStringThePage, c_strSheetDotZero, , , CompareMethod.Text) _
                                        Or strCellFormula = Replace(strCellState, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text) Then
                            ' True only when all four checks pass in turn: width, height, PinX and
                            ' PinY must each equal one of its two expected forms character for
                            ' character, otherwise the first mismatch gives False.
                            strCellFormula = .Cells("PinX").Formula
                            If strCellFormula = Replace(c_strCenteredPinX, c_strSearchStringThePage, c_strSheetDotZero, , , CompareMethod.Text) _
                                            Or strCellFormula = Replace(c_strCenteredPinX, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text) Then
                                strCellFormula = .Cells("PinY").Formula
                                If strCellFormula = Replace(c_strCenteredPinY, c_strSearchStringThePage, c_strSheetDotZero, , , CompareMethod.Text) _
                                        Or strCellFormula = Replace(c_strCenteredPinY, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text) Then
                                    SizedToPage = True
                                Else
                                    SizedToPage = False
                                End If ' has positoin "centered" formulae
                            Else
                                SizedToPage = False
                            End If 'has HorzAlign formula set
                        Else
                            SizedToPage = False
                        End If 'has JustifyLineHeight formula set
                    Else
                        SizedToPage = False
                    End If 'has Width formula set
                End With
            End If
        End Get
        Set(ByVal value As Boolean)
            ' In Visio mode the value is ignored; the shape is resized through SizeToPage, and the
            ' getter then reports the state by inspecting the formulas.
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mblnSizedToPage = value
            Else
                'Can't set SizedToPage
            End If
        End Set
    End Property

    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim objStringBuilder As System.Text.StringBuilder
            Dim colLanes As Collection
            Dim objLane As Lane

            objStringBuilder = New System.Text.StringBuilder
            ' Every element below carries a reference attribute: MatchingReference when one is
            ' set, otherwise the HTML-encoded map path joined to UniqueID with #.
            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strFlexilaneTagName, c_strUniqueIDTagName, CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strFlexilaneTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes("Height", CStr(Height), "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes("Height", CStr(Height), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If


            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLabelHeightTagName, CStr(LabelHeight), "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLabelHeightTagName, CStr(LabelHeight), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLaneColourTagName, CStr(LaneColour), "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLaneColourTagName, CStr(LaneColour), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' Reading Lanes here can trigger the one-time build of the lane collection in Visio
            ' mode. An empty collection is written as a self-closed Lanes element; otherwise each
            ' lane writes its own XML, with the same save type, between the open and close tags.
            colLanes = Me.Lanes
            If colLanes.Count = 0 Then
                If Not MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strLanesTagName, c_strUniqueIDTagName, CStr(MatchingReference)))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strLanesTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
            Else
                If Not MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strLanesTagName, c_strUniqueIDTagName, CStr(MatchingReference)))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strLanesTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
                For Each objLane In colLanes
                    objStringBuilder.Append(objLane.SolutionXML2(intSolutionXMLSaveType))
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strLanesTagName))

            End If
            colLanes = Nothing


            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLayoutTagName, CStr(Layout), "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLayoutTagName, CStr(Layout), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' Save types of 2 or more also write every shape-data property inside a Properties
            ' element, each tagged with the same reference.
            If intSolutionXMLSaveType >= 2 Then
                If Not MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, CStr(MatchingReference)))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
                For Each objProperty As [Property] In Properties
                    If Not MatchingReference Is Nothing Then
                        objStringBuilder.Append(objProperty.SolutionXML2(CStr(MatchingReference)))
                    Else
                        objStringBuilder.Append(objProperty.SolutionXML2(HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageXTagName, PageX, "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageXTagName, PageX, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageYTagName, PageY, "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageYTagName, PageY, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Not MatchingReference Is Nothing Then
                ' In Visio mode SizedToPage is recomputed here from the formulas, so the saved
                ' flag reflects the shape's current sizing rather than a stored value.
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strSizedToPageTagName, CStr(SizedToPage), "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strSizedToPageTagName, CStr(SizedToPage), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, CStr(SourceName), "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, CStr(SourceName), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Not MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strStyleTagName, Style, "MR", CStr(MatchingReference)))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strStyleTagName, Style, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            ' VisioShapeID and UniqueID are written as plain elements without the reference
            ' attribute, and MatchingReference is repeated as its own element only when set.
            objStringBuilder.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            objStringBuilder.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            If Not MatchingReference Is Nothing Then objStringBuilder.Append(GetXMLElement(c_strMatchingReference, CStr(MatchingReference)))
            If CStr(VisibleLanesCount) = vbNullString Then
                If Not MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strVisibleLanesCountTagName, c_strUniqueIDTagName, CStr(MatchingReference)))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strVisibleLanesCountTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
            Else
                If Not MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strVisibleLanesCountTagName, CStr(VisibleLanesCount), "MR", CStr(MatchingReference)))
                Else
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strVisibleLanesCountTagName, CStr(VisibleLanesCount), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
                ' Width is written after the visible lane count, separately from Height, which was
                ' written near the start of the element.
                If Not MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementWithAttributes("Width", CStr(Width), "MR", CStr(MatchingReference)))
                Else
                    objStringBuilder.Append(GetXMLElementWithAttributes("Width", CStr(Width), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
            End If

            ' The flexilane element is closed last, so everything above sits inside it in the
            ' order written.
            objStringBuilder.Append(GetXMLElementClose(c_strFlexilaneTagName))

            SolutionXML2 = objStringBuilder.ToString

        End Get
    End Property

#End Region

#Region " Private Class Methods "

    ''' <summary>
    ''' Writes the four centring formulas into Source so the shape fills the page less half an inch
    ''' and sits at its centre; SizedToPage recognises exactly these formulas afterwards. It works
    ''' on the shape directly, whatever ParentMap.SourceType is.
    ''' </summary>
    Public Sub SizeToPage()
        Dim objCurrentCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCurrentCulture.TextInfo
        Dim objNumberFormat As NumberFormatInfo = objCurrentCulture.NumberFormat
        Dim strWidth As String = Nothing
        Dim strHeight As String = Nothing
        Dim cellTarget As Visio.Cell
        Dim strFormula As String

        ' The layout chooses which cell receives the page-width formula: Height in horizontal
        ' layout, Width in vertical.
        Select Case Layout
            Case Swimlane.trSwimlaneLayout.trVertical
                strWidth = "Width"
                strHeight = "Height"
            Case Swimlane.trSwimlaneLayout.trHorizontal
                strWidth = "Height"
                strHeight = "Width"
        End Select

        With Source
            cellTarget = .Cells(strWidth)
            ' ThePage is substituted first and the separators are localised afterwards, the same
            ' steps the SizedToPage check repeats.
            strFormula = Replace(c_strCenteredWidth, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text)
            strFormula = Replace(strFormula, c_strSearchStringGroup, objTextInfo.ListSeparator, , , CompareMethod.Text) ' do list separator first so will get converted back if it's a comma for decimals!
            strFormula = Replace(strFormula, c_strSearchStringDecimal, objNumberFormat.NumberDecimalSeparator, , , CompareMethod.Text)
            VisioSupport.SetFormula(cellTarget, strFormula, False)

            cellTarget = .Cells(strHeight)
            strFormula = Replace(c_strCenteredHeight, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text)
            strFormula = Replace(strFormula, c_strSearchStringGroup, objTextInfo.ListSeparator, , , CompareMethod.Text)
            strFormula = Replace(strFormula, c_strSearchStringDecimal, objNumberFormat.NumberDecimalSeparator, , , CompareMethod.Text)
            VisioSupport.SetFormula(cellTarget, strFormula, False)

            cellTarget = .Cells("PinX")
            VisioSupport.SetFormula(cellTarget, Replace(c_strCenteredPinX, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text), False)
            cellTarget = .Cells("PinY")
            VisioSupport.SetFormula(cellTarget, Replace(c_strCenteredPinY, c_strSearchStringThePage, c_strThePage, , , CompareMethod.Text), False)

        End With
    End Sub

    ''' <summary>
    ''' Runs the version steps in ascending order against the version read once at the start; each
    ''' step runs only when its target is newer than that version and every earlier step succeeded.
    ''' A shape at 1.2.0 skips the first three steps and runs the 1.2.1 and 1.3.0 steps. Layer
    ''' membership is enforced afterwards even when a step failed.
    ''' </summary>
    Public Overrides Sub Upgrade()
        Dim objSwimlaneShapeVersion As Version
        Dim objFlexilaneShapeVersion As Version
        Dim blnValidvesion As Boolean

        ' Shapes that IsRenvarexShape rejects are left untouched, including their layer.
        If Not VisioSupport.IsRenvarexShape(Source) Then
            Exit Sub
        End If

        objFlexilaneShapeVersion = Nothing
        blnValidvesion = True
        Try
            ' A failure reading ShapeVersion is reported as an anticipated exception through the
            ' event progress and stops every version step, though not the layer step at the end.
            objFlexilaneShapeVersion = ShapeVersion

        Catch exCast As Exception
            mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A set of Swimlanes could not be upgraded.", "There was a problem reading the Swimlanes' version.")
            blnValidvesion = False
        End Try

        'Flexilane 1.1.2
        If blnValidvesion Then
            objSwimlaneShapeVersion = New Version(c_mstrFlexilaneVersion1_1_2)

            ' CompareTo is positive when the target is newer than the shape's version, and also
            ' when that version is Nothing, in which case every step is attempted.
            If objSwimlaneShapeVersion.CompareTo(objFlexilaneShapeVersion) > 0 Then
                blnValidvesion = UpgradeFlexilaneTo1_1_2()
            End If
        End If

        'Flexilane 1.1.3
        If blnValidvesion Then
            ' A False result from any step leaves blnValidvesion False, so every later step is
            ' skipped without further checks.
            objSwimlaneShapeVersion = New Version(c_mstrFlexilaneVersion1_1_3)

            If objSwimlaneShapeVersion.CompareTo(objFlexilaneShapeVersion) > 0 Then
                blnValidvesion = UpgradeFlexilaneTo1_1_3()
            End If
        End If

        'Flexilane 1.2.0
        If blnValidvesion Then
            objSwimlaneShapeVersion = New Version(c_mstrFlexilaneVersion1_2_0)

            If objSwimlaneShapeVersion.CompareTo(objFlexilaneShapeVersion) > 0 Then
                blnValidvesion = UpgradeFlexilaneTo1_2_0()
            End If
        End If

        'Flexilane 1.2.1
        If blnValidvesion Then
            objSwimlaneShapeVersion = New Version(c_mstrFlexilaneVersion1_2_1)

            If objSwimlaneShapeVersion.CompareTo(objFlexilaneShapeVersion) > 0 Then
                blnValidvesion = UpgradeFlexilaneTo1_2_1()
            End If
        End If

        'Flexilane 1.3.0
        If blnValidvesion Then
            objSwimlaneShapeVersion = New Version(c_mstrFlexilaneVersion1_3_0)

            If objSwimlaneShapeVersion.CompareTo(objFlexilaneShapeVersion) > 0 Then
                blnValidvesion = UpgradeFlexilaneTo1_3_0()
            End If
        End If

        'Ensure aligned with layer
        VisioSupport.EnsureLayerMembership(Source, "Swimlanes", New VisioSupport.LayerOptions(True, True, False, False, False, False, Nothing, 0))

    End Sub
    ''' <summary>
    ''' Adds a reset mechanism: a User.ResetLaneSizesTrigger cell, a Re-set Lane Sizes action that
    ''' toggles it, and scratch formulas that spread the lane dividers evenly whenever the trigger
    ''' or the lane count changes. Returns False only when validation fails.
    ''' </summary>
    Private Function UpgradeFlexilaneTo1_1_2() As Boolean
        Dim objCurrentCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCurrentCulture.TextInfo
        Dim swShape As Visio.Shape
        ' Nine slots, indexes 0 to 8, hold the formulas of Controls.X2 through X10 while the
        ' scratch cells are rewritten.
        Dim strControl(8) As String 'Existing contents of X controls
        Dim blnResult As Boolean = False
        Dim cellArg As Visio.Cell
        Dim intRowCount As Integer
        Dim blnFound As Boolean

        If ValidateUpgradeFlexilaneTo1_1_2() Then

            swShape = Source

            'Add user section
            If swShape.SectionExists(CShort(Visio.VisSectionIndices.visSectionUser), 0) = 0 Then
                ' The User section and trigger row are created only when absent, so running the
                ' step on a shape that already has them adds nothing.
                swShape.AddSection(CShort(Visio.VisSectionIndices.visSectionUser))
            End If

            'Add User.ResetLaneSizesTrigger
            If swShape.CellExists("User.ResetLaneSizesTrigger", 0) = 0 Then
                swShape.AddNamedRow(CShort(Visio.VisSectionIndices.visSectionUser), "ResetLaneSizesTrigger", CShort(Visio.VisRowTags.visTagDefault))
            End If

            'Set User.ResetLaneSizesTrigger=False
            cellArg = swShape.Cells("User.ResetLaneSizesTrigger")
            ' Starting from False gives the toggle action a known value to flip.
            VisioSupport.SetFormula(cellArg, "=" & CStr(False), False)

            intRowCount = 0
            blnFound = False
            ' Scans the Action rows for the first whose menu formula is the quoted text Re-set
            ' Lane Sizes and keeps that row's Action cell; the loop stops at the first match or
            ' after the last row.
            Do Until intRowCount >= swShape.RowCount(CShort(Visio.VisSectionIndices.visSectionAction)) Or blnFound
                If swShape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionAction), CShort(intRowCount), CShort(Visio.VisCellIndices.visActionMenu)).Formula = """Re-set Lane Sizes""" Then
                    cellArg = swShape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionAction), CShort(intRowCount), CShort(Visio.VisCellIndices.visActionAction))
                    blnFound = True
                End If
                intRowCount = intRowCount + 1
            Loop
            If blnFound Then
                If Not cellArg Is Nothing Then
                    ' The action now flips the trigger with SETF, using the culture's list
                    ' separator between arguments, which makes the scratch formulas below
                    ' recalculate.
                    VisioSupport.SetFormula(cellArg, "=SETF(""User.ResetLaneSizesTrigger""" & objTextInfo.ListSeparator & "NOT(User.ResetLaneSizesTrigger))", False)
                End If
            End If

            'Retrieve existing controls X2 thtu X10
            For intRowCount = 2 To 10
                ' The X formulas are saved before the scratch cells are written, because
                ' evaluating the new SETF formulas can overwrite the controls.
                cellArg = swShape.Cells("Controls.X" & intRowCount)
                strControl(intRowCount - 2) = cellArg.Formula
            Next


            'Set formulae using Scratch.A1 (with 9 lanes should be equiv to Temp.A1 when created, but with ws act)
            cellArg = swShape.Cells("Scratch.A1")
            ' Each SETF sets Controls.Xn to Width*(n-1)/Prop.CountOfSwimlanes, and DEPENDSON makes
            ' the cell re-evaluate when the trigger or the count changes; with Width 90 mm and
            ' three lanes, X2, X3 and X4 become 30, 60 and 90 mm. The three scratch cells cover
            ' the nine controls three apiece.
            If Not cellArg Is Nothing Then VisioSupport.SetFormula(cellArg, "=SETF(""Controls.X2""" & objTextInfo.ListSeparator & """Width*1/Prop.CountOfSwimlanes"")+" _
                    & "SETF(""Controls.X3""" & objTextInfo.ListSeparator & """Width*2/Prop.CountOfSwimlanes"")+" _
                    & "SETF(""Controls.X4""" & objTextInfo.ListSeparator & """Width*3/Prop.CountOfSwimlanes"")+" _
                    & "DEPENDSON(User.ResetLaneSizesTrigger" & objTextInfo.ListSeparator & "Prop.CountOfSwimlanes)", False)
            cellArg = swShape.Cells("Scratch.B1")
            If Not cellArg Is Nothing Then VisioSupport.SetFormula(cellArg, "=SETF(""Controls.X5""" & objTextInfo.ListSeparator & """Width*4/Prop.CountOfSwimlanes"")+" _
                    & "SETF(""Controls.X6""" & objTextInfo.ListSeparator & """Width*5/Prop.CountOfSwimlanes"")+" _
                    & "SETF(""Controls.X7""" & objTextInfo.ListSeparator & """Width*6/Prop.CountOfSwimlanes"")+" _
                    & "DEPENDSON(User.ResetLaneSizesTrigger" & objTextInfo.ListSeparator & "Prop.CountOfSwimlanes)", False)
            cellArg = swShape.Cells("Scratch.C1")
            If Not cellArg Is Nothing Then VisioSupport.SetFormula(cellArg, "=SETF(""Controls.X8""" & objTextInfo.ListSeparator & """Width*7/Prop.CountOfSwimlanes"")+" _
                    & "SETF(""Controls.X9""" & objTextInfo.ListSeparator & """Width*8/Prop.CountOfSwimlanes"")+" _
                    & "SETF(""Controls.X10""" & objTextInfo.ListSeparator & """Width*9/Prop.CountOfSwimlanes"")+" _
                    & "DEPENDSON(User.ResetLaneSizesTrigger" & objTextInfo.ListSeparator & "Prop.CountOfSwimlanes)", False)


            'Restore existing controls X2 thtu X10
            For intRowCount = 2 To 10
                ' Putting the saved formulas back keeps the existing lane widths until the reset
                ' action is used.
                cellArg = swShape.Cells("Controls.X" & intRowCount)
                VisioSupport.SetFormula(cellArg, strControl(intRowCount - 2), False)
            Next

            ' The version is stamped last, so a shape records 1.1.2 only after every change above
            ' has been made.
            Properties("ShapeVersion").Value = c_mstrFlexilaneVersion1_1_2

            blnResult = True
        End If

        UpgradeFlexilaneTo1_1_2 = blnResult
    End Function
    ''' <summary>
    ''' Only requires that the flexilane has a Visio shape to work on.
    ''' </summary>
    Private Function ValidateUpgradeFlexilaneTo1_1_2() As Boolean
        Dim blnResult As Boolean
        Dim swShape As Visio.Shape

        blnResult = False

        swShape = Source
        If Not swShape Is Nothing Then
            blnResult = True
        Else
            blnResult = False
        End If

        ValidateUpgradeFlexilaneTo1_1_2 = blnResult
    End Function
    ''' <summary>
    ''' Delegates to each lane's own 1.1.3 step, then stamps the flexilane; validation needs exactly
    ''' nine lanes, and any other count returns False, which halts the remaining steps in Upgrade.
    ''' </summary>
    Private Function UpgradeFlexilaneTo1_1_3() As Boolean
        Dim blnResult As Boolean
        Dim objLane As Lane

        blnResult = False

        If ValidateUpgradeFlexilaneTo1_1_3() Then
            For Each objLane In Lanes
                objLane.UpgradeFlexilaneTo1_1_3()
            Next
            Properties("ShapeVersion").Value = c_mstrFlexilaneVersion1_1_3
            blnResult = True
        End If

        UpgradeFlexilaneTo1_1_3 = blnResult
    End Function
    ''' <summary>
    ''' No shape changes are needed for 1.2.0; only the version is stamped.
    ''' </summary>
    Private Function UpgradeFlexilaneTo1_2_0() As Boolean
        Dim blnResult As Boolean

        blnResult = False

        Properties("ShapeVersion").Value = c_mstrFlexilaneVersion1_2_0
        blnResult = True

        UpgradeFlexilaneTo1_2_0 = blnResult
    End Function
    Private Function UpgradeFlexilaneTo1_2_1() As Boolean
        Dim blnResult As Boolean

        blnResult = False

        ' Sets the HelpContextID shape-data property to a fixed value before stamping 1.2.1.
        Properties("HelpContextID").Value = "12"
        Properties("ShapeVersion").Value = c_mstrFlexilaneVersion1_2_1

        blnResult = True

        UpgradeFlexilaneTo1_2_1 = blnResult
    End Function
    ''' <summary>
    ''' Stamps 1.3.0 with no other changes and always succeeds.
    ''' </summary>
    Private Function UpgradeFlexilaneTo1_3_0() As Boolean

        Dim blnResult As Boolean = False

        Properties("ShapeVersion").Value = c_mstrFlexilaneVersion1_3_0

        blnResult = True

        Return blnResult
    End Function
    Private Function ValidateUpgradeFlexilaneTo1_1_3() As Boolean
        Dim blnResult As Boolean

        blnResult = False

        ' Lanes is read here, so in Visio mode the lane collection is built from the sub-shapes if
        ' that has not happened yet.
        If Lanes.Count = 9 Then
            'No special validation for lanes required
            blnResult = True
        Else
            blnResult = False
        End If

        ValidateUpgradeFlexilaneTo1_1_3 = blnResult

    End Function
#End Region

#Region " Friend Methods "
    ''' <summary>
    ''' Builds a fresh in-memory flexilane with new properties and nine lanes numbered 1 to 9, each
    ''' with a newly generated unique ID. Unlike the other construction paths, lanes here are keyed
    ''' by UniqueID rather than by lane number.
    ''' </summary>
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        'Construct a new object of this class and initialise with new "child" objects
        MyBase.New(objContainingMapPage)
        Me.UniqueID = strUniqueID
        mobjProperties = New Properties(Me)
        mcolLanes = New Collection
        'Flexilane has nine lanes
        For intCount As Integer = 1 To 9
            'Create NINE new Lanes
            Dim objNewChildLane As Lane = New Lane(VisioSupport.GenerateNewUniqueID, _
                                    intCount, objParentMap, objContainingMapPage, Me)
            'Add to the Flexilane collection 
            mcolLanes.Add(objNewChildLane, objNewChildLane.UniqueID)

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds a flexilane from saved XML; fields whose element is absent keep their defaults of 0
    ''' or False, and a present element whose text does not convert makes its conversion throw.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeFlexilane As System.Xml.XmlNode, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage)

        MyBase.New(xmlnodeFlexilane, objContainingMapPage)

        Class_Inintialized_Renamed()

        Dim xmlnamespacemanager As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlnodeFlexilane.OwnerDocument.NameTable)
        Dim xmlnodeThisNode As System.Xml.XmlNode

        ' Registers the node's own namespace under the visio prefix so the paths from
        ' UseVisioXMLNamespace resolve in the same namespace as the saved element.
        xmlnamespacemanager.AddNamespace("visio", xmlnodeFlexilane.NamespaceURI)

        xmlnodeThisNode = xmlnodeFlexilane.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strLabelHeightTagName), xmlnamespacemanager)
        If Not xmlnodeThisNode Is Nothing Then mshtLabelHeight = CShort(xmlnodeThisNode.InnerText)

        xmlnodeThisNode = xmlnodeFlexilane.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strLaneColourTagName), xmlnamespacemanager)
        If Not xmlnodeThisNode Is Nothing Then mblnLaneColour = CBool(xmlnodeThisNode.InnerText)

        xmlnodeThisNode = xmlnodeFlexilane.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strLanesTagName), xmlnamespacemanager)
        ' Lane child elements are read only when a Lanes element exists; otherwise the collection
        ' from Class_Inintialized_Renamed stays empty.
        If Not xmlnodeThisNode Is Nothing Then InitialiseLanesFromSolutionXML(xmlnodeThisNode)

        xmlnodeThisNode = xmlnodeFlexilane.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strLayoutTagName), xmlnamespacemanager)
        If Not xmlnodeThisNode Is Nothing Then mintLayout = CType(CInt(xmlnodeThisNode.InnerText), Swimlane.trSwimlaneLayout)

        xmlnodeThisNode = xmlnodeFlexilane.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strSizedToPageTagName), xmlnamespacemanager)
        If Not xmlnodeThisNode Is Nothing Then mblnSizedToPage = CBool(xmlnodeThisNode.InnerText)

        ' A missing style falls back to the flexilane tag name, which OutputTo later passes to
        ' CreateFlexilane as the style.
        If Me.Style Is Nothing Then
            Me.Style = c_strFlexilaneTagName
        End If
        xmlnodeThisNode = xmlnodeFlexilane.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strVisibleLanesCountTagName), xmlnamespacemanager)
        If Not xmlnodeThisNode Is Nothing Then mintVisibleLanesCount = CInt(xmlnodeThisNode.InnerText)

    End Sub
    ''' <summary>
    ''' Only child elements named Lane become lanes, keyed by trimmed lane number; other children
    ''' are skipped, and a repeated lane number makes Collection.Add throw.
    ''' </summary>
    Private Sub InitialiseLanesFromSolutionXML(ByVal xmlnodeLanes As System.Xml.XmlNode)

        Dim xmlnodeChildNode As System.Xml.XmlNode
        Dim objLane As Lane

        If xmlnodeLanes.HasChildNodes Then
            For Each xmlnodeChildNode In xmlnodeLanes.ChildNodes
                If xmlnodeChildNode.Name = "Lane" Then
                    objLane = New Lane(xmlnodeChildNode, ParentMap, Me.MapPage, Me)
                    mcolLanes.Add(objLane, Trim(CStr(objLane.LaneNumber)))
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Wraps an existing Visio shape; with blnEnableUpgrade the shape is upgraded inside the
    ''' constructor, so when every step succeeds the object is returned already at the latest
    ''' version.
    ''' </summary>
    Friend Sub New(ByRef shpArg As Visio.Shape, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)

        MyBase.New(shpArg, objContainingMapPage)

        Class_Inintialized_Renamed()

        If blnEnableUpgrade = True Then Upgrade()

    End Sub
    ''' <summary>
    ''' Wraps an existing shape against a map rather than a page, without running Upgrade.
    ''' </summary>
    Friend Sub New(ByRef shpArg As Visio.Shape, ByRef objParentMap As Map)

        MyBase.New(shpArg, objParentMap)
        Class_Inintialized_Renamed()

    End Sub

#End Region

#Region " Public Class Methods "

    ''' <summary>
    ''' Identifies the element as a flexilane for code that branches on ShapeType.
    ''' </summary>
    Public Overrides ReadOnly Property ElementType() As ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trFlexilane
        End Get
    End Property
#End Region

#Region " Friend Class Methods "
    ''' <summary>
    ''' Recreates this flexilane on a generated page, copying its flexilane-level settings first and
    ''' its lanes last.
    ''' </summary>
    Friend Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
        Dim objFlexilane As Flexilane

        'Try to create a Flexilane to the required size and at the correct x-y position
        Try
            ' The style's master is tried first; if no flexilane master exists for that style, the
            ' FlexilaneMasterNotFoundException handler retries with the default master.
            objFlexilane = objGeneratedMapPage.CreateFlexilane(Style, -999999D, -999999D)
        Catch exNotFlexilaneMaster As FlexilaneMasterNotFoundException
            'If we can't find a suitable Flexilane master try again without the style
            objFlexilane = objGeneratedMapPage.CreateFlexilane(-999999D, -999999D)

        End Try

        ' Common element settings are copied by the base class before the flexilane-specific ones
        ' below.
        MyBase.OutputTo(objFlexilane)

        objFlexilane.LabelHeight = LabelHeight
        objFlexilane.LaneColour = LaneColour
        ' Layout is applied before SizeToPage, which reads Layout on the new shape to decide which
        ' cell receives the page-width formula.
        objFlexilane.Layout = Layout

        ' SizedToPage is evaluated on this source object, so the new shape is centred only when
        ' the source was.
        If SizedToPage Then
            objFlexilane.SizeToPage()
        End If

        objFlexilane.VisibleLanesCount = VisibleLanesCount

        ' Each lane writes itself into the new flexilane after the label height, colour, layout,
        ' sizing and visible count are all in place.
        For Each objLane As Lane In Lanes
            objLane.OutputTo(objFlexilane)
        Next

    End Sub
#End Region

End Class
