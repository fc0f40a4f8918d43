Option Explicit On
Imports Microsoft.Office.Interop
Imports System.Globalization
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.DataAccess.Diagram
Imports Renvarex.DataAccess.VisioFileInterface
Imports System.Xml
Imports Microsoft.Win32
Imports System.Web
''' --------------------------------------------------------------------------------------------------
''' <summary>Class module for Deliverable object.</summary>
''' --------------------------------------------------------------------------------------------------
Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase

#Region "Off Page Connections"

    Private Function CreateOffPageConnectorShape(ByVal intType As trConnectedStatus) As OffPageConnector
        'This function creates an Off-Page Connector shape without
        'labels and with no subprocess link and assigns a number
        'of properties and data fields to it. It returns the
        'Off-Page Connector object in relation to the shape created.
        'Last Updated: 08/01/2005

        Dim objOPC As OffPageConnector

        Dim objShape As Visio.Shape
        Dim objCustProp As Visio.Cell
        Dim strSearchText As String

        Dim objCultureInfo As CultureInfo = CultureInfo.CurrentCulture

        'obtain a textinfo object from the current thread
        Dim objTextInfo = objCultureInfo.TextInfo

        'obtain a numberformatinfo object from the current thread
        Dim objNumberFormatInfo = objCultureInfo.NumberFormat

        objShape = Nothing
        objOPC = Nothing

        Dim dblPageWidth, dblPageHeight As Double

        dblPageWidth = CDbl(MapPage.Source.PageSheet.Cells("PageWidth").Result(""))
        dblPageWidth = dblPageWidth * 0.5
        dblPageHeight = CDbl(MapPage.Source.PageSheet.Cells("PageHeight").Result(""))
        dblPageHeight = dblPageHeight * 0.5

        Try

        Catch

        End Try

        With Me
            If objShape Is Nothing Then
                'add the new shape
                objShape = Source.ContainingPage.DrawRectangle(1, 1, 1, 1)

                'add the necessary name/value pairs 
                objCustProp = Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetOrMakeCustomProperty(CType(objShape, Visio.Shape), "ShapeType", True, False)
                Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=""OffPageConnector2""", False)
                objCustProp = Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetOrMakeCustomProperty(CType(objShape, Visio.Shape), "Type", True, False)
                Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=" & CType(intType, Integer), False)

                '##DeluxeOngoing|MV001081
                'Resolution: Prevent Height/Width change after add Hyperlink
                With objShape
                    objCustProp = .Cells(c_strHeightTagName)
                    ' Numbers are assembled with the current culture's decimal separator, e.g.
                    ' "4,0723 mm" under a comma culture, so the formula text follows the user's
                    ' locale. The IF formulas below use the culture's list separator the same way.
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=GUARD(4" & objNumberFormatInfo.NumberDecimalSeparator & "0723 mm)", True)
                    objCustProp = .Cells(c_strWidthTagName)
                    ' The height is 0.75 of this width: 5.4297 mm * 0.75 = 4.0723 mm. So the body
                    ' left of the point is square.
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=GUARD(5" & objNumberFormatInfo.NumberDecimalSeparator & "4297 mm)", True)
                    ' On the rectangle just drawn, rows 2 and 3 are its right-hand corners.
                    ' Pulling them in to 75% of the width leaves room for the point added below.
                    objCustProp = .CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, 2, Visio.VisCellIndices.visX)
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Width*0" & objNumberFormatInfo.NumberDecimalSeparator & "75", False)
                    objCustProp = .CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, 3, Visio.VisCellIndices.visX)
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Width*0" & objNumberFormatInfo.NumberDecimalSeparator & "75", False)
                    'MV001194: Ensure lines connected to the off page connectors don’t follow the shape
                    'Extend existing shape by adding a new line to point to the source
                    .AddRow(Visio.VisSectionIndices.visSectionFirstComponent, 3, Visio.VisRowTags.visTagLineTo)
                    ' AddRow inserts the new LineTo at row 3 and pushes the old row 3 down to row
                    ' 4, which keeps the Width*0.75 set on it above. From here on, row 3 is the
                    ' new vertex. The outline becomes (0,0), (0.75W,0), (W,0.5H), (0.75W,H),
                    ' (0,H), a right-pointing arrow. Keep the row edits above ahead of AddRow, or
                    ' the formulas land on the wrong vertices.
                    objCustProp = .CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, 3, Visio.VisCellIndices.visX)
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Width*1", False)
                    objCustProp = .CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, 3, Visio.VisCellIndices.visY)
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Height*0" & objNumberFormatInfo.NumberDecimalSeparator & "5", False)
                    objCustProp = .Cells("TopMargin")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=0 pt", False)
                    objCustProp = .Cells("LeftMargin")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=0 pt", False)
                    objCustProp = .Cells("BottomMargin")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=0 pt", False)
                    objCustProp = .Cells("RightMargin")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=0 pt", False)
                    objCustProp = .Cells("Char.Size")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=6 pt", False)
                    objCustProp = .Cells("TxtWidth")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Width*0" & objNumberFormatInfo.NumberDecimalSeparator & "75", False)
                    objCustProp = .Cells("TxtHeight")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Height*1", False)
                    'MV001273:default text placement of off page connector is not in right location
                    objCustProp = .Cells("TxtPinX")
                    ' The text block is 0.75 of the width and centred at 0.375 of it, which is
                    ' over the rectangular body, not the point. With the 5.4297 mm width that is
                    ' 4.07 mm wide, centred 2.04 mm from the left edge.
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Width*0" & objNumberFormatInfo.NumberDecimalSeparator & "375", False)
                    objCustProp = .Cells("TxtPinY")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=Height*0" & objNumberFormatInfo.NumberDecimalSeparator & "5", False)
                    objCustProp = .Cells("TxtLocPinX")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=TxtWidth*0" & objNumberFormatInfo.NumberDecimalSeparator & "5", False)
                    objCustProp = .Cells("TxtLocPinY")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=TxtHeight*0" & objNumberFormatInfo.NumberDecimalSeparator & "5", False)
                    '##DeluxeStayAfterDoubleClick|MV001014 - It is important to prevent remove hyperlink after double click
                    'Resolution:
                    ' Do not delete Hyperlink inside the EventDblClick function
                    'Prevent remove Hyperlink after double click
                    objCustProp = .Cells("EventDblClick")
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=0", False)
                    ' Add Text - start
                    .Text = "0"
                    ' Add Text - End
                    objCustProp = .Cells("FlipX")
                    ' When Prop.Type is the input status the arrow is mirrored, so input
                    ' connectors point left.
                    Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=GUARD(IF(Prop.Type=" & CType(trConnectedStatus.trInput, Integer) &
                        objTextInfo.ListSeparator & "TRUE" & objTextInfo.ListSeparator & "FALSE))", False)
                End With

            End If

            objCustProp = Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetOrMakeCustomProperty(CType(objShape, Visio.Shape),
                "Type", True, False)
            Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=" & CType(intType, Integer), False)

            'link the pinX/pinY to the shape to which this Off-Page Connector
            'is connected so that when the host shape is moved, the Off-Page
            'Connector is also moved
            With objShape
                objCustProp = .Cells("PinX")
                ' Input connectors sit left of the host and outputs sit right of it. With LocPinX
                ' at half the connector's width, the input formula puts the connector's right edge
                ' 0.8 mm left of the host's left edge, and the output formula is the mirror of
                ' this. E.g. host PinX 100 mm, LocPinX 10 mm and Width 20 mm give a host spanning
                ' 90 to 110 mm, and an input connector with LocPinX 2.71 mm gets PinX 86.49 mm.
                ' The host is referenced by Sheet.ID, and GUARD keeps the connector from being
                ' dragged off on its own.
                Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=GUARD(IF(Prop.Type=" & CType(trConnectedStatus.trInput, Integer) & objTextInfo.ListSeparator &
                    "(Sheet." & Source.ID & "!PinX-Sheet." & Source.ID & "!LocPinX)-LocPinX-0" &
                    objNumberFormatInfo.NumberDecimalSeparator & "8 mm" & objTextInfo.ListSeparator &
                    "(Sheet." & Source.ID & "!PinX+(Sheet." & Source.ID &
                    "!Width-Sheet." & Source.ID & "!LocPinX))+LocPinX+0" &
                    objNumberFormatInfo.NumberDecimalSeparator & "8 mm))", False)

                objCustProp = .Cells("PinY")
                ' Vertically the connector follows the host's pin and cannot be moved separately.
                Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=GUARD(Sheet." & Source.ID & "!PinY)", True)
            End With

            Select Case intType
                Case trConnectedStatus.trInput
                    'we are creating an input off page connector
                    strSearchText = "OPCI" 'this custom property contains the Off-Page Connector shape ID

                Case trConnectedStatus.trOutput
                    'we are creating an output off page connector
                    strSearchText = "OPCO" 'this custom property contains the Off-Page Connector shape ID
            End Select

            ' For any other status strSearchText is still Nothing, which VB compares equal to "",
            ' so the host gets no OPCI or OPCO property.
            If strSearchText <> "" Then
                objCustProp = Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetOrMakeCustomProperty(Source,
                    strSearchText, True, False)
                ' The host's OPCI or OPCO property records the connector's GUID, which is created
                ' here if the shape has none yet.
                Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=""" & objShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID) & """", False)
            End If

            objOPC = New OffPageConnector(objShape, ParentMap, MapPage, Me)
            With objOPC
                'MV001568- No need to set CrossLibraryLink to false because the default behaviour 
                'is to make the hyperlinks disappear when the user changes icons for customers or page links
                .Properties.Item("CrossLibraryLink", True).Value = CStr(False)
                ' The property is created as False and typed Boolean before the fill formula below
                ' reads Prop.CrossLibraryLink.
                .Properties.Item("CrossLibraryLink").VisioDataType = ProcessNavigatorConstants.enumVisioDataTypes.trBool
            End With

            Dim lngMainFillColour As Integer = 0
            Dim objMainShape As Visio.Shape
            objMainShape = Source.Shapes.Item(c_mstrMainShapeName)
            ' Without the main sub-shape the connector's fill is left as drawn.
            If objMainShape IsNot Nothing Then
                objCustProp = objMainShape.Cells("FillForegnd")
                ' The main shape's colour is read once and written into the formula as a constant,
                ' so later changes to the main shape's fill do not reach the connector.
                ' Cross-library connectors take that colour; the others take colour 1.
                lngMainFillColour = CInt(objCustProp.ResultIU)
                objCustProp = objShape.Cells("FillForegnd")
                Renvarex.ProcessNavigator.Common.Helper.VisioSupport.SetFormula(objCustProp, "=GUARD(IF(Prop.CrossLibraryLink" & objTextInfo.ListSeparator &
                    lngMainFillColour & objTextInfo.ListSeparator & "1))", True)
            End If
        End With

        Return objOPC

    End Function


    '##VersionCompat 
    'Purpose: Add Hyperlink and Off-Page when read from Version file 
    Friend Sub AddOffPageConnection(ByVal intType As trConnectedStatus, ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String, ByVal strDescription As String, ByVal blnSortByLevel As Boolean, Optional ByVal bolNewWindow As Boolean = False, Optional ByVal bolCrossLibraryLink As Boolean = False)
        'This function creates an Off-Page Connection and returns the
        'Off-Page Connector object in relation to the newly-created Off-Page
        'Connection.
        'If the shape has not been imported into Visio, the Off-Page Connector will be added
        'to the Connected grid
        'Parameters :
        '   intType: trConnectedStatus enumerator used to specify whether we are adding
        '        an input ("trInput") or output ("trOutput") off page connector
        '   strHyperlinkAddress: Visio full path individual map file name
        '   strHyperlinkSubAddress: name of shape
        '   strDescription: the hyperlink description (this information is currently not used)
        'Last Updated: 20/09/2005 MV001194 -Resize off-page connector shapes to make connections more intuitive
        Dim objOPC As OffPageConnector = Nothing
        Try
            Dim objNewHyperlinkCollection As Hyperlinks
            'first ensure that we have a valid OPC to work with
            objNewHyperlinkCollection = Nothing
            ' With no Visio shape the link goes into the collection from OffPageConnections, and
            ' no connector is drawn, sorted or labelled.
            If Source Is Nothing Then
                objNewHyperlinkCollection = OffPageConnections

            Else
                Select Case intType
                    Case trConnectedStatus.trInput : objOPC = InputOffPageConnector
                    Case trConnectedStatus.trOutput : objOPC = OutputOffPageConnector
                End Select
                If objOPC Is Nothing Then
                    ' A connector is created at most once per type. Storing it in the field makes
                    ' later calls add to the same connector instead of drawing another shape.
                    objOPC = CreateOffPageConnectorShape(intType)
                    Select Case intType
                        Case trConnectedStatus.trInput : mobjInputOffPageConnector = objOPC
                        Case trConnectedStatus.trOutput : mobjOutputOffPageConnector = objOPC
                    End Select
                End If

                If objOPC IsNot Nothing Then objNewHyperlinkCollection = objOPC.Hyperlinks
            End If
            If objNewHyperlinkCollection IsNot Nothing Then
                objNewHyperlinkCollection.Add(strHyperlinkAddress, strHyperlinkSubAddress, strDescription, bolNewWindow, False, "")
                If blnSortByLevel Then
                    If Source IsNot Nothing Then
                        objNewHyperlinkCollection.SortByLevel()
                    End If
                End If
                ' E.g. three links give the label "x3".
                If objOPC IsNot Nothing Then objOPC.Label = GetOPCLabel(objNewHyperlinkCollection.Count)
            End If
            'MV001274: 
            'Update property CrossLibraryLink of off page shape if user selects off page
            'from same or different library and preference is set to colour off page
            'connectors accordingly
            If Source IsNot Nothing Then
                If bolCrossLibraryLink Then
                    ' This only ever switches the colouring on. DeleteOffPageConnection recomputes
                    ' it from the links that remain.
                    If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Colour Cross Library Off-Page Connectors", True)) Then objOPC.CrossLibraryLink = True
                End If
            End If

        Catch exException As Exception

            ' Failures are reported, not rethrown, so callers cannot tell whether the link was
            ' added.
            gProcessModel.EventProgress.RaiseUnanticipatedException("An exception occurred while adding an Off-Page Connector to " & _
                Name, exException)
        End Try
    End Sub

    Public Property HasOldOffPageConnectors As Boolean
        Get

            Dim blnReturnValue As Boolean
            Dim strPropValue As String
            Dim objCustomProperties As Properties
            blnReturnValue = False
            ' Once the setter has run, the stored value wins for the rest of this object's life
            ' and the properties are no longer read.
            If mblnHasOldOffPageConnectorsOverriden Then
                blnReturnValue = mblnHasOldOffPageConnectors
            Else
                objCustomProperties = Properties
                ' OPCI1 and OPCO1 belong to version 2 shapes, unlike the OPCI and OPCO GUID
                ' properties written by CreateOffPageConnectorShape. An empty value and
                ' NoFormulaResult both count as absent.
                strPropValue = objCustomProperties("OPCI1").Value
                If strPropValue <> "" AndAlso strPropValue <> VisioSupport.NoFormulaResult Then
                    'Version 2 shape with input connection
                    blnReturnValue = True
                Else
                    strPropValue = objCustomProperties("OPCO1").Value
                    If strPropValue <> "" AndAlso strPropValue <> VisioSupport.NoFormulaResult Then
                        'output connection has been defined
                        blnReturnValue = True
                    End If
                End If
            End If
            Return blnReturnValue
        End Get
        Set(value As Boolean)
            mblnHasOldOffPageConnectorsOverriden = True
            mblnHasOldOffPageConnectors = value
        End Set

    End Property

    ''' <summary>
    ''' Callers pass the Integer count, which is turned into text by implicit conversion.
    ''' </summary>
    Private Function GetOPCLabel(ByVal strCount As String) As String
        'This function returns the label for the Off-Page Connector shape - called from two locations so we keep it here in one single place
        Return "x" & strCount
    End Function

    Public Sub DeleteOffPageConnection(ByVal intType As trConnectedStatus, ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String)
        'This function deletes an Off-Page Connection.
        'Parameters :
        '   intType: trConnectedStatus enumerator used to specify whether we are deleting
        '       an input ("trInput") or output ("trOutput") Off-Page Connection
        '   strHyperlinkAddress: Visio individual map file path and name
        '   strHyperlinkSubAddress: name of shape
        'Last Updated: 09/03/2006 MV001273: default text placement of off page connector is not in right location

        Dim lngCounter As Integer
        Dim objLink As Hyperlink
        Dim strShapeID As String
        Dim objOPC As OffPageConnector = Nothing
        Dim objNewHyperlinkCollection As Hyperlinks


        Try
            objNewHyperlinkCollection = Nothing
            If Source Is Nothing Then
                objNewHyperlinkCollection = OffPageConnections
            Else
                Select Case intType
                    Case trConnectedStatus.trInput : objOPC = InputOffPageConnector
                    Case trConnectedStatus.trOutput : objOPC = OutputOffPageConnector
                End Select
                If objOPC IsNot Nothing Then
                    objNewHyperlinkCollection = objOPC.Hyperlinks
                End If
            End If
            If objNewHyperlinkCollection IsNot Nothing Then
                ' Both sides go through ResolveAddress and ToUpper, so blank, relative and
                ' differently cased addresses compare as full paths, ignoring case.
                strHyperlinkAddress = ResolveAddress(strHyperlinkAddress)
                strHyperlinkAddress = strHyperlinkAddress.ToUpper
                strHyperlinkSubAddress = strHyperlinkSubAddress.ToUpper
                ' Walking from the end means deleting by index does not skip the item that moves
                ' down. Every link that matches is removed, including duplicates.
                For lngCounter = objNewHyperlinkCollection.Count To 1 Step -1
                    objLink = objNewHyperlinkCollection(lngCounter)
                    strShapeID = ResolveAddress(objLink.Address)
                    strShapeID = strShapeID.ToUpper
                    If strHyperlinkAddress = strShapeID Then
                        'we have a match - delete the hyperlink
                        If strHyperlinkSubAddress = objLink.SubAddress.ToUpper Then objNewHyperlinkCollection.Delete(lngCounter)
                    End If
                Next
                ' Removing the connector and clearing objOPC also skips the colour reset below.
                ' With no Visio shape, an emptied collection is left as it is.
                If objNewHyperlinkCollection.Count = 0 Then
                    If Source IsNot Nothing Then
                        'the Off-Page Connector has been receiving hyperlinks from map and level pages
                        'has had all of these removed leaving no output connections define so the Off-Page
                        'Connector can be removed
                        Select Case intType
                            Case trConnectedStatus.trInput
                                Me.RemoveInputOffPageConnector(True)
                                objOPC = Nothing
                            Case trConnectedStatus.trOutput
                                Me.RemoveOutputOffPageConnector(True)
                                objOPC = Nothing
                        End Select
                    End If
                Else
                    If objOPC IsNot Nothing Then objOPC.Label = GetOPCLabel(objNewHyperlinkCollection.Count)
                End If

            End If

            'MV001274: Reset colour of off page connector on the basis of the underlying hyperlinks
            If objOPC IsNot Nothing Then
                Dim bolHasCrossLibraryLinks As Boolean = False
                ' Any remaining cross-library link keeps the colour; removing the last one turns
                ' it off.
                For Each objHyperlink As Hyperlink In objOPC.Hyperlinks
                    If objHyperlink.CrossLibraryOPC Then
                        bolHasCrossLibraryLinks = True
                        Exit For
                    End If
                Next
                objOPC.CrossLibraryLink = bolHasCrossLibraryLinks
            End If
        Catch exException As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("An exception occurred while deleting an Off-Page Connector to " & _
                Name, exException)
        End Try
    End Sub

    Public ReadOnly Property OffPageConnections As Hyperlinks
        Get
            'This function returns the hyperlinks collection belonging to the
            'shape selected under the "Connected" tab in the Legend.
            'Parameters: none
            'Last Updated: 20/10/2005
            Dim Connector As OffPageConnector = Nothing
            ' The connector is chosen by ConnectedStatus, i.e. the shape picked in the Connected
            ' tab. Any other status gives no connector.
            Select Case Me.ConnectedStatus
                Case trConnectedStatus.trInput
                    Connector = InputOffPageConnector
                Case trConnectedStatus.trOutput
                    Connector = OutputOffPageConnector
            End Select
            ' Without a connector, an empty collection with no owner is cached in ah and returned
            ' on each call.
            If Connector Is Nothing Then
                If ah Is Nothing Then
                    ah = New Hyperlinks(CType(Nothing, ShapeBase))
                End If
            Else
                ' At runtime the collection is re-read on every call. Otherwise the first
                ' collection cached in ah is returned from then on.
                If genumCallingApplication = enumCallingApplication.trMappingEdition OrElse ah Is Nothing Then
                    ah = Connector.Hyperlinks
                End If
            End If
            Return ah
        End Get
    End Property

  ''' <summary>
  ''' This uses the same matching as DeleteOffPageConnection, but changes nothing and walks forward.
  ''' It returns an empty Collection when nothing matches or no connector exists.
  ''' </summary>
  Public Function GetMatchingOffPageConnections(ByVal intType As trConnectedStatus, ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String) As Collection
    Dim lngCounter As Integer
    Dim objLink As Hyperlink
    Dim strShapeID As String
    Dim collHyperlinks As Collection = New Collection
    Dim objNewHyperlinkCollection As Hyperlinks = Nothing
    Dim objOPC As OffPageConnector = Nothing

    If Source Is Nothing Then
      objNewHyperlinkCollection = OffPageConnections
    Else
      Select Case intType
      Case trConnectedStatus.trInput : objOPC = InputOffPageConnector
      Case trConnectedStatus.trOutput : objOPC = OutputOffPageConnector
      End Select
      If objOPC IsNot Nothing Then
        objNewHyperlinkCollection = objOPC.Hyperlinks
      End If
    End If
    'MAV271108 (MV001091)
    strHyperlinkAddress = ResolveAddress(strHyperlinkAddress)
    strHyperlinkAddress = strHyperlinkAddress.ToUpper
    strHyperlinkSubAddress = strHyperlinkSubAddress.ToUpper
    'MAV271108 (MV001091)
    If objNewHyperlinkCollection IsNot Nothing Then
      For lngCounter = 1 To objNewHyperlinkCollection.Count
        objLink = objNewHyperlinkCollection(lngCounter)
        strShapeID = ResolveAddress(objLink.Address)
        strShapeID = strShapeID.ToUpper
        If strHyperlinkAddress = strShapeID Then
          'we have a match
          If strHyperlinkSubAddress = objLink.SubAddress.ToUpper Then collHyperlinks.Add(objLink)
        End If
      Next
    End If

    Return collHyperlinks

  End Function

    Private Function ResolveAddress(ByVal strHyperlinkAddress As String) As String
        'Purpose:   Standardise presentation of blank links
        'Parameters:
        '           ByVal strHyperlinkAddress As String - Hyperlink Address
        'Return:    The standardised hyperlink address
        'MAV291101 (MV001091)
        'Added safety coding to ensure that deleting off-page connectors links works 
        'when not all parameters have been passed


        Dim strReturnAddress As String
        strReturnAddress = strHyperlinkAddress
        ' Nothing also passes this test, since VB compares Nothing equal to "", so a missing
        ' address means this map's own file. Relative paths are resolved against the map's folder;
        ' absolute paths come back unchanged.
        If strReturnAddress = "" Then
            strReturnAddress = ParentMap.FullPathAndFileName
        Else
            If FileSupport.IsRelativePath(strReturnAddress) Then
                strReturnAddress = FileSupport.GetFullPathFromRelative(strReturnAddress, ParentMap.Path)
            End If

        End If

        Return strReturnAddress

    End Function

    Public ReadOnly Property InputDeliverables As Collection


        'Purpose: Return this variable's outputs
        ' Returns: Collection of Deliverable objects
        Get
            Dim lngCounter1 As Short
            Dim lngCounter2 As Short
            Dim xcnInputs As Visio.Connects
            Dim strShapeID As String
            Dim colInput As Microsoft.VisualBasic.Collection
            Dim colSorted As Microsoft.VisualBasic.Collection
            Dim colInvalid As Microsoft.VisualBasic.Collection
            colInvalid = New Microsoft.VisualBasic.Collection
            ' The list is rebuilt only for a full map. In other modes the list kept from the last
            ' full build is reused.
            If ParentMap.SourceType = enumObjMode.trVisio Then
                'we are populating the storyboard
                'so create list of deliverables
                ' - we create an Encyclopaedia object so that
                '   gets sorted on insertion
                mencInputDeliverables = New Encyclopaedia
                xcnInputs = Source.FromConnects
                ' The counters are Short, so CShort throws an OverflowException past 32,767
                ' connections.
                For lngCounter1 = 1 To CShort(xcnInputs.Count)
                    ' visEnd means the connector's end is glued to this deliverable, so the sheet
                    ' at its other end supplies the input. The connector's Connects include its
                    ' glue to this shape as well, hence the own-ID check below.
                    If xcnInputs.Item(lngCounter1).FromPart = Visio.VisFromParts.visEnd Then
                        'we have the defined connection point
                        For lngCounter2 = 1 To CShort(xcnInputs.Item(lngCounter1).FromSheet.Connects.Count)
                            'check to find out if the connection originates in a Deliverable shape
                            If VisioSupport.GetShapeType(xcnInputs.Item(lngCounter1).FromSheet.Connects.Item(lngCounter2).ToSheet) = _
                             c_strDeliverableTagName Then
                                'we have a deliverable
                                strShapeID = xcnInputs.Item(lngCounter1).FromSheet.Connects.Item(lngCounter2).ToSheet.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID)
                                If strShapeID <> UniqueID Then
                                    'we cannot return this deliverable
                                    If Not mencInputDeliverables.Contains(strShapeID) Then
                                        mencInputDeliverables.Add(strShapeID, strShapeID)
                                    End If
                                End If


                            End If
                        Next
                    End If
                Next
            End If
            colInput = New Microsoft.VisualBasic.Collection
            colSorted = MapPage.Deliverables
            For lngCounter1 = 1 To CShort(mencInputDeliverables.Count)
                'MV001199 - There might be duplicate entries if the connection direction is flipped
                strShapeID = CStr(mencInputDeliverables(lngCounter1))
                Try
                    ' Collection.Item throws ArgumentException for a key that is not among the
                    ' page's deliverables. Such IDs are gathered and then dropped from the cached
                    ' list below.
                    colInput.Add(colSorted.Item(strShapeID), strShapeID)
                Catch exArgEx As ArgumentException
                    colInvalid.Add(strShapeID)
                Catch exException As Exception
                    Throw exException
                End Try


            Next
            'MV001385 Remove invalid shapes
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If colInvalid.Count > 0 Then
                    For lngCounter1 = 1 To CShort(colInvalid.Count)
                        mencInputDeliverables.Remove(colInvalid.Item(lngCounter1))
                    Next
                End If
            End If
            colInvalid = Nothing
            Return colInput
        End Get
    End Property

    Public Property InputOffPageConnector As OffPageConnector
        'Purpose: Returns the Off-Page Connector for this deliverable
        ' Returns: Object of type OffPageConnector
        Set(ByVal value As OffPageConnector)
            mobjInputOffPageConnector = value
        End Set
        Get
            Return mobjInputOffPageConnector
        End Get
    End Property

    Public Overrides ReadOnly Property OutputsAll(Optional ByVal blnIncludeOPCPairs As Boolean = False) As Collection
        'Purpose: Return this variable's outputs, including OPC pairs for Deliverables
        '         and customers for Activities
        ' Returns: Collection of Deliverable or Activity objects

        Get
            ' The order is output deliverables, then customers, then OPC-paired outputs only when
            ' requested. Nothing is de-duplicated.
            Dim colTotal As New Collection
            Dim objDeliverable As Deliverable, objActivity As Activity
            For Each objDeliverable In Me.OutputDeliverables
                colTotal.Add(objDeliverable)
            Next

            For Each objActivity In Me.Customers
                colTotal.Add(objActivity)
            Next

            If blnIncludeOPCPairs Then
                For Each objDeliverable In Me.OPCPairedOutputs
                    colTotal.Add(objDeliverable)
                Next
            End If

            Return colTotal


        End Get
    End Property

    Public Property OutputOffPageConnector As OffPageConnector
        ' Returns: Object of type OffPageConnector
        Set(ByVal value As OffPageConnector)
            mobjOutputOffPageConnector = value
        End Set
        Get
            Return mobjOutputOffPageConnector
        End Get
    End Property

    Public ReadOnly Property OutputDeliverables As Collection
        'Purpose: Return this variable's outputs
        ' Returns: Collection of Deliverable objects
        Get
            Dim lngCounter1 As Short
            Dim lngCounter2 As Short
            Dim xcnOutputs As Visio.Connects
            Dim strShapeID As String
            Dim colOutput As Microsoft.VisualBasic.Collection
            Dim colSorted As Microsoft.VisualBasic.Collection
            Dim colInvalid As Microsoft.VisualBasic.Collection
            colInvalid = New Microsoft.VisualBasic.Collection
            If ParentMap.SourceType = enumObjMode.trVisio Then
                'we are populating the storyboard
                'so create list of deliverables
                'we create an Encyclopaedia object so that
                'gets sorted on insertion
                mencOutputDeliverables = New Encyclopaedia
                xcnOutputs = Source.FromConnects
                For lngCounter1 = 1 To CShort(xcnOutputs.Count)
                    ' This mirrors InputDeliverables: visBegin means the connector starts at this
                    ' deliverable, so the sheet at its other end receives the output.
                    If xcnOutputs.Item(lngCounter1).FromPart = Visio.VisFromParts.visBegin Then
                        'we have the defined connection point
                        For lngCounter2 = 1 To CShort(xcnOutputs.Item(lngCounter1).FromSheet.Connects.Count)
                            'check to find out if the connection originates in a Deliverable shape
                            If VisioSupport.GetShapeType(xcnOutputs.Item(lngCounter1).FromSheet.Connects.Item(lngCounter2).ToSheet) = _
                             c_strDeliverableTagName Then
                                'we have a deliverable
                                strShapeID = xcnOutputs.Item(lngCounter1).FromSheet.Connects.Item(lngCounter2).ToSheet.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID)
                                If strShapeID <> UniqueID Then
                                    'we cannot return this deliverable
                                    If Not mencOutputDeliverables.Contains(strShapeID) Then
                                        mencOutputDeliverables.Add(strShapeID, strShapeID)
                                    End If
                                End If

                            End If
                        Next
                    End If
                Next
            End If
            colOutput = New Microsoft.VisualBasic.Collection
            colSorted = MapPage.Deliverables
            For lngCounter1 = 1 To CShort(mencOutputDeliverables.Count)
                'MV001199 - There might be duplicate entries if the connection direction is flipped
                strShapeID = CStr(mencOutputDeliverables(lngCounter1))
                Try
                    ' An ID that is not among the page's deliverables raises ArgumentException. It
                    ' is collected and then pruned from the cached list below.
                    colOutput.Add(colSorted.Item(strShapeID), strShapeID)
                Catch exArgEx As ArgumentException
                    colInvalid.Add(strShapeID)
                Catch exException As Exception
                    Throw
                End Try

            Next
            'MV001385 - Remove invalid shapes
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If colInvalid.Count > 0 Then
                    For lngCounter1 = 1 To CShort(colInvalid.Count)
                        mencOutputDeliverables.Remove(colInvalid.Item(lngCounter1))
                    Next
                End If
            End If
            colInvalid = Nothing
            Return colOutput
        End Get
    End Property

#End Region

End Class
