' Wraps a Visio swimlane group shape as a process element whose values come either from fields
' filled out of solution XML or live from the shape's cells, chosen by ParentMap.SourceType. Lanes
' are the group's sub-shapes: setting Lanes drops copies of the first lane or deletes the
' highest-indexed ones, keeping the CountOfSwimlanes property in step. Maximum lane counts are
' derived from the group's height in millimetres, and ResetSwimlaneShape trims Lanes to the
' maximum for the current layout. SolutionXML2 writes lanes, layout and both maxima, which the XML
' constructor reads back into the fields.
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper

Public Class Swimlane
    Inherits ElementBase
    ''' <summary>
    ''' These four fields are filled only by the XML constructor and are returned only when the
    ''' parent map's source type is trSolutionXML; for a shape-backed map the properties read the
    ''' Visio cells instead.
    ''' </summary>
    Private mintLayout As trSwimlaneLayout
    Private mintLanes As Integer
    Private mintMaximumHorizontalSwimlanes As Integer
    Private mintMaximumVerticalSwimlanes As Integer

    Public Enum trSwimlaneLayout
        trHorizontal = 0
        trVertical = 1
    End Enum

    Public ReadOnly Property Layout() As trSwimlaneLayout
        Get
            Dim intValue As Integer

            ' Nothing on an enum is 0, so any Prop.Layout value other than 0 or 1 falls through
            ' the Select and yields trHorizontal.
            Layout = Nothing

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Layout = mintLayout
            Else
                With Source.Cells("Prop.Layout")

                    intValue = .ResultInt(VisUnitCodes.visNoCast, True)

                    Select Case intValue
                        Case trSwimlaneLayout.trHorizontal
                            Layout = trSwimlaneLayout.trHorizontal
                        Case trSwimlaneLayout.trVertical
                            Layout = trSwimlaneLayout.trVertical
                    End Select

                End With
            End If

        End Get
    End Property

    Public Property Lanes As Integer
        Get
            Dim lngValue As Integer
            Dim cellTemp As Cell

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Lanes = mintLanes
            Else

                ' The lane count is taken from the CountOfSwimlanes custom property cell rather
                ' than from Source.Shapes.Count, so it can disagree with the number of sub-shapes
                ' the setter works from.
                cellTemp = VisioSupport.GetOrMakeCustomProperty(Source, "CountOfSwimlanes", True, False)

                lngValue = cellTemp.ResultInt(VisUnitCodes.visNoCast, True)

                Lanes = lngValue
            End If

        End Get
        Set(value As Integer)
            Dim shpNewLane As Shape
            Dim i As Integer
            Dim lngOriginalCount As Integer

            ' The setter compares the requested count with the actual number of sub-shapes, not
            ' with the stored property; a value of zero or less, or one equal to the sub-shape
            ' count, changes nothing, not even Prop.CountOfSwimlanes.
            lngOriginalCount = Source.Shapes.Count

            If value > 0 Then
                With Source

                    If value > lngOriginalCount Then 'add new lanes

                        ' When adding, the count property is written before the new lanes exist;
                        ' in the removal branch it is written only after the deletions finish.
                        VisioSupport.SetFormula(.Cells("Prop.CountOfSwimlanes"), "=" & CStr(value), False)

                        'now add new lanes
                        For i = 1 To (value - lngOriginalCount)

                            ' Every new lane is a copy of sub-shape 1, and its size and pin
                            ' formulas are copied from that same lane, so the first lane must
                            ' exist and acts as the template.
                            shpNewLane = .Drop(.Shapes(1), 0, 0) 'drop a copy of the first sheet in the new location
                            'set the lane to be the same height/width as the other lanes
                            VisioSupport.SetFormula(shpNewLane.Cells(c_strWidthTagName), .Shapes(1).Cells(c_strWidthTagName).Formula, False)
                            VisioSupport.SetFormula(shpNewLane.Cells(c_strHeightTagName), .Shapes(1).Cells(c_strHeightTagName).Formula, False)
                            VisioSupport.SetFormula(shpNewLane.Cells("PinX"), .Shapes(1).Cells("PinX").Formula, False)
                            VisioSupport.SetFormula(shpNewLane.Cells("PinY"), .Shapes(1).Cells("PinY").Formula, False)
                            VisioSupport.SetFormula(shpNewLane.Cells("LocPinX"), .Shapes(1).Cells("LocPinX").Formula, False)
                            VisioSupport.SetFormula(shpNewLane.Cells("LocPinY"), .Shapes(1).Cells("LocPinY").Formula, False)
                            ' Numbering continues from the original sub-shape count: going from 3
                            ' to 5 lanes creates "Lane 4" and "Lane 5", each with a Lane property
                            ' of 4 and 5.
                            shpNewLane.Text = "Lane " & CStr(lngOriginalCount + i)
                            VisioSupport.SetFormula(VisioSupport.GetOrMakeCustomProperty(shpNewLane, "Lane", True, False), "=" & CStr(lngOriginalCount + i), False)

                        Next

                    ElseIf value < lngOriginalCount Then 'remove lanes
                        'set the lock group formula back, so we can remove lanes, then set it back again
                        Dim lngLockGroup As Integer
                        Dim cellLockGroup As Cell

                        ' The current LockGroup value is saved so it can be restored unchanged
                        ' after the sub-shapes are deleted.
                        cellLockGroup = Source.Cells("LockGroup")
                        lngLockGroup = cellLockGroup.ResultInt(VisUnitCodes.visNoCast, False)
                        VisioSupport.SetFormula(cellLockGroup, "=0", False)

                        ' Deleting from the highest index downwards keeps the indices of the lanes
                        ' still to be visited valid; going from 5 to 3 deletes Shapes(5) and then
                        ' Shapes(4).
                        For i = lngOriginalCount To value + 1 Step -1
                            Try
                                VisioSupport.DeleteShape(.Shapes(i))

                            Catch comexError As System.Runtime.InteropServices.COMException
                                Select Case comexError.ErrorCode
                                    'ignore "object has been deleted" errors
                                    Case -2032465756, -2032463820
                                    ' Any other COM error is rethrown and ends the loop, which
                                    ' skips restoring LockGroup and updating the count property.
                                    Case Else
                                        Throw comexError
                                End Select
                            Catch ex As Exception
                                Throw ex
                            End Try
                        Next

                        VisioSupport.SetFormula(cellLockGroup, "=" & CStr(lngLockGroup), False)
                        cellLockGroup = Nothing

                        VisioSupport.SetFormula(.Cells("Prop.CountOfSwimlanes"), "=" & CStr(value), False)

                    End If
                End With

            End If

        End Set
    End Property

    Public ReadOnly Property MaximumVerticalSwimlanes As Integer
        Get
            Dim sngHeight As Single

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                MaximumVerticalSwimlanes = mintMaximumVerticalSwimlanes
            Else
                ' Works in millimetres: a 100 mm high group gives Int(100 / 29) = 3 lanes, and
                ' anything under 29 mm still allows 1.
                sngHeight = CSng(Source.Cells(c_strHeightTagName).Result(VisUnitCodes.visMillimeters))

                If sngHeight < 29 Then
                    MaximumVerticalSwimlanes = 1
                Else
                    MaximumVerticalSwimlanes = CInt(Int(sngHeight / 29))
                End If
            End If

        End Get
    End Property

    Public ReadOnly Property MaximumHorizontalSwimlanes As Integer
        Get
            Dim sngHeight As Single

            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                MaximumHorizontalSwimlanes = mintMaximumHorizontalSwimlanes
            Else
                ' Also reads the group's height cell, using 28 mm per lane: 100 mm gives Int(100 /
                ' 28) = 3, and anything under 28 mm allows 1.
                sngHeight = CSng(Source.Cells(c_strHeightTagName).Result(VisUnitCodes.visMillimeters))

                If sngHeight < 28 Then
                    MaximumHorizontalSwimlanes = 1
                Else
                    MaximumHorizontalSwimlanes = CInt(Int(sngHeight / 28))
                End If
            End If

        End Get
    End Property


    Friend Overrides ReadOnly Property SolutionXML2(intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strbXML As System.Text.StringBuilder

            strbXML = New System.Text.StringBuilder

            'start the Element
            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                ' The opening tag and every child element below carry the matching reference when
                ' one exists, otherwise the HTML-encoded map path joined to UniqueID with "#".
                strbXML.Append(GetXMLElementOpenWithAttributes(c_strSwimlaneTagName, c_strUniqueIDTagName, MatchingReference(Nothing, Nothing)))
            Else
                strbXML.Append(GetXMLElementOpenWithAttributes(c_strSwimlaneTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                ' Lanes, Layout and the two maxima are read through their properties, so the
                ' output holds the cached XML values or the live cell values depending on the
                ' map's source type.
                strbXML.Append(GetXMLElementWithAttributes(c_strLanesTagName, CStr(Lanes), "MR", MatchingReference(Nothing, Nothing)))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strLanesTagName, CStr(Lanes), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strLayoutTagName, CStr(CInt(Layout)), "MR", MatchingReference(Nothing, Nothing)))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strLayoutTagName, CStr(CInt(Layout)), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strMaximumHorizontalSwimlanesTagName, CStr(MaximumHorizontalSwimlanes), "MR", MatchingReference(Nothing, Nothing)))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strMaximumHorizontalSwimlanesTagName, CStr(MaximumHorizontalSwimlanes), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strMaximumVerticalSwimlanesTagName, CStr(MaximumVerticalSwimlanes), "MR", MatchingReference(Nothing, Nothing)))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strMaximumVerticalSwimlanesTagName, CStr(MaximumVerticalSwimlanes), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", MatchingReference(Nothing, Nothing)))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            'add attributes
            strbXML.Append(GetXMLElement(c_strVisioShapeID, VisioShapeID))
            strbXML.Append(GetXMLElement(c_strUniqueIDTagName, UniqueID))
            ' The MatchingReference element is written only when a reference exists, while
            ' VisioShapeID and UniqueID are always written.
            If MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbXML.Append(GetXMLElement(c_strMatchingReference, MatchingReference(Nothing, Nothing)))
            End If

            'end the Element
            strbXML.Append(GetXMLElementClose(c_strSwimlaneTagName))

            SolutionXML2 = strbXML.ToString

        End Get
    End Property


    ''' <summary>
    ''' Lanes is only ever reduced here, never increased; for example a vertical layout on a 60 mm
    ''' high group allows 2 lanes, so 4 lanes become 2 and sub-shapes 4 and 3 are deleted by the
    ''' Lanes setter.
    ''' </summary>
    Public Sub ResetSwimlaneShape()

        'This sub will reset the shape size etc. of the swimlane
        '   if there are too many lanes for the page size, set back to max
        Select Case Layout
            Case trSwimlaneLayout.trHorizontal
                If Lanes > MaximumHorizontalSwimlanes Then
                    Lanes = MaximumHorizontalSwimlanes
                End If

            Case trSwimlaneLayout.trVertical
                If Lanes > MaximumVerticalSwimlanes Then
                    Lanes = MaximumVerticalSwimlanes
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Builds an element from a unique ID and page alone, with no shape or XML to read from, and
    ''' creates its Properties collection.
    ''' </summary>
    Friend Sub New(strUniqueID As String, ByRef objParentMap As Map, objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)

        UniqueID = strUniqueID
        mobjProperties = New Properties(Me)
    End Sub

    ''' <summary>
    ''' Reads the four swimlane values from child nodes in the node's own namespace; a missing node
    ''' leaves its field at 0, and non-numeric text makes CInt throw.
    ''' </summary>
    Friend Sub New(xmlnodeSwimlane As Xml.XmlNode, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage)
        MyBase.New(xmlnodeSwimlane, objContainingMapPage)

        Dim nsmgr As Xml.XmlNamespaceManager
        Dim xmlNode As Xml.XmlNode

        'create a namespace manager that holds the XML prefixes used in the XML file
        nsmgr = New Xml.XmlNamespaceManager(xmlnodeSwimlane.OwnerDocument.NameTable)

        'add the visio prefix to the namespace manager for 
        'this XML file, selection nodes is easier
        nsmgr.AddNamespace("visio", xmlnodeSwimlane.NamespaceURI)

        xmlNode = xmlnodeSwimlane.SelectSingleNode(UseVisioXMLNamespace(c_strLanesTagName), nsmgr)
        If xmlNode IsNot Nothing Then
            mintLanes = CInt(xmlNode.InnerText)
        End If

        xmlNode = xmlnodeSwimlane.SelectSingleNode(UseVisioXMLNamespace(c_strLayoutTagName), nsmgr)
        If xmlNode IsNot Nothing Then
            mintLayout = CType(CInt(xmlNode.InnerText), trSwimlaneLayout)
        End If

        xmlNode = xmlnodeSwimlane.SelectSingleNode(UseVisioXMLNamespace(c_strMaximumHorizontalSwimlanesTagName), nsmgr)
        If xmlNode IsNot Nothing Then
            mintMaximumHorizontalSwimlanes = CInt(xmlNode.InnerText)
        End If

        xmlNode = xmlnodeSwimlane.SelectSingleNode(UseVisioXMLNamespace(c_strMaximumVerticalSwimlanesTagName), nsmgr)
        If xmlNode IsNot Nothing Then
            mintMaximumVerticalSwimlanes = CInt(xmlNode.InnerText)
        End If

    End Sub

    ''' <summary>
    ''' Wraps a live shape; when the application's version string parses to 10 or more,
    ''' NoLiveDynamics is set on every sub-shape, and Upgrade runs only if requested.
    ''' </summary>
    Friend Sub New(ByRef shpArg As Shape, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingMapPage)

        'fix for dynamic grid influencing swimlanes, ensure NoLiveDynamics is set for all sub-shapes
        '*************
        If CDbl(Source.Application.Version) >= 10 Then
            Dim shpTemp As Shape
            Dim i As Integer

            For i = 1 To Source.Shapes.Count
                shpTemp = Source.Shapes(i)

                VisioSupport.SetFormula(shpTemp.Cells("NoLiveDynamics"), "=" & CStr(True), False)
            Next

        End If
        '*************

        If blnEnableUpgrade Then Upgrade()

    End Sub

    Public Overrides ReadOnly Property ElementType As ProcessNavigatorConstants.ShapeType
        Get
            ElementType = ProcessNavigatorConstants.ShapeType.trSwimlane
        End Get
    End Property

    Public Overrides Sub Upgrade()
        ' Places the group shape on the "Swimlanes" layer with the given layer options.
        VisioSupport.EnsureLayerMembership(Source, "Swimlanes", New VisioSupport.LayerOptions(True, True, False, False, False, False, Nothing, 0))
    End Sub

End Class
