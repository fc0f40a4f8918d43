Imports System.IO
Imports System.IO.Packaging
Imports Renvarex.DataAccess.VisioFileInterface
Imports Xunit

' Part 009: load-time instructions written into a drawing's SolutionXML without Visio, and the
' shape data read from the package.
Public Class VisioFileInterfaceTests
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx009_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The page shape has UniqueID ...B1 and points at master 2. It overrides Owner's value with
    ''' Ann, deletes the inherited Phase row with Del="1", and adds a row named Local that the
    ''' master lacks.
    ''' </summary>
    Private Const Shape As String = "<Shape ID=""1"" UniqueID=""{00000000-0000-0000-0000-0000000000B1}"" Master=""2""><Section N=""Property""><Row N=""Owner""><Cell N=""Value"" V=""Ann""/></Row><Row N=""Phase"" Del=""1""/><Row N=""Local""><Cell N=""Value"" V=""L""/></Row></Section></Shape>"
    ''' <summary>
    ''' The master shape defines Owner (empty value, label Owner, type 0, Invisible 1), Phase (label
    ''' only) and Cost (value 5, type 7). The page shape's rows are merged over these.
    ''' </summary>
    Private Const MasterShape As String = "<Shape ID=""5""><Section N=""Property""><Row N=""Owner""><Cell N=""Value"" V=""""/><Cell N=""Label"" V=""Owner""/><Cell N=""Type"" V=""0""/><Cell N=""Invisible"" V=""1""/></Row><Row N=""Phase""><Cell N=""Label"" V=""Phase""/></Row><Row N=""Cost""><Cell N=""Value"" V=""5""/><Cell N=""Type"" V=""7""/></Row></Section></Shape>"

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    <Fact>
    Public Sub QueuedInstructionsAreSavedIntoThePackageAndReadBack()
        Dim file As String = Path.Combine(mFolder, "map.vsdx")
        WritePackage(file, "application/vnd.ms-visio.drawing.main+xml", Shape, MasterShape)

        ' With the third argument False, the package is opened as it stands. The later tests pass
        ' True, which converts a template package to a drawing.
        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, False)
            Dim ltp As New LoadTimeProcessingInterface(visioFile)
            ' The replacement text carries XML-special characters and a non-ASCII letter, so
            ' reading it back checks that both are escaped and decoded. True is the case-sensitive
            ' flag that is asserted later.
            ltp.AddReplaceHyperlink("old.vsdx", "new <é>.vsdx", True)
            ' Read back, the connector reports its type 2, the hyperlink address, the sub-address
            ' and the unique id in the same order as they were passed.
            ltp.AddOldOffPageConnector(2, "1", "other.vsdx", "Page-2", "{D}")
            ltp.AddLockForApproval()
            ' Save returns 1 after three queued instructions and 0 later when nothing new is
            ' queued, so the result does not count instructions one by one.
            Assert.Equal(1, ltp.Save(visioFile))
        End Using

        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, False)
            ' The only SolutionXML in the package has a Map element, and the interface reports
            ' that as the document type.
            Assert.Equal("Map", visioFile.PNDocumentTypeString)
            ' The saved time equals the modified timestamp the builder writes into the core
            ' properties. It is compared in UTC because that timestamp carries a Z suffix.
            Assert.Equal(New Date(2020, 1, 2, 3, 4, 5, DateTimeKind.Utc), visioFile.VisioTimeSavedDate.ToUniversalTime())
            Dim ltp As New LoadTimeProcessingInterface(visioFile)
            Dim link As ReplaceHyperlinkLTPItem = Assert.Single(ltp.ReadReplaceHyperlinks())
            Assert.Equal("new <é>.vsdx", link.Replace)
            Assert.True(link.CaseSensitive)
            ' The first old connector queues a clear of the map's connectors ahead of it.
            Dim connectors = ltp.ReadOffPageConnectors().Children
            Assert.IsType(Of ClearOffPageConnectorsLTPItem)(connectors(0))
            Dim connector = Assert.IsType(Of AddOldOffPageConnectorLTPItem)(connectors(1))
            ' The numeric type is compared through ToString, so one string array can hold all four
            ' expected values.
            Assert.Equal({"2", "other.vsdx", "Page-2", "{D}"}, {connector.Type.ToString(), connector.HyperlinkAddress, connector.HyperlinkSubAddress, connector.UniqueId})
            ' Only a lock was queued, so the lock list has one entry and the unlock list is empty.
            Assert.Single(ltp.ReadLockForApproval())
            Assert.Empty(ltp.ReadUnLockForApproval())
            ' Nothing new: the file already holds these instructions.
            Assert.Equal(0, ltp.Save(visioFile))
        End Using
    End Sub

    <Fact>
    Public Sub ShapeDataMergesTheMasterRowsWithTheShapeRows()
        Dim file As String = Path.Combine(mFolder, "merge.vsdx")
        WritePackage(file, "application/vnd.ms-visio.drawing.main+xml", Shape, MasterShape)

        ' Read access is enough here, since properties are only read.
        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.Read, False)
            ' The first argument is the PageSheet UniqueID and the second is the shape's UniqueID,
            ' both as the builder and the Shape constant write them.
            Dim props = visioFile.PropertiesInterface.GetProperties("{00000000-0000-0000-0000-0000000000AA}", "{00000000-0000-0000-0000-0000000000B1}")
            ' Master row Cost untouched, Owner merged after it, Phase deleted by the shape, Local the shape's own.
            Assert.Equal({"Cost", "Owner", "Local"}, props.Select(Function(p) p.Name).ToArray())
            ' Owner takes Ann from the shape, its description from the master's Label cell, and
            ' Visible False from the master's Invisible cell of 1.
            Dim owner = props(1)
            Assert.Equal("Ann", owner.Value)
            Assert.Equal("Owner", owner.Description)
            Assert.Equal(False, owner.Visible)
            ' Cost comes only from the master, so its DataType is the master's Type cell value of
            ' 7.
            Assert.Equal(7, props.First().DataType)
        End Using
    End Sub

    <Fact>
    Public Sub ACopiedTemplateBecomesADrawingWithNewShapeIDs()
        Dim file As String = Path.Combine(mFolder, "new.vsdm")
        ' The .vsdm package is given the macro-enabled template content type.
        WritePackage(file, "application/vnd.ms-visio.template.macroEnabled.main+xml", Shape, MasterShape)

        ' True makes the interface convert the template copy into a drawing as it opens.
        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, True)
            Dim ltp As New LoadTimeProcessingInterface(visioFile)
            ltp.AddGeneratePageFromCatalogue("cat.xml", "F1", "P1")
            ltp.Save(visioFile)
        End Using

        ' The raw package is opened directly so that the content type, relationships and page XML
        ' can be checked without the interface.
        Using package As Package = Package.Open(file, FileMode.Open, FileAccess.Read)
            Dim document = package.GetPart(New Uri("/visio/document.xml", UriKind.Relative))
            ' The template content type is replaced by the matching macro-enabled drawing type.
            Assert.Equal("application/vnd.ms-visio.drawing.macroEnabled.main+xml", document.ContentType)
            Assert.Single(document.GetRelationshipsByType("http://schemas.microsoft.com/visio/2010/relationships/pages"))
            Dim page As String = New StreamReader(package.GetPart(New Uri("/visio/pages/page1.xml", UriKind.Relative)).GetStream()).ReadToEnd()
            ' The original shape's UniqueID ends in B1. Its absence from the page XML shows the
            ' shape was given a new ID during the conversion.
            Assert.DoesNotContain("0000000000B1", page)
        End Using
        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.Read, False)
            ' Catalogue instructions nest three deep (catalogue, file, page), and each level is
            ' read from the one above it.
            Dim page = New LoadTimeProcessingInterface(visioFile).ReadGenerateFromCatalogue().Single().ReadGenerateFileFromCatalogue().Single().ReadGeneratePageFromCatalogue().Single()
            Assert.Equal("P1", page.PageRef)
        End Using
    End Sub

    <Fact>
    Public Sub AQueuedCatalogueKeepsItsFileNameAndFileReference()
        Dim file As String = Path.Combine(mFolder, "catalogue.vsdx")
        WritePackage(file, "application/vnd.ms-visio.drawing.main+xml", Shape, MasterShape)

        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, False)
            Dim ltp As New LoadTimeProcessingInterface(visioFile)
            ' The file name has a space and a non-ASCII letter, and both references use umlauts
            ' and ß, so the round trip checks encoding at each level.
            ltp.AddGeneratePageFromCatalogue("/maps/Café catalogue.xml", "Übersicht", "Größe")
            ltp.Save(visioFile)
        End Using
        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.Read, False)
            Dim catalogue = New LoadTimeProcessingInterface(visioFile).ReadGenerateFromCatalogue().Single()
            Assert.Equal("/maps/Café catalogue.xml", catalogue.CatalogueFileName)
            Assert.Equal("Übersicht", catalogue.ReadGenerateFileFromCatalogue().Single().FileRef)
            Assert.Equal("Größe", catalogue.ReadGenerateFileFromCatalogue().Single().ReadGeneratePageFromCatalogue().Single().PageRef)
        End Using
    End Sub

    <Fact>
    Public Sub ADrawingCopiedAsATemplateKeepsItsContentType()
        Dim file As String = Path.Combine(mFolder, "copy.vsdx")
        ' This is a drawing, not a template, so a copy opened with True has no content type to
        ' change.
        WritePackage(file, "application/vnd.ms-visio.drawing.main+xml", Shape, MasterShape)

        ' Opening and disposing at once runs only the copy handling, with no instructions queued.
        VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, True).Dispose()

        Using package As Package = Package.Open(file, FileMode.Open, FileAccess.Read)
            Assert.Equal("application/vnd.ms-visio.drawing.main+xml", package.GetPart(New Uri("/visio/document.xml", UriKind.Relative)).ContentType)
        End Using
    End Sub

    <Fact>
    Public Sub ATemplateThatFailsToCopyIsNotLeftOpen()
        ' Opening this macro-enabled template with True triggers the conversion step that fails
        ' here.
        Dim file As String = Path.Combine(mFolder, "broken.vsdm")
        WritePackage(file, "application/vnd.ms-visio.template.macroEnabled.main+xml", Shape, MasterShape)
        ' The app properties hold no TimeEdited property to set.
        Using package As Package = Package.Open(file, FileMode.Open, FileAccess.ReadWrite)
            Using writer As New StreamWriter(package.GetPart(New Uri("/docProps/app.xml", UriKind.Relative)).GetStream(FileMode.Create))
                ' FileMode.Create truncates the part, so the app properties are replaced by an
                ' empty Properties element.
                writer.Write("<Properties xmlns=""http://schemas.openxmlformats.org/officeDocument/2006/extended-properties""/>")
            End Using
        End Using

        ' A lambda is needed because the call returns a value. Any exception type is accepted.
        Assert.ThrowsAny(Of Exception)(Function() VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, True))

        ' FileShare.None succeeds only if no other handle still holds the file, which shows the
        ' failed call let go of the package.
        Using package As Package = Package.Open(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub

    <Fact>
    Public Sub AnXmlDrawingKeepsItsInstructionsAndShapeData()
        Dim file As String = Path.Combine(mFolder, "old.vdx")
        ' A single-file XML drawing in the 2003 schema. Its master 2 gives Owner a label, and its
        ' page shape overrides only the value.
        IO.File.WriteAllText(file,
            "<?xml version=""1.0"" encoding=""utf-8""?><VisioDocument xmlns=""http://schemas.microsoft.com/visio/2003/core"">" &
            "<DocumentProperties><TimeSaved>2019-05-06T07:08:09</TimeSaved></DocumentProperties>" &
            "<Masters><Master ID=""2""><Shapes><Shape ID=""5""><Prop NameU=""Owner"" ID=""1""><Value>x</Value><Label>Owner</Label></Prop></Shape></Shapes></Master></Masters>" &
            "<Pages><Page ID=""0""><PageSheet UniqueID=""{P}""/><Shapes><Shape ID=""1"" UniqueID=""{S}"" Master=""2""><Prop NameU=""Owner"" ID=""1""><Value>Ann</Value></Prop></Shape></Shapes></Page></Pages>" &
            "<SolutionXML Name=""Process Navigator""><Map><Version>21</Version></Map></SolutionXML></VisioDocument>")

        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.ReadWrite, False)
            ' An XML drawing is served by this subtype of the interface, not by the package
            ' reader.
            Assert.IsType(Of DataDiagramVisioFileInterface)(visioFile)
            ' The TimeSaved text has no zone suffix, so it is compared as written, without the UTC
            ' conversion used for the package.
            Assert.Equal(New Date(2019, 5, 6, 7, 8, 9), visioFile.VisioTimeSavedDate)
            ' Here too the arguments are the PageSheet UniqueID and the shape's UniqueID.
            Dim owner = visioFile.PropertiesInterface.GetProperties("{P}", "{S}").Single()
            ' As in the package case, the value comes from the shape and the label from its
            ' master.
            Assert.Equal({"Ann", "Owner"}, {owner.Value, owner.Description})
            Dim ltp As New LoadTimeProcessingInterface(visioFile)
            ltp.AddDisplayProperties("display")
            ltp.Save(visioFile)
        End Using
        Using visioFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(file, FileAccess.Read, False)
            Assert.Equal("display", New LoadTimeProcessingInterface(visioFile).ReadDisplayProperties().Single().Action)
        End Using
    End Sub
End Class
