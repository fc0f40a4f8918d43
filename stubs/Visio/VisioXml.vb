' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): reading and writing the
' 2003-2010 XML drawing format (.vdx, template .vtx, stencil .vsx): document properties, document sheet, masters,
' pages with shapes (groups nested), cells as elements (value as text, F formula, Unit), rows, connects and the
' SolutionXML elements, which stand as children of VisioDocument.

Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Save builds an XmlDocument from the document and writes it as UTF-8; Load walks such a file back
''' into a document. Load reads masters before pages so that a shape's Master attribute can be
''' resolved, and it links background pages only after every page has been read. Unlike Visio, which
''' also stores style sheets, fonts, colors and windows in a .vdx, this stub neither writes nor
''' reads those elements, so a document round-tripped here loses them.
''' </summary>
Friend NotInheritable Class VisioXml

    Public Const NS_CORE As String = "http://schemas.microsoft.com/visio/2003/core"

    ''' <summary>Element names of the object section's rows.</summary>
    Private Shared ReadOnly mObjectRows As New Dictionary(Of Integer, String) From {
        {VisRowIndices.visRowXFormOut, "XForm"}, {VisRowIndices.visRowLine, "Line"}, {VisRowIndices.visRowFill, "Fill"},
        {VisRowIndices.visRowXForm1D, "XForm1D"}, {VisRowIndices.visRowEvent, "Event"}, {VisRowIndices.visRowPage, "PageProps"},
        {VisRowIndices.visRowText, "TextBlock"}, {VisRowIndices.visRowTextXForm, "TextXForm"}, {VisRowIndices.visRowLock, "Protection"},
        {VisRowIndices.visRowMisc, "Misc"}, {VisRowIndices.visRowDoc, "DocProps"}, {VisRowIndices.visRowGroup, "Group"}}

    ''' <summary>Element names of the sections of rows.</summary>
    Private Shared Function SectionElement(ByVal section As Integer) As String
        Select Case section
            Case VisSectionIndices.visSectionProp : Return "Prop"
            Case VisSectionIndices.visSectionUser : Return "User"
            Case VisSectionIndices.visSectionHyperlink : Return "Hyperlink"
            Case VisSectionIndices.visSectionAction : Return "Act"
            Case VisSectionIndices.visSectionConnectionPts : Return "Connection"
            Case VisSectionIndices.visSectionScratch : Return "Scratch"
            Case VisSectionIndices.visSectionCharacter : Return "Char"
            Case VisSectionIndices.visSectionParagraph : Return "Para"
            Case VisSectionIndices.visSectionTextField : Return "Field"
            Case VisSectionIndices.visSectionControls : Return "Control"
            Case VisSectionIndices.visSectionLayer : Return "Layer"
            Case VisSectionIndices.visSectionTab : Return "Tabs"
        End Select
        If section >= VisSectionIndices.visSectionFirstComponent AndAlso section <= VisSectionIndices.visSectionLastComponent Then Return "Geom"
        Return Nothing
    End Function

    Private Shared Function SectionOfElement(ByVal name As String) As Integer
        For Each s As Integer In New Integer() {VisSectionIndices.visSectionProp, VisSectionIndices.visSectionUser, VisSectionIndices.visSectionHyperlink,
                                                 VisSectionIndices.visSectionAction, VisSectionIndices.visSectionConnectionPts, VisSectionIndices.visSectionScratch,
                                                 VisSectionIndices.visSectionCharacter, VisSectionIndices.visSectionParagraph, VisSectionIndices.visSectionTextField,
                                                 VisSectionIndices.visSectionControls, VisSectionIndices.visSectionLayer, VisSectionIndices.visSectionTab}
            If SectionElement(s) = name Then Return s
        Next
        Return -1
    End Function

#Region "Saving"

    Public Shared Sub Save(ByVal doc As Document, ByVal fileName As String)
        Dim x As New XmlDocument()
        x.AppendChild(x.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        Dim root As XmlElement = x.CreateElement("VisioDocument", NS_CORE)
        x.AppendChild(root)
        Dim props As XmlElement = Add(root, "DocumentProperties")
        For Each kv As String() In New String()() {New String() {"Title", "Title"}, New String() {"Subject", "Subject"}, New String() {"Creator", "Creator"},
                                                   New String() {"Manager", "Manager"}, New String() {"Company", "Company"}, New String() {"Category", "Category"},
                                                   New String() {"Keywords", "Keywords"}, New String() {"Desc", "Description"}}
            Add(props, kv(0)).InnerText = doc.DocProperty(kv(1))
        Next
        Add(props, "TimeSaved").InnerText = Date.Now.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss")
        WriteSheet(Add(root, "DocumentSheet"), doc.mDocSheet, Nothing)
        If doc.mMasters.mList.Count > 0 Then
            Dim xMasters As XmlElement = Add(root, "Masters")
            For Each m As Master In doc.mMasters.mList
                Dim e As XmlElement = Add(xMasters, "Master")
                e.SetAttribute("ID", CStr(m.mID))
                e.SetAttribute("NameU", m.NameU)
                e.SetAttribute("Name", m.mName)
                If m.mPrompt.Length > 0 Then e.SetAttribute("Prompt", m.mPrompt)
                e.SetAttribute("UniqueID", m.UniqueID)
                e.SetAttribute("BaseID", m.BaseID)
                If m.mHidden Then e.SetAttribute("Hidden", "1")
                If m.mMatchByName Then e.SetAttribute("MatchByName", "1")
                WriteSheet(Add(e, "PageSheet"), m.mSheet, Nothing)
                WriteContents(e, m.mShapes, m.mConnects, m.mSheet)
            Next
        End If
        Dim xPages As XmlElement = Add(root, "Pages")
        For Each p As Page In doc.mPages.mList
            Dim e As XmlElement = Add(xPages, "Page")
            e.SetAttribute("ID", CStr(p.mID))
            e.SetAttribute("NameU", p.NameU)
            e.SetAttribute("Name", p.mName)
            If p.mBackground Then e.SetAttribute("Background", "1")
            If p.mBackPage IsNot Nothing Then e.SetAttribute("BackPage", CStr(p.mBackPage.mID))
            Dim xSheet As XmlElement = Add(e, "PageSheet")
            xSheet.SetAttribute("UniqueID", p.mSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
            WriteSheet(xSheet, p.mSheet, Nothing)
            WriteContents(e, p.mShapes, p.mConnects, p.mSheet)
        Next
        ' The SolutionXML elements go in as the document holds them: they take the document's namespace.
        For Each kv As KeyValuePair(Of String, String) In doc.mSolutionXml
            Dim holder As New XmlDocument()
            holder.LoadXml("<holder xmlns=""" & NS_CORE & """>" & StripDeclaration(kv.Value) & "</holder>")
            For Each n As XmlNode In holder.DocumentElement.ChildNodes
                If n.NodeType = XmlNodeType.Element Then root.AppendChild(x.ImportNode(n, True))
            Next
        Next
        Using w As XmlWriter = XmlWriter.Create(fileName, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
            x.Save(w)
        End Using
    End Sub

    Private Shared Function StripDeclaration(ByVal text As String) As String
        Dim s As String = If(text, "").TrimStart()
        If s.StartsWith("<?xml") Then s = s.Substring(s.IndexOf("?>") + 2)
        Return s
    End Function

    Private Shared Function Add(ByVal parent As XmlElement, ByVal name As String) As XmlElement
        Dim e As XmlElement = parent.OwnerDocument.CreateElement(name, NS_CORE)
        parent.AppendChild(e)
        Return e
    End Function

    Private Shared Sub WriteContents(ByVal e As XmlElement, ByVal shapes As Shapes, ByVal connects As List(Of Connect), ByVal sheet As Shape)
        If shapes.mList.Count > 0 Then WriteShapes(Add(e, "Shapes"), shapes, sheet)
        If connects.Count > 0 Then
            Dim xConnects As XmlElement = Add(e, "Connects")
            For Each c As Connect In connects
                Dim xc As XmlElement = Add(xConnects, "Connect")
                xc.SetAttribute("FromSheet", CStr(c.mFromSheet.mID))
                If c.mFromCell IsNot Nothing Then xc.SetAttribute("FromCell", c.mFromCell.Name)
                xc.SetAttribute("FromPart", CStr(c.mFromPart))
                xc.SetAttribute("ToSheet", CStr(c.mToSheet.mID))
                If c.mToCell IsNot Nothing Then xc.SetAttribute("ToCell", c.mToCell.Name)
                xc.SetAttribute("ToPart", CStr(c.mToPart))
            Next
        End If
    End Sub

    Private Shared Sub WriteShapes(ByVal xShapes As XmlElement, ByVal shapes As Shapes, ByVal sheet As Shape)
        For Each shp As Shape In shapes.mList
            Dim e As XmlElement = Add(xShapes, "Shape")
            e.SetAttribute("ID", CStr(shp.mID))
            e.SetAttribute("Type", If(shp.mShapes.mList.Count > 0, "Group", If(shp.mType = VisShapeTypes.visTypeGuide, "Guide", "Shape")))
            If shp.mName.Length > 0 Then
                e.SetAttribute("NameU", shp.NameU)
                e.SetAttribute("Name", shp.mName)
            End If
            If shp.mInstanceOf IsNot Nothing Then e.SetAttribute("Master", CStr(shp.mInstanceOf.mID))
            e.SetAttribute("UniqueID", shp.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
            If shp.mLineStyle.Length > 0 Then e.SetAttribute("LineStyle", shp.mLineStyle)
            If shp.mFillStyle.Length > 0 Then e.SetAttribute("FillStyle", shp.mFillStyle)
            If shp.mTextStyle.Length > 0 Then e.SetAttribute("TextStyle", shp.mTextStyle)
            If shp.mOneD Then
                For Each strCell As String In New String() {"BeginX", "BeginY", "EndX", "EndY"}
                    Dim c As Cell = shp.Cells(strCell)
                    If c.mFormula.Length = 0 Then c.mFormula = "0 in"
                Next
            End If
            WriteSheet(e, shp, sheet)
            If shp.mText.Length > 0 Then Add(e, "Text").InnerText = shp.mText
            If shp.mShapes.mList.Count > 0 Then WriteShapes(Add(e, "Shapes"), shp.mShapes, sheet)
        Next
    End Sub

    Private Shared Sub WriteSheet(ByVal e As XmlElement, ByVal shp As Shape, ByVal layerSheet As Shape)
        Dim objSection As Section = shp.GetSection(VisSectionIndices.visSectionObject, False)
        If objSection IsNot Nothing Then
            For Each r As Row In objSection.mRows
                Dim strRow As String = Nothing
                If Not mObjectRows.TryGetValue(r.Index, strRow) Then Continue For
                Dim xr As XmlElement = Nothing
                For Each c As Cell In r.mCells.Values
                    If c.mFormula.Length = 0 OrElse c.Name.StartsWith("Object.") Then Continue For
                    If xr Is Nothing Then xr = Add(e, strRow)
                    CellXml(xr, c.Name, c)
                Next
            Next
        End If
        Dim strLayers As String = VisioFile.LayerIndices(shp, layerSheet)
        If strLayers IsNot Nothing Then Add(Add(e, "LayerMem"), "LayerMember").InnerText = strLayers
        For Each kv As KeyValuePair(Of Integer, Section) In shp.mSections
            Dim strSection As String = SectionElement(kv.Key)
            If strSection Is Nothing Then Continue For
            If strSection = "Geom" Then
                Dim xg As XmlElement = Add(e, "Geom")
                xg.SetAttribute("IX", CStr(kv.Key - VisSectionIndices.visSectionFirstComponent))
                For Each r As Row In kv.Value.mRows
                    Dim xParent As XmlElement = xg
                    If r.Index > 0 Then
                        xParent = Add(xg, If(VisioFile.RowTagName(r.mRowType), "LineTo"))
                        xParent.SetAttribute("IX", CStr(r.Index))
                    End If
                    For Each c As Cell In r.mCells.Values
                        If c.mFormula.Length > 0 Then CellXml(xParent, VisioFile.ColumnName(kv.Key, r.Index, c.mColumn), c)
                    Next
                Next
                Continue For
            End If
            For Each r As Row In kv.Value.mRows
                Dim xr As XmlElement = Add(e, strSection)
                If r.mName.Length > 0 AndAlso kv.Key <> VisSectionIndices.visSectionLayer Then
                    xr.SetAttribute("NameU", r.mName)
                    xr.SetAttribute("ID", CStr(r.Index + 1))
                Else
                    xr.SetAttribute("IX", CStr(r.Index))
                End If
                For Each c As Cell In r.mCells.Values
                    If c.mFormula.Length > 0 Then CellXml(xr, VisioFile.ColumnName(kv.Key, r.Index, c.mColumn), c)
                Next
            Next
        Next
    End Sub

    Private Shared Sub CellXml(ByVal parent As XmlElement, ByVal name As String, ByVal c As Cell)
        Dim e As XmlElement = Add(parent, name)
        Dim strValue As String = Nothing
        Dim strUnit As String = Nothing
        VisioFile.ValueOf(c, strValue, strUnit)
        e.InnerText = strValue
        If strUnit IsNot Nothing Then e.SetAttribute("Unit", strUnit)
        e.SetAttribute("F", c.mFormula)
    End Sub

#End Region

#Region "Loading"

    Public Shared Sub Load(ByVal doc As Document, ByVal fileName As String)
        Dim x As New XmlDocument()
        x.Load(fileName)
        Dim root As XmlElement = x.DocumentElement
        For Each n As XmlNode In root.ChildNodes
            Dim e As XmlElement = TryCast(n, XmlElement)
            If e Is Nothing Then Continue For
            Select Case e.LocalName
                Case "DocumentProperties"
                    For Each p As XmlNode In e.ChildNodes
                        Select Case p.LocalName
                            Case "Title", "Subject", "Creator", "Manager", "Company", "Category", "Keywords" : doc.mProperties(p.LocalName) = p.InnerText
                            Case "Desc" : doc.mProperties("Description") = p.InnerText
                        End Select
                    Next
                Case "DocumentSheet"
                    ReadSheet(e, doc.mDocSheet, Nothing)
                Case "SolutionXML"
                    ' The element as the document gives it: without the document's namespace declaration.
                    Dim strXml As String = e.OuterXml.Replace(" xmlns=""" & e.NamespaceURI & """", "")
                    doc.mSolutionXml.Add(New KeyValuePair(Of String, String)(e.GetAttribute("Name"), strXml))
            End Select
        Next
        Dim masterIds As New Dictionary(Of Integer, Master)
        For Each e As XmlElement In Children(root, "Masters", "Master")
            Dim m As New Master(doc)
            m.mID = VisioPackage.IntAttr(e, "ID", doc.mNextMasterID + 1)
            doc.mNextMasterID = Math.Max(doc.mNextMasterID, m.mID)
            m.mName = e.GetAttribute("Name")
            m.mNameU = e.GetAttribute("NameU")
            If m.mName.Length = 0 Then m.mName = m.mNameU
            m.mPrompt = e.GetAttribute("Prompt")
            m.mUniqueID = e.GetAttribute("UniqueID")
            m.mBaseID = e.GetAttribute("BaseID")
            m.mHidden = e.GetAttribute("Hidden") = "1"
            m.mMatchByName = e.GetAttribute("MatchByName") = "1"
            For Each xs As XmlElement In Children(e, "PageSheet")
                ReadSheet(xs, m.mSheet, Nothing)
            Next
            doc.mMasters.mList.Add(m)
            masterIds(m.mID) = m
            ReadContents(e, m.mShapes, m.mConnects, m.mSheet, masterIds)
            m.mNextID = VisioPackage.MaxID(m.mShapes)
        Next
        Dim backPages As New Dictionary(Of Page, Integer)
        For Each e As XmlElement In Children(root, "Pages", "Page")
            Dim p As New Page(doc)
            p.mID = VisioPackage.IntAttr(e, "ID", doc.mNextPageID)
            doc.mNextPageID = Math.Max(doc.mNextPageID, p.mID + 1)
            p.mName = e.GetAttribute("Name")
            p.mNameU = e.GetAttribute("NameU")
            If p.mName.Length = 0 Then p.mName = p.mNameU
            p.mBackground = e.GetAttribute("Background") = "1"
            If e.HasAttribute("BackPage") Then backPages(p) = VisioPackage.IntAttr(e, "BackPage", -1)
            For Each xs As XmlElement In Children(e, "PageSheet")
                p.mSheet.mUniqueID = xs.GetAttribute("UniqueID")
                ReadSheet(xs, p.mSheet, Nothing)
            Next
            doc.mPages.mList.Add(p)
            ReadContents(e, p.mShapes, p.mConnects, p.mSheet, masterIds)
            p.mNextID = VisioPackage.MaxID(p.mShapes)
        Next
        For Each kv As KeyValuePair(Of Page, Integer) In backPages
            kv.Key.mBackPage = doc.mPages.mList.Find(Function(q) q.mID = kv.Value)
        Next
    End Sub

    Private Shared Iterator Function Children(ByVal e As XmlElement, ByVal ParamArray path() As String) As IEnumerable(Of XmlElement)
        If path.Length = 0 Then
            Yield e
            Return
        End If
        For Each n As XmlNode In e.ChildNodes
            If n.NodeType = XmlNodeType.Element AndAlso n.LocalName = path(0) Then
                For Each inner As XmlElement In Children(CType(n, XmlElement), path.Skip(1).ToArray())
                    Yield inner
                Next
            End If
        Next
    End Function

    Private Shared Sub ReadContents(ByVal e As XmlElement, ByVal shapes As Shapes, ByVal connects As List(Of Connect), ByVal sheet As Shape, ByVal masterIds As Dictionary(Of Integer, Master))
        For Each xShapes As XmlElement In Children(e, "Shapes")
            ReadShapes(xShapes, shapes, Nothing, sheet, masterIds)
        Next
        For Each xc As XmlElement In Children(e, "Connects", "Connect")
            VisioPackage.ReadConnect(xc, shapes, connects)
        Next
    End Sub

    Private Shared Sub ReadShapes(ByVal xShapes As XmlElement, ByVal shapes As Shapes, ByVal parent As Shape, ByVal sheet As Shape, ByVal masterIds As Dictionary(Of Integer, Master))
        For Each e As XmlElement In Children(xShapes, "Shape")
            Dim shp As Shape = shapes.NewShape()
            shp.mParent = parent
            shp.mID = VisioPackage.IntAttr(e, "ID", 0)
            shp.mName = e.GetAttribute("Name")
            shp.mNameU = e.GetAttribute("NameU")
            If shp.mName.Length = 0 Then shp.mName = shp.mNameU
            If e.GetAttribute("Type") = "Guide" Then shp.mType = VisShapeTypes.visTypeGuide
            Dim m As Master = Nothing
            If e.HasAttribute("Master") AndAlso masterIds.TryGetValue(VisioPackage.IntAttr(e, "Master", -1), m) Then shp.mInstanceOf = m
            shp.mUniqueID = e.GetAttribute("UniqueID")
            shp.mLineStyle = e.GetAttribute("LineStyle")
            shp.mFillStyle = e.GetAttribute("FillStyle")
            shp.mTextStyle = e.GetAttribute("TextStyle")
            ReadSheet(e, shp, sheet)
            shp.mOneD = shp.FindCell("BeginX", False)?.mFormula.Length > 0
            For Each t As XmlElement In Children(e, "Text")
                shp.mText = t.InnerText
            Next
            shapes.mList.Add(shp)
            For Each xInner As XmlElement In Children(e, "Shapes")
                ReadShapes(xInner, shp.mShapes, shp, sheet, masterIds)
            Next
        Next
    End Sub

    Private Shared Sub ReadSheet(ByVal e As XmlElement, ByVal shp As Shape, ByVal layerSheet As Shape)
        For Each n As XmlNode In e.ChildNodes
            Dim xr As XmlElement = TryCast(n, XmlElement)
            If xr Is Nothing Then Continue For
            If xr.LocalName = "LayerMem" Then
                For Each lm As XmlElement In Children(xr, "LayerMember")
                    VisioFile.SetLayers(shp, layerSheet, lm.InnerText)
                Next
                Continue For
            End If
            If mObjectRows.ContainsValue(xr.LocalName) Then
                For Each xc As XmlNode In xr.ChildNodes
                    If xc.NodeType <> XmlNodeType.Element Then Continue For
                    Dim c As Cell = shp.FindCell(xc.LocalName, False)
                    If c IsNot Nothing Then c.mFormula = FormulaOf(CType(xc, XmlElement))
                Next
                Continue For
            End If
            If xr.LocalName = "Geom" Then
                Dim s As Section = shp.GetSection(VisSectionIndices.visSectionFirstComponent + VisioPackage.IntAttr(xr, "IX", 0), True)
                Dim rComponent As New Row(s)
                s.mRows.Add(rComponent)
                For Each xc As XmlNode In xr.ChildNodes
                    If xc.NodeType <> XmlNodeType.Element Then Continue For
                    Dim intColumn As Integer = VisioFile.ColumnIndex(s.mIndex, 0, xc.LocalName)
                    If intColumn >= 0 Then
                        rComponent.GetCell(CShort(intColumn)).mFormula = FormulaOf(CType(xc, XmlElement))
                    Else
                        Dim r As New Row(s)
                        r.mRowType = VisioFile.RowTagOf(xc.LocalName)
                        s.mRows.Add(r)
                        ReadCells(CType(xc, XmlElement), r, s.mIndex, r.Index)
                    End If
                Next
                Continue For
            End If
            Dim intSection As Integer = SectionOfElement(xr.LocalName)
            If intSection < 0 OrElse xr.GetAttribute("Del") = "1" Then Continue For
            Dim sec As Section = shp.GetSection(intSection, True)
            Dim row As New Row(sec)
            If intSection <> VisSectionIndices.visSectionLayer Then row.mName = If(xr.HasAttribute("NameU"), xr.GetAttribute("NameU"), xr.GetAttribute("Name"))
            sec.mRows.Add(row)
            ReadCells(xr, row, intSection, row.Index)
        Next
    End Sub

    Private Shared Sub ReadCells(ByVal e As XmlElement, ByVal r As Row, ByVal section As Integer, ByVal row As Integer)
        For Each xc As XmlNode In e.ChildNodes
            If xc.NodeType <> XmlNodeType.Element Then Continue For
            Dim intColumn As Integer = VisioFile.ColumnIndex(section, row, xc.LocalName)
            If intColumn >= 0 Then r.GetCell(CShort(intColumn)).mFormula = FormulaOf(CType(xc, XmlElement))
        Next
    End Sub

    Private Shared Function FormulaOf(ByVal e As XmlElement) As String
        Return VisioFile.FormulaFrom(If(e.HasAttribute("F"), e.GetAttribute("F"), Nothing), e.InnerText, If(e.HasAttribute("Unit"), e.GetAttribute("Unit"), Nothing))
    End Function

#End Region

End Class
