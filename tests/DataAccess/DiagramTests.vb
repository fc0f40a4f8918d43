Imports System.IO
Imports Renvarex.DataAccess.Entities.Diagram
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 011: one diagram model over a drawing, through Visio while it is open there and through
' the file (Aspose engine) otherwise, as 012's DocumentBase.DataAccessDocument picks them.
Public Class DiagramTests
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx011_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    <Fact>
    Public Sub ShapeDataIsReadAndWrittenThroughEitherEngine()
        Dim file As String = Path.Combine(mFolder, "map.vsdx")
        ' A running Visio instance builds the source drawing, and Documents.Add with an empty
        ' string gives a blank drawing rather than one made from a template.
        Dim app As New Visio.Application
        Dim visioDocument As Visio.Document = app.Documents.Add("")
        Dim master As Visio.Master = visioDocument.Masters.Add()
        master.Name = "Activity"
        master.NameU = "Activity"
        Dim masterShape As Visio.Shape = master.DrawRectangle(0, 0, 1, 1)
        ' The row, its label and a default value go on the master. The dropped instance then
        ' overrides only the value, which the label check after the reload depends on.
        masterShape.AddNamedRow(SectionIndices.SectionProp, "Owner", RowTags.Default)
        ' A cell formula is a ShapeSheet expression, so a text value needs its own quotes. The
        ' doubled quotes in the VB literal produce the formula "Bob".
        masterShape.Cells("Prop.Owner").Formula = """Bob"""
        masterShape.Cells("Prop.Owner.Label").Formula = """Owner"""
        Dim shape As Visio.Shape = visioDocument.Pages(1).Drop(master, 2, 2)
        shape.Cells("Prop.Owner").Formula = """Ann"""
        ' The SolutionXML element is set so that the saved file carries it, and the reload through
        ' the file engine can then assert that it exists.
        visioDocument.SolutionXMLElement("Process Navigator") = "<SolutionXML Name=""Process Navigator""><Map><Version>21</Version></Map></SolutionXML>"

        ' Over the open Visio document, the model works through Visio itself. SaveAs writes the
        ' package that the second engine opens.
        Using document As Document = Document.CreateInstance(visioDocument)
            Dim diagramShape As Shape = document.Pages(1).Shapes(1)
            Assert.Equal("Activity", diagramShape.Master.NameU)
            Assert.Equal("Ann", diagramShape.Cells("Prop.Owner").ResultStr(""))
            document.SaveAs(file)
        End Using
        visioDocument.Close()

        ' Given a path rather than a Visio document, the same model reads the saved package
        ' without Visio.
        Using document As Document = Document.CreateInstance(file)
            Assert.True(document.SolutionXMLElementExists("Process Navigator"))
            Dim diagramShape As Shape = document.Pages(1).Shapes(1)
            Assert.Equal("Ann", diagramShape.Cells("Prop.Owner").ResultStr(""))
            ' The label is the master's: the shape row only overrides the value.
            Assert.Equal("Owner", diagramShape.CellsSRC(SectionIndices.SectionProp, 0, CellIndices.CustPropsLabel).ResultStr(""))
            ' The new value holds quote characters. Reopening the file and comparing the raw
            ' string checks that they survive Save and reload unchanged.
            diagramShape.Cells("Prop.Owner").SetValueAsString("Zoe ""Z""")
            document.Save()
        End Using
        ' A fresh instance proves the value comes from what Save wrote, not from state kept in
        ' memory.
        Using document As Document = Document.CreateInstance(file)
            Assert.Equal("Zoe ""Z""", document.Pages(1).Shapes(1).Cells("Prop.Owner").ResultStr(""))
        End Using
    End Sub

    <Fact>
    Public Sub AFractionalPercentageKeepsItsDecimalsThroughTheFileEngine()
        Dim file As String = Path.Combine(mFolder, "percent.vsdx")
        Dim app As New Visio.Application
        Dim visioDocument As Visio.Document = app.Documents.Add("")
        ' The rectangle is drawn directly, with no master, so the percentage row exists only in
        ' this shape.
        Dim shape As Visio.Shape = visioDocument.Pages(1).DrawRectangle(0, 0, 1, 1)
        shape.AddNamedRow(SectionIndices.SectionProp, "Share", RowTags.Default)
        shape.Cells("Prop.Share").Formula = "12.5%"
        visioDocument.SaveAs(file)
        visioDocument.Close()

        Using document As Document = Document.CreateInstance(file)
            Dim cell As Cell = document.Pages(1).Shapes(1).Cells("Prop.Share")
            ' The file engine is expected to render the percentage with four decimals. Result in
            ' number units gives the fraction, so 12.5% reads as 0.125.
            Assert.Equal("12.5000%", cell.ResultStr(""))
            Assert.Equal(0.125, cell.Result(UnitCodes.Number))
        End Using
    End Sub
End Class
