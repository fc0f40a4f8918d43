Imports System.Drawing
Imports System.Math
Imports System.Web
Imports Microsoft.Office.Interop
Imports Renvarex.Infrastructure.Exceptions
Imports Renvarex.ProcessNavigator.Common.Constants
Imports Renvarex.ProcessNavigator.Common.Helper

Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase

#Region " Methods for adding off-page connectors upon removal of a connection to an element "
    ' Adds an off-page connector at the visio drawing to keep track of the removed link
    Friend Sub AddOldOffPageConnector(ByVal intType As trConnectedStatus, _
                                      ByVal strLabel As String, _
                                      ByVal strHyperlinkAddress As String, _
                                      ByVal strHyperlinkSubAddress As String)
        ' Save culture info
        Dim objCI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        ' Get the list separator
        Dim objTI As System.Globalization.TextInfo = objCI.TextInfo
        ' NumberFormatInfo object
        Dim objNFI As System.Globalization.NumberFormatInfo = objCI.NumberFormat
        ' TEMP off-page connector shape
        Dim objOffPageShape As Visio.Shape
        ' Off-page connector custom property name
        Dim objCustomPropertyName As String = Nothing
        ' Off-page connectors count variable
        Dim intOffPageConnectorsCount As Int16
        ' Off-page connector type
        Dim strOffPageConnectorType As String
        ' Select case based on the requested off-page connector type
        Select Case intType
            ' Each branch copies the per-type counter only for the limit check below. The
            ' field itself is read again to pick the slot and is then increased, and nothing
            ' changes it in between, so both reads see the same value. If intType matches
            ' neither case, the local count stays 0, so the check passes and a shape is still
            ' drawn, but no slot or property name is chosen later.
            Case trConnectedStatus.trInput
                ' The method only ever adds 1 to this counter and never lowers or resets it. Once
                ' eight input markers have been added, every later input request goes to the
                ' exception branch.
                intOffPageConnectorsCount = mintInputOffPageConnectorsCount
                strOffPageConnectorType = "input" 'DO NOT LOCALIZE
            ' Outputs have their own counter, so one deliverable can hold eight input and
            ' eight output markers independently, sixteen in total.
            Case trConnectedStatus.trOutput
                ' Only the counter for the requested type is compared with 8. An output request
                ' therefore throws once eight output markers exist, even when fewer than eight
                ' input markers have been added.
                intOffPageConnectorsCount = mintOutputOffPageConnectorsCount
                strOffPageConnectorType = "output" 'DO NOT LOCALIZE
        End Select
        ' Check if the off-page connectors already created is less than 8 input and output off page connectors for the current element
        If intOffPageConnectorsCount < 8 Then
            ' Add an off page connector to the page of the Visio drawing
            objOffPageShape = CType(Source.ContainingPage, Visio.IVPage).DrawRectangle(1, 1, 1, 1)
            ' Set the ShapeType propect to OffPageConnector
            VisioSupport.SetFormula(VisioSupport.GetOrMakeCustomProperty(objOffPageShape, "ShapeType", True, False), _
                                    "=""OffPageConnector""", _
                                    False)
            ' Size, margins and position are all set by formula from here on; the 1,1,1,1
            ' rectangle only gives a shape to write into. Numbers are built with the current
            ' culture's decimal separator and IF arguments with its list separator, so each
            ' formula is in the user's local syntax. On a culture with a comma decimal, for
            ' example, the size reads "=GUARD(4,0723 mm)" and the IF arguments are split by
            ' ";". GUARD keeps these cells from being replaced when the user moves or resizes
            ' the marker by hand.
            With objOffPageShape
                ' Set Height
                VisioSupport.SetFormula(.Cells(c_strHeightTagName), _
                            "=GUARD(4" & objNFI.NumberDecimalSeparator & _
                            "0723 mm)", _
                            False)
                ' Set Width
                VisioSupport.SetFormula(.Cells(c_strWidthTagName), _
                                        "=GUARD(4" & objNFI.NumberDecimalSeparator & _
                                        "0723 mm)", _
                                        False)
                ' Set Margins
                VisioSupport.SetFormula(.Cells("TopMargin"), "=0 pt", False)
                ' Zero margins on all four sides leave the whole 4.0723 mm square for the 6 pt
                ' label.
                VisioSupport.SetFormula(.Cells("LeftMargin"), "=0 pt", False)
                ' The margin formulas use whole point values with no decimal part. Unlike the
                ' Height and Width formulas above, they do not need the culture's decimal
                ' separator to be read correctly.
                VisioSupport.SetFormula(.Cells("BottomMargin"), "=0 pt", False)
                ' The margin and Char.Size formulas are not wrapped in GUARD, unlike the Height,
                ' Width, PinX and PinY formulas. These text settings therefore do not get the
                ' GUARD protection that the size and position cells have.
                VisioSupport.SetFormula(.Cells("RightMargin"), "=0 pt", False)
                ' Set the character size
                VisioSupport.SetFormula(.Cells("Char.Size"), "=6 pt", False)
                ' Add the hyperlink
                .AddHyperlink()
                ' AddHyperlink has to run first so that .Hyperlink has a hyperlink to write
                ' into. Address and SubAddress are stored as given, including empty strings.
                CType(.Hyperlink, Visio.IVHyperlink).Address = strHyperlinkAddress
                ' In Visio's hyperlink model, Address names the target document and SubAddress
                ' names a location inside it, such as a page. This hyperlink stays on the marker
                ' and is not copied to the deliverable shape.
                CType(.Hyperlink, Visio.IVHyperlink).SubAddress = strHyperlinkSubAddress
                ' Set the shape to double click to "go to the linked page"
                VisioSupport.SetDoubleClickActionGotoPage(objOffPageShape)
                ' Set the shape text
                .Text = strLabel
                ' Switch to the appropriate case
                Select Case intType
                    ' Every pin formula below refers to the deliverable's cells through
                    ' "Sheet.<ID>!", so the marker follows the deliverable when it is moved or
                    ' resized. Inputs fill the left half clockwise: slots 0–1 below, slots 2–5
                    ' up the left side from bottom to top, and slots 6–7 above.
                    Case trConnectedStatus.trInput
                        ' The counter is the slot index. The limit check above keeps it within
                        ' 0 to 7, so one of the eight cases always matches here.
                        Select Case mintInputOffPageConnectorsCount
                            ' Slot 0 sits below the deliverable, left of centre. In each IF,
                            ' the small-shape branch (Width under 18 mm, or Height under 15
                            ' mm) places the marker as if the shape were 18 mm by 15 mm,
                            ' measured from PinX − Width/2 and PinY − Height/2. Both branches
                            ' therefore give the same result at the threshold: 9 mm − 0.15 ×
                            ' 18 mm = 6.3 mm. Example: with Source PinX 100 mm and Width 40 mm
                            ' the marker's PinX is 100 − 6 = 94 mm; with Width 10 mm it is 100
                            ' − 5 + 6.3 = 101.3 mm. PinY is the same in both branches: half
                            ' the height below the pin, minus a further 2.75 mm.
                            Case 0
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+6" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "3 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "15))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI1"
                            ' Slot 1 is further left along the bottom, at 0.405 of the width
                            ' left of the pin. For small shapes the offset is 9 − 0.405 × 18 =
                            ' 1.71 mm from PinX − Width/2. Y is the same as slot 0.
                            Case 1
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+1" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "71 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "405))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI2"
                            ' Slot 2 is the first slot on the left side, 2.75 mm outside PinX
                            ' − Width/2 in both branches. Its Y is 0.48 of the height below
                            ' the pin. The small-shape offset, 7.5 − 0.48 × 15 = 0.3 mm,
                            ' matches at exactly 15 mm. Example: PinY 50 mm with Height 20 mm
                            ' gives 40.4 mm.
                            Case 2
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+0" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "3 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "48))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI3"
                            ' Slot 3 is on the left side, 0.17 of the height below the pin.
                            ' The small-shape offset is 7.5 − 0.17 × 15 = 4.95 mm.
                            Case 3
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+4" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "95 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "17))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI4"
                            ' Slot 4 mirrors slot 3 above the pin, at +0.17 of the height. The
                            ' small-shape offset is 7.5 + 2.55 = 10.05 mm.
                            Case 4
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+10" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "05 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "17))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI5"
                            ' Slot 5 is the top slot on the left side, at +0.48 of the height.
                            ' The small-shape offset is 7.5 + 7.2 = 14.7 mm.
                            Case 5
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+14" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "7 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "48))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI6"
                            ' Slot 6 sits above the deliverable, half the height over the pin
                            ' plus 2.75 mm in both branches, with X as in slot 1. For small
                            ' shapes this is 15 + 2.75 = 17.75 mm above PinY − Height/2.
                            Case 6
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+1" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "71 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "405))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+17" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI7"
                            ' Slot 7 is above, nearest the centre, with X as in slot 0. This
                            ' is the last input slot; after it the limit check rejects further
                            ' inputs.
                            Case 7
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+6" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "3 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX-Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "15))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+17" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCI8"
                        End Select
                        ' Increment the input off page connectors count
                        mintInputOffPageConnectorsCount += 1
                    ' Outputs mirror the inputs on the right half and also run clockwise:
                    ' slots 0–1 above, slots 2–5 down the right side from top to bottom, and
                    ' slots 6–7 below. The small-shape branch still measures from PinX −
                    ' Width/2, so the right-hand offsets include the assumed 18 mm width.
                    Case trConnectedStatus.trOutput
                        ' As with inputs, the limit check keeps this counter within 0 to 7.
                        Select Case mintOutputOffPageConnectorsCount
                            ' Slot 0 is above, right of centre at +0.15 of the width. The
                            ' small-shape offset is 9 + 2.7 = 11.7 mm. Example: PinX 100 mm
                            ' with Width 40 mm gives 106 mm. Y is the same as input slots 6
                            ' and 7.
                            Case 0
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+11" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "7 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "15))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+17" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO1"
                            ' Slot 1 is above, at +0.405 of the width. The small-shape offset
                            ' is 9 + 7.29 = 16.29 mm.
                            Case 1
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+16" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "29 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "405))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+17" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO2"
                            ' Slot 2 is the first slot on the right side, 2.75 mm outside PinX
                            ' + Width/2. The small-shape offset of 20.75 mm equals 18 + 2.75,
                            ' so both branches agree at 18 mm. Its Y is +0.48 of the height,
                            ' as for input slot 5.
                            Case 2
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+20" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+14" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "7 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "48))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO3"
                            ' Slot 3 is on the right side, at +0.17 of the height, as for
                            ' input slot 4.
                            Case 3
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+20" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+10" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "05 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY+Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "17))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO4"
                            ' Slot 4 is on the right side, at −0.17 of the height, as for
                            ' input slot 3.
                            Case 4
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+20" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+4" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "95 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "17))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO5"
                            ' Slot 5 is the bottom slot on the right side, at −0.48 of the
                            ' height, as for input slot 2.
                            Case 5
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+20" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5+2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+0" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "3 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "48))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO6"
                            ' Slot 6 is below, at +0.405 of the width. Y is the same as input
                            ' slots 0 and 1.
                            Case 6
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+16" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "29 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "405))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO7"
                            ' Slot 7 is below, nearest the centre at +0.15 of the width. This
                            ' is the last output slot.
                            Case 7
                                ' Set PinX
                                VisioSupport.SetFormula(.Cells("PinX"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Width < 18 mm" & _
                                                        objTI.ListSeparator & _
                                                        "(Sheet." & _
                                                        Source.ID & _
                                                        "!PinX-(Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))+11" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "7 mm" & _
                                                        objTI.ListSeparator & _
                                                        "Sheet." & Source.ID & _
                                                        "!PinX+Sheet." & _
                                                        Source.ID & _
                                                        "!Width*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "15))", _
                                                        False)
                                ' Set PinY
                                VisioSupport.SetFormula(.Cells("PinY"), _
                                                        "=GUARD(IF(Sheet." & _
                                                        Source.ID & _
                                                        "!Height < 15 mm" & _
                                                        objTI.ListSeparator & _
                                                        " (Sheet." & _
                                                        Source.ID & _
                                                        "!PinY-(Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5))-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm" & _
                                                        objTI.ListSeparator & _
                                                        " Sheet." & Source.ID & _
                                                        "!PinY-Sheet." & _
                                                        Source.ID & _
                                                        "!Height*" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "5-2" & _
                                                        objNFI.NumberDecimalSeparator & _
                                                        "75 mm))", _
                                                        False)
                                ' Set custom property name
                                objCustomPropertyName = "OPCO8"
                        End Select
                        ' Increment the output off page connectors count
                        mintOutputOffPageConnectorsCount += 1
                End Select
            End With
            ' Set the connected element custom property name
            If objCustomPropertyName <> "" Then
                ' This writes the marker's GUID into the numbered OPCI or OPCO property on the
                ' deliverable shape. The next statement writes Me.UniqueID onto the marker, so
                ' each side can find the other. visGetOrMakeGUID creates a GUID on the new
                ' shape if it has none yet. objCustomPropertyName stays Nothing when intType
                ' matched no case; VB compares Nothing as equal to "", so that path skips this
                ' write but still tags the marker.
                VisioSupport.SetFormula(VisioSupport.GetOrMakeCustomProperty(Source, objCustomPropertyName, True, False), _
                                        "=""" & objOffPageShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID) & """", _
                                        False)
            End If
            ' Set the connected element custom property value
            VisioSupport.SetFormula(VisioSupport.GetOrMakeCustomProperty(objOffPageShape, c_strDeliverableTagName, True, False), _
                                    "=""" & Me.UniqueID & """", _
                                    False)
        Else
            ' This is reached when the counter for the requested type has already reached 8.
            ' The check runs before DrawRectangle, so no shape is added and neither counter
            ' changes.
            Dim x As New TooManyOffPageConnectorsException("An attempt has been made to add more than 8 off-page connectors to " & Name)
            ' The exception message includes the deliverable's Name. When this throw happens,
            ' nothing has been drawn and neither counter has changed. A caller that catches the
            ' exception therefore finds the drawing and the counters as they were before the call.
            Throw x
        End If
    End Sub
#End Region

End Class
