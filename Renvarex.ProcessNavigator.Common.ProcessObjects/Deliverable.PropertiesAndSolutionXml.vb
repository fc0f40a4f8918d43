' Gives a deliverable its format, its XML form and its drill-down checks, reading each value from
' one of two places. For a map loaded from solution XML, values come from stored fields; otherwise
' they come from sub-shapes of the deliverable's Visio group shape. SolutionXML2 writes the
' deliverable as one XML element, with a child for each property in a fixed order, and uses
' SolutionXMLReferenceID2 to point to related objects. The private shape properties find named
' sub-shapes of the group, and they rename a sub-shape the first time they find it by scanning.
' InitialiseOPCCount adds to the off-page connector counters from the shape's data cells.
Option Strict On
Option Explicit On

Imports System.Text
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.Infrastructure.Dictionary
Imports System.ComponentModel

Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase

#Region "Public properties"
    '-----------------------------------------------
    'format of deliverable
    '
    Public Property Format() As String
        Get
            ' A map loaded from solution XML has no live drawing, so the getter returns the stored
            ' field. Otherwise it returns the text of the format sub-shape, or Nothing when the
            ' group has no such sub-shape.
            If ParentMap.SourceType = enumObjMode.trSolutionXML Then
                Return mstrFormat
            Else
                ' FormatShapeExists runs the FormatShape lookup, and FormatShape.Text runs it
                ' again, so a format shape found by scanning is renamed on the first lookup and
                ' found by name on the second. The check comes first because FormatShape can
                ' return Nothing.
                If FormatShapeExists Then
                    Return FormatShape.Text
                Else
                    Return Nothing
                End If
            End If
        End Get
        Set(ByVal Value As String)
            ' A map loaded from XML keeps the stored field. Otherwise writes go to the drawing
            ' whenever a format shape exists, and the stored field is only updated when there is none.
            If ParentMap.SourceType = enumObjMode.trSolutionXML Then
                mstrFormat = Value
            ElseIf FormatShapeExists Then
                FormatShape.Text = Value
            Else
                mstrFormat = Value
            End If
        End Set
    End Property
    '-----------------------------------------------

    Public ReadOnly Property FormatShapeExists() As Boolean
        Get
            ' In XML mode the property returns the stored flag. In drawing mode it asks
            ' FormatShape, and any exception from that lookup counts as no shape. This includes
            ' the COM errors that FormatShape rethrows.
            Dim blnShapeExists As Boolean = False

            If ParentMap.SourceType = enumObjMode.trSolutionXML Then
                Return mblnFormatShapeExists
            Else
                Try
                    ' The Then branch is empty on purpose, so only a non-Nothing shape sets the
                    ' flag to True.
                    If FormatShape Is Nothing Then
                    Else
                        blnShapeExists = True
                    End If
                Catch ex As Exception
                    blnShapeExists = False
                End Try

                Return (blnShapeExists)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Builds one deliverable element, and SolutionXML2 is called for every save type. Nearly every
    ''' child element carries an "MR" attribute. Its value is MatchingReference when that is set;
    ''' otherwise it is the HTML-encoded full path of the parent map, then "#", then UniqueID. For
    ''' example, a map path of C:\m.vsd with UniqueID 42 gives the encoded path followed by "#42".
    ''' The save type decides which optional children appear.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Dim objCustomer As Activity
            Dim objDeliverable As Deliverable
            Dim objProperty As [Property]
            Dim objInputDeliverables As Collection
            Dim objOutputDeliverables As Collection
            Dim objStringBuilder As New StringBuilder

            ' A progress message goes out for each deliverable as it is written, with the name
            ' indented by two spaces.
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("  " & Name, MessageStatus.trHigh)

            ' The opening tag stays open here, and the closing tag is written at the end of the
            ' getter. Every append between the two becomes a child, in the order it is appended.
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strDeliverableTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strDeliverableTagName, "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                ' The bottom connection point count is written as text with CStr, as are the left,
                ' right and top counts further down.
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strBottomConnectionPointsTagName, CStr(BottomConnectionPoints), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strBottomConnectionPointsTagName, CStr(BottomConnectionPoints), "MR", MatchingReference))
            End If
            'Save the Customers property
            'Note, we only want to save the customers even if the collection is empty
            If Customers.Count = 0 Then
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strCustomersTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strCustomersTagName, "MR", MatchingReference))
                End If
            Else
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strCustomersTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strCustomersTagName, "MR", MatchingReference))
                End If
                For Each objCustomer In Customers
                    ' Each customer is written only as its short reference element, not as its
                    ' full XML. This keeps objects that refer to one another from being written
                    ' inside each other.
                    objStringBuilder.Append(objCustomer.SolutionXMLReferenceID2)
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strCustomersTagName))
            End If
            If MatchingReference Is Nothing Then
                ' Format goes through the property getter, so an XML-loaded map writes back its
                ' stored field and a drawing-backed map writes the format shape's text.
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strFormatTagName, Format, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strFormatTagName, Format, "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                ' The flag is written with CStr, giving "True" or "False". In XML mode,
                ' FormatShapeExists returns the stored field rather than looking at the drawing.
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strFormatShapeExistsTagName, CStr(FormatShapeExists), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strFormatShapeExistsTagName, CStr(FormatShapeExists), "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strHeightTagName, Height, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strHeightTagName, Height, "MR", MatchingReference))
            End If
            ' The enum is compared by its integer value. Save types of 2 or above add the
            ' hyperlink address, the hyperlink sub-address and the Properties block, and lower
            ' values leave all three out.
            If CInt(intSolutionXMLSaveType) >= 2 Then
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, HyperlinkAddress, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, HyperlinkAddress, "MR", MatchingReference))
                End If
            End If
            ' The Hyperlinks collection is appended for every save type. It receives the save type
            ' and decides for itself what to write.
            objStringBuilder.Append(Hyperlinks.SolutionXML(intSolutionXMLSaveType))
            If CInt(intSolutionXMLSaveType) >= 2 Then
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, HyperlinkSubAddress, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, HyperlinkSubAddress, "MR", MatchingReference))
                End If
            End If
            'Add the input deliverables property
            objInputDeliverables = InputDeliverables
            ' InputDeliverables is read once into a local variable, so the count check and the
            ' loop use the same collection.
            If objInputDeliverables.Count = 0 Then
                'We want the empty tag even if the collection is empty
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strInputDeliverablesTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strInputDeliverablesTagName, "MR", MatchingReference))
                End If
            Else
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strInputDeliverablesTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strInputDeliverablesTagName, "MR", MatchingReference))
                End If
                For Each objDeliverable In objInputDeliverables
                    objStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strInputDeliverablesTagName))
            End If
            ' Add the Input Off Page Connector Property
            'Note, we only want to save the Off Page Connector even if it is a 'nothing' object
            If InputOffPageConnector Is Nothing Then
                ' A missing connector is still written as an empty element, with a literal tag
                ' name rather than a constant. A connector that exists writes its own XML using
                ' the same save type.
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes("InputOffPageConnector", "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes("InputOffPageConnector", "MR", MatchingReference))
                End If
            Else
                'InputOffPageConnector exists
                objStringBuilder.Append(InputOffPageConnector.SolutionXML2(intSolutionXMLSaveType))
            End If
            'Add the internal status property
            If MatchingReference Is Nothing Then
                ' InternalStatus is written as its numeric enum value, so a member with value 3 is
                ' written as "3". LinkStrength below is written the same way.
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strInternalStatusTagName, CStr(CInt(InternalStatus)), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strInternalStatusTagName, CStr(CInt(InternalStatus)), "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLeftConnectionPointsTagName, CStr(LeftConnectionPoints), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strLeftConnectionPointsTagName, CStr(LeftConnectionPoints), "MR", MatchingReference))
            End If
            ' This is an exact equality test, not a threshold test, so Level and LinkStrength
            ' appear only for the multi-file catalogue save type.
            If intSolutionXMLSaveType = enumSolutionXMLSaveType.trMultiFileCatalogue Then
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strLevelTagName, Level.ToString, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strLevelTagName, Level.ToString, "MR", MatchingReference))
                End If
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strLinkStrengthTagName, CStr(CInt(LinkStrength)), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementWithAttributes(c_strLinkStrengthTagName, CStr(CInt(LinkStrength)), "MR", MatchingReference))
                End If
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strNameTagName, Name, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strNameTagName, Name, "MR", MatchingReference))
            End If
            'Add the output deliverables property
            objOutputDeliverables = OutputDeliverables
            ' The output deliverables follow the same empty-or-list pattern as the input
            ' deliverables, using a local copy of the collection.
            If objOutputDeliverables.Count = 0 Then
                'We want the empty tag even if the collection is empty
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strOutputDeliverablesTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strOutputDeliverablesTagName, "MR", MatchingReference))
                End If
            Else
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strOutputDeliverablesTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strOutputDeliverablesTagName, "MR", MatchingReference))
                End If
                For Each objDeliverable In objOutputDeliverables
                    objStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strOutputDeliverablesTagName))
            End If
            'Note, we only want to save the Off Page Connector even if it is a 'nothing' object
            If OutputOffPageConnector Is Nothing Then
                ' The output connector follows the same rule as the input connector: an empty
                ' element when the connector is missing, and its own XML when it is present.
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes("OutputOffPageConnector", "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes("OutputOffPageConnector", "MR", MatchingReference))
                End If
            Else
                'OutputOffPageConnector exists
                objStringBuilder.Append(OutputOffPageConnector.SolutionXML2(intSolutionXMLSaveType))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageXTagName, PageX, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageXTagName, PageX, "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageYTagName, PageY, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strPageYTagName, PageY, "MR", MatchingReference))
            End If
            If CInt(intSolutionXMLSaveType) >= 2 Then
                If MatchingReference Is Nothing Then
                    ' Each property is given the same "MR" value that its parent deliverable uses,
                    ' so that property children carry the same reference as the deliverable's
                    ' other children.
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, "MR", MatchingReference))
                End If
                For Each objProperty In Properties
                    If MatchingReference Is Nothing Then
                        objStringBuilder.Append(objProperty.SolutionXML2(HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    Else
                        objStringBuilder.Append(objProperty.SolutionXML2(MatchingReference))
                    End If
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strRightConnectionPointsTagName, CStr(RightConnectionPoints), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strRightConnectionPointsTagName, CStr(RightConnectionPoints), "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strStyleTagName, Style, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strStyleTagName, Style, "MR", MatchingReference))
            End If
            'Add the suppliers property
            'Note, we only want to save the suppliers even if the collection is empty
            If Suppliers.Count = 0 Then
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strSuppliersTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strSuppliersTagName, "MR", MatchingReference))
                End If
            Else
                If MatchingReference Is Nothing Then
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strSuppliersTagName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                Else
                    objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strSuppliersTagName, "MR", MatchingReference))
                End If
                ' The suppliers loop reuses the Activity-typed loop variable declared for
                ' customers.
                For Each objCustomer In Suppliers
                    objStringBuilder.Append(objCustomer.SolutionXMLReferenceID2)
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strSuppliersTagName))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strTopConnectionPointsTagName, CStr(TopConnectionPoints), "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strTopConnectionPointsTagName, CStr(TopConnectionPoints), "MR", MatchingReference))
            End If
            ' VisioShapeID and UniqueID are written as plain elements with no "MR" attribute.
            objStringBuilder.Append(GetXMLElement(c_strVisioShapeID, VisioShapeID))
            objStringBuilder.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            ' This condition reads as "MatchingReference is set". Only then is MatchingReference
            ' also written as its own element.
            If MatchingReference Is Nothing = False Then
                objStringBuilder.Append(GetXMLElement(c_strMatchingReference, MatchingReference))
            End If
            If MatchingReference Is Nothing Then
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strWidthTagName, Width, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            Else
                objStringBuilder.Append(GetXMLElementWithAttributes(c_strWidthTagName, Width, "MR", MatchingReference))
            End If
            ' This closes the element opened at the start of the getter, which completes the
            ' fragment that is returned.
            objStringBuilder.Append(GetXMLElementClose(c_strDeliverableTagName))


            Return objStringBuilder.ToString
        End Get
    End Property

    ''' <summary>
    ''' Writes only UniqueID, both as the element's content and as its "MR" attribute. Collections
    ''' of other objects use this short form to point to this deliverable instead of repeating its
    ''' full XML.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXMLReferenceID2() As String
        Get
            'Note: Don't change the output for the SolutionXMLReferenceID with any new version because it is used
            ' in the code to refer back in the XML files from different versions

            Dim objStringBuilder As New StringBuilder

            objStringBuilder.Append(GetXMLElementWithAttributes(c_strDeliverableIDTagName, Me.UniqueID, "MR", Me.UniqueID))

            Return objStringBuilder.ToString
        End Get
    End Property

    ''' <summary>
    ''' The result depends on DrillDownBehaviour. For the default and external behaviours a links
    ''' page must be set, and for the hyperlink behaviour at least one hyperlink must exist. Any
    ''' other behaviour value matches no case and returns False.
    ''' </summary>
    Public ReadOnly Property HasDrillDownTarget() As Boolean
        Get
            Dim blnHasTarget As Boolean

            Select Case DrillDownBehaviour
                Case enumDrillDownBehaviour.trDrillDownDefault, enumDrillDownBehaviour.trDrillDownExternal
                    If LinksPage Is Nothing Then
                        blnHasTarget = False
                    Else
                        blnHasTarget = True
                    End If
                Case enumDrillDownBehaviour.trDrillDownHyperlink
                    If Hyperlinks.Count = 0 Then
                        blnHasTarget = False
                    Else
                        blnHasTarget = True
                    End If
            End Select

            Return blnHasTarget
        End Get
    End Property

#End Region

#Region "Protected properties"

    Protected Overrides ReadOnly Property HasInternalDrillDown() As Boolean
        Get
            ' The result is True only when the links page is in the same map file as this
            ' deliverable and the name is not empty. The file paths are compared ignoring case.
            ' AndAlso stops before LinksPage.ParentMap is read when LinksPage is Nothing.
            Return LinksPage IsNot Nothing AndAlso String.Compare(LinksPage.ParentMap.FullPathAndFileName, ParentMap.FullPathAndFileName, True) = 0 AndAlso Not String.IsNullOrEmpty(Name)
        End Get
    End Property

#End Region

#Region "Private properties"

    ''' <summary>
    ''' Only a group shape has sub-shapes, so any other shape type returns Nothing. The lookup first
    ''' asks for the sub-shape by its fixed name. If that fails, it scans the sub-shapes in order,
    ''' classifies each with IdentifyInternalShape, and renames the first match to the fixed name,
    ''' which changes the drawing. After that, later lookups succeed by name without scanning.
    ''' </summary>
    Private ReadOnly Property FormatShape() As Visio.Shape
        Get
            Dim blnShapeFound As Boolean
            Dim intShapeCount As Integer
            Dim shpInternal As Visio.Shape = Nothing

            If Source.Type = VisShapeTypes.visTypeGroup Then
                intShapeCount = Source.Shapes.Count
                ' An empty group skips both the name lookup and the scan. The found flag keeps its
                ' default of False, so the property returns Nothing.
                If intShapeCount > 0 Then
                    ' The flag is set to True before the lookup, and only the single COM error
                    ' code handled below clears it. Any other error leaves the catch blocks by
                    ' being rethrown.
                    blnShapeFound = True
                    Dim intIndex As Integer
                    Try
                        shpInternal = Source.Shapes.Item(c_mstrFormatShapeName)
                    Catch ex As System.Runtime.InteropServices.COMException
                        Select Case ex.ErrorCode
                            Case -2032465660
                                blnShapeFound = False
                            Case Else
                                Throw ex
                        End Select
                    Catch ex As Exception
                        Throw ex
                    End Try
                    If Not blnShapeFound Then
                        intIndex = 1
                        ' Visio sub-shape indexes start at 1. After a match, intIndex still
                        ' increments once more, and the loop then ends on the flag. For example,
                        ' with three unnamed sub-shapes where the second is the format shape, the
                        ' scan checks index 1, renames index 2, and stops with intIndex at 3.
                        Do Until intIndex > Source.Shapes.Count Or blnShapeFound
                            shpInternal = Source.Shapes.Item(intIndex)
                            If IdentifyInternalShape(shpInternal) = enumInternalShapes.trFormatShape Then
                                shpInternal.Name = c_mstrFormatShapeName
                                blnShapeFound = True
                            End If
                            intIndex += 1
                        Loop
                    End If
                End If
                ' If the scan finds nothing, shpInternal still holds the last sub-shape checked.
                ' This test makes sure that shape is not returned in that case.
                If blnShapeFound Then
                    Return shpInternal
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same name-then-scan lookup as FormatShape, but with the orphan shape name and the
    ''' orphan classification. A sub-shape found by scanning is renamed in the same way.
    ''' </summary>
    Private ReadOnly Property OrphanShape() As Visio.Shape
        Get
            Dim blnShapeFound As Boolean
            Dim intShapeCount As Integer
            Dim shpInternal As Visio.Shape = Nothing

            If Source.Type = VisShapeTypes.visTypeGroup Then
                intShapeCount = Source.Shapes.Count
                If intShapeCount > 0 Then
                    blnShapeFound = True
                    Dim intIndex As Integer
                    Try
                        shpInternal = Source.Shapes.Item(c_mstrOrphanShapeName)
                    Catch ex As System.Runtime.InteropServices.COMException
                        Select Case ex.ErrorCode
                            Case -2032465660
                                blnShapeFound = False
                            Case Else
                                Throw ex
                        End Select
                    Catch ex As Exception
                        Throw ex
                    End Try
                    If Not blnShapeFound Then
                        intIndex = 1
                        Do Until intIndex > Source.Shapes.Count Or blnShapeFound
                            shpInternal = Source.Shapes.Item(intIndex)
                            If IdentifyInternalShape(shpInternal) = enumInternalShapes.trOrphanShape Then
                                shpInternal.Name = c_mstrOrphanShapeName
                                blnShapeFound = True
                            End If
                            intIndex += 1
                        Loop
                    End If
                End If
                If blnShapeFound Then
                    Return shpInternal
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same name-then-scan lookup as FormatShape, applied to the main shape name and
    ''' classification, and renames a main shape found by scanning.
    ''' </summary>
    Private ReadOnly Property MainShape() As Visio.Shape
        Get
            Dim blnShapeFound As Boolean
            Dim intShapeCount As Integer
            Dim shpInternal As Visio.Shape = Nothing

            If Source.Type = VisShapeTypes.visTypeGroup Then
                intShapeCount = Source.Shapes.Count
                If intShapeCount > 0 Then
                    blnShapeFound = True
                    Dim intIndex As Integer
                    Try
                        shpInternal = Source.Shapes.Item(c_mstrMainShapeName)
                    Catch ex As System.Runtime.InteropServices.COMException
                        Select Case ex.ErrorCode
                            Case -2032465660
                                blnShapeFound = False
                            Case Else
                                Throw ex
                        End Select
                    Catch ex As Exception
                        Throw ex
                    End Try
                    If Not blnShapeFound Then
                        intIndex = 1
                        Do Until intIndex > Source.Shapes.Count Or blnShapeFound
                            shpInternal = Source.Shapes.Item(intIndex)
                            If IdentifyInternalShape(shpInternal) = enumInternalShapes.trMainShape Then
                                shpInternal.Name = c_mstrMainShapeName
                                blnShapeFound = True
                            End If
                            intIndex += 1
                        Loop
                    End If
                End If
                If blnShapeFound Then
                    Return shpInternal
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same name-then-scan lookup as FormatShape, applied to the text shape name and
    ''' classification, and renames a text shape found by scanning.
    ''' </summary>
    Private ReadOnly Property TextShape() As Visio.Shape
        Get
            Dim blnShapeFound As Boolean
            Dim intShapeCount As Integer
            Dim shpInternal As Visio.Shape = Nothing

            If Source.Type = VisShapeTypes.visTypeGroup Then
                intShapeCount = Source.Shapes.Count
                If intShapeCount > 0 Then
                    blnShapeFound = True
                    Dim intIndex As Integer
                    Try
                        shpInternal = Source.Shapes.Item(c_mstrTextShapeName)
                    Catch ex As System.Runtime.InteropServices.COMException
                        Select Case ex.ErrorCode
                            Case -2032465660
                                blnShapeFound = False
                            Case Else
                                Throw ex
                        End Select
                    Catch ex As Exception
                        Throw ex
                    End Try
                    If Not blnShapeFound Then
                        intIndex = 1
                        Do Until intIndex > Source.Shapes.Count Or blnShapeFound
                            shpInternal = Source.Shapes.Item(intIndex)
                            If IdentifyInternalShape(shpInternal) = enumInternalShapes.trTextShape Then
                                shpInternal.Name = c_mstrTextShapeName
                                blnShapeFound = True
                            End If
                            intIndex += 1
                        Loop
                    End If
                End If
                If blnShapeFound Then
                    Return shpInternal
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Checks the numbered shape data cells Prop.OPCI1 to Prop.OPCI8 for inputs and Prop.OPCO1 to
    ''' Prop.OPCO8 for outputs. A cell adds one to its counter only when it exists and its string
    ''' result is not empty. The counts are added to the current field values, and nothing here sets
    ''' them back to zero first.
    ''' </summary>
    Private Sub InitialiseOPCCount()
        Dim intIndex As Short

        With Source
            For intIndex = 1 To 8
                ' The existence test comes before Cells, so a shape without the numbered cell is
                ' skipped instead of being read.
                If .CellExists("Prop.OPCI" & CStr(intIndex), 0) <> 0 Then
                    If .Cells("Prop.OPCI" & CStr(intIndex)).ResultStr("") <> "" Then
                        ' Option Strict needs CShort because the sum is an Integer while the
                        ' counter is a Short. For example, if only OPCI1 and OPCI3 hold text, the
                        ' input count goes up by 2.
                        mintInputOffPageConnectorsCount = CShort(mintInputOffPageConnectorsCount + 1)
                    End If
                End If
                If .CellExists("Prop.OPCO" & CStr(intIndex), 0) <> 0 Then
                    If .Cells("Prop.OPCO" & CStr(intIndex)).ResultStr("") <> "" Then
                        mintOutputOffPageConnectorsCount = CShort(mintOutputOffPageConnectorsCount + 1)
                    End If
                End If
            Next
        End With
    End Sub

#End Region

End Class
