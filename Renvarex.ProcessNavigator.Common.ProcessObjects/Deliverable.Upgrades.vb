' Upgrades a deliverable shape one shape version at a time, writes it to XML, exposes a few
' shape-level values, and lays out its connection points along each side with ShapeSheet formulas.
' Each UpgradeDeliverableTo… step edits the Visio shape held in Source, then writes its own
' version constant into the ShapeVersion property and returns True. The 2.6.4 step does its edits
' only when ValidateUpgradeDeliverableTo2_6_4 passes and otherwise returns False.
' AutoFitConnections first gets or creates two scratch rows. It then fills each side's
' connection-point X and Y cells from formula templates, which GetExpandedConXFormula completes
' with the current culture's list separator and with row, point and count numbers.
' GetOrMakeFirstConXPointsScratchRow finds the first scratch row by comparing cell A with the
' expanded scratch template, so both rely on the same placeholder expansion.
Imports System.Globalization
Imports System.Xml
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper

Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase


    ''' <summary>
    ''' Adds a hidden OverrideOrphan custom property and an "Override Orphan" Action-menu row that
    ''' toggles it, then makes the orphan marker's geometry hide while the override is set. Returns
    ''' False and leaves ShapeVersion unchanged when validation fails; otherwise it returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_6_4() As Boolean
        ' Formulas below join their arguments with the current culture's list separator (for
        ' example "," or ";"), so the built strings differ by locale.
        Dim objCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCulture.TextInfo

        Dim shpOrphan As Shape
        Dim objProperties As Properties
        Dim objProperty As [Property]
        Dim intCtr As Integer
        Dim blnFound As Boolean
        Dim blnUpgraded As Boolean = False

        Dim intInsertRowIndex As Integer
        Dim intNewRowIndex As Integer

        Dim objCell As Cell

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.6.4", ProcessNavigatorConstants.MessageStatus.trNotSet)

        ' Every edit and the version stamp sit inside this check, so a failed validation leaves
        ' the shape exactly as it was.
        If ValidateUpgradeDeliverableTo2_6_4() = True Then
            objProperties = Properties


            ' The cell is created if missing and forced to False, so upgraded shapes start with
            ' the override off.
            objCell = VisioSupport.GetOrMakeCustomProperty(Source, "OverrideOrphan", True, False)
            VisioSupport.SetFormula(objCell, False)
            ' The property is looked up only after GetOrMakeCustomProperty, so it is expected to
            ' exist in the collection by this point.
            objProperty = objProperties("OverrideOrphan")
            '********************************************************************************************
            ' Remove the property from the Orphan list to make it less confusing for the end user.
            '********************************************************************************************
            objProperty.Visible = False

            With Source
                intCtr = 0
                ' Scans Action rows from index 0 for the row whose menu formula is the quoted
                ' literal "Deliverable Help". It stops at the first match, or once intCtr passes
                ' the last row; blnFound starts as False by VB default.
                Do Until intCtr > .RowCount(VisSectionIndices.visSectionAction) - 1 Or blnFound = True
                    If .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                CShort(intCtr),
                                CShort(VisCellIndices.visActionMenu)).Formula = """Deliverable Help""" Then
                        blnFound = True
                    Else
                        intCtr += 1
                    End If
                Loop
                ' The new row is meant to sit just above the help row. With rows [Edit,
                ' "Deliverable Help", Print], intCtr ends at 1, so the insert index is 1 and help
                ' moves to 2. With no help row, the index equals RowCount, which means the end of
                ' the section.
                If blnFound = True Then
                    intInsertRowIndex = 0 + intCtr
                Else
                    intInsertRowIndex = 0 + .RowCount(VisSectionIndices.visSectionAction)
                End If

                ' AddRow returns the index the row actually got. All the cell writes below use
                ' that returned index, not the requested one.
                intNewRowIndex = .AddRow(VisSectionIndices.visSectionAction,
                                         CShort(intInsertRowIndex),
                                         VisRowTags.visTagDefault)

                objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                    CShort(intNewRowIndex),
                                    CShort(VisCellIndices.visActionAction))
                ' With "," this becomes =SETF("Prop.OverrideOrphan",NOT(Prop.OverrideOrphan)), so
                ' choosing the menu item flips the property each time.
                VisioSupport.SetFormula(objCell, "=" & "SETF(""Prop.OverrideOrphan""" & objTextInfo.ListSeparator & "NOT(Prop.OverrideOrphan))")

                objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                    CShort(intNewRowIndex),
                                    CShort(VisCellIndices.visActionMenu))
                VisioSupport.SetFormula(objCell, "=""Override Orphan""")

                ' Description value
                objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                    CShort(intNewRowIndex),
                                    CShort(VisCellIndices.visActionPrompt))
                VisioSupport.SetFormula(objCell, "=""Override Orphan Colour""")

                objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                    CShort(intNewRowIndex),
                                    CShort(VisCellIndices.visActionChecked))
                ' Ties the menu tick mark to the property, so the menu shows the current override
                ' state.
                VisioSupport.SetFormula(objCell, "=Prop.OverrideOrphan")

                objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                    CShort(intNewRowIndex),
                                    CShort(VisCellIndices.visActionDisabled))
                ' The menu item is disabled unless the deliverable is currently an orphan.
                VisioSupport.SetFormula(objCell, "=NOT(Prop.Orphan)")

            End With

            ' When the returned index differs from the requested one, the row is moved so it still
            ' ends up just above the help row.
            If intNewRowIndex <> intInsertRowIndex Then VisioSupport.MoveRow(Source,
                                                                             VisSectionIndices.visSectionAction,
                                                                             intNewRowIndex,
                                                                             intInsertRowIndex)
            shpOrphan = OrphanShape
            With shpOrphan
                ' The orphan shape's first geometry is hidden when NoShow is true. For source
                ' shape ID 12 with ",", the formula reads
                ' =GUARD(IF(Sheet.12!Prop.OverrideOrphan,TRUE,NOT(Sheet.12!Prop.Orphan))). The
                ' marker is therefore shown only when the shape is an orphan and the override is
                ' off. GUARD keeps Visio from replacing the formula when the shape is edited.
                objCell = .Cells("Geometry1.NoShow")
                VisioSupport.SetFormula(objCell, "=GUARD(IF(Sheet." & Source.ID &
                        "!Prop.OverrideOrphan" & objTextInfo.ListSeparator &
                            "TRUE" & objTextInfo.ListSeparator &
                            "NOT(" & "Sheet." & Source.ID & "!" & "Prop.Orphan" & ")))", True)
            End With

            ' The version is stamped only after all edits, so ShapeVersion tells which upgrade
            ' step applies next.
            objProperties("ShapeVersion").Value = c_mstrDeliverableVersion2_6_4
            blnUpgraded = True
        End If
        Return blnUpgraded

    End Function

    ''' <summary>
    ''' Makes no shape changes; it only advances ShapeVersion to 2.7.0 and always returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_7_0() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim blnUpgraded As Boolean

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.7", ProcessNavigatorConstants.MessageStatus.trNotSet)

        blnUpgraded = False
        ' Set deliverable to new version.
        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_7_0
            blnUpgraded = True
        End With

        Return blnUpgraded

    End Function

    ''' <summary>
    ''' Rewrites every hyperlink whose file part has a .vsd extension so it points to the .vdx file
    ''' instead. Absolute paths are made relative to the parent map, and any "#sub-address" part is
    ''' kept. Other links are left alone, and the step always stamps version 2.8.1 and returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_8_1() As Boolean
        Dim strFileReference As String
        Dim strNewFileReference As String
        Dim strFullPathFileName As String
        Dim strSubAddress As String
        Dim intPosition As Integer
        Dim blnUpgraded As Boolean

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.7.0", ProcessNavigatorConstants.MessageStatus.trNotSet)

        strSubAddress = Nothing
        blnUpgraded = False

        ' Reset file references
        For Each objHyperlink As Hyperlink In Hyperlinks
            ' Reset for each link, so a sub-address from an earlier link cannot be appended to a
            ' later one.
            strSubAddress = Nothing
            strFileReference = objHyperlink.Address
            If VisioSupport.GetAmendedStringValue(strFileReference) <> "" Then
                'Get the extension of the old file name
                intPosition = strFileReference.IndexOf("#"c)
                ' The address is split at the first "#". "..\Maps\Sales.vsd#Page-1" gives the file
                ' "..\Maps\Sales.vsd" and the sub-address "Page-1"; an address without "#" is
                ' treated as a file name only.
                If intPosition >= 0 Then
                    If intPosition < strFileReference.Length Then
                        strSubAddress = strFileReference.Substring(intPosition + 1)
                    End If
                    ' For "Sales.vsd#" the sub-address is the empty string, so the trailing "#" is
                    ' not written back below.
                    strFullPathFileName = strFileReference.Substring(0, intPosition)
                Else
                    strFullPathFileName = strFileReference
                End If

                ' Change file extension of all vsd objects to vdx
                If UCase(FileSupport.GetExtension(strFullPathFileName)) = "VSD" Then
                    ' The extension check is case-insensitive through UCase. Path.ChangeExtension
                    ' swaps only the last extension, so "..\Maps\Sales.vsd" becomes
                    ' "..\Maps\Sales.vdx".
                    strNewFileReference = System.IO.Path.ChangeExtension(strFullPathFileName, ".vdx")
                    ' Set the full path and file name again
                    If FileSupport.IsRelativePath(strNewFileReference) = False Then
                        ' This is used to deal with any maps created early in 2.8 development which were not saved in the new format
                        strNewFileReference = FileSupport.GetRelativePath(ParentMap.FullPathAndFileName, strNewFileReference, Nothing)
                    End If
                    ' In VB string comparison Nothing equals "", so links without "#" skip this
                    ' branch.
                    If strSubAddress <> "" Then
                        strNewFileReference &= "#" & strSubAddress
                    End If
                    ' The Address is written only for links that were actually converted, and each
                    ' change is reported through a progress message.
                    objHyperlink.Address = strNewFileReference
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Changed file reference " & strFileReference & " to " & strNewFileReference, ProcessNavigatorConstants.MessageStatus.trNotSet)
                End If
            End If
        Next objHyperlink

        ' Set deliverable to new version.
        Properties("ShapeVersion").Value = c_mstrDeliverableVersion2_8_1

        ' Returns True even when no hyperlink matched, because the version stamp above always
        ' runs.
        blnUpgraded = True
        Return blnUpgraded
    End Function

    ''' <summary>
    ''' Deletes the ExternalFileName property, then stamps version 2.8.2; it always returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_8_2() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim blnUpgraded As Boolean

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.8.1", ProcessNavigatorConstants.MessageStatus.trNotSet)

        blnUpgraded = False

        ' Remove Properties
        Properties.DeleteProperty("ExternalFileName")

        ' Set deliverable to new version.
        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_8_2
            blnUpgraded = True
        End With

        Return blnUpgraded
    End Function

    ''' <summary>
    ''' Adds a "Shadow" Action-menu row that toggles Prop.Shadow, placed above the "Deliverable
    ''' Help" row when one exists and otherwise at the end. It does not look for an existing Shadow
    ''' row, so each run adds another one; it always returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_9_1() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim objCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCulture.TextInfo
        Dim blnUpgraded As Boolean

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.9.0", ProcessNavigatorConstants.MessageStatus.trNotSet)
        blnUpgraded = False

        Dim objCell As Cell
        Dim intCtr As Integer
        Dim blnFound As Boolean
        Dim intInsertRowIndex As Integer
        Dim intNewRowIndex As Integer

        With Source
            intCtr = 0
            ' Uses the same help-row search as the 2.6.4 step: the first row whose menu formula is
            ' the quoted "Deliverable Help" literal, or RowCount when there is none.
            Do Until intCtr > .RowCount(VisSectionIndices.visSectionAction) - 1 Or blnFound = True
                If .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                             CShort(intCtr),
                             CShort(VisCellIndices.visActionMenu)).Formula = """Deliverable Help""" Then
                    blnFound = True
                Else
                    intCtr += 1
                End If
            Loop
            If blnFound = True Then
                intInsertRowIndex = 0 + intCtr
            Else
                intInsertRowIndex = 0 + .RowCount(VisSectionIndices.visSectionAction)
            End If
            ' Unlike the 2.6.4 step, the row is left at whatever index AddRow returned; no MoveRow
            ' follows.
            intNewRowIndex = .AddRow(VisSectionIndices.visSectionAction,
                                     CShort(intInsertRowIndex),
                                     VisRowTags.visTagDefault)

            objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                CShort(intNewRowIndex),
                                CShort(VisCellIndices.visActionAction))
            ' With "," this becomes =SETF("Prop.Shadow",NOT(Prop.Shadow)), a toggle of the Shadow
            ' property.
            VisioSupport.SetFormula(objCell, "=" & "SETF(""Prop.Shadow""" & objTextInfo.ListSeparator & "NOT(Prop.Shadow))")

            objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                CShort(intNewRowIndex),
                                CShort(VisCellIndices.visActionMenu))
            VisioSupport.SetFormula(objCell, "=""Shadow""")


            objCell = .CellsSRC(CType(VisSectionIndices.visSectionAction, Short),
                                CShort(intNewRowIndex),
                                CShort(VisCellIndices.visActionChecked))
            ' The menu tick mirrors Prop.Shadow. No Prompt or Disabled cell is set for this row.
            VisioSupport.SetFormula(objCell, "=Prop.Shadow")

        End With

        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_9_1
            blnUpgraded = True
        End With

        Return blnUpgraded

    End Function

    ''' <summary>
    ''' Makes the Description property visible and stamps version 2.9.2. Unlike most steps, it
    ''' raises no progress message.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_9_2() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim objPropertyDesc As [Property]
        Dim blnUpgraded As Boolean

        blnUpgraded = False
        With Properties
            objPropertyDesc = .Item("Description", True, True)
            objPropertyDesc.Visible = True
            ' Set User Defined Name Property
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_9_2
            blnUpgraded = True
        End With
        Return blnUpgraded

    End Function

    ''' <summary>
    ''' Despite its name, this stamps the deliverable version 2.9.3. It writes a reference to
    ''' Prop.Description into one cell addressed by raw section, row and column numbers.
    ''' </summary>
    Private Function UpgradeActivityTo2_9_3() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim objCell As Cell
        Dim blnUpgraded As Boolean

        blnUpgraded = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.9.2", ProcessNavigatorConstants.MessageStatus.trNotSet)
        With Source
            ' The cell is addressed by plain numbers rather than Visio enum names, so changing
            ' them retargets the write.
            objCell = .CellsSRC(1, 17, 16)
            VisioSupport.SetFormula(objCell, "Prop.Description", True)
        End With
        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_9_3
            blnUpgraded = True
        End With
        Return blnUpgraded
    End Function

    ''' <summary>
    ''' Only advances ShapeVersion to 2.10.0 and always returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_10_0() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim blnUpgraded As Boolean

        blnUpgraded = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.9.2", ProcessNavigatorConstants.MessageStatus.trNotSet)

        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_10_0
            blnUpgraded = True
        End With
        Return blnUpgraded
    End Function

    ''' <summary>
    ''' Reads Description and rewrites it only when its value is the empty string, then stamps
    ''' version 2.10.1; it always returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_10_1() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim objPropertyDescription As [Property]
        Dim blnUpgraded As Boolean

        blnUpgraded = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.10.0", ProcessNavigatorConstants.MessageStatus.trNotSet)

        objPropertyDescription = Properties("Description")
        If objPropertyDescription.Value = "" Then
            objPropertyDescription.Value = ""
        End If

        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_10_1
            blnUpgraded = True
        End With
        Return blnUpgraded
    End Function

    ''' <summary>
    ''' Only advances ShapeVersion to 2.11.0 and always returns True.
    ''' </summary>
    Private Function UpgradeDeliverableTo2_11_0() As Boolean
        Dim objPropertyShapeVersion As [Property]
        Dim blnUpgraded As Boolean

        blnUpgraded = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.10.1", ProcessNavigatorConstants.MessageStatus.trNotSet)

        ' Set shape version
        With Properties
            objPropertyShapeVersion = .Item("ShapeVersion")
            objPropertyShapeVersion.Value = c_mstrDeliverableVersion2_11_0
            blnUpgraded = True
        End With
        Return blnUpgraded
    End Function

    ''' <summary>
    ''' Writes the deliverable to XML
    ''' </summary>
    Friend Overloads Sub WriteXml(ByVal objXmlOutputFile As XmlTextWriter)


        ' Writes one deliverable element containing, in this order, the hyperlink address, the
        ' sub-address, the name, the properties' own XML and the unique ID. WriteFullEndElement
        ' writes an explicit closing tag rather than a self-closing one.
        Dim objProperties As Properties

        objProperties = Properties
        objXmlOutputFile.WriteStartElement(c_strDeliverableTagName)
        objXmlOutputFile.WriteElementString(c_strHyperlinkAddressTagName, HyperlinkAddress)
        objXmlOutputFile.WriteElementString(c_strHyperlinkSubAddressTagName, HyperlinkSubAddress)
        objXmlOutputFile.WriteElementString(c_strNameTagName, Name)
        ' The properties collection writes its own children here, between Name and UniqueID, so
        ' this position fixes where they appear in the element.
        objProperties.WriteXML(objXmlOutputFile)
        objXmlOutputFile.WriteElementString(c_strUniqueIDTagName, UniqueID)
        objXmlOutputFile.WriteFullEndElement()

    End Sub



    ''' <summary>
    ''' Stored as a custom property on the shape. A value is true when the cell's integer result is
    ''' non-zero.
    ''' </summary>
    Public Property ViewFormat() As Boolean
        Get
            Dim objCell As Cell

            ' Reading the value also creates the ViewFormat property when it is missing, so the
            ' getter can change the shape.
            objCell = VisioSupport.GetOrMakeCustomProperty(Source, "ViewFormat", True, False)
            ' ResultInt with visNoCast reads the cell's value as an integer without unit
            ' conversion; any non-zero result counts as True.
            Return (objCell.ResultInt(VisUnitCodes.visNoCast, 0) <> 0)
        End Get
        Set(value As Boolean)
            Dim objCell As Cell

            objCell = VisioSupport.GetOrMakeCustomProperty(Source, "ViewFormat", True, False)
            VisioSupport.SetFormula(objCell, value)
        End Set
    End Property

    ''' <summary>
    ''' Uses the deliverable's Name as its text form, for example in lists and messages.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Always reports the deliverable shape type, which tells callers of the base class what kind
    ''' of element this is.
    ''' </summary>
    Public Overrides ReadOnly Property ElementType As ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trDeliverable
        End Get
    End Property

    ''' <summary>
    ''' Completes a scratch-row formula template by replacing the list-separator, both
    ''' scratch-row-index and main-shape-ID placeholders. String.Replace changes every occurrence of
    ''' each token.
    ''' </summary>
    Private Function GetExpandedConXScratchFormula(strInputFormula As String,
                                                   intScratchFirstRowIndex As Integer,
                                                   intScratchSecondRowIndex As Integer) As String
        ' The list separator comes from the current culture, so an expanded formula matches only
        ' formulas built under the same culture setting.
        Dim objCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCulture.TextInfo

        ' Strip out <LIST-SEP>
        GetExpandedConXScratchFormula = strInputFormula.Replace(c_strListSeperatorSearchString, objTextInfo.ListSeparator)

        ' Strip out <SCRATCH-ROW-1-INDEX>
        GetExpandedConXScratchFormula = GetExpandedConXScratchFormula.Replace(c_strScratchFirstRowIndexSearchString,
            CStr(intScratchFirstRowIndex))

        ' Strip out <SCRATCH-ROW-2-INDEX>
        GetExpandedConXScratchFormula = GetExpandedConXScratchFormula.Replace(c_strScratchSecondRowIndexSearchString,
            CStr(intScratchSecondRowIndex))

        ' Strip out <MAIN-SHAPE-ID>
        GetExpandedConXScratchFormula = GetExpandedConXScratchFormula.Replace(c_strMainShapeIDSearchString,
            CStr(MainShape.ID))
    End Function

    ''' <summary>
    ''' Completes a connection-point formula template. It fills the list separator, both scratch row
    ''' numbers, the connection row number, the number of points on the side and this point's
    ''' position. For the second of three points on row index 4, with scratch rows 1 and 2, the
    ''' tokens become "1", "2", "5", "3" and "2".
    ''' </summary>
    Private Function GetExpandedConXFormula(strInputFormula As String,
                                              intScratchFirstRowIndex As Integer,
                                              intScratchSecondRowIndex As Integer,
                                              intConnectionsIndex As Integer,
                                              intNumberOfPoints As Integer,
                                              intPointNumber As Integer) As String
        Dim objCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCulture.TextInfo

        ' Strip out <LIST-SEP>
        GetExpandedConXFormula = strInputFormula.Replace(c_strListSeperatorSearchString, objTextInfo.ListSeparator)

        ' Strip out <SCRATCH-ROW-1-INDEX>
        GetExpandedConXFormula = GetExpandedConXFormula.Replace(c_strScratchFirstRowIndexSearchString,
            CStr(intScratchFirstRowIndex))

        ' Strip out <SCRATCH-ROW-2-INDEX>
        GetExpandedConXFormula = GetExpandedConXFormula.Replace(c_strScratchSecondRowIndexSearchString,
            CStr(intScratchSecondRowIndex))

        ' Strip out <CONNECTION-POINT-INDEX>
        GetExpandedConXFormula = GetExpandedConXFormula.Replace(c_strConnectionsIndexRefSearchString,
            CStr(intConnectionsIndex))

        ' Strip out <NUMBER-OF-POINTS-ON-SIDE>
        GetExpandedConXFormula = GetExpandedConXFormula.Replace(c_strNumberOfPointsSearchString,
            CStr(intNumberOfPoints))

        ' Strip out <POINT-NUMBER>
        GetExpandedConXFormula = GetExpandedConXFormula.Replace(c_strPointNumberSearchString,
            CStr(intPointNumber))
    End Function

    ''' <summary>
    ''' Recomputes the X and Y formulas of the connection points on one side, or on all four when
    ''' lngSide is ssAll. On each side, every point gets an "along the side" formula from its
    ''' position i+1 of N. The offset formula is then split three ways: the first half gets the
    ''' Lower template, the middle point of an odd count gets the Mid template, and the second half
    ''' gets the Upper template.
    ''' </summary>
    Protected Overrides Sub AutoFitConnections(lngSide As ProcessNavigatorConstants.ShapeSides)

        Dim objCulture As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCulture.TextInfo

        Dim intXRowIndexes() As Integer
        Dim intXRowIndexesTopSortOrder() As Integer
        Dim intYRowIndexesLeftSortOrder() As Integer
        Dim intYRowIndexesRightSortOrder() As Integer

        Dim intTotalNumberConnectionXPoints As Integer
        Dim objXRowScratchFirst As Row, intXRowScratchFirstIndex As Integer
        Dim objXRowScratchSecond As Row, intXRowScratchSecondIndex As Integer
        Dim objCell As Cell
        Dim intSideCount As Integer

        ' Both scratch rows must exist before the formulas are written, because every expanded
        ' formula refers to them by row number.
        objXRowScratchFirst = GetOrMakeFirstConXPointsScratchRow()
        ' Row.Index counts from 0, but ShapeSheet row references count from 1, so index 0 is
        ' referred to as row 1; the same +1 is applied to connection row indexes below.
        intXRowScratchFirstIndex = objXRowScratchFirst.Index + 1

        ' The first row's number is passed on so the second scratch row can be placed or found
        ' relative to it.
        objXRowScratchSecond = GetOrMakeSecondConXPointsScratchRow(intXRowScratchFirstIndex)
        intXRowScratchSecondIndex = objXRowScratchSecond.Index + 1

        ' Corrects the scratch rows' own formulas before the connection-point cells that depend on
        ' them are rewritten.
        EnsureCorrectConXPointScratchFormulas(objXRowScratchFirst, objXRowScratchSecond)

        ' Each array holds the connection-row indexes of one side in the order ConnectionPoints
        ' returns them. Position i in the array becomes point number i+1.
        intXRowIndexes = ConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssBottom)

        intXRowIndexesTopSortOrder = ConnectionPoints(ProcessNavigatorConstants.ShapeSides.sstop)

        intYRowIndexesRightSortOrder = ConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssRight)

        intYRowIndexesLeftSortOrder = ConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssLeft)

        ' Or, not OrElse, is used here, but both operands are plain comparisons with no side
        ' effects. ssAll runs the bottom, left, top and right blocks in that order.
        If (lngSide = ProcessNavigatorConstants.ShapeSides.ssBottom) Or (lngSide = ProcessNavigatorConstants.ShapeSides.ssAll) Then

            ' N is UBound+1, which assumes the array starts at 0. An empty array has UBound -1,
            ' giving N=0, and every loop in the block is skipped.
            intTotalNumberConnectionXPoints = UBound(intXRowIndexes) + 1
            ' Every point on the side gets the same X template. Only the point number and the
            ' connection row number differ between points.
            For intSideCount = LBound(intXRowIndexes) To UBound(intXRowIndexes)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexes(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXTopBottomXFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intXRowIndexes(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next

            ' The upper bound works out to N/2-1 for even N and (N-1)/2-1 for odd N, because the
            ' halves cancel exactly. N=4 covers indexes 0-1, N=5 covers 0-1, and N=1 gives -1, so
            ' the loop does not run.
            For intSideCount = LBound(intXRowIndexes) To CInt((intTotalNumberConnectionXPoints / 2) - (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexes(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXTopYLowerFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intXRowIndexes(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next

            ' Only an odd count has a centre point. Its index is (N-1)/2, for example 2 when N=5
            ' and 0 when N=1.
            If intTotalNumberConnectionXPoints Mod 2 <> 0 Then
                intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexes(intSideCount)),
                                          CShort(VisCellIndices.visY))
                ' The Mid formula is written as-is, without placeholder expansion, unlike the
                ' Lower and Upper formulas.
                VisioSupport.SetFormula(objCell, c_strConXTopYMidFormula)
            End If

            ' The start index works out to N/2 for even N and (N+1)/2 for odd N. N=4 covers 2-3,
            ' N=5 covers 3-4, and N=1 starts at 1 with UBound 0, so it does not run.
            For intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2) To UBound(intXRowIndexes)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexes(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXTopYUpperFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intXRowIndexes(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next
        End If

        ' The left side uses the same three-way split as the bottom. Here Y is the coordinate
        ' along the side and X is the offset, filled from the Right X templates.
        If (lngSide = ProcessNavigatorConstants.ShapeSides.ssLeft) Or (lngSide = ProcessNavigatorConstants.ShapeSides.ssAll) Then

            intTotalNumberConnectionXPoints = UBound(intYRowIndexesLeftSortOrder) + 1
            For intSideCount = LBound(intYRowIndexesLeftSortOrder) To UBound(intYRowIndexesLeftSortOrder)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesLeftSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXRightLeftYFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intYRowIndexesLeftSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next

            For intSideCount = LBound(intYRowIndexesLeftSortOrder) To CInt(intTotalNumberConnectionXPoints / 2 - (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesLeftSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXRightXLowerFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intYRowIndexesLeftSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next
            If intTotalNumberConnectionXPoints Mod 2 <> 0 Then
                intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesLeftSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, c_strConXRightXMidFormula)
            End If

            For intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2) To UBound(intYRowIndexesLeftSortOrder)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesLeftSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXRightXUpperFormula,
                                                               intXRowScratchFirstIndex,
                                                               intXRowScratchSecondIndex,
                                                               intYRowIndexesLeftSortOrder(intSideCount) + 1,
                                                               intTotalNumberConnectionXPoints,
                                                               intSideCount + 1))
            Next
        End If

        ' The top side mirrors the bottom block: X is along the side and Y uses the Bottom Y
        ' templates.
        If (lngSide = ProcessNavigatorConstants.ShapeSides.sstop) Or (lngSide = ProcessNavigatorConstants.ShapeSides.ssAll) Then

            intTotalNumberConnectionXPoints = UBound(intXRowIndexesTopSortOrder) + 1
            For intSideCount = LBound(intXRowIndexesTopSortOrder) To UBound(intXRowIndexesTopSortOrder)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexesTopSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXTopBottomXFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intXRowIndexesTopSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next

            For intSideCount = LBound(intXRowIndexesTopSortOrder) To CInt(intTotalNumberConnectionXPoints / 2 - (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexesTopSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXBottomYLowerFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intXRowIndexesTopSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next
            If intTotalNumberConnectionXPoints Mod 2 <> 0 Then
                intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexesTopSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, c_strConXBottomYMidFormula)
            End If

            For intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2) To UBound(intXRowIndexesTopSortOrder)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intXRowIndexesTopSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXBottomYUpperFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intXRowIndexesTopSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next
        End If

        ' The right side mirrors the left block: Y is along the side and X uses the Left X
        ' templates.
        If (lngSide = ProcessNavigatorConstants.ShapeSides.ssRight) Or (lngSide = ProcessNavigatorConstants.ShapeSides.ssAll) Then

            intTotalNumberConnectionXPoints = UBound(intYRowIndexesRightSortOrder) + 1
            For intSideCount = LBound(intYRowIndexesRightSortOrder) To UBound(intYRowIndexesRightSortOrder)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesRightSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visY))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXRightLeftYFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intYRowIndexesRightSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next

            For intSideCount = LBound(intYRowIndexesRightSortOrder) To CInt(intTotalNumberConnectionXPoints / 2 - (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesRightSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXLeftXLowerFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intYRowIndexesRightSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next
            If intTotalNumberConnectionXPoints Mod 2 <> 0 Then
                intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2 - 1)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesRightSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, c_strConXLeftXMidFormula)
            End If

            For intSideCount = CInt(intTotalNumberConnectionXPoints / 2 + (intTotalNumberConnectionXPoints Mod 2) / 2) To UBound(intYRowIndexesRightSortOrder)
                objCell = Source.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts),
                                          CShort(intYRowIndexesRightSortOrder(intSideCount)),
                                          CShort(VisCellIndices.visX))
                VisioSupport.SetFormula(objCell, GetExpandedConXFormula(c_strConXLeftXUpperFormula,
                                                                      intXRowScratchFirstIndex,
                                                                      intXRowScratchSecondIndex,
                                                                      intYRowIndexesRightSortOrder(intSideCount) + 1,
                                                                      intTotalNumberConnectionXPoints,
                                                                      intSideCount + 1))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns or creates first scratch row in the Scratch section. This is used to store the formulas for converting X Y connection points
    ''' to Geometry XY connection points
    ''' </summary>
    Friend Function GetOrMakeFirstConXPointsScratchRow() As Row
        ' Returns the scratch row whose A cell holds the first scratch formula, creating the
        ' Scratch section or a row when needed. A reused or new row is returned as-is; writing the
        ' scratch formulas into it is left to EnsureCorrectConXPointScratchFormulas.
        Dim intRowIndex As Integer = 0
        Dim blnFirstScratchFormulaFound As Boolean = False
        Dim objRowScratch As Row = Nothing
        Dim objRowScratchFirst As Row
        Dim blnConXSectionExists As Boolean

        ' Passing 0 for the second argument makes SectionExists also count a section the shape
        ' inherits from its master.
        blnConXSectionExists = (Source.SectionExists(CShort(VisSectionIndices.visSectionScratch), 0) <> 0)

        '************************************************************
        ' Is the first scratch row already there?
        '************************************************************
        If blnConXSectionExists = True Then
            ' Rows are scanned from index 0 until a match is found or the row count is reached. A
            ' row count of zero ends the loop at once.
            Do Until (blnFirstScratchFormulaFound = True) OrElse
                      (intRowIndex = Source.RowCount(CShort(VisSectionIndices.visSectionScratch)))

                ' objRowScratch keeps the last row examined. When the loop stops on a match it is
                ' the matching row, even though intRowIndex has already moved one past it.
                objRowScratch = Source.Section(CShort(VisSectionIndices.visSectionScratch)).Row(CShort(intRowIndex))

                ' Does the first scratch row contain the special formula?
                Dim shpScratchCellFirstA As Cell = objRowScratch.Cell(VisCellIndices.visScratchA)
                ' This cell fortunately contains a string!
                Dim strScratchCellFormulaFirstA As String = shpScratchCellFirstA.Formula.ToUpper

                '************************************************************
                ' Scratch row already exists
                '************************************************************
                If strScratchCellFormulaFirstA = GetExpandedConXScratchFormula(c_strConXScratchFirstAFormula,
                                                                              0, 0).ToUpper Then
                    ' The comparison is case-insensitive because both sides are upper-cased. The
                    ' template is expanded with 0 for both row indexes, so the A cell is matched
                    ' against that zero-index form.
                    blnFirstScratchFormulaFound = True
                End If

                ' With a match on row 2, the loop ends with intRowIndex 3. AutoFitConnections then
                ' uses row 2's Index+1, that is 3, as the row number.
                intRowIndex += 1

            Loop

        End If

        ' Use the existing scratch row if it already exists
        If blnFirstScratchFormulaFound = True Then

            ' An existing row is reused, so repeated calls do not keep adding scratch rows.
            objRowScratchFirst = objRowScratch

        Else

            '************************************************************
            ' Scratch row does not exist go and create it as the first scratch row
            '************************************************************
            If blnConXSectionExists = False Then
                ' The section is added only when SectionExists reported it missing.
                Source.AddSection(CShort(VisSectionIndices.visSectionScratch))
            End If

            ' Row 0 is taken over when IsFirstScratchRowEmpty reports it empty. Otherwise a new
            ' row is appended at the end, so the rows already there keep their indexes.
            If IsFirstScratchRowEmpty() Then
                ' Get the first scratch row
                objRowScratchFirst = Source.Section(CShort(VisSectionIndices.visSectionScratch)).Row(0)
            Else
                ' Create new scratch row as the first scratch row
                objRowScratchFirst = Source.Section(CShort(VisSectionIndices.visSectionScratch)).
                               Row(Source.AddRow(VisSectionIndices.visSectionScratch,
                                                  CShort(VisRowIndices.visRowLast),
                                                  VisRowTags.visTagDefault))
            End If
        End If

        ' The returned row may be at any index, so callers must take its position from Row.Index
        ' rather than assume row 0.
        Return objRowScratchFirst
    End Function



End Class
