' Rewrites an SVG page exported from Visio so that its tooltips, custom property data, opacity and
' hyperlinks match current shape data. The constructor loads the file into one shared XDocument,
' and every public method edits it in memory. Nothing reaches disk until Save, so callers run the
' Reset methods and SetOpacity first and Save last. Shapes are found in the group whose
' groupContext is foregroundPage, either as direct child groups or as groups wrapped in an anchor.
' Property values come from live Visio cells, and hyperlinks come from a separate data XML file
' keyed by shape ID.
Imports System.Xml.Linq
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio
Imports Renvarex.Infrastructure

Public Class SVGPostProcessor
  ''' <summary>
  ''' Serves as both the load source and the Save target, so Save overwrites the input file.
  ''' </summary>
  Private _filename As String = Nothing
  Private _svgXDocument As XDocument = Nothing
  ''' <summary>
  ''' These namespaces must match the exported SVG exactly, or every XName lookup below finds
  ''' nothing.
  ''' </summary>
  Private ReadOnly _svgNS As XNamespace = "http://www.w3.org/2000/svg"
  Private ReadOnly _xlinkNS As XNamespace = "http://www.w3.org/1999/xlink"
  Private ReadOnly _visioNS As XNamespace = "http://schemas.microsoft.com/visio/2003/SVGExtensions/"

  Sub New(svgFilename As String)
    _filename = svgFilename
    ' Loading happens here, so a missing or malformed file fails in the constructor rather than in
    ' later calls.
    _svgXDocument = XDocument.Load(_filename)
  End Sub

  ''' <summary>The page's own group; First throws if the SVG has none.</summary>
  Private Function ForegroundPageGroup() As XElement
    Return _svgXDocument.Root.Elements(_svgNS + "g").First(Function(g) g.Attribute(_visioNS + "groupContext") IsNot Nothing AndAlso g.Attribute(_visioNS + "groupContext").Value = "foregroundPage")
  End Function

  Public Sub [Save]()
    _svgXDocument.Save(_filename)
  End Sub

  ''' <summary>
  ''' For each shape group on the foreground page, picks a tooltip text and rebuilds one title
  ''' element from it.
  ''' </summary>
  Public Sub ResetShapeMouseOvers()
    Dim mouseOvers = ForegroundPageGroup()
    ' Only direct child groups and groups directly inside a direct anchor are visited; deeper
    ' groups are not processed here.
    Dim groups = mouseOvers.Elements(_svgNS + "g").Concat(mouseOvers.Elements(_svgNS + "a").Elements(_svgNS + "g"))
    For Each g As XElement In groups

      Dim mouseOver As String = Nothing

      Dim userDefs = g.Element(_visioNS + "userDefs")
      If userDefs IsNot Nothing Then
        ' The name match ignores case; if several visEquivTitle rows exist, LastOrDefault keeps
        ' the last one.
        mouseOver = userDefs.Elements(_visioNS + "ud").
                             Where(Function(ud) String.Compare(ud.Attribute(_visioNS + "nameU").Value, "visEquivTitle", True) = 0).
                             Select(Function(ud) StripVT4(ud.Attribute(_visioNS + "val").Value)).LastOrDefault
      End If
      Dim title As XElement = Nothing

      ' The title fallback runs only when no user-defined value was found or that value was empty.
      If String.IsNullOrEmpty(mouseOver) Then
        ' Fallback hit: does shape have title element
        ' (this fallback should not hit)
        title = g.Element(_svgNS + "title")
        If title IsNot Nothing Then mouseOver = title.Value
      End If
      ' When neither source yields text, the group is left exactly as it was.
      If Not String.IsNullOrEmpty(mouseOver) Then
        ' Descendants also removes titles inside nested groups, so the shape ends with exactly one
        ' title, appended as its last child.
        g.Descendants(_svgNS + "title").Remove
        title = New XElement(_svgNS + "title")
        title.Value = mouseOver
        g.Add(title)
      End If
    Next g
  End Sub

  ''' <summary>
  ''' Replaces the custProps contents of each foreground shape group that has them with rows read
  ''' from the matching Visio shape's custom property section.
  ''' </summary>
  Public Sub ResetShapeData(shapes As Shapes)
    Dim shape As Visio.Shape = Nothing, cell As Visio.Cell = Nothing
    Dim mouseOvers = ForegroundPageGroup()
    For Each svgShape In mouseOvers.Elements(_svgNS + "g").Concat(mouseOvers.Elements(_svgNS + "a").Elements(_svgNS + "g")).Where(Function(g) g.Element(_visioNS + "custProps") IsNot Nothing)
      Dim mastershapeID = svgShape.Attribute(_visioNS + "mID").Value
      ' mID is used as a shape ID in the given collection, so the collection must come from the
      ' page this SVG was exported from.
      shape = shapes.ItemFromID(mastershapeID)
      Dim rowCount As Integer = shape.RowCount(VisSectionIndices.visSectionProp)
      Dim propertyDataItems As New List(Of PropertyData)
      ' Produces one PropertyData per row; a shape with zero rows ends up with an empty custProps
      ' element.
      For row As Integer = 0 To rowCount - 1
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsValue)
        Dim pd As New PropertyData
        pd.NameU = cell.RowNameU
        pd.Value = CellResultStr(cell)
        ' Trimming needs both the current culture's decimal separator and a numeric value:
        ' "12.500" becomes "12.5", "3.000" becomes "3", and "100" stays "100".
        If pd.Value.Contains(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) AndAlso IsNumeric(pd.Value) Then
          pd.Value = pd.Value.TrimEnd("0"c).TrimEnd(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator.ToCharArray())
        End If
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsLabel)
        pd.Label = CellResultStr(cell)
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsPrompt)
        pd.Prompt = CellResultStr(cell)
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsType)
        pd.Type = cell.ResultInt(VisUnitCodes.visUnitsString, 0)
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsFormat)
        pd.Format = CellResultStr(cell)
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsSortKey)
        pd.SortKey = CellResultStr(cell)
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsInvis)
        ' Invis and Ask are read as integers, so any nonzero result becomes True through
        ' Convert.ToBoolean.
        pd.Invisisble = Convert.ToBoolean(cell.ResultInt(VisUnitCodes.visUnitsString, 0))
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsAsk)
        pd.Ask = Convert.ToBoolean(cell.ResultInt(VisUnitCodes.visUnitsString, 0))
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsLangID)
        pd.LangID = cell.ResultInt(VisUnitCodes.visUnitsString, 0)
        cell = shape.CellsSRC(VisSectionIndices.visSectionProp, row, VisCellIndices.visCustPropsCalendar)
        pd.Calendar = cell.ResultInt(VisUnitCodes.visUnitsString, 0)
        propertyDataItems.Add(pd)
      Next
      Dim props = svgShape.Element(_visioNS + "custProps")
      ' The cp elements reuse the namespace bound to the "v" prefix in the document, so they
      ' serialize with the existing prefix.
      Dim fw = props.GetNamespaceOfPrefix("v")
      ' ReplaceNodes discards every previous child of custProps before adding the new rows.
      props.ReplaceNodes(propertyDataItems.Select(Function(p) p.AsXElement(fw)))
    Next
  End Sub
  ''' <summary>
  ''' Returns an empty string when the cell has no formula or only "="; otherwise it returns the
  ''' result as a string.
  ''' </summary>
  Private Function CellResultStr(cell As Visio.Cell) As String
    Dim Formula = cell.Formula
    If Not String.IsNullOrEmpty(Formula) AndAlso String.Compare(Formula, "=") <> 0 Then
      Return cell.ResultStr(VisUnitCodes.visUnitsString)
    Else
      Return String.Empty
    End If
  End Function
  ''' <summary>
  ''' Unwraps a VT4(...) value, matching the prefix without regard to case and cutting at the last
  ''' ")". For "VT4(0.5)" the length is 8 and the last ")" is at index 7, so Substring(4, 3) gives
  ''' "0.5". Other values come back unchanged.
  ''' </summary>
  Private Function StripVT4(value As String) As String
    If value.StartsWith("VT4(", StringComparison.OrdinalIgnoreCase) Then
      Return value.Substring(4, value.Length - 4 - (value.Length - value.LastIndexOf(")")))
    Else
      Return value
    End If
  End Function

  ''' <summary>
  ''' Searches every top-level group, not only the foreground page, for triOpacity user values, and
  ''' applies each non-empty one as an opacity attribute.
  ''' </summary>
  Public Sub SetOpacity()
    Dim svgAttribute As XElement = Nothing
    Dim strValue As String = Nothing
    For Each opacity In _svgXDocument.Root.Elements(_svgNS + "g").Descendants(_visioNS + "ud").Where(Function(ud) String.Compare(ud.Attribute(_visioNS + "nameU").Value, "triOpacity", True) = 0)
      strValue = StripVT4(opacity.Attribute(_visioNS + "val").Value)
      If Not String.IsNullOrEmpty(strValue) Then
        ' Ancestors lists the nearest group first, so opacity lands on the group that directly
        ' encloses the userDefs.
        svgAttribute = opacity.Ancestors(_svgNS + "g").First
        SetAttribute(svgAttribute, "opacity", strValue)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Overwrites the data of each foreground anchor that has an href. A plain anchor takes the
  ''' shape's first hyperlink. An anchor that points to a localMenu overlay either collapses to a
  ''' direct link or has its menu entries rewritten.
  ''' </summary>
  Public Sub ResetSVGHyperlinks(dataXmlFilename As String)
    Dim dataHyperLinks As Dictionary(Of String, HyperlinkData()) = ReadHyperlinksFromDataXML(dataXmlFilename)

    For Each svgAnchor In ForegroundPageGroup().Descendants(_svgNS + "a").Where(Function(a) a.Attribute(_xlinkNS + "href") IsNot Nothing)

      Dim mastershapeID As String = svgAnchor.Element(_svgNS + "g").Attribute(_visioNS + "mID").Value
      Dim svgLinkId As String = Nothing
      If svgAnchor.Attribute(_visioNS + "hyperlinks") IsNot Nothing Then
        Dim ulrLink As String = svgAnchor.Attribute(_visioNS + "hyperlinks").Value
        If ulrLink.StartsWith("url(#") Then
          ' Drops the "url(#" prefix and the final character, so "url(#menu3)" (length 11) gives
          ' Substring(5, 5), which is "menu3".
          svgLinkId = ulrLink.Substring(5, ulrLink.Length - 6)
        End If
      End If
      ' Every linked shape needs an entry in the data XML for this page, because the dictionary
      ' indexer throws on a missing key.
      Dim vHyperlinks As HyperlinkData() = dataHyperLinks(mastershapeID)
      If String.IsNullOrEmpty(svgLinkId) Then
        ResetHyperlink(svgAnchor, vHyperlinks(0))
      Else
        Dim overlayHyperlinks = _svgXDocument.Root.Elements(_svgNS + "g").
                                               First(Function(g) g.Attribute(_visioNS + "groupContext") IsNot Nothing AndAlso g.Attribute(_visioNS + "groupContext").Value = "localMenu")
        Dim overlayHyperlink = overlayHyperlinks.Elements(_svgNS + "g").Elements(_svgNS + "svg").First(Function(svg) svg.Attribute("id") IsNot Nothing AndAlso svg.Attribute("id") = svgLinkId)
        ' ToArray takes a snapshot, so removing entries inside the loop does not disturb the
        ' iteration.
        Dim svgOverlayHyperlinks() As XElement = overlayHyperlink.Descendants(_svgNS + "a").ToArray()
        ' With only one hyperlink the menu is not needed. The anchor becomes a direct link, its
        ' menu script attributes are dropped, and the overlay is removed, along with its group and
        ' the localMenu group once they are empty.
        If vHyperlinks.Count = 1 Then
          ResetHyperlink(svgAnchor, vHyperlinks(0))
          RemoveAttribute(svgAnchor, "onclick")
          RemoveAttribute(svgAnchor, "onmousemove")
          RemoveAttribute(svgAnchor, _visioNS + "hyperlinks")
          ' The parent is captured before Remove, because a removed element no longer has a
          ' Parent.
          Dim xGroup = overlayHyperlink.Parent
          overlayHyperlink.Remove()
          If xGroup.Elements.Count = 0 Then xGroup.Remove()
          If overlayHyperlinks.Elements.Count = 0 Then overlayHyperlinks.Remove()
        Else
          Dim currentSvgLink As XElement = Nothing
          ' Menu entries are matched by position: entry n takes the hyperlink whose Id is n+1, and
          ' entries past the hyperlink count are removed.
          For n As Integer = 0 To svgOverlayHyperlinks.Count - 1
            currentSvgLink = svgOverlayHyperlinks(n)
            If n >= vHyperlinks.Count Then
              currentSvgLink.Remove
            Else
              ' First throws if no hyperlink has the expected Id.
              Dim vHyperlink = vHyperlinks.First(Function(h) h.Id = n + 1)
              ResetHyperlink(currentSvgLink, vHyperlink)
              Dim textElement As XElement = currentSvgLink.Element(_svgNS + "text")
              ' The menu label shows the description when there is one, and otherwise the address.
              textElement.Value = If(Not String.IsNullOrEmpty(vHyperlink.Description), vHyperlink.Description, vHyperlink.Address)
            End If
          Next
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Maps each shape ID on this page to the hyperlinks stored under
  ''' Scratch/B/SolutionXML/Hyperlinks; shapes without that block are skipped.
  ''' </summary>
  Private Function ReadHyperlinksFromDataXML(dataXmlFilename As String) As Dictionary(Of String, HyperlinkData())
    Dim xDoc As XDocument = XDocument.Load(dataXmlFilename)
    Dim dghlinkextNS As XNamespace = "urn:schemas-microsoft-com:office:visio:dghlinkext"
    ' Shape IDs are unique only within a page, so only the page this SVG shows is read; its
    ' foreground page group carries the page's ID as its mID.
    Dim pageID As String = ForegroundPageGroup().Attribute(_visioNS + "mID").Value
    Return xDoc.Root.Element("Pages").Elements("Page").Where(Function(p) p.Attribute("ID").Value = pageID).Elements("Shapes").Elements("Shape").
                     Where(Function(s) s.Element("Scratch") IsNot Nothing AndAlso s.Element("Scratch").Elements("B").Elements("SolutionXML").Elements(dghlinkextNS + "Hyperlinks").Any()).
                     Select(Function(s)
                              Dim mastershapeID As String = s.Attribute("ID").Value
                              Dim vHyperlinks() As HyperlinkData = s.Element("Scratch").Element("B").Element("SolutionXML").
                                                                  Element(dghlinkextNS + "Hyperlinks").
                                                                  Elements(dghlinkextNS + "Hyperlink").
                                                                  Select(Function(h)
                                                                           ' NewWindow text is converted to an integer and then
                                                                           ' to a Boolean, so any nonzero value means a new
                                                                           ' window.
                                                                           Dim vHyperlink As New HyperlinkData With {
                                                                             .Id = h.Attribute("ID").Value,
                                                                             .Address = (h.Element(dghlinkextNS + "Address")).Value,
                                                                             .Description = (h.Element(dghlinkextNS + "Description")).Value,
                                                                             .NewWindow = Convert.ToBoolean(Convert.ToInt32((h.Element(dghlinkextNS + "NewWindow")).Value.WithDefault("0")))
                                                                            }
                                                                           Return vHyperlink
                                                                         End Function).ToArray()
                              Return New With {.ID = mastershapeID, .Hyperlinks = vHyperlinks}
                            End Function
                           ).ToDictionary(Function(x) x.ID, Function(x) x.Hyperlinks)
  End Function

  ''' <summary>
  ''' Each optional attribute is either set or removed, so running this again leaves no stale title
  ''' or show attribute. New-window links get target _blank and show "new"; other links get target
  ''' _top.
  ''' </summary>
  Private Sub ResetHyperlink(anchorXElement As XElement, hyperlink As HyperlinkData)
    SetAttribute(anchorXElement, _xlinkNS + "href", hyperlink.Address)
    If String.IsNullOrEmpty(hyperlink.Description) Then
      RemoveAttribute(anchorXElement, _xlinkNS + "title")
    Else
      SetAttribute(anchorXElement, _xlinkNS + "title", hyperlink.Description)
    End If
    SetAttribute(anchorXElement, "target", If(hyperlink.NewWindow, "_blank", "_top"))
    If hyperlink.NewWindow Then
      SetAttribute(anchorXElement, _xlinkNS + "show", "new")
    Else
      RemoveAttribute(anchorXElement, _xlinkNS + "show")
    End If
  End Sub

  ''' <summary>
  ''' Does nothing when the attribute is absent, so calls are safe to repeat.
  ''' </summary>
  Private Sub RemoveAttribute(element As XElement, attributeName As XName)
    Dim attribute As XAttribute = element.Attribute(attributeName)
    If attribute IsNot Nothing Then
      attribute.Remove()
    End If
  End Sub
  ''' <summary>
  ''' Updates the attribute in place when it exists, and otherwise appends it.
  ''' </summary>
  Private Sub SetAttribute(element As XElement, attributeName As XName, value As String)
    Dim attribute As XAttribute = element.Attribute(attributeName)
    If attribute IsNot Nothing Then
      attribute.Value = value
    Else
      attribute = New XAttribute(attributeName, value)
      element.Add(attribute)
    End If
  End Sub

  ''' <summary>
  ''' Holds one custom property row. AsXElement writes it as a cp element with lower-case
  ''' "true"/"false" Booleans and the value wrapped back in VT4(...), which reverses StripVT4.
  ''' </summary>
  Public Class PropertyData
    Public Property NameU As String
    Public Property Label As String
    Public Property Prompt As String
    Public Property Type As Integer
    Public Property Format As String
    Public Property SortKey As String
    Public Property Invisisble As Boolean
    Public Property Ask As Boolean
    Public Property LangID As Integer
    Public Property Calendar As Integer
    Public Property Value As String
    Public Function AsXElement(visioNS As XNamespace) As XElement
      Return New XElement(visioNS + "cp", New XAttribute(visioNS + "nameU", Me.NameU),
                                          New XAttribute(visioNS + "lbl", Me.Label),
                                          New XAttribute(visioNS + "prompt", Me.Prompt),
                                          New XAttribute(visioNS + "type", Me.Type),
                                          New XAttribute(visioNS + "format", Me.Format),
                                          New XAttribute(visioNS + "sortKey", Me.SortKey),
                                          New XAttribute(visioNS + "invis", Me.Invisisble.ToString().ToLower()),
                                          New XAttribute(visioNS + "ask", Me.Ask.ToString().ToLower()),
                                          New XAttribute(visioNS + "langID", Me.LangID),
                                          New XAttribute(visioNS + "cal", Me.Calendar),
                                          New XAttribute(visioNS + "val", String.Format("VT4({0})", Me.Value)))
    End Function
  End Class
  ''' <summary>
  ''' Id stays the raw attribute text from the data XML; NewWindow decides the target and show
  ''' attributes in ResetHyperlink.
  ''' </summary>
  Public Class HyperlinkData
    Public Property Id As String
    Public Property Description As String
    Public Property Address As String
    Public Property NewWindow As Boolean
  End Class

End Class
