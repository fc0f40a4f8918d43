' Keeps a pair of rows in the shape's Scratch section whose A, X and Y cells hold formulas
' expanded from the ConX scratch constants, and works out which side of the shape a connection
' point sits on. GetOrMakeSecondConXPointsScratchRow finds the second row of a pair by its A
' formula or appends a new row. EnsureCorrectConXPointScratchFormulas then rewrites all six
' formulas from the two rows' one-based numbers. OutputTo copies the deliverable onto a generated
' map page.
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants

Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase


    ''' <summary>
    ''' Returns True only when the Scratch section exists, has at least one row, and cells 0 to 5 of
    ''' its first row all have an empty or "0" formula. A missing section, or one with no rows,
    ''' gives False.
    ''' </summary>
    Private Function IsFirstScratchRowEmpty() As Boolean
        Dim blnReturnValue As Boolean = False

        If Source.SectionExists(VisSectionIndices.visSectionScratch, 0) Then
            If Source.RowCount(VisSectionIndices.visSectionScratch) > 0 Then

                Dim rowFirstScratch As Microsoft.Office.Interop.Visio.Row = Source.Section(VisSectionIndices.visSectionScratch).Row(0)

                Dim blnNotEmpty As Boolean = False

                Dim intIndex As Integer = 0
                Do Until blnNotEmpty OrElse intIndex > 5
                    Dim cellScratch As Microsoft.Office.Interop.Visio.Cell = rowFirstScratch.Cell(intIndex)
                    If cellScratch.Formula <> "" AndAlso cellScratch.Formula <> "0" Then
                        blnNotEmpty = True
                    End If
                    intIndex += 1
                Loop

                If Not blnNotEmpty Then
                    blnReturnValue = True
                End If
            End If
        End If

        Return blnReturnValue
    End Function

    ''' <summary>
    ''' Finds the Scratch row whose A formula matches, ignoring case, the second-row A formula
    ''' expanded with intFirstScratchRowIndex and 0. If none matches, it appends and returns a new
    ''' last row. Callers must pass the one-based number EnsureCorrectConXPointScratchFormulas uses
    ''' (row Index + 1), or an existing row will not match.
    ''' </summary>
    Friend Function GetOrMakeSecondConXPointsScratchRow(ByVal intFirstScratchRowIndex As Integer) As Microsoft.Office.Interop.Visio.Row
        Dim intSecondScratchRowIndex As Integer = 0
        Dim blnFoundSecondScratchRow As Boolean = False
        Dim rowSecondScratch As Microsoft.Office.Interop.Visio.Row = Nothing

        ' The row is loaded before it is tested, so after a match rowSecondScratch still holds
        ' that row although the index has moved on.
        Do Until blnFoundSecondScratchRow OrElse intSecondScratchRowIndex = Source.RowCount(VisSectionIndices.visSectionScratch)

            rowSecondScratch = Source.Section(VisSectionIndices.visSectionScratch).Row(intSecondScratchRowIndex)

            Dim cell As Microsoft.Office.Interop.Visio.Cell = rowSecondScratch.Cell(VisCellIndices.visScratchA)

            If cell.Formula.ToUpper = GetExpandedConXScratchFormula(c_strConXScratchSecondAFormula, intFirstScratchRowIndex, 0).ToUpper Then
                blnFoundSecondScratchRow = True
            End If

            intSecondScratchRowIndex += 1
        Loop

        If blnFoundSecondScratchRow Then
            GetOrMakeSecondConXPointsScratchRow = rowSecondScratch
        Else
            ' The appended row has no formulas yet, so later calls will not find it and will
            ' append again until its A cell is written.
            GetOrMakeSecondConXPointsScratchRow = Source.Section(VisSectionIndices.visSectionScratch).Row(Source.AddRow(VisSectionIndices.visSectionScratch, VisRowIndices.visRowLast, VisRowTags.visTagDefault))
        End If

    End Function

    ''' <summary>
    ''' Every formula is expanded with both row numbers; the second row's A formula is what
    ''' GetOrMakeSecondConXPointsScratchRow searches for later.
    ''' </summary>
    Friend Sub EnsureCorrectConXPointScratchFormulas(ByVal rowFirst As Microsoft.Office.Interop.Visio.Row, ByVal rowSecond As Microsoft.Office.Interop.Visio.Row)

        ' Row.Index is zero-based while Scratch cell names count from 1, so rows at index 2 and 5
        ' are expanded as 3 and 6.
        Dim intFirstScratchRowIndex As Integer = rowFirst.Index + 1
        Dim intSecondScratchRowIndex As Integer = rowSecond.Index + 1

        Dim cell As Microsoft.Office.Interop.Visio.Cell

        cell = rowFirst.Cell(VisCellIndices.visScratchA)
        VisioSupport.SetFormula(cell, GetExpandedConXScratchFormula(c_strConXScratchFirstAFormula, intFirstScratchRowIndex, intSecondScratchRowIndex), False)

        cell = rowFirst.Cell(VisCellIndices.visScratchX)
        VisioSupport.SetFormula(cell, GetExpandedConXScratchFormula(c_strConXScratchFirstXFormula, intFirstScratchRowIndex, intSecondScratchRowIndex), False)

        cell = rowFirst.Cell(VisCellIndices.visScratchY)
        VisioSupport.SetFormula(cell, GetExpandedConXScratchFormula(c_strConXScratchFirstYFormula, intFirstScratchRowIndex, intSecondScratchRowIndex), False)

        cell = rowSecond.Cell(VisCellIndices.visScratchA)
        VisioSupport.SetFormula(cell, GetExpandedConXScratchFormula(c_strConXScratchSecondAFormula, intFirstScratchRowIndex, intSecondScratchRowIndex), False)

        cell = rowSecond.Cell(VisCellIndices.visScratchX)
        VisioSupport.SetFormula(cell, GetExpandedConXScratchFormula(c_strConXScratchSecondXFormula, intFirstScratchRowIndex, intSecondScratchRowIndex), False)

        cell = rowSecond.Cell(VisCellIndices.visScratchY)
        VisioSupport.SetFormula(cell, GetExpandedConXScratchFormula(c_strConXScratchSecondYFormula, intFirstScratchRowIndex, intSecondScratchRowIndex), False)

    End Sub


    ''' <summary>
    ''' Classifies connection point lngIndex by the two diagonals of the shape's box. A missing row
    ''' or the exact centre gives ssUnknown.
    ''' </summary>
    Public Overrides Function GetShapeSide(ByVal lngIndex As Integer) As ProcessNavigatorConstants.ShapeSides
        Dim shpThis As Microsoft.Office.Interop.Visio.Shape = Source
        Dim dblX, dblY As Double
        Dim dblHeight As Double = Me.HeightInMillimeters
        Dim dblWidth As Double = Me.WidthInMillimeters
        Dim ssTempSide As ProcessNavigatorConstants.ShapeSides = ProcessNavigatorConstants.ShapeSides.ssUnknown

        If shpThis.RowExists(VisSectionIndices.visSectionConnectionPts, lngIndex, 0) Then


            dblX = shpThis.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngIndex, VisCellIndices.visCnnctX).Result(VisUnitCodes.visMillimeters)
            dblY = shpThis.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngIndex, VisCellIndices.visCnnctY).Result(VisUnitCodes.visMillimeters)

            ' Scaling puts the box on 0 to 1 in both directions: a point at 30 mm, 10 mm on a 60
            ' mm by 20 mm shape becomes 0.5, 0.5, the centre.
            Dim doubleX As Double = dblX / dblWidth
            Dim doubleY As Double = dblY / dblHeight

            'Test For Midpoint Offsets
            If doubleX = 0.5 AndAlso doubleY = 0.5 Then
                ' A centre point lies on no side

            Else
                'Test For the other 4 cases

                If doubleX >= doubleY AndAlso (doubleX <> doubleY OrElse doubleX > 0.5) Then

                    ' Here x is at least y, except diagonal points below the centre. So (1, 0.5)
                    ' and corner (1, 1) give ssRight, while (0.5, 0) and corner (1, 0) give
                    ' ssBottom.
                    If doubleX > 1 - doubleY Then
                        ssTempSide = ProcessNavigatorConstants.ShapeSides.ssRight
                    Else
                        ssTempSide = ProcessNavigatorConstants.ShapeSides.ssBottom
                    End If
                Else
                    ' Here (0.5, 1) and corner (0, 1) give sstop, while (0, 0.5) and corner (0,
                    ' 0), which fall to this branch, give ssLeft.
                    If doubleX >= 1 - doubleY Then
                        ssTempSide = ProcessNavigatorConstants.ShapeSides.sstop
                    Else
                        ssTempSide = ProcessNavigatorConstants.ShapeSides.ssLeft
                    End If
                End If

            End If

        End If

        Return ssTempSide

    End Function

    ''' <summary>
    ''' Level 2 and name Invoice give "L2: Invoice".
    ''' </summary>
    Public ReadOnly Property DisplayInListBox() As String
        Get
            DisplayInListBox = "L" & Level & ": " & Name
        End Get
    End Property

    Friend Overloads Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
        Dim dropPosition As System.Drawing.Point = objGeneratedMapPage.NextDropPosition
        Dim objDeliverableCopy As Deliverable

        Try
            ' Only a missing master for this deliverable's own style triggers the retry with the
            ' default deliverable tag name. A failure of the retry propagates.
            objDeliverableCopy = objGeneratedMapPage.CreateDeliverable(Me.Name, Me.Style, dropPosition.X, dropPosition.Y)
        Catch excDeliverableMasterNot As DeliverableMasterNotFoundException
            objDeliverableCopy = objGeneratedMapPage.CreateDeliverable(Me.Name, c_strDeliverableTagName, dropPosition.X, dropPosition.Y)
        End Try

        objDeliverableCopy.Format = Me.Format

        ' The copy, already placed and formatted, is handed to the other OutputTo overload.
        Me.OutputTo(objDeliverableCopy)

    End Sub

End Class
