Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports Aspose.Diagram.Saving
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.Exceptions.Diagram
Imports Renvarex.Infrastructure.System_Collections_Extensions
Imports Microsoft.Win32
Imports Renvarex.DataAccess.Entities

Namespace Diagram.Implementations
    Friend NotInheritable Class AsposePage
        Inherits Renvarex.DataAccess.Entities.Diagram.Page

        ''' <summary>
        ''' A custom frameset template marks where the frame source goes with this token. It is
        ''' swapped for SVG_HTML_LINK_FORMATSTRING after the braces are doubled.
        ''' </summary>
        Private Const VIS_SAW_FILE As String = "##VIS_SAW_FILE##"
        ''' <summary>
        ''' {0} takes the export file name without its extension. For example, "report.html" gives
        ''' "report_files/main_2.html".
        ''' </summary>
        Private Const SVG_HTML_LINK_FORMATSTRING As String = "{0}_files/main_2.html"
        ''' <summary>
        ''' Used when no custom template is set in the registry. The doubled quotes are VB string
        ''' escapes, and {0} is filled like SVG_HTML_LINK_FORMATSTRING.
        ''' </summary>
        Private Const FRAMESETHTML_FORMATSTRING_DEFAULT As String = "<html><head></head><frameset rows=""*"" border=""0"" framespacing=""0"" frameborder=""0""><frame name=""main"" id=""main"" src=""{0}_files/main_2.html""></frameset></html>"

        Private _page As Aspose.Diagram.Page

        Private _document As AsposeDocument

        Private _pageCollection As Aspose.Diagram.PageCollection

        Private _svgNS As XNamespace = CType("http://www.w3.org/2000/svg", XNamespace)
        Private _xlinkNS As XNamespace = CType("http://www.w3.org/1999/xlink", XNamespace)
        Private _visioNS As XNamespace = CType("http://schemas.microsoft.com/visio/2003/SVGExtensions/", XNamespace)

        Friend Sub New(ByVal page As Aspose.Diagram.Page, ByVal document As AsposeDocument, ByVal pageCollection As Aspose.Diagram.PageCollection)
            _page = page
            _document = document
            _pageCollection = pageCollection
        End Sub

        ''' <summary>
        ''' Only ".html" and ".svg", in any case, do anything; other extensions return without
        ''' writing. Every failure reaches the caller as an ExportDataAccessException.
        ''' </summary>
        Public Overloads Overrides Sub Export(ByVal fileName As String)
            Dim extension = Path.GetExtension(fileName).ToLower
            Try
                Select Case extension
                    Case ".html"
                        Dim pathName = Path.GetDirectoryName(fileName)
                        Dim fileNameNoExt = Path.GetFileNameWithoutExtension(fileName)
                        ' For example, "C:\out\report.html" gives the folder
                        ' "C:\out\report_files".
                        Dim folderName = Path.Combine(pathName, String.Format("{0}_files", fileNameNoExt))
                        Try
                            If Not Directory.Exists(folderName) Then
                                Directory.CreateDirectory(folderName)
                            End If
                            ' Index is 1-based, so the first page writes svg_1.svg and svg_1.html.
                            Dim pageIndex = Me.Index
                            ' Export this page to folderName\svg_{index}.svg, and create a simple HTML wrapper.
                            Dim svgFileName = String.Format("{0}\svg_{1}.svg", folderName, pageIndex)
                            ' False marks frameset export, so relative links get a "../" prefix to
                            ' reach back out of the _files folder.
                            Me.ExportSVG(svgFileName, False)
                            File.WriteAllText(String.Format("{0}\svg_{1}.html", folderName, pageIndex), String.Format("<html><head></head><body style=""margin:10;""><object width=""100%"" height=""100%"" id=""SVGViewer1"" data=""svg_{0}.svg"" type=""image/svg+xml"" VIEWASTEXT><DIV id=""RasterDiv""><div class=""svgmessage"">This page requires an SVG viewer.<br><br>See the World Wide Web Consortium (W3C) Web site for more information on SVG and available viewers.</div></div></object></body></html>", pageIndex))

                            ' Create main_2.html frames page.
                            File.WriteAllText(folderName + "\main_2.html", String.Format("<html><head></head><frameset id=""frmstOuter"" cols=""*""><frame src=""svg_{0}.html"" name=""frmDrawing"" title=""This frame contains the pages of your drawing."" marginheight=""10"" marginwidth=""10"" frameborder=""0"" ></frameset></html>", pageIndex))
                        Catch ex As UnauthorizedAccessException
                            Throw New ExportDataAccessException(String.Format("The target folder of the HTML export, Or one Of its Sub-folders, For the file {0} already exists And Is read-only. Check the folder permissions And read-only status.", fileName), fileName)
                        End Try
                        Try
                            ' Written only after the _files folder is complete. A failure there
                            ' throws before this top-level file is created.
                            File.WriteAllText(fileName, String.Format(GetFramesetHTMLFormatString(), fileNameNoExt))

                        Catch ex As UnauthorizedAccessException
                            Throw New ExportDataAccessException($"The target of the HTML export {fileName} already exists And Is read-only. Check the folder permissions And read-only status.{Environment.NewLine}This condition can also occur In Visio 2003 When Track Markup Is turned On.", fileName)
                        Catch ex As IOException
                            Throw New ExportDataAccessException($"The target of the HTML export {fileName} already exists And Is read-only. Check the folder permissions And read-only status.{Environment.NewLine}This condition can also occur In Visio 2003 When Track Markup Is turned On.", fileName)
                        End Try
                    Case ".svg"
                        ' Export just this page to SVG.
                        ExportSVG(fileName, True)
                End Select
            Catch ex As ExportDataAccessException
                ' Rethrown unchanged so the specific messages above are not replaced by the
                ' generic one below.
                Throw
            Catch ex As Exception
                Throw New ExportDataAccessException(String.Format("Visio has reported an unanticipated exception When exporting To {0}", fileName), fileName)
            End Try
        End Sub

        ''' <summary>
        ''' The registry value, when present, is the path of an HTML template file. Its text is
        ''' turned into a format string with {0} as the file name without extension.
        ''' </summary>
        Private Function GetFramesetHTMLFormatString() As String
            Dim formatString As String
            Dim frameSet = GetRegistryValue(Of String)(Registry.CurrentUser, "Software\Renvarex\Process Navigator\Analyst Edition", "HTML Frameset", Nothing)
            If frameSet IsNot Nothing Then
                Dim fileText As New StringBuilder(File.ReadAllText(frameSet))
                ' Doubling the braces keeps literal braces in the template from being read as
                ' format items by String.Format. This must happen before the token swap, or the
                ' {0} in the link would be doubled too.
                fileText.Replace("{", "{{")
                fileText.Replace("}", "}}")

                fileText.Replace(VIS_SAW_FILE, SVG_HTML_LINK_FORMATSTRING)
                formatString = fileText.ToString
            Else
                formatString = FRAMESETHTML_FORMATSTRING_DEFAULT
            End If
            Return formatString
        End Function

        ''' <summary>
        ''' Gets a specified Windows Registry value from the given hive.
        ''' Automatically corrects for differences between 32- and 64-bit machines.
        ''' </summary>
        ''' <typeparam name="T">The specified return type</typeparam>
        ''' <param name="hive">The registry hive to read from</param>
        ''' <param name="subKey">The subkey</param>
        ''' <param name="valueName">The name of the value to get</param>
        ''' <param name="defaultValue">The default value to return, in case it doesn't exist</param>
        ''' <returns>The Registry Value</returns>
        Protected Shared Function GetRegistryValue(Of T)(ByVal hive As RegistryKey, ByVal subKey As String, ByVal valueName As String, Optional ByVal defaultValue As T = Nothing) As T
            ' Returns defaultValue when neither key opens. GetValue also returns defaultValue when
            ' the key exists but has no such value name.
            Dim regKey = hive.OpenSubKey(subKey)
            ' Account for running under a 32-bit environment.
            If regKey Is Nothing Then
                ' The Wow6432Node path is tried only when the direct subkey is missing.
                regKey = hive.OpenSubKey(Strings.Replace(subKey, "SOFTWARE\", "SOFTWARE\Wow6432Node\", Compare:=CompareMethod.Text))
            End If
            If regKey IsNot Nothing Then
                Using regKey
                    Return CType(regKey.GetValue(valueName, defaultValue), T)
                End Using
            Else
                Return defaultValue
            End If
        End Function

        Private Sub ExportSVG(ByVal fileName As String, ByVal directExport As Boolean)
            ' Aspose page indexes are zero-based while Index is 1-based, hence Index - 1. Aspose
            ' writes the file first, and it is then reloaded and rewritten in place.
            _document.Export(fileName, New SVGSaveOptions With {.PageIndex = Index - 1, .Quality = 100})
            Dim svgDoc = XDocument.Load(fileName)
            Dim width = svgDoc.Root.Attribute("width").Value
            ' The "pt" unit is stripped so viewBox gets plain numbers. For example, "612pt" by
            ' "792pt" gives viewBox "0 0 612 792".
            If width.EndsWith("pt") Then width = width.Substring(0, width.Length - 2)
            Dim height = svgDoc.Root.Attribute("height").Value
            If height.EndsWith("pt") Then height = height.Substring(0, height.Length - 2)
            svgDoc.Root.Add(New XAttribute("viewBox", String.Format("0 0 {0} {1}", width, height)))
            'See below for an explanation as to why this is element is different from earlier versions.
            Dim sContentGroupElement = svgDoc.Root.Elements(_svgNS + "g").First(Function(g) g.Attribute("id") IsNot Nothing AndAlso g.Attribute("id").Value = "SContent").Element(_svgNS + "g")
            ' Replaces whatever transform the export wrote with an identity scale. The attribute
            ' must already exist.
            sContentGroupElement.Attribute("transform").Value = "scale(1)"

            'Unlike the old version, Aspose adds one additional group containing the page
            'shapes above the hyperlink processing that must be omitted to preserve group indexing
            Dim backgroundShapesContainerXElement = sContentGroupElement.Elements(_svgNS + "g").Last()
            backgroundShapesContainerXElement.Add(New XAttribute(_visioNS + "groupContext", "foregroundPage"))

            'As of Aspose 17.1 (probably some earlier as well) tri-state checkboxes in the SVG output are indicated by
            'svg->a->g->svg (the Visio svg group node), of which the outer svg has a mID (master ID) of *zero*, so IDs
            'are assigned based on the position of each element at that level
            Dim allMasterBackedShapeElements = backgroundShapesContainerXElement.Elements(_svgNS + "a")
            ResetHyperlinks(allMasterBackedShapeElements, svgDoc.Root, directExport)
            'After aText stuff is updated, AddShapeData
            For Each groupElement In backgroundShapesContainerXElement.Elements(_svgNS + "g").Concat(
                                    allMasterBackedShapeElements.Elements(_svgNS + "g"))
                Me.AddShapeData(groupElement, CType(Shapes, AsposeShapes))
            Next
            svgDoc.Save(fileName)
        End Sub

        ''' <summary>
        ''' Each anchor's shape is found through the visio:mID of its first g child. A missing mID,
        ''' or an ID not in Shapes, throws.
        ''' </summary>
        Private Sub ResetHyperlinks(ByVal aElements As IEnumerable(Of XElement), ByVal localMenusContainerXElement As XElement, ByVal directExport As Boolean)
            For Each aElement In aElements
                Dim mID = CInt(aElement.Element(_svgNS + "g").Attribute(_visioNS + "mID").Value)
                Dim currentShape = CType(Shapes.ItemFromID(mID), AsposeShape)
                ' Any count other than one takes the menu path. A shape with no hyperlinks still
                ' gets an empty menu, and its anchor is pointed at it.
                If currentShape.Hyperlinks.Count = 1 Then
                    ResetAnchorElement(aElement, currentShape.Hyperlinks(0), directExport)
                Else
                    'Multi-hyperlink case -  get or create a local menu "svg" element in SVG as placeholder for this ID
                    Dim existingLocalMenusSvgXElement = localMenusContainerXElement.Elements(_svgNS + "g").FirstOrDefault(
                        Function(g) g.Attribute(_visioNS + "groupContext") IsNot Nothing AndAlso String.Compare(g.Attribute(_visioNS + "groupContext").Value, "localMenu", True) = 0)
                    'TEMPLATE: <g id="LocalMenus" visGroupContext="localMenu"/> in top-most svg element
                    If existingLocalMenusSvgXElement Is Nothing Then
                        existingLocalMenusSvgXElement = New XElement(_svgNS + "g",
                                                                   New XAttribute("id", "LocalMenus"),
                                                                   New XAttribute(_visioNS + "groupContext", "localMenu"))
                        localMenusContainerXElement.Add(existingLocalMenusSvgXElement)
                    End If
                    ' For example, mID 4 gives "xlinkMenu4". Every anchor with that mID uses this
                    ' one menu.
                    Dim menuSpecificID = "xlinkMenu" & CStr(mID)
                    ' Associate anchor with local menu svg elements. All anchors for a given mID will "share" (i.e. add themselves to) the *same*
                    ' "svg" element even though there is >= instance of that mID on the page.
                    'TEMPLATE: <svg xlink:href="#xlinkMenu4" /> ("a" element)
                    Dim menuSpecificSvgXElement = existingLocalMenusSvgXElement.Elements(_svgNS + "g").Elements(_svgNS + "svg").FirstOrDefault(Function(svg) svg.Attribute("id") IsNot Nothing AndAlso CStr(svg.Attribute("id")) = menuSpecificID)
                    ' Create the svg element if there is none for this ID yet.
                    If menuSpecificSvgXElement Is Nothing Then
                        menuSpecificSvgXElement = New XElement(_svgNS + "svg",
                                               New XAttribute("id", menuSpecificID),
                                               New XAttribute("style", "visibility:hidden"))
                        existingLocalMenusSvgXElement.Add(New XElement(_svgNS + "g", menuSpecificSvgXElement))
                    End If
                    'TEMPLATE: <g> is a container for one or more <a> nodes.
                    Dim menuSpecificGXElement = menuSpecificSvgXElement.Element(_svgNS + "g")
                    If menuSpecificGXElement Is Nothing Then
                        menuSpecificGXElement = New XElement(_svgNS + "g")
                        menuSpecificSvgXElement.Add(menuSpecificGXElement)
                    Else
                        ' Clearing the menu lets a repeated mID rebuild the same list of links
                        ' instead of appending a duplicate set.
                        menuSpecificGXElement.RemoveAll()
                    End If
                    For Each hyperlink In (CType(currentShape.Hyperlinks, IEnumerable(Of Hyperlink)))
                        ' TEMPLATE: <a> for each hyperlink
                        Dim anchor = New XElement(_svgNS + "a")
                        menuSpecificGXElement.Add(anchor)
                        ResetAnchorElement(anchor, hyperlink, directExport)
                    Next
                    ' Associates the clickable anchor with its menu
                    'xlink = XLink namespace (xlinkMenu4, etc.); visibility:hidden drives on-mouseover projection of menus.
                    'TEMPLATE: <a xlink:href="#xlinkMenu4"/>
                    aElement.Attribute(_xlinkNS + "href").Value = "#" + menuSpecificID ' Overwrite <a href/> value with the menu-specific ID
                    ' XElement.Add throws on a duplicate attribute. So an anchor can pass through
                    ' this branch only once per document.
                    aElement.Add(New XAttribute(_visioNS + "hyperlinks", String.Format("url(#{0})", menuSpecificID)))
                End If
            Next
        End Sub

        Private Sub ResetAnchorElement(ByVal aElement As XElement, ByVal hyperlink As Hyperlink, ByVal directExport As Boolean)
            ' An empty or Nothing address leaves any existing href untouched.
            Dim href = hyperlink.Address
            If Not String.IsNullOrEmpty(href) Then
                ' Unescaping first keeps already escaped addresses from being escaped twice. For
                ' example, "a%20b.htm" and "a b.htm" both become "a%20b.htm".
                href = System.Uri.UnescapeDataString(href)
                href = System.Uri.EscapeUriString(href)
                ' Absolute URLs fail the relative check and stay unchanged. For example,
                ' "docs/a.htm" becomes "../docs/a.htm" only in frameset export.
                If Uri.IsWellFormedUriString(href, UriKind.Relative) AndAlso Not directExport Then
                    ' In HTML frameset export, relative links need ../ because the SVG is in the $HTMLExportName$_files subfolder.
                    href = "../" + href
                End If
                ' Add or set xlink:href - TEMPLATE: <a xlink:href="#xlinkMenu4" ...
                If aElement.Attribute(_xlinkNS + "href") Is Nothing Then
                    aElement.Add(New XAttribute(_xlinkNS + "href", href))
                Else
                    aElement.Attribute(_xlinkNS + "href").Value = href
                End If
            End If

            If Not String.IsNullOrEmpty(hyperlink.Description) Then
                ' Add or set xlink:title
                If aElement.Attribute(_xlinkNS + "title") Is Nothing Then
                    aElement.Add(New XAttribute(_xlinkNS + "title", hyperlink.Description))
                Else
                    aElement.Attribute(_xlinkNS + "title").Value = hyperlink.Description
                End If
            End If

            ' Add or set target - TEMPLATE: <a target="_blank" ...
            If aElement.Attribute("target") Is Nothing Then
                ' Always reset to _top so a link replaces the whole frameset rather than just the
                ' drawing frame.
                aElement.Add(New XAttribute("target", "_top"))
            Else
                aElement.Attribute("target").Value = "_top"
            End If
            If hyperlink.NewWindow <> 0 Then
                ' The attribute exists here because the block above always sets it.
                aElement.Attribute("target").Value = "_blank"
                ' Add or set xlink:show
                If aElement.Attribute(_xlinkNS + "show") Is Nothing Then
                    aElement.Add(New XAttribute(_xlinkNS + "show", "new"))
                Else
                    aElement.Attribute(_xlinkNS + "show").Value = "new"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds UDFs and custom property data to the relevant element so ${SHAPEDATA()} returns data.
        ''' </summary>
        ''' <param name="shapeXElement">The XElement for the current shape</param>
        ''' <param name="shapeCollection">The shape's parent collection (at the top level, 'Page.Shapes', thereafter 'X.Shapes')</param>
        ''' <remarks>When rendered, the custom property and UDF values from the shape's underlying master are available, not those of the shape itself.</remarks>
        Private Sub AddShapeData(ByVal shapeXElement As XElement, ByVal shapeCollection As AsposeShapes)
            ' Groups without visio:mID are skipped along with all of their descendants.
            Dim mID = shapeXElement.Attribute(_visioNS + "mID")
            If mID IsNot Nothing Then
                ' An ID beyond Int32 range throws an OverflowException in CInt below.
                Dim shapeID = Convert.ToInt64(mID.Value)
                Dim custProps As New XElement(_visioNS + "custProps")
                Dim userDefs As New XElement(_visioNS + "userDefs")
                ' Still need to check the shape ID attribute for UDF and custom property support. 0-level and first child group shapes are not
                ' passed to HyperlinkReplacer at all, but they also cannot have a unique shape ID (0 for the page, 1 for the root shape, etc.)
                Dim shape = CType(shapeCollection.ItemFromID(CInt(shapeID)), AsposeShape)
                ' When no shape matches the ID, nothing is added and the child groups are not
                ' visited.
                If shape IsNot Nothing Then
                    custProps.Add(From p In shape.MasterBackedShapeProps Select New XElement(_visioNS + "cp",
                                                                    New XAttribute(_visioNS + "nameU", p.NameU),
                                                                    New XAttribute(_visioNS + "lbl", CType(p.Label, Aspose.Diagram.StrValue).Value),
                                                                    New XAttribute(_visioNS + "prompt", CType(p.Prompt, Aspose.Diagram.StrValue).Value),
                                                                    New XAttribute(_visioNS + "type", Convert.ToInt32(p.Type.Value)),
                                                                    New XAttribute(_visioNS + "format", p.Format.Value),
                                                                    New XAttribute(_visioNS + "sortKey", CType(p.SortKey, Aspose.Diagram.StrValue).Value),
                                                                    New XAttribute(_visioNS + "invis", If(p.Invisible.Value = Aspose.Diagram.BOOL.[False], "false", p.Invisible.Value.ToString.ToLower)),
                                                                    New XAttribute(_visioNS + "ask", If(p.Verify.Value = Aspose.Diagram.BOOL.[False], "false", p.Verify.Value.ToString.ToLower)),
                                                                    New XAttribute(_visioNS + "langID", p.LangID.Value),
                                                                    New XAttribute(_visioNS + "cal", Convert.ToInt32(p.Calendar.Value)),
                                                                    New XAttribute(_visioNS + "val", String.Format("VT4({0})", ValueForHTML(p.Value)))))
                    userDefs.Add(From u In shape.MasterBackedShapeUsers Select New XElement(_visioNS + "ud",
                                                                       New XAttribute(_visioNS + "nameU", u.NameU),
                                                                       New XAttribute(_visioNS + "prompt", CType(u.Prompt, Aspose.Diagram.StrValue).Value),
                                                                       New XAttribute(_visioNS + "val", String.Format("VT4({0})", ValueForHTML(u.Value)))))
                    For Each svgChildGroup In shapeXElement.Elements(_svgNS + "g")
                        ' Child groups are resolved against this shape's own sub-shapes, not the
                        ' page's shapes.
                        Me.AddShapeData(svgChildGroup, CType(shape.Shapes, AsposeShapes))
                    Next
                End If
                ' Both calls use AddFirst, so the final order is custProps, then userDefs, then
                ' the original children.
                If userDefs.Elements.Any Then shapeXElement.AddFirst(userDefs)
                ' Cust props go after UDFs or the ${SHAPEDATA()} syntax will not work. This is a quirk with the Renvarex SVG shape data scripts.
                If custProps.Elements.Any Then shapeXElement.AddFirst(custProps)
            End If
        End Sub

        ''' <summary>
        ''' Prepares a value, returned (plainly) by Aspose, for output as HTML
        ''' </summary>
        ''' <remarks>Boolean values need to be represented in capital letters.</remarks>
        Private Function ValueForHTML(ByVal value As Aspose.Diagram.Value) As String
            ' A cell with no formula yields "", which gives "VT4()".
            If CType(value.Ufev, Aspose.Diagram.UnitFormulaErr).F = "No Formula" Then
                Return ""
            ElseIf CType(value.Ufev, Aspose.Diagram.UnitFormulaErr).Unit = Aspose.Diagram.MeasureConst.Bool Then
                ' Boolean cells must hold an integer string. Nonzero gives "TRUE" and zero gives
                ' "FALSE".
                Return Convert.ToString(Convert.ToBoolean(Convert.ToInt32(value.Val))).ToUpper
            Else
                Return value.Val
            End If
        End Function

        Public Overrides ReadOnly Property Connects() As Renvarex.DataAccess.Entities.Diagram.Connects
            Get
                ' A new wrapper is built on each access, over a new Shapes wrapper.
                Return New AsposeConnects(_page.Connects.AsEnumerable(Of Aspose.Diagram.Connect)(), CType(Me.Shapes, AsposeShapes))
            End Get
        End Property

        Public Overrides ReadOnly Property Document() As Renvarex.DataAccess.Entities.Diagram.Document
            Get
                Return _document
            End Get
        End Property

        Public Overrides Property Name() As String
            Get
                Return _page.Name
            End Get
            Set(ByVal Value As String)
                _page.Name = Value
            End Set
        End Property

        Public Overrides Property NameU() As String
            Get
                Return _page.NameU
            End Get
            Set(ByVal Value As String)
                _page.NameU = Value
            End Set
        End Property

        Public Overrides ReadOnly Property Shapes() As Renvarex.DataAccess.Entities.Diagram.Shapes
            Get
                Return New AsposeShapes(_page.Shapes, Me, _document)
            End Get
        End Property

        ''' <summary>
        ''' This getter can write to the page. DeleteGUID clears the ID and returns Nothing, GetGUID
        ''' returns Nothing when the ID is empty, and GetOrMakeGUID creates an ID if needed.
        ''' </summary>
        Public Overrides ReadOnly Property UniqueID(ByVal uniqueIDArgs As UniqueIDArgs) As Guid?
            Get
                Select Case uniqueIDArgs
                    Case Renvarex.DataAccess.Entities.Diagram.UniqueIDArgs.DeleteGUID
                        _page.PageSheet.UniqueID = Guid.Empty
                    Case Renvarex.DataAccess.Entities.Diagram.UniqueIDArgs.GetGUID
                        If _page.PageSheet.UniqueID.CompareTo(Guid.Empty) <> 0 Then Return _page.PageSheet.UniqueID
                    Case Renvarex.DataAccess.Entities.Diagram.UniqueIDArgs.GetOrMakeGUID
                        If _page.PageSheet.UniqueID.CompareTo(Guid.Empty) = 0 Then _page.PageSheet.UniqueID = Guid.NewGuid()
                        Return _page.PageSheet.UniqueID
                End Select
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property BackPageAsObj() As Renvarex.DataAccess.Entities.Diagram.Page
            Get
                Dim backPage = _page.BackPage
                If backPage Is Nothing Then
                    Return Nothing
                Else
                    ' The background page shares this page's document and page collection.
                    Return New AsposePage(backPage, _document, _pageCollection)
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property Index() As Integer
            Get
                ' This is the 1-based position of this page's ID in the page collection. It is
                ' recomputed by a scan on every access.
                Return _pageCollection.AsEnumerable(Of Aspose.Diagram.Page)().Select(Function(p) p.ID).IndexOf(_page.ID) + 1
            End Get
        End Property
    End Class
End Namespace
