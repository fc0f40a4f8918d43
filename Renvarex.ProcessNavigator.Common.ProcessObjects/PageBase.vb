' Exports one diagram page to a set of HTML, XML, JavaScript and image files, then rewrites those
' files so their hyperlinks, scripts and frames work; it also wraps the live Visio page for a few
' page properties. ExportToHTML drives the work. It checks the page name and path lengths, lets
' the subclass order shapes, and calls CreateHTMLFile, which rewrites hyperlinks and mouse-over
' text on the data access page before exporting it. A PostProcessTasks flag set then chooses which
' rewrites run over the image HTML, data.xml, main_2.html, frameset.js and SVG files, followed by
' header and footer frames and meta tags. With a Visio page as Source, most properties read that
' page; without one they fall back to plain fields. Shared state includes the lazily found data
' access page, a queue of custom-property formulas flushed when PropertiesCacheWrite turns False,
' and Static locals that carry function-replacement state from one line of main_2.html to the
' next.
#Region "Imports statements"

Imports Microsoft.Office.Interop


Imports Renvarex.ProcessNavigator.Common.Helper

Imports Renvarex.Infrastructure

Imports System.IO
Imports System.Xml.Linq
Imports System.Text
Imports System.Linq
Imports System.Web
Imports System.Web.HttpUtility


#End Region

''' <summary>
''' Subclasses supply the element list, the HTML URL, shape ordering, meta tags and the per-shape
''' hyperlink decision; everything else here is shared. Whether Source is Nothing decides which mode
''' each property uses.
''' </summary>
Public MustInherit Class PageBase

#Region "Member variables"

    ''' <summary>
    ''' Nothing when the object was built without a Visio page. Height, Width, ID, Name and
    ''' IsBackground then use the backing fields below, and DisabledWindowsCount throws.
    ''' </summary>
    Private mpagSource As Visio.Page
    Private mobjParentDocBase As DocumentBase
    Private mstrMatchingReference As String

    ''' <summary>
    ''' RemoveUnwantedMetaTags searches for the longer prefix with a text compare, so case does not
    ''' matter. It matches only tags written exactly as &lt;META, one space, then NAME=", so a META
    ''' tag with HTTP-EQUIV or with extra spacing is kept.
    ''' </summary>
    Protected Const c_mstrMetaTagStart As String = "<META"
    Protected Const c_mstrMetaNameTagStart As String = c_mstrMetaTagStart & " NAME=""" ' minimal beginning of unwanted meta tags

    ''' <summary>
    ''' Filled on first use by DataAccessSource from UniqueID and then reused. Assigning Nothing
    ''' through the setter forces a fresh lookup.
    ''' </summary>
    Private _dataAccessSource As DataAccess.Entities.Diagram.Page = Nothing

    ''' <summary>
    ''' Batch of Prop-section formulas. mashtCacheCellRefs holds four shorts per entry (shape ID,
    ''' section, row, cell), mastrCacheFormulas holds one formula per entry, and mintItemCount
    ''' counts entries. Together they form the argument pair for Page.SetFormulas.
    ''' </summary>
    Private mblnCacheWrite As Boolean = False
    Private mashtCacheCellRefs As ArrayList
    Private mastrCacheFormulas As ArrayList
    Private mintItemCount As Integer = 0

    ''' <summary>
    ''' Used only in detached mode. In Visio mode the setters still write these fields, but the
    ''' getters ignore them and read the page.
    ''' </summary>
    Private msngHeight As Single
    Private mblnIsBackground As Boolean
    Private mstrName As String
    Private msngWidth As Single
    Private mstrID As String

    ''' <summary>
    ''' Kept in lower case because the line-based post-processors test it against lower-cased lines;
    ''' FindHeadTagEnd searches with a text compare instead.
    ''' </summary>
    Private Const ENDHEAD_TAG As String = "</head>"
    ''' <summary>
    ''' The brace characters are used to find where a skipped or replaced JavaScript block ends in
    ''' the line-based rewrites.
    ''' </summary>
    Private Const JS_BLOCKSTART As Char = "{"c
    Private Const JS_BLOCKEND As Char = "}"c

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Detached construction. Source stays Nothing and no Visio cell is touched, so this overload
    ''' is the one to use without a running Visio page.
    ''' </summary>
    Protected Sub New(objParentDocBase As DocumentBase)
        MyBase.New()
        mobjParentDocBase = objParentDocBase
    End Sub

    ''' <summary>
    ''' ByRef is only read here. ResetDisabledWindowsCount throws when the page is Nothing, so this
    ''' overload needs a real page.
    ''' </summary>
    Protected Sub New(ByRef pagArg As Visio.Page, objParentDocBase As DocumentBase)
        MyBase.New()

        mpagSource = pagArg
        mobjParentDocBase = objParentDocBase

        ' Must run after mpagSource is set, because the reset reads Source to reach the page sheet
        ' and document.
        ResetDisabledWindowsCount()

    End Sub

#End Region

#Region "Properties"

    Public MustOverride ReadOnly Property AllElements() As IEnumerable(Of ElementBase)
    ''' <summary>
    ''' Defaults to AllElements; subclasses can override it to add elements that AllElements leaves
    ''' out.
    ''' </summary>
    Public Overridable ReadOnly Property AllElementsComplete() As IEnumerable(Of ElementBase)
        Get
            Return AllElements
        End Get
    End Property

    Public MustOverride ReadOnly Property HTMLURL() As String

    ''' <summary>
    ''' Worked out once from the HTML-encoded ID and cached for the life of the object. If reading
    ''' or encoding the ID throws, the fixed text BadReference is cached instead and is never
    ''' recomputed.
    ''' </summary>
    Public Overridable ReadOnly Property MatchingReference() As String
        Get
            Try
                If (mstrMatchingReference Is Nothing) Then
                    mstrMatchingReference = HTMLEncodeString(Me.ID)
                End If
            Catch
                mstrMatchingReference = "BadReference"
            End Try
            Return mstrMatchingReference
        End Get
    End Property

    Public ReadOnly Property ParentDocumentBase() As DocumentBase
        Get
            Return mobjParentDocBase
        End Get
    End Property

    ''' <summary>
    ''' The count is kept as a quoted string in a hidden custom property of the page sheet. The
    ''' getter reads the cell's string result and passes it through GetAmendedStringValue. An empty
    ''' result counts as 0; any other text goes through CInt, so non-numeric text raises
    ''' InvalidCastException.
    ''' </summary>
    Public Overridable Property DisabledWindowsCount() As Integer
        ' Reads the value of the current page's DisabledWindowsCount.Formula as a custom page property
        Get
            Dim strFormula As String
            Dim intCount As Integer

            If (Me.Source Is Nothing) Then Throw New InvalidOperationException("PageBase.DisabledWindowsCount is not available outside of Visio mode")

            ' Fetching the cell also creates the property if it is missing and sets it invisible,
            ' so a read can change the page sheet.
            With GetPageDisabledWindowsCountCell()
                strFormula = .ResultStr("")
            End With

            strFormula = VisioSupport.GetAmendedStringValue(strFormula)

            If strFormula = "" Then
                intCount = 0
            Else
                intCount = CInt(strFormula)
            End If

            Return intCount

        End Get
        Set(value As Integer)
            If (Me.Source Is Nothing) Then Throw New InvalidOperationException("PageBase.DisabledWindowsCount is not available outside of Visio mode")
            With GetPageDisabledWindowsCountCell()
                ' Writes a string formula, not a number. For example, 3 becomes ="3", which the
                ' getter's CInt turns back into 3.
                .Formula = "=""" & value.ToString & """"
            End With

        End Set
    End Property

    Public Property Height() As Single
        Get
            If (Me.Source Is Nothing) Then Return (msngHeight)
            ' visNoCast returns the PageHeight result in Visio's internal units, without
            ' conversion to the drawing's display units.
            Return CSng(Me.Source.PageSheet.Cells("PageHeight").Result(Visio.VisUnitCodes.visNoCast))
        End Get
        Set(value As Single)
            msngHeight = value
        End Set
    End Property

    Public Property IsBackground() As Boolean
        Get
            If (Me.Source Is Nothing) Then
                Return mblnIsBackground
            Else
                ' Visio reports Background as an integer flag, so any non-zero value is treated as
                ' a background page.
                Return Me.Source.Background <> 0
            End If
        End Get
        Set(ByVal blnArg As Boolean)
            mblnIsBackground = blnArg
        End Set
    End Property


    ''' <summary>
    ''' In Visio mode the name comes from and goes to the data access page, not to Source directly.
    ''' Renaming therefore affects the object that hyperlinks and exports are built from.
    ''' </summary>
    Public Property Name() As String
        Get
            If (Me.Source Is Nothing) Then
                Return mstrName
            Else
                Return Me.DataAccessSource.Name
            End If
        End Get
        Set(value As String)
            If (Me.Source Is Nothing) Then
                mstrName = value
            Else
                DataAccessSource.Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting True only raises the flag. Setting False flushes every queued entry in one
    ''' SetFormulas call with recalculation deferred, then empties the queue. The queue fills
    ''' through AddPropertiesCacheEntry whatever the flag is, and a flush needs Source because it
    ''' calls the page.
    ''' </summary>
    Public Property PropertiesCacheWrite() As Boolean
        Get
            Return (mblnCacheWrite)
        End Get
        Set(ByVal blnArg As Boolean)
            Dim appVisio As Visio.Application
            Dim blnDeferRecalcSetting As Boolean

            mblnCacheWrite = blnArg

            If (Not (blnArg)) Then
                If (mintItemCount > 0) Then
                    appVisio = Me.Source.Application
                    ' The previous DeferRecalc state is captured so the flush does not leave
                    ' recalculation deferred for the rest of the session.
                    blnDeferRecalcSetting = CBool(appVisio.DeferRecalc)
                    appVisio.DeferRecalc = True

                    ' ToArray with Short and Object types produces the typed arrays SetFormulas
                    ' expects. For example, two queued entries give an eight-element Short array
                    ' and a two-element formula array, and the flags argument is 2S.
                    Me.Source.SetFormulas(mashtCacheCellRefs.ToArray(GetType(Short)), mastrCacheFormulas.ToArray(GetType(Object)), 2S)

                    ' Clearing both lists and the counter makes the next AddPropertiesCacheEntry
                    ' start a new batch rather than resend entries already written.
                    mashtCacheCellRefs = Nothing
                    mastrCacheFormulas = Nothing
                    mintItemCount = 0

                    ' CShort turns the saved True into -1 and False into 0 when the earlier
                    ' setting is restored.
                    appVisio.DeferRecalc = CShort(blnDeferRecalcSetting)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Queues the formula of a custom property cell (shape ID, row and cell of the Prop section)
    ''' for the one SetFormulas call made when PropertiesCacheWrite is set False.
    ''' </summary>
    Friend Sub AddPropertiesCacheEntry(ByVal intShapeID As Integer, ByVal intRow As Integer, ByVal intCell As Integer, ByVal strFormula As String)
        ' The two lists are always created and cleared together, so testing one of them is enough.
        If mashtCacheCellRefs Is Nothing Then
            mashtCacheCellRefs = New ArrayList
            mastrCacheFormulas = New ArrayList
        End If
        ' Each ID, row and cell index is narrowed to Short; a value above 32767 raises
        ' OverflowException before anything is queued.
        mashtCacheCellRefs.Add(CShort(intShapeID))
        mashtCacheCellRefs.Add(CShort(Visio.VisSectionIndices.visSectionProp))
        mashtCacheCellRefs.Add(CShort(intRow))
        mashtCacheCellRefs.Add(CShort(intCell))
        mastrCacheFormulas.Add(strFormula)
        mintItemCount += 1
    End Sub


    Public ReadOnly Property Source() As Visio.Page
        Get
            Return mpagSource
        End Get
    End Property

    Public Property Width() As Single
        Get
            If (Me.Source Is Nothing) Then Return (msngWidth)
            Return CSng(Me.Source.PageSheet.Cells("PageWidth").Result(Visio.VisUnitCodes.visNoCast))
        End Get
        Set(value As Single)
            msngWidth = value
        End Set
    End Property

    ''' <summary>
    ''' In Visio mode this is the page's numeric ID as text, and MatchingReference is derived from
    ''' it. The setter only affects detached mode.
    ''' </summary>
    Public Property ID() As String
        Get
            If (Me.Source Is Nothing) Then Return (mstrID)
            Return (CStr(Me.Source.ID))
        End Get
        Set(value As String)
            mstrID = value
        End Set
    End Property

#End Region

#Region "Public functions"

    ''' <summary>
    ''' Subclass hook for placing shapes on the page.
    ''' </summary>
    Public MustOverride Sub LayoutShapes()

    'orders shapes in case clicking behind is needed. Required before export.
    Protected MustOverride Sub OrderShapesForHTML()

    Friend MustOverride Overloads Sub LoadPropertiesFromVDX(ByVal visioFileInterface As DataAccess.VisioFileInterface.VisioFileInterface)

    ''' <summary>
    ''' ExportToHTML calls this last, after the optional META NAME removal, with the same option
    ''' value.
    ''' </summary>
    Protected MustOverride Sub AddPNMetaTags(strHTMLMapName As String, lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions)

    ''' <summary>
    ''' UpdateHyperlinks calls this once per shape that has hyperlinks. True makes
    ''' UpdateShapeHyperlink resolve and rebase that shape's addresses; False keeps them apart from
    ''' the sub-folder prefix and the #, ? merging.
    ''' </summary>
    Protected Friend MustOverride Function ShapeUpdateHyperlinks(ByRef shpObj As DataAccess.Entities.Diagram.Shape, blnConvertHyperlinkCircleLinks As Boolean) As Boolean

    ''' <summary>
    ''' Needs Source; in detached mode Me.Source is Nothing and the call fails.
    ''' </summary>
    Public Sub CenterDrawing()
        Me.Source.CenterDrawing()
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Bit flags combined by ExportToHTML and tested with And by each post-processor, so several
    ''' tasks can be requested in one value.
    ''' </summary>
    <Flags()>
    Public Enum PostProcessTasks
        None = 0
        FixMultipleHyperlinks = 1
        ReplaceHrefHashWithJSVoid = 2
        UpdateDataXML = 4
        SVGResetHyperlinks = 8
        SVGConvertImageTransparencyToOpacity = 16
        SVGResetShapeData = 32
        SVGResetShapeMouseOvers = 64
    End Enum

    ''' <summary>
    ''' Rewrites an exported image HTML file line by line. Head lines get the isMac block removed
    ''' and the jscript fix; body lines get an event argument added to shape click and key handlers,
    ''' and VML href="#" turned into a no-op link. Returns early when neither task is set, when the
    ''' name is empty (the secondary file is "" for the Aspose engine), or when the file is missing.
    ''' </summary>
    Private Sub PostProcessImageHTMLFile(imageHTMLFileName As String, postProcessingTasks As PostProcessTasks)
        Dim fixMultipleHyperlinks = (postProcessingTasks And PostProcessTasks.FixMultipleHyperlinks) = PostProcessTasks.FixMultipleHyperlinks
        Dim replaceHrefHashWithJSVoid = (postProcessingTasks And PostProcessTasks.ReplaceHrefHashWithJSVoid) = PostProcessTasks.ReplaceHrefHashWithJSVoid
        If (Not fixMultipleHyperlinks AndAlso Not replaceHrefHashWithJSVoid) OrElse String.IsNullOrEmpty(imageHTMLFileName) OrElse Not File.Exists(imageHTMLFileName) Then Return

        ' The whole result is built in memory and the file is only overwritten after the reader is
        ' closed, so the source is never written while it is still open.
        Dim reader = New StreamReader(imageHTMLFileName, Encoding.UTF8)
        Dim writer = New StringBuilder()
        Dim currentLine As String
        Dim currentLineLower As String

        Dim reachedHeadTagEnd = False
        Dim inIfNotParentIsMac = False
        Do
            currentLine = reader.ReadLine
            ' ReadLine returns Nothing only at the end of the stream, and Continue Do jumps to the
            ' Until test, which then ends the loop.
            If currentLine Is Nothing Then Continue Do

            currentLineLower = currentLine.ToLower
            ' The flag is updated before it is tested, so the line holding </head> is already
            ' handled as body.
            reachedHeadTagEnd = reachedHeadTagEnd OrElse currentLineLower.Contains(ENDHEAD_TAG)
            If Not reachedHeadTagEnd Then ' in head
                If fixMultipleHyperlinks Then
                    ' A block starts at a line that begins (without leading spaces) with if
                    ' (!parent.ismac) and ends at a line beginning with }. For the lines "if
                    ' (!parent.isMac)", "{", "  go();" and "}", only "go();" is written.
                    inIfNotParentIsMac = inIfNotParentIsMac OrElse currentLineLower.StartsWith("if (!parent.ismac)")
                    If inIfNotParentIsMac Then
                        ' skip over this block, not required and syntax error
                        currentLine = If(Not currentLineLower.StartsWith("if (!parent.ismac)") AndAlso
                            Not currentLineLower.StartsWith(JS_BLOCKSTART) AndAlso Not currentLineLower.StartsWith(JS_BLOCKEND),
                            currentLine.TrimStart(),
                            Nothing)
                        ' Stays True on the if line and inside the block, and becomes False on the
                        ' closing } line, which has already been dropped above.
                        inIfNotParentIsMac = Not currentLineLower.StartsWith(JS_BLOCKEND)
                    Else
                        ReplaceJScriptWithJavascriptInScriptTag(currentLine, currentLineLower)
                    End If
                End If
            Else ' in the body and below
                If fixMultipleHyperlinks Then
                    InjectEventArgIntoOnShapeClick(currentLine, currentLineLower)
                    InjectEventArgIntoOnShapeKey(currentLine, currentLineLower)
                End If
                If replaceHrefHashWithJSVoid Then
                    ' The match is literal and case-sensitive, including the two spaces before
                    ' href, so only VML shapes written exactly in this form change.
                    currentLine = currentLine.Replace("<v:shape type=""#VISSHAPE""  href=""#""", "<v:shape type=""#VISSHAPE""  href=""javascript:void(0)""")
                End If
            End If

            ' Lines set to Nothing by the skipping logic are dropped; all others are written with
            ' a new line.
            If currentLine IsNot Nothing Then writer.AppendLine(currentLine)
        Loop Until reader.EndOfStream

        reader.Close()
        File.WriteAllText(imageHTMLFileName, writer.ToString())
    End Sub

    Private Sub InjectEventArgIntoOnShapeKey(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String)
        InjectEventArgIntoFunctionCall(strCurrentLine, strCurrentLineLower, "onshapekey(")
    End Sub

    Private Sub InjectEventArgIntoOnShapeClick(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String)
        InjectEventArgIntoFunctionCall(strCurrentLine, strCurrentLineLower, "onshapeclick(")
    End Sub

    ''' <summary>
    ''' For every occurrence of the lower-case call name, the text before it is copied, then the
    ''' call up to (not including) the next ")" is copied, and ",event" is appended unless already
    ''' there. For example, OnShapeClick(12) becomes OnShapeClick(12,event). The ")" is copied with
    ''' the next chunk, and the lower-case copy is rebuilt so later helpers see matching positions.
    ''' </summary>
    Private Sub InjectEventArgIntoFunctionCall(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String,
                                               jsFunctionCall As String)
        Dim currentParams As String
        Dim index = -1, crntPos = 0
        Dim writer = New StringBuilder()

        Do
            index = strCurrentLineLower.IndexOf(jsFunctionCall, index + 1)
            If index > -1 Then
                writer.Append(strCurrentLine.Substring(crntPos, index - crntPos))
                ' The first ")" after the name is taken as the end of the arguments, and the call
                ' is expected to close on the same line.
                crntPos = strCurrentLine.IndexOf(")", index + 1)
                currentParams = strCurrentLine.Substring(index, crntPos - index)
                writer.Append(currentParams)
                If Not currentParams.EndsWith(",event") Then writer.Append(",event")
            End If
        Loop Until index = -1

        writer.Append(strCurrentLine.Substring(crntPos))
        strCurrentLine = writer.ToString()
        strCurrentLineLower = strCurrentLine.ToLower()
    End Sub

    ''' <summary>
    ''' Only the text of each &lt;script ...&gt; opening tag is changed, and the replacement is
    ''' case-sensitive. For example, &lt;script language="jscript"&gt; becomes &lt;script
    ''' language="javascript"&gt;, while JScript in another case is left alone.
    ''' </summary>
    Private Sub ReplaceJScriptWithJavascriptInScriptTag(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String)
        Dim index = -1, crntPos = 0
        Dim writer = New StringBuilder()

        Do
            index = strCurrentLineLower.IndexOf("<script", index + 1)

            If index > -1 Then
                writer.Append(strCurrentLine.Substring(crntPos, index - crntPos))
                crntPos = strCurrentLine.IndexOf(">", index + 1)
                writer.Append(strCurrentLine.Substring(index, crntPos - index).Replace("jscript", "javascript"))
            End If
        Loop Until index = -1

        writer.Append(strCurrentLine.Substring(crntPos))
        strCurrentLine = writer.ToString()
        strCurrentLineLower = strCurrentLine.ToLower()
    End Sub

    ''' <summary>
    ''' Replaces frameset.js with the resource copy instead of editing the exported file, and does
    ''' nothing unless FixMultipleHyperlinks is set. ExportToHTML passes whether main_2.html was
    ''' found as isHostInWebpage. When it was not found, the data.xml path is prefixed with the
    ''' file's own folder name; for a file in Map_files the call becomes
    ''' XMLData("Map_files/data.xml");.
    ''' </summary>
    Private Sub PostProcessFramesetJSFile(framesetJSFileName As String, isHostInWebpage As Boolean,
                                          postProcessingTasks As PostProcessTasks)
        If Not ((postProcessingTasks And PostProcessTasks.FixMultipleHyperlinks) = PostProcessTasks.FixMultipleHyperlinks) Then Return

        Dim fileContent = My.Resources.frameset_js
        Dim framesetJSFileInfo = New FileInfo(framesetJSFileName)
        framesetJSFileInfo.Refresh()

        If Not isHostInWebpage Then fileContent = fileContent.Replace("XMLData(""data.xml"");",
                                                                      String.Format("XMLData(""{0}/data.xml"");",
                                                                                    framesetJSFileInfo.Directory.Name))

        File.WriteAllText(framesetJSFileName, fileContent)
    End Sub

    ''' <summary>
    ''' Only head lines are changed; body lines are copied as they are. Each head line first goes to
    ''' ReplaceMainHTMLFunctions. While that is swapping a function, the line is left to it.
    ''' Otherwise an if (docEl) block is collapsed, and remaining lines get the DOM and XML call
    ''' rewrites in the order shown.
    ''' </summary>
    Private Sub PostProcessMainHTMLFile(mainHTMLFileName As String, postProcessingTasks As PostProcessTasks)
        If Not ((postProcessingTasks And PostProcessTasks.FixMultipleHyperlinks) = PostProcessTasks.FixMultipleHyperlinks) Then Return

        Dim reader = New StreamReader(mainHTMLFileName, Encoding.UTF8)
        Dim writer = New StringBuilder()
        Dim currentLine As String
        Dim currentLineLower As String

        Dim reachedHeadTagEnd = False
        Dim inIfDocEl = False, replacedVisio2003FunctionInMainHTML = False

        Do
            currentLine = reader.ReadLine
            If currentLine Is Nothing Then Continue Do

            currentLineLower = currentLine.ToLower
            reachedHeadTagEnd = reachedHeadTagEnd OrElse currentLineLower.Contains(ENDHEAD_TAG)
            If Not reachedHeadTagEnd Then ' in head
                replacedVisio2003FunctionInMainHTML = ReplaceMainHTMLFunctions(currentLine, currentLineLower)
                If Not replacedVisio2003FunctionInMainHTML Then
                    ' required if item(x) amended (e.g. line 118) to now use this array, but data is empty before LoadFile() is executed
                    inIfDocEl = inIfDocEl OrElse currentLineLower.Contains("if (docel)")
                    If inIfDocEl Then
                        ' skip over this block, not required and syntax error
                        If currentLineLower.Contains("if (docel)") Then
                            ' The if line becomes a single fallback assignment. Brace lines inside
                            ' the block are dropped, other lines lose one leading tab, and the
                            ' block ends at the first line containing }.
                            currentLine = vbTab & vbTab & "if (!docEl) docEl = docDrawing.childNodes[0];"
                        Else
                            currentLine = If(Not currentLineLower.Contains(JS_BLOCKSTART) AndAlso Not currentLineLower.Contains(JS_BLOCKEND),
                                             If(currentLine.StartsWith(vbTab), currentLine.Substring(1), currentLine),
                                             Nothing)
                        End If
                        inIfDocEl = Not currentLineLower.Contains(JS_BLOCKEND)
                    Else
                        ' Both replacements are literal and case-sensitive. The lower-case copy is
                        ' then rebuilt because the following helpers search it and cut the
                        ' original at the same positions.
                        currentLine = currentLine.Replace(".all(", ".getElementById(").Replace(".ifrmPNZ", ".frames[""ifrmPNZ""]")
                        currentLineLower = currentLine.ToLower

                        ReplaceJScriptWithJavascriptInScriptTag(currentLine, currentLineLower)
                        ' Runs before the select-method rewrite, so .item(x) inside those calls
                        ' has already become [x].
                        FixArrayItemSelection(currentLine, currentLineLower)
                        CallGenericSelectSingleNode(currentLine, currentLineLower)
                        CallGenericSelectNodes(currentLine, currentLineLower)
                    End If
                End If
            End If

            If currentLine IsNot Nothing Then writer.AppendLine(currentLine)
        Loop Until reader.EndOfStream

        reader.Close()
        File.WriteAllText(mainHTMLFileName, writer.ToString())
    End Sub

    ''' <summary>
    ''' Dictionary keys must be lower case because ReplaceFunctions reads function names from the
    ''' lower-cased line. The Static dictionary is built on the first call and kept for later calls
    ''' on the same instance.
    ''' </summary>
    Private Function ReplaceMainHTMLFunctions(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String) As Boolean
        Static fncMainHTML As Dictionary(Of String, String)

        ' main_2.html
        If fncMainHTML Is Nothing Then
            fncMainHTML = New Dictionary(Of String, String)
            fncMainHTML.Add("gethlaction", My.Resources.GETHLACTION_FUNCTION_NEW)
            fncMainHTML.Add("showmenu", My.Resources.SHOWMENU_FUNCTION_NEW)
            fncMainHTML.Add("createhlobj", My.Resources.CREATEHLOBJ_FUNCTION_NEW)
        End If
        Return ReplaceFunctions(strCurrentLine, strCurrentLineLower, fncMainHTML)
    End Function

    ''' <summary>
    ''' Turns each .item(x) call into an indexer. For example, nodes.item(0).text becomes
    ''' nodes[0].text. The ".item(" text is dropped, the argument is wrapped in brackets, and
    ''' crntPos skips past the closing ")" so it is not copied again.
    ''' </summary>
    Private Sub FixArrayItemSelection(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String)
        Dim index = -1, crntPos = 0
        Dim writer = New StringBuilder()

        Const jsFunctionCall = ".item("
        Do
            index = strCurrentLineLower.IndexOf(jsFunctionCall, index + 1)
            If index > -1 Then
                writer.Append(strCurrentLine.Substring(crntPos, index - crntPos))
                crntPos = strCurrentLine.IndexOf(")", index + 1)
                writer.Append("[")
                writer.Append(strCurrentLine.Substring(index + jsFunctionCall.Length, crntPos - (index + jsFunctionCall.Length)))
                writer.Append("]")
                crntPos += 1
            End If
        Loop Until index = -1

        writer.Append(strCurrentLine.Substring(crntPos))
        strCurrentLine = writer.ToString()
        strCurrentLineLower = strCurrentLine.ToLower()
    End Sub

    Private Sub CallGenericSelectSingleNode(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String)
        CallGenericSelectMethod(strCurrentLine, strCurrentLineLower, ".selectsinglenode", "SelectSingleNode")
    End Sub

    Private Sub CallGenericSelectNodes(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String)
        CallGenericSelectMethod(strCurrentLine, strCurrentLineLower, ".selectnodes", "SelectNodes")
    End Sub

    ''' <summary>
    ''' Moves the receiver into the first argument of a global helper. For example, var n =
    ''' doc.selectSingleNode("//a"); becomes var n = SelectSingleNode(doc,"//a");. The receiver
    ''' starts after the last space or "=" before the match, or at the line start when there is none
    ''' (LastIndexOfAny gives -1, plus 1 is 0). Searching resumes after the "(", and the method name
    ''' is matched in any case.
    ''' </summary>
    Private Sub CallGenericSelectMethod(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String,
            strInvalidLower As String, strValid As String)
        Dim index = -1, startPos = -1, crntPos = 0
        Dim varName = ""
        Dim writer = New StringBuilder()

        Do
            index = strCurrentLineLower.IndexOf(strInvalidLower, index + 1)
            If index > -1 Then
                startPos = strCurrentLineLower.LastIndexOfAny({" "c, "="c}, index) + 1
                writer.Append(strCurrentLine.Substring(crntPos, startPos - crntPos))
                crntPos = strCurrentLineLower.IndexOf("(", index + strInvalidLower.Length) + 1
                varName = strCurrentLine.Substring(startPos, index - startPos)
                index = startPos
                writer.Append(strValid)
                writer.Append("(")
                writer.Append(varName)
                writer.Append(",")
                index = crntPos
            End If
        Loop Until index = -1

        writer.Append(strCurrentLine.Substring(crntPos))
        strCurrentLine = writer.ToString()
        strCurrentLineLower = strCurrentLine.ToLower()
    End Sub

    ''' <summary>
    ''' Works as a state machine across lines, using Static locals kept per instance. Outside a
    ''' function, it reads the name after "function " up to a space or "("; if that name is a key,
    ''' replacement starts. Inside, it adds the braces on each line to a running depth. The line
    ''' where a } brings the depth to 0 or below gets the whole new function text, and every other
    ''' line of the old function becomes Nothing. It returns True for every line handled this way.
    ''' </summary>
    Private Function ReplaceFunctions(ByRef strCurrentLine As String, ByRef strCurrentLineLower As String,
                                      functionReplacements As Dictionary(Of String, String)) As Boolean

        Static textToReplaceCurrentFunction As Boolean = False
        Static currentJSFunctionName As String = Nothing
        Static currentBlockParentheses As Integer = 0

        Dim nameIndex = 0

        ' Recomputed from the stored name at each call, so a function that started on an earlier
        ' line is still being replaced.
        textToReplaceCurrentFunction = (currentJSFunctionName IsNot Nothing)

        If Not textToReplaceCurrentFunction Then
            Dim index = strCurrentLineLower.IndexOf("function ")
            If index > -1 Then
                nameIndex = strCurrentLineLower.IndexOfAny({" "c, "("c}, index + "function ".Length)
                currentJSFunctionName = strCurrentLineLower.Substring(index + "function ".Length,
                                                                      nameIndex - (index + "function ".Length))
                If functionReplacements.Keys.Contains(currentJSFunctionName) Then
                    textToReplaceCurrentFunction = True
                Else
                    currentJSFunctionName = Nothing
                End If
            End If
        End If

        If textToReplaceCurrentFunction Then
            ' check if current function has been completed by counting the opening and closing braces
            Dim nameToSearch = If(nameIndex > 0, strCurrentLineLower.Substring(nameIndex), strCurrentLineLower)
            Dim openBlocks = nameToSearch.Count(Function(c As Char)
                                                    Return c = JS_BLOCKSTART
                                                End Function)
            Dim closeBlocks = nameToSearch.Count(Function(c As Char)
                                                     Return c = JS_BLOCKEND
                                                 End Function)
            currentBlockParentheses += openBlocks
            currentBlockParentheses -= closeBlocks

            ' At least one } on the line is also required. For example, "function showMenu(a)"
            ' with its { on the next line has depth 0 but no closing brace, so it is dropped and
            ' replacement continues.
            If closeBlocks > 0 AndAlso currentBlockParentheses <= 0 Then
                strCurrentLine = functionReplacements(currentJSFunctionName)
                currentJSFunctionName = Nothing
            Else
                strCurrentLine = Nothing
            End If
        End If

        Return textToReplaceCurrentFunction
    End Function

    ''' <summary>
    ''' Returns the map HTML path when export and post-processing succeed. An invalid page name, a
    ''' path that is too long, or a failed CreateHTMLFile is reported through events and leaves the
    ''' result Nothing.
    ''' </summary>
    Friend Function ExportToHTML(strMultiMapRoot As String, strTargetRoot As String, lngVisioVersion As VisioSupport.enumVisioVersion,
                                 blnUseSubFolders As Boolean, blnAddHeaderAndFooter As Boolean,
                                 strHeaderFileName As String, strFooterFileName As String,
                                 lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions,
                                 blnUseVisio2002MouseOver As Boolean, blnUseDescriptionMouseOver As Boolean,
                                 Optional blnConvertHyperlinkCircleLinks As Boolean = False) As String
        Dim strHTMLMapName As String = Nothing
        Dim strVSDMapPage As String = Nothing, strHTMLFileWithoutPath As String
        Dim strVSDMapPathAndFile As String = Nothing
        Dim strHTMLBaseFileNameComponent As String, strHTMLFolderComponent As String, strHTMLSubFolderComponent As String
        Dim strPriVMLHTMLFile As String, strSecVMLHTMLFile As String, strSVGHTMLFile As String
        Dim strDataXMLFile As String, strStandardizedMainHTMLFile As String, strFramesFileName As String
        Dim strError As String = ""
        Dim reexportSVG As Boolean, blnReturnValue As Boolean

        strVSDMapPathAndFile = Me.ParentDocumentBase.FullPathAndFileName
        strVSDMapPage = Me.Name
        If (Not (PageNameContainsInvalidCharacter(strVSDMapPage))) Then

            ' Identify map page html name
            strHTMLMapName = GetHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strVSDMapPathAndFile, strVSDMapPage)

            ' Identify all the component file name parts
            strHTMLBaseFileNameComponent = ProcessNavigatorSupport.GetHTMLBaseFileNameComponent(strVSDMapPathAndFile, strVSDMapPage)
            strHTMLFolderComponent = ProcessNavigatorSupport.GetHTMLFolderComponent(strMultiMapRoot, strTargetRoot, strVSDMapPathAndFile)
            strHTMLSubFolderComponent = ProcessNavigatorSupport.GetHTMLSubFolderComponent(strHTMLBaseFileNameComponent, blnUseSubFolders)
            ' The Aspose engine produces one image file under the SVG naming and no secondary
            ' file. The empty name later makes PostProcessImageHTMLFile return at once.
            If Me.ParentDocumentBase.EngineName = "Aspose" Then
                strPriVMLHTMLFile = ProcessNavigatorSupport.GetImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strVSDMapPathAndFile,
                                                               strVSDMapPage, blnUseSubFolders, Me.DataAccessSource.Index, "SVG")
                strSecVMLHTMLFile = ""
            Else
                strPriVMLHTMLFile = ProcessNavigatorSupport.GetPriImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strVSDMapPathAndFile, strVSDMapPage,
                                                                  lngVisioVersion, blnUseSubFolders, Me.DataAccessSource.Index)
                strSecVMLHTMLFile = ProcessNavigatorSupport.GetSecImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strVSDMapPathAndFile, strVSDMapPage,
                                                                  lngVisioVersion, blnUseSubFolders, Me.DataAccessSource.Index)
            End If
            ' Only the text after the last "." is replaced. For example, vml_1.htm becomes
            ' vml_1.svg in the same folder.
            strSVGHTMLFile = strPriVMLHTMLFile.Substring(0, strPriVMLHTMLFile.LastIndexOf("."c)) & ".svg"
            strDataXMLFile = GetDataXMLFile(strHTMLFolderComponent, strHTMLSubFolderComponent)
            strStandardizedMainHTMLFile = GetVisioSubFolderFile(strHTMLFolderComponent, strHTMLSubFolderComponent, "main_2.html")
            strFramesFileName = GetVisioSubFolderFile(strHTMLFolderComponent, strHTMLSubFolderComponent, "frameset.js")

            If Not (FileNameIsTooLong(strHTMLFolderComponent, strHTMLSubFolderComponent,
                    strHTMLBaseFileNameComponent, lngVisioVersion, strError)) Then
                ' Force re-order so exported html follows expected shape order from /standard.html file
                OrderShapesForHTML()

                Dim svgMode As String = "SVG"
                Dim incSvgElements As Boolean = True
                Dim svgOpacity As Boolean = False
                ' Only the Visio engine reads its Save As Web settings. The enum's integer value
                ' is used as the Office version in the key, so a value of 14 reads
                ' ...\Office\14.0\...; when priformat is absent, 14 and above default to XAML and
                ' lower values to VML. Other engines keep SVG with Visio elements included.
                If Me.ParentDocumentBase.EngineName = "Visio" Then
                    svgMode = Convert.ToString(Renvarex.ProcessNavigator.Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser,
                                                                             String.Format("SOFTWARE\Microsoft\Office\{0}.0\Visio\Solution\SaveAsWeb\settings", Convert.ToInt32(lngVisioVersion)),
                                                                             "priformat", If(CInt(lngVisioVersion) >= 14, "XAML", "VML")))
                    incSvgElements = String.Compare(Convert.ToString(Renvarex.ProcessNavigator.Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser,
                                                                                      String.Format("SOFTWARE\Microsoft\Office\{0}.0\Visio\Application", Convert.ToInt32(lngVisioVersion)),
                                                                                      "SVGExcludeVisioElements", "0")), "0", False) = 0
                End If
                ' XAML sets neither flag, so it still gets an EMZ export (Not useVml) but none of
                ' the SVG tasks.
                Dim useSvg = String.Compare(svgMode, "SVG", True) = 0
                Dim useVml = String.Compare(svgMode, "VML", True) = 0

                ' reexport svg, mostly for hyperlink handling
                reexportSVG = (lngVisioVersion > VisioSupport.enumVisioVersion.trVisio2010 AndAlso useSvg AndAlso
                            incSvgElements AndAlso Me.ParentDocumentBase.EngineName = "Visio")

                ' convert image transparency to svg opacity
                svgOpacity = ((lngVisioVersion >= VisioSupport.enumVisioVersion.trVisio2010 OrElse Me.ParentDocumentBase.EngineName = "Aspose") AndAlso
                    useSvg AndAlso incSvgElements)

                ' Opacity conversion also applies to Aspose, and from 2010 on; shape-data reset
                ' needs the Visio engine because it later reads Me.Source.Shapes; mouse-over reset
                ' needs only version, SVG and included elements.
                Dim svgResetShapeData As Boolean = (lngVisioVersion >= VisioSupport.enumVisioVersion.trVisio2010 AndAlso useSvg AndAlso
                             incSvgElements AndAlso Me.ParentDocumentBase.EngineName = "Visio")

                Dim svgResetShapeMouseOvers As Boolean = (lngVisioVersion >= VisioSupport.enumVisioVersion.trVisio2010 AndAlso useSvg AndAlso
                            incSvgElements)

                blnReturnValue = CreateHTMLFile(strMultiMapRoot, strTargetRoot, lngVisioVersion,
                    blnUseSubFolders, blnUseVisio2002MouseOver, blnUseDescriptionMouseOver, blnConvertHyperlinkCircleLinks,
                    strHTMLMapName, reexportSVG, svgOpacity, Not useVml)

                If blnReturnValue = True Then
                    ' Whilst creating the HTML mapfile, 4 other files should be created:
                    ' Image.Htm
                    ' frames.js
                    ' main.html
                    ' data.xml
                    Dim blnFindDataXML As Boolean = True
                    ' Without main_2.html the map HTML file itself is post-processed as the main
                    ' file. blnFindDataXML then goes False, which drops the href fix and makes
                    ' frameset.js use a folder-qualified data.xml path.
                    If Not File.Exists(strStandardizedMainHTMLFile) Then
                        strStandardizedMainHTMLFile = strHTMLMapName
                        blnFindDataXML = False
                    End If

                    Dim postProcessingTasks As PostProcessTasks = PostProcessTasks.None
                    ' The version tests depend on the enum values rising with the Visio version.
                    ' For example, 2010 gets UpdateDataXML and FixMultipleHyperlinks, plus the SVG
                    ' flags chosen above.
                    If lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2003 Then
                        If blnFindDataXML Then postProcessingTasks = postProcessingTasks Or PostProcessTasks.ReplaceHrefHashWithJSVoid
                    End If
                    If lngVisioVersion >= VisioSupport.enumVisioVersion.trVisio2003 Then
                        postProcessingTasks = postProcessingTasks Or PostProcessTasks.UpdateDataXML
                    End If
                    If lngVisioVersion >= VisioSupport.enumVisioVersion.trVisio2007 Then
                        postProcessingTasks = postProcessingTasks Or PostProcessTasks.FixMultipleHyperlinks
                    End If

                    If reexportSVG Then postProcessingTasks = postProcessingTasks Or PostProcessTasks.SVGResetHyperlinks
                    If svgOpacity Then postProcessingTasks = postProcessingTasks Or PostProcessTasks.SVGConvertImageTransparencyToOpacity
                    If svgResetShapeData Then postProcessingTasks = postProcessingTasks Or PostProcessTasks.SVGResetShapeData
                    If svgResetShapeMouseOvers Then postProcessingTasks = postProcessingTasks Or PostProcessTasks.SVGResetShapeMouseOvers

                    ' data.xml is rewritten before the main file, the frameset and the SVG
                    ' post-processor run, so ResetSVGHyperlinks is given the already amended
                    ' data.xml.
                    If postProcessingTasks <> PostProcessTasks.None Then
                        PostProcessImageHTMLFile(strPriVMLHTMLFile, postProcessingTasks)
                        PostProcessImageHTMLFile(strSecVMLHTMLFile, postProcessingTasks)
                        PostProcessDataXMLFile(strDataXMLFile, postProcessingTasks)
                        PostProcessMainHTMLFile(strStandardizedMainHTMLFile, postProcessingTasks)
                        PostProcessFramesetJSFile(strFramesFileName, blnFindDataXML, postProcessingTasks)

                        If ((postProcessingTasks And PostProcessTasks.SVGResetHyperlinks) = PostProcessTasks.SVGResetHyperlinks) OrElse
                                ((postProcessingTasks And PostProcessTasks.SVGConvertImageTransparencyToOpacity) = PostProcessTasks.SVGConvertImageTransparencyToOpacity) OrElse
                                ((postProcessingTasks And PostProcessTasks.SVGResetShapeData) = PostProcessTasks.SVGResetShapeData) OrElse
                                ((postProcessingTasks And PostProcessTasks.SVGResetShapeMouseOvers) = PostProcessTasks.SVGResetShapeMouseOvers) Then
                            ' One SVGPostProcessor handles every selected SVG task, and the file
                            ' is written once by Save after the last of them.
                            Dim svgPp = New SVGPostProcessor(strSVGHTMLFile)
                            If (postProcessingTasks And PostProcessTasks.SVGResetHyperlinks) = PostProcessTasks.SVGResetHyperlinks Then
                                svgPp.ResetSVGHyperlinks(strDataXMLFile)
                            End If
                            If (postProcessingTasks And PostProcessTasks.SVGConvertImageTransparencyToOpacity) = PostProcessTasks.SVGConvertImageTransparencyToOpacity Then
                                svgPp.SetOpacity()
                            End If
                            If (postProcessingTasks And PostProcessTasks.SVGResetShapeData) = PostProcessTasks.SVGResetShapeData Then
                                svgPp.ResetShapeData(Me.Source.Shapes)
                            End If
                            If (postProcessingTasks And PostProcessTasks.SVGResetShapeMouseOvers) = PostProcessTasks.SVGResetShapeMouseOvers Then
                                svgPp.ResetShapeMouseOvers()
                            End If
                            svgPp.Save()
                        End If
                    End If

                    If (blnAddHeaderAndFooter) Then
                        AddHeaderAndFooterFiles(blnUseSubFolders, strHeaderFileName, strFooterFileName,
                            strHTMLFolderComponent, strHTMLSubFolderComponent, strHTMLMapName, strHTMLBaseFileNameComponent)
                    End If

                    ' Create page html name (same file as map for page 1)
                    If Me.DataAccessSource.Index = 1 Then
                        ' An empty page name gives the document-level HTML name. Page 1 is copied
                        ' there and that copy loses its META NAME tags; only
                        ' UnauthorizedAccessException is caught and reported.
                        strHTMLFileWithoutPath = GetHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strVSDMapPathAndFile, "")

                        Try
                            FileSupport.CopyFile(strHTMLMapName, strHTMLFileWithoutPath)

                            RemoveUnwantedMetaTags(strHTMLFileWithoutPath)

                        Catch e As System.UnauthorizedAccessException
                            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("File Cannot Be Updated",
                                "The file " & strHTMLFileWithoutPath & " could not be updated during the HTML export. Check it is not read-only and re-export.")

                        End Try
                    End If

                    ' The NAME meta tags are stripped before AddPNMetaTags runs, so with
                    ' trNoPNMetaTags the subclass starts from a file without them.
                    Select Case lngMetaTagOptions
                        Case ProcessNavigatorConstants.enumHTMLMetaTagOptions.trNoPNMetaTags
                            RemoveUnwantedMetaTags(strHTMLMapName)
                    End Select

                    AddPNMetaTags(strHTMLMapName, lngMetaTagOptions)

                    ' Set only on the success path; every other exit returns Nothing.
                    ExportToHTML = strHTMLMapName

                End If

            Else
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Target HTML File Name Too Long",
                    "The page '" & Me.Name & "' in '" & ParentDocumentBase.DataAccessDocument.FullName & "' was not exported because the " & strError)
            End If

        End If

    End Function

    ''' <summary>
    ''' Covers the foreground page's shapes and, when there is one, the background page's shapes.
    ''' </summary>
    Private Sub ConvertImageTransparencyToOpacity()
        ' update svg opacity

        ConvertImageTransparencyToOpacity(Me.DataAccessSource.Shapes)
        If Me.DataAccessSource.BackPageAsObj IsNot Nothing Then ConvertImageTransparencyToOpacity(Me.DataAccessSource.BackPageAsObj.Shapes)
    End Sub

    ''' <summary>
    ''' For each shape with image transparency above 0%, the transparency moves into a
    ''' User.triOpacity value and the transparency cell is set to 0%. For example, 30% becomes
    ''' opacity (100 - 30) / 100 = 0.7. Group sub-shapes are handled by recursion, guarded by the
    ''' Nothing check on the collection.
    ''' </summary>
    Private Sub ConvertImageTransparencyToOpacity(shapes As DataAccess.Entities.Diagram.Shapes)
        ' update svg opacity

        Dim dam_shape As DataAccess.Entities.Diagram.Shape = Nothing
        Dim dam_cell As DataAccess.Entities.Diagram.Cell = Nothing
        Dim imageTransparency As Integer = 0
        Dim imageOpacity As Single = 1.0F

        If shapes Is Nothing Then Return

        Dim shapeCount = shapes.Count
        For i = 1 To shapeCount
            dam_shape = shapes.Item(i)

            dam_cell = dam_shape.CellsSRC(DataAccess.Entities.Diagram.SectionIndices.visSectionObject,
                                          DataAccess.Entities.Diagram.RowIndices.visRowImage,
                                          DataAccess.Entities.Diagram.CellIndices.visImageTransparency)
            imageTransparency = dam_cell.ResultInt(DataAccess.Entities.Diagram.UnitCodes.visPercent,
                                     DataAccess.Entities.Diagram.RoundFlags.visRound)

            If imageTransparency > 0 Then
                imageOpacity = CSng((100 - imageTransparency) / 100)
                dam_cell.SetFormula("=0%", "0")

                ' The User section must exist before AddNamedRow can add a row to it.
                If Not dam_shape.SectionExists(DataAccess.Entities.Diagram.SectionIndices.visSectionUser) Then
                    dam_shape.AddSection(DataAccess.Entities.Diagram.SectionIndices.visSectionUser)
                End If

                If dam_shape.CellExists("User.triOpacity") Then
                    dam_cell = dam_shape.Cells("User.triOpacity")
                Else
                    Dim lngAddedRowIndex = dam_shape.AddNamedRow(DataAccess.Entities.Diagram.SectionIndices.visSectionUser, "triOpacity", DataAccess.Entities.Diagram.RowTags.visTagDefault)
                    ' AddNamedRow returns the index of the new row, so adding visRowFirst to it
                    ' addresses the new row's Value cell.
                    dam_cell = dam_shape.CellsSRC(DataAccess.Entities.Diagram.SectionIndices.visSectionUser, DataAccess.Entities.Diagram.RowIndices.visRowFirst + lngAddedRowIndex, DataAccess.Entities.Diagram.CellIndices.visUserValue)
                End If

                ' The value is written as a string in CStr form, not as a formula.
                dam_cell.SetValueAsString(CStr(imageOpacity))
            End If

            ConvertImageTransparencyToOpacity(dam_shape.Shapes)
        Next i
    End Sub

    ''' <summary>
    ''' Changes the data access page in place before exporting it: hyperlink addresses,
    ''' User.visEquivTitle cells and, when requested, image opacity. It returns True only when every
    ''' step, including the optional SVG and EMZ exports, has finished. Any failure is reported
    ''' through EventProgress and gives False.
    ''' </summary>
    Private Function CreateHTMLFile(strMultiMapRoot As String, strTargetRoot As String,
                                     lngVisioVersion As VisioSupport.enumVisioVersion,
                                     blnUseSubFolders As Boolean,
                                     blnUseVisio2002MouseOver As Boolean,
                                     blnUseDescriptionMouseOver As Boolean,
                                     blnConvertHyperlinkCircleLinks As Boolean,
                                     strHTMLMapName As String,
                                     reexportSVG As Boolean,
                                     svgConvertImageTransparencyToOpacity As Boolean,
                                     exportEMZ As Boolean) As Boolean
        ' Prepares the page (hyperlinks, mouse-overs, opacity) and exports it to HTML, optionally also to SVG and EMZ.

        CreateHTMLFile = False

        Try
            ' Without blnActivate this only switches an existing window for the document to this
            ' page; in detached mode it does nothing.
            Show()

            UpdateHyperlinks(strMultiMapRoot, strTargetRoot, strHTMLMapName, lngVisioVersion, blnUseSubFolders, blnConvertHyperlinkCircleLinks)

            EnsureCorrectMouseOver(lngVisioVersion, blnUseVisio2002MouseOver, blnUseDescriptionMouseOver)

            If svgConvertImageTransparencyToOpacity Then ConvertImageTransparencyToOpacity()

            ' The target folder is created first because Export writes into it.
            FileSupport.CreatePath(FileSupport.GetPath(strHTMLMapName))

            Me.DataAccessSource.Export(strHTMLMapName)

            If reexportSVG Then
                Dim svgHtmlFileName = ProcessNavigatorSupport.GetPriImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, Me.ParentDocumentBase.FullPathAndFileName,
                                            Me.Name, lngVisioVersion, blnUseSubFolders, Me.DataAccessSource.Index)
                ' change extension to svg
                svgHtmlFileName = IO.Path.ChangeExtension(svgHtmlFileName, "svg")
                ' Written next to the primary image file with the extension changed to svg; this
                ' is the file SVGPostProcessor later opens in ExportToHTML.
                Me.DataAccessSource.Export(svgHtmlFileName)
            End If

            If exportEMZ Then
                ' The EMZ name comes from the VML image naming with the extension changed to emz.
                Dim emzHtmlFileName = ProcessNavigatorSupport.GetImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, Me.ParentDocumentBase.FullPathAndFileName,
                                            Me.Name, blnUseSubFolders, Me.DataAccessSource.Index, "VML")
                ' change extension to emz
                emzHtmlFileName = IO.Path.ChangeExtension(emzHtmlFileName, "emz")
                Me.DataAccessSource.Export(emzHtmlFileName)
            End If

            CreateHTMLFile = True

        Catch e As DataAccess.Exceptions.Diagram.ExportDataAccessException
            Dim w As New HTMLTargetCannotBeWrittenToException
            gProcessModel.EventProgress.RaiseUnanticipatedException(e.Message, w)
        Catch e As UnauthorizedAccessException
            Dim w As New HTMLTargetCannotBeWrittenToException
            gProcessModel.EventProgress.RaiseUnanticipatedException("The target Of the HTML export " & strHTMLMapName & " cannot be written To. Check the folder permissions And read-only status.", w)
        Catch e As IO.IOException
            Dim w As New HTMLTargetCannotBeWrittenToException
            gProcessModel.EventProgress.RaiseUnanticipatedException("The target Of the HTML export " & strHTMLMapName & " cannot be written To. Check the folder permissions And read-only status.", w)
        Catch e As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Visio has reported an unanticipated exception When exporting To " & strHTMLMapName, e)
        End Try

    End Function


    ' Shape specific routines
    Private Sub PostProcessVMLHTMLFile(strVMLHTMLFile As String)

        Dim strVMLHTMLContent As String
        Dim streamVMLHTMLFile As StreamWriter

        ' Same href replacement as PostProcessImageHTMLFile, done on the whole file content at
        ' once, and only when the file exists.
        If FileSupport.FileExists(strVMLHTMLFile) Then
            strVMLHTMLContent = OpenHTMLFile(strVMLHTMLFile)

            strVMLHTMLContent = strVMLHTMLContent.Replace("<v:shape type=""#VISSHAPE""  href=""#""", "<v:shape type=""#VISSHAPE""  href=""javascript:void(0)""")

            streamVMLHTMLFile = New StreamWriter(strVMLHTMLFile)
            streamVMLHTMLFile.Write(strVMLHTMLContent)
            streamVMLHTMLFile.Flush()
            streamVMLHTMLFile.Close()
        End If

    End Sub

    Private Sub PostProcessDataXMLFile(strDataXMLFile As String, postProcessingTasks As PostProcessTasks)
        Dim msgError As String = Nothing
        Dim dataXml As XDocument
        Dim ns As XNamespace
        Dim absoluteURL As XElement
        Dim address As XElement, subAddress As XElement, extraInfo As XElement
        Dim addressValue As String, subAddressValue As String, extraInfoValue As String

        Dim fullPathAddress As String, docDirectory As String

        Try
            msgError = """" & strDataXMLFile & """ could not be amended." & Environment.NewLine & "Hyperlinks in the associated HTML files may not work correctly."
            '
            ' <Hyperlink> Element Definition
            '
            '    <Hyperlink
            '        Address = [String]
            '        SubAddress = [String]
            '        ExtraInfo = [String]
            '        FriendlyName = [String]
            '        Description = [XML_GUID]
            '        Default =[0 | 1]>
            '        <v:AbsoluteURL>
            '        </v:AbsoluteURL>'
            '       <v:RelativeURL>
            '       </v:RelativeURL>
            '    </Hyperlink>
            '
            If (postProcessingTasks And PostProcessTasks.UpdateDataXML) = PostProcessTasks.UpdateDataXML Then
                ' A missing data.xml is reported as a warning rather than thrown.
                If FileSupport.FileExists(strDataXMLFile) Then
                    dataXml = XDocument.Load(strDataXMLFile)
                    ns = XNamespace.Get("urn:schemas-microsoft-com:office:visio:dghlinkext")
                    ' The path is followed element by element, so a shape without this exact
                    ' nesting is skipped. A missing Pages element throws and ends up in the catch
                    ' below.
                    For Each hyperlink As XElement In dataXml.Root.Element("Pages").
                                                        Elements("Page").
                                                        Elements("Shapes").
                                                        Elements("Shape").
                                                        Elements("Scratch").
                                                        Elements("B").
                                                        Elements("SolutionXML").
                                                        Elements(ns + "Hyperlinks").
                                                        Elements(ns + "Hyperlink")
                        address = hyperlink.Element(ns + "Address")
                        subAddress = hyperlink.Element(ns + "SubAddress")
                        extraInfo = hyperlink.Element(ns + "ExtraInfo")
                        ' Each Hyperlink must contain Address, SubAddress and ExtraInfo. A missing
                        ' one throws, and since Save comes after the loop, data.xml is then left
                        ' unchanged.
                        addressValue = address.Value
                        subAddressValue = subAddress.Value
                        extraInfoValue = extraInfo.Value
                        If FileSupport.IsHTTPPath(addressValue) Then
                            fullPathAddress = addressValue
                        Else
                            ' Add file reference to every address and absolute URL
                            ' May be consumed by SharePoint GatherHyperLinks and used in PN PLC objects.
                            addressValue = addressValue.Replace("/", "\")
                            ' After the slash conversion, "..//x" has become "..\\x". Dropping
                            ' three characters leaves "\x", so one leading separator remains.
                            If addressValue.StartsWith("..\\") Then
                                addressValue = addressValue.Substring(3)
                            End If
                            docDirectory = FileSupport.GetPath(strDataXMLFile)
                            fullPathAddress = FileSupport.GetFullPathFromRelative(addressValue, docDirectory)
                            fullPathAddress = fullPathAddress.Replace("\", "/")
                            If Not fullPathAddress.StartsWith("file://") Then fullPathAddress = "file://" & fullPathAddress
                            If subAddressValue <> "" Then fullPathAddress = fullPathAddress & "#" & subAddressValue
                            If extraInfoValue <> "" Then fullPathAddress = fullPathAddress & "?" & extraInfoValue

                            absoluteURL = hyperlink.Element(ns + "AbsoluteURL")
                            If absoluteURL Is Nothing Then
                                ' Created in the same namespace when absent, otherwise
                                ' overwritten, so each hyperlink ends with exactly the AbsoluteURL
                                ' worked out here.
                                absoluteURL = New XElement(ns + "AbsoluteURL", fullPathAddress)
                                hyperlink.Add(absoluteURL)
                            Else
                                absoluteURL.Value = fullPathAddress
                            End If
                            address.Value = addressValue
                        End If
                    Next
                    dataXml.Save(strDataXMLFile)
                Else
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(msgError, "")
                End If
            End If

        Catch e As Exception
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(msgError, e.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Works on top-level shapes only and skips Flexilane shapes and shapes that already have
    ''' User.visEquivTitle. The text starts as the shape's text, or for a Node its TitleBarShape
    ''' sub-shape's text. With the Visio 2002 option and at least one hyperlink, the first
    ''' hyperlink's description is used, or its address when the description is empty. A non-empty
    ''' Prop.Description overrides both when that option is on.
    ''' </summary>
    Private Sub EnsureCorrectMouseOver(lngVisioVersion As VisioSupport.enumVisioVersion, blnUseVisio2002MouseOver As Boolean, blnUseDescriptionMouseOver As Boolean)
        ' Ensures that a hyperlinked shape will show the user a popup mouseover
        ' This is either in per Visio 2003 style, with the resolution of the hyperlink address and subaddress (similar to what happens when you use Visio 2010 Save As Web), or displaying text specified by the Description property value.
        Dim shpVisio As DataAccess.Entities.Diagram.Shape
        Dim celVisioCell As DataAccess.Entities.Diagram.Cell
        Dim hypLink As DataAccess.Entities.Diagram.Hyperlink
        Dim strShapeType As String
        Dim strMouseOver As String, strBaseMouseOver As String
        Dim shpNodeTitleBarShape As DataAccess.Entities.Diagram.Shape

        If Me.DataAccessSource.Shapes.Count = 0 Then
            Exit Sub
        End If

        For i As Short = 1 To CShort(Me.DataAccessSource.Shapes.Count)

            shpVisio = Me.DataAccessSource.Shapes.Item(i)

            With shpVisio
                strShapeType = VisioSupport.GetShapeType(shpVisio)

                If strShapeType <> "Flexilane" Then
                    If Not .CellExists("User.visEquivTitle") Then
                        '
                        strMouseOver = ""
                        '
                        ' Select BaseMouseOver
                        '
                        If strShapeType = "Node" Then
                            shpNodeTitleBarShape = VisioSupport.GetSubShapeByName(shpVisio, "TitleBarShape")
                            If shpNodeTitleBarShape Is Nothing Then
                                strBaseMouseOver = shpVisio.Text.WithDefault("")
                            Else
                                strBaseMouseOver = shpNodeTitleBarShape.Text.WithDefault("")
                            End If
                        Else
                            strBaseMouseOver = .Text
                        End If
                        '
                        ' Select MouseOver
                        '
                        If Not blnUseVisio2002MouseOver Or .Hyperlinks.Count = 0 Then
                            strMouseOver = strBaseMouseOver
                        Else
                            ' Hyperlinks are indexed from 0 here, as in UpdateHyperlinks, so
                            ' Item(0) is the first hyperlink.
                            hypLink = .Hyperlinks.Item(0)
                            If hypLink.Description = "" Then
                                strMouseOver = hypLink.Address
                            Else
                                strMouseOver = hypLink.Description
                            End If
                        End If
                        '
                        ' Particular case of user-defined Description to override the above
                        '
                        If blnUseDescriptionMouseOver Then
                            If .CellExists("Prop.Description") Then
                                Dim propDescText = .Cells("Prop.Description").ResultStr("")
                                ' NoFormulaResult is treated like an empty value, so a description
                                ' cell with no usable result keeps the earlier choice.
                                If propDescText <> "" AndAlso propDescText <> VisioSupport.NoFormulaResult Then
                                    strMouseOver = propDescText
                                End If
                            End If
                        End If
                        If strMouseOver <> "" Then
                            '
                            ' Cell Exists?
                            '
                            If Not .SectionExists(DataAccess.Entities.Diagram.SectionIndices.visSectionUser) Then
                                .AddSection(DataAccess.Entities.Diagram.SectionIndices.visSectionUser)
                            End If
                            ' The row is added without a check because the CellExists test above
                            ' has already shown that User.visEquivTitle is absent.
                            .AddNamedRow(DataAccess.Entities.Diagram.SectionIndices.visSectionUser, "visEquivTitle", DataAccess.Entities.Diagram.RowTags.visTagDefault)
                            celVisioCell = .Cells("User.visEquivTitle")
                            '
                            Try
                                strMouseOver = PreProcessEquivTitleCellValue(strMouseOver)
                                celVisioCell.SetValueAsString(strMouseOver)
                            Catch s As Exception
                                Dim strMsg As String
                                strMsg = "The pop-up text for '" & strBaseMouseOver & "' could not be displayed. This may contain invalid characters."
                                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strMsg, "")
                                celVisioCell.SetValueAsString("Pop-up text cannot be displayed.")
                            End Try
                            '
                        End If
                    End If
                End If

            End With
        Next i

    End Sub

    ''' <summary>
    ''' Doubles every quote so the text survives as a literal string value. A value that starts or
    ''' ends with a quote gets an extra one first. For example, say "hi" becomes say ""hi""; a value
    ''' written as quote, A, quote becomes eight quotes around the A, four on each side.
    ''' </summary>
    Private Function PreProcessEquivTitleCellValue(strFormula As String) As String

        If Left(strFormula, 1) = """" Then strFormula = """" & strFormula
        If Right(strFormula, 1) = """" Then strFormula = strFormula & """"
        strFormula = strFormula.Replace("""", """""")

        Return strFormula

    End Function

#End Region

#Region "File operations and IO"

#Region "Document windows show"

    ''' <summary>
    ''' In detached mode nothing happens. With blnActivate the Visio main window is brought forward
    ''' even when no window for this document was found.
    ''' </summary>
    Public Sub Show(Optional blnActivate As Boolean = False)

        Dim appVisio As Visio.Application
        Dim strDocumentFileName As String

        If (Me.Source IsNot Nothing) Then

            appVisio = GetAppVisio()
            strDocumentFileName = GetFullName()
            DoShow(appVisio, strDocumentFileName, blnActivate)

        End If

    End Sub

    Private Function GetAppVisio() As Visio.Application

        Return Me.Source.Application

    End Function

    Protected Function GetFullName() As String

        Return Me.Source.Document.FullName

    End Function

    Private Sub DoShow(appVisio As Visio.Application, strDocumentFullName As String, Optional blnActivate As Boolean = False)

        ' FindWindow activates the matching window, so ActivateWindow then sets the page on that
        ' window through ActiveWindow; without a match the active window is left as it is.
        If (FindWindow(appVisio, strDocumentFullName)) Then
            ActivateWindow(appVisio)
        End If
        If (blnActivate) Then
            DoSetForegroundWindow(appVisio)
        End If

    End Sub

    Private Sub ActivateWindow(appVisio As Visio.Application)

        appVisio.ActiveWindow.PageFromName = Me.Name

    End Sub

#End Region

#Region "Header and footer files"

    ''' <summary>
    ''' Does nothing when both file names are empty. The header and footer files go into the folder
    ''' component, plus the sub-folder component when sub-folders are used. The main file is then
    ''' changed to show them as frames.
    ''' </summary>
    Protected Sub AddHeaderAndFooterFiles(blnUseSubFolders As Boolean, strHeaderFileName As String,
            strFooterFileName As String, strFolderComponent As String, strSubFolderComponent As String,
            strHTMLFileName As String, strBaseFileNameComponent As String)

        Dim blnIncludeHeader As Boolean
        Dim blnIncludeFooter As Boolean
        Dim strFile As String

        If strHeaderFileName <> "" Then blnIncludeHeader = True
        If strFooterFileName <> "" Then blnIncludeFooter = True

        If blnIncludeHeader Or blnIncludeFooter Then
            ' IIf evaluates both branches and returns Object; the concatenation still produces the
            ' folder path string.
            strFile = strFolderComponent & IIf(blnUseSubFolders, strSubFolderComponent, "")

            CreateHeaderFooterFiles(strFile, strBaseFileNameComponent, blnIncludeHeader, strHeaderFileName,
                                    blnIncludeFooter, strFooterFileName)

            ModifyVisio2003MainFile(strHTMLFileName, strBaseFileNameComponent, blnIncludeHeader, blnIncludeFooter, blnUseSubFolders)

        End If

    End Sub
    Private Enum enumHeaderFooter
        trHeader
        trFooter
    End Enum

    ''' <summary>
    ''' An .html or .htm file is copied unchanged, and any other file is read as text and wrapped in
    ''' a page. Only FileNotFoundException is caught and reported; other errors propagate to the
    ''' caller.
    ''' </summary>
    Private Sub CreateHeaderFooterFiles(strLocation As String, strBaseFileNameComponent As String,
                                        blnIncludeHeader As Boolean, strHeaderFileName As String,
                                        blnIncludeFooter As Boolean, strFooterFileName As String)


        If blnIncludeHeader Then
            Select Case UCase(FileSupport.GetExtension(strHeaderFileName))
                Case "HTML", "HTM"
                    Try
                        CopyHTMLHeaderFooterFile(strLocation, strBaseFileNameComponent, enumHeaderFooter.trHeader, strHeaderFileName)
                    Catch e As FileNotFoundException
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The header file " & strHeaderFileName & " could not be used.", e.Message)
                    End Try
                Case Else
                    Try
                        WriteHTMLHeaderFooterFile(strLocation, strBaseFileNameComponent, enumHeaderFooter.trHeader, strHeaderFileName)
                    Catch e As FileNotFoundException
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The header file " & strHeaderFileName & " could not be used.", e.Message)
                    End Try
            End Select

        End If

        If blnIncludeFooter Then
            Select Case UCase(FileSupport.GetExtension(strFooterFileName))
                Case "HTML", "HTM"
                    Try
                        CopyHTMLHeaderFooterFile(strLocation, strBaseFileNameComponent, enumHeaderFooter.trFooter, strFooterFileName)
                    Catch e As FileNotFoundException
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The footer file " & strFooterFileName & " could not be used.", e.Message)
                    End Try
                Case Else
                    Try
                        WriteHTMLHeaderFooterFile(strLocation, strBaseFileNameComponent, enumHeaderFooter.trFooter, strFooterFileName)
                    Catch e As FileNotFoundException
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The footer file " & strFooterFileName & " could not be used.", e.Message)
                    End Try
            End Select
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns False unless a check fails. The folder part plus 12 must not exceed 259 characters,
    ''' so 248 characters is the longest accepted. The base name must not exceed 260 characters.
    ''' When both checks fail, strError holds the base-name message.
    ''' </summary>
    Protected Function FileNameIsTooLong(strFolderComponent As String, strSubFolderComponent As String,
            strBaseFileNameComponent As String, lngVisioVersion As VisioSupport.enumVisioVersion, ByRef strError As String) As Boolean

        If Len(strFolderComponent & strSubFolderComponent) + 12 > 259 Then
            strError = "target path length is too long and would cause problems with Export to HTML."
            FileNameIsTooLong = True
        End If
        If Len(strBaseFileNameComponent) > 260 Then
            strError = "combined length of file name and map page is " & strBaseFileNameComponent.Length & " which exceeds the limit of " & 260 & " characters"
            FileNameIsTooLong = True
        End If

    End Function

#Region "HTML header identification and manipulation"

    ''' <summary>
    ''' Returns the 1-based position just after "&lt;head&gt;", or 0 when it is missing. For
    ''' example, "&lt;html&gt;&lt;head&gt;" finds the tag at 7 and returns 13. Only a bare
    ''' &lt;head&gt; without attributes matches, in any case.
    ''' </summary>
    Protected Function FindHeadTagStart(strHTMLContent As String) As Integer

        Const strBeginHead As String = "<head>"

        FindHeadTagStart = InStr(1, strHTMLContent, strBeginHead, vbTextCompare)
        If FindHeadTagStart > 0 Then FindHeadTagStart = FindHeadTagStart + 6
    End Function

    ''' <summary>
    ''' Returns the position of the last character before &lt;/head&gt;, for example 39 when the tag
    ''' starts at 40. It returns 0 when the tag is missing or the start position is 0 or less.
    ''' </summary>
    Protected Function FindHeadTagEnd(strHTMLContent As String, Optional lngHeadStart As Integer = 1) As Integer
        Dim lngFindHeadTagEnd As Integer

        If lngHeadStart > 0 Then
            lngFindHeadTagEnd = InStr(lngHeadStart, strHTMLContent, ENDHEAD_TAG, vbTextCompare)
            If lngFindHeadTagEnd > 0 Then lngFindHeadTagEnd = lngFindHeadTagEnd - 1
        End If

        FindHeadTagEnd = lngFindHeadTagEnd

    End Function

    ''' <summary>
    ''' A hyperlink counts as local when its address equals this document's full name
    ''' (case-insensitive), or when the address is empty and the sub-address is not. Any failure
    ''' while reading it is reported and the result stays False.
    ''' </summary>
    Protected Function IsLocalHyperlink(ByRef shpObj As DataAccess.Entities.Diagram.Shape) As Boolean

        Dim strAddress As String
        Dim strSubAddress As String
        Dim blnIsLocalHyperlink As Boolean

        If (shpObj Is Nothing) Then
            Return False
        End If

        ' 1. Does the shape have an external hyperlink
        '   A. Yes - is it an example of a "local" hyperlink (some from the Map page use GoTo)
        '   B. No - Is it an example of a "local" hyperlink (some from the Map page use GoTo)

        Try
            strAddress = shpObj.Hyperlink.Address
            strSubAddress = shpObj.Hyperlink.SubAddress

            With Me
                Select Case UCase(strAddress)
                    Case UCase(ParentDocumentBase.DataAccessDocument.FullName)
                        blnIsLocalHyperlink = True

                    Case ""
                        If (Not (strSubAddress = "")) Then
                            blnIsLocalHyperlink = True
                        Else
                            blnIsLocalHyperlink = False
                        End If

                    Case Else
                        blnIsLocalHyperlink = False

                End Select
            End With

        Catch e As Exception
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Could not test Hyperlink for " & shpObj.Name, e.ToString)

        End Try

        Return blnIsLocalHyperlink

    End Function

#End Region

#Region "HTML content manipulation"

    ''' <summary>
    ''' Reads the whole file at once with StreamReader, which detects the encoding from a byte order
    ''' mark and otherwise uses UTF-8.
    ''' </summary>
    Protected Function OpenHTMLFile(strHTMLFileName As String) As String

        Dim strHTMLContent As String, objStreamReader As IO.StreamReader
        Dim strReturnValue As String

        strReturnValue = ""
        objStreamReader = New IO.StreamReader(strHTMLFileName)
        strHTMLContent = objStreamReader.ReadToEnd
        objStreamReader.Close()
        objStreamReader = Nothing
        strReturnValue = strHTMLContent

        Return strReturnValue

    End Function

#End Region

    ''' <summary>
    ''' Allowed characters are digits, ASCII letters, hyphen (45) and space (32). For example, "Page
    ''' 1" passes, while "Page_1" fails because underscore is 95. A failure is reported through
    ''' EventProgress and the page is not exported; an empty name passes because the loop never
    ''' runs.
    ''' </summary>
    Protected Function PageNameContainsInvalidCharacter(strPageName As String) As Boolean

        Dim i As Integer, intCharCode As Integer, blnInvalidCharacters As Boolean

        For i = 1 To Len(strPageName) Step 1
            If blnInvalidCharacters Then Exit For
            intCharCode = Asc(Mid(strPageName, i, 1))
            If Not ((intCharCode >= 48 And intCharCode <= 57) Or (intCharCode >= 65 And intCharCode <= 90) Or
                    (intCharCode >= 97 And intCharCode <= 122) Or (intCharCode = 45) Or (intCharCode = 32)) Then
                blnInvalidCharacters = True
            End If
        Next

        If blnInvalidCharacters Then
            Dim exception As New ApplicationException("The page '" & Me.Name & "' in '" & CStr(ParentDocumentBase.DataAccessDocument.FullName) & "' was not exported because its name contained invalid characters. Valid characters are " & " 0-9, A-Z, a-z, dash, and space")
            gProcessModel.EventProgress.RaiseUnanticipatedException(exception.Message, exception)
        End If

        Return blnInvalidCharacters

    End Function

    ''' <summary>
    ''' Removes each tag starting &lt;META NAME=" up to its next "&gt;" by keeping the text before
    ''' and after it. A tag at positions 10 to 30 of a 100-character file keeps characters 1 to 9
    ''' and 31 to 100. The search starts again at the same position, and the file is written back
    ''' even when it was empty.
    ''' </summary>
    Protected Sub RemoveUnwantedMetaTags(strHTMLMapName As String)

        Dim strHTMLContent As String
        Dim intStartTagPosition As Integer, intEndTagPosition As Integer, intMetaTagEnd As Integer
        Dim intMetaTagStart As Integer

        strHTMLContent = OpenHTMLFile(strHTMLMapName)

        If (Not (strHTMLContent = "")) Then

            intStartTagPosition = FindHeadTagStart(strHTMLContent)
            intEndTagPosition = FindHeadTagEnd(strHTMLContent, intStartTagPosition)

            intMetaTagStart = intStartTagPosition

            Do Until (intMetaTagStart > intEndTagPosition) Or (intMetaTagStart = 0)

                intMetaTagStart = InStr(intMetaTagStart, strHTMLContent, c_mstrMetaNameTagStart, vbTextCompare)

                If (intMetaTagStart > 0) Then
                    intMetaTagEnd = InStr(intMetaTagStart, strHTMLContent, ">", vbTextCompare)
                    intMetaTagEnd = intMetaTagEnd + Len(">") - 1
                    If (intMetaTagEnd > 0) Then
                        ' remove meta tag
                        strHTMLContent = Left(strHTMLContent, intMetaTagStart - 1) & Right(strHTMLContent, Len(strHTMLContent) - intMetaTagEnd)
                    End If
                End If
            Loop

        End If

        SaveHTMLFile(strHTMLMapName, strHTMLContent)

    End Sub

    ''' <summary>
    ''' Overwrites the file (append is False) with StreamWriter's default UTF-8 encoding.
    ''' </summary>
    Protected Sub SaveHTMLFile(strHTMLFile As String, strHTMLContent As String)

        Dim objStreamWriter As IO.StreamWriter

        objStreamWriter = New IO.StreamWriter(strHTMLFile, False)
        objStreamWriter.Write(strHTMLContent)
        objStreamWriter.Flush()
        objStreamWriter.Close()
        objStreamWriter = Nothing

    End Sub
#End Region

#Region "Data Access"

    ''' <summary>
    ''' On first use it looks up the page in the parent document's data access pages by the Guid
    ''' parsed from UniqueID; a UniqueID that is not Guid text makes New Guid throw FormatException.
    ''' The result is cached until the setter replaces it.
    ''' </summary>
    Protected Friend Property DataAccessSource As DataAccess.Entities.Diagram.Page
        Get
            Dim dam_doc As DataAccess.Entities.Diagram.Document
            Dim pageGuid As Guid

            If _dataAccessSource Is Nothing Then
                dam_doc = Me.ParentDocumentBase.DataAccessDocument
                pageGuid = New Guid(Me.UniqueID)
                _dataAccessSource = dam_doc.Pages.Item(pageGuid)
            End If
            Return _dataAccessSource
        End Get
        Set(value As DataAccess.Entities.Diagram.Page)
            _dataAccessSource = value
        End Set
    End Property

    Public MustOverride Property UniqueID As String

    Public MustOverride ReadOnly Property GlobalUniqueID As String

#End Region

#Region "Disabled Windows Count handling"

    Private Function GetPageDisabledWindowsCountCell() As Visio.Cell
        ' Returns the DisabledWindowsCount.Formula cell of this HTML page
        Dim cellPageProperty As Visio.Cell
        Dim cellInvisible As Visio.Cell

        ' GetOrMakeCustomProperty returns the property's value cell, creating the property when it
        ' is missing.
        cellPageProperty = Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetOrMakeCustomProperty(Me.Source.PageSheet, "DisabledWindowsCount", True, False)

        cellInvisible = Me.Source.PageSheet.Cells("Prop.DisabledWindowsCount.Invisible")
        ' Set on every call, so the property stays hidden in the shape data UI even if someone has
        ' made it visible.
        cellInvisible.Formula = "=TRUE"

        Return cellPageProperty

    End Function

    Private Sub ResetDisabledWindowsCount()

        If (Me.Source Is Nothing) Then
            Throw New InvalidOperationException("PageBase.ResetDisabledWindowsCount only available in Visio mode")
        End If

        ' The document's Saved flag is captured and restored, so resetting the counter does not
        ' mark an otherwise unchanged document as modified.
        Dim blnSaved As Boolean = Me.Source.Document.Saved

        DisabledWindowsCount = 0

        Me.Source.Document.Saved = blnSaved

    End Sub

#End Region

#Region "Set focus on Visio API code"

    ' Public Routines
    Private Sub DoSetForegroundWindow(appVisio As Visio.Application)

        ' Restores the Visio window if it is minimised, then brings it to the foreground.
        ' DllNotFoundException derives from TypeLoadException, so the catch also covers a missing
        ' user32.
        With appVisio

            Try
            If (IsIconic(.WindowHandle32) <> 0) Then
                OpenIcon(.WindowHandle32)
            End If

            SetForegroundWindow(.WindowHandle32)
            Catch ex As TypeLoadException
                ' No user32 (Mono): Visio has no window here to restore or bring forward.
            End Try

        End With

    End Sub

    ' Private Routines
    Private Function FindWindow(appVisio As Visio.Application, strDocumentFullName As String) As Boolean

        Dim shtWindow As Short

        ' Scans windows from 1 to Count and activates the first whose document full name matches
        ' without regard to case. The loop stops at the first match, and windows without a
        ' document are skipped.
        FindWindow = False
        If (appVisio IsNot Nothing) Then
            With appVisio
                shtWindow = 1
                Do Until (shtWindow > .Windows.Count) Or (FindWindow)
                    If (.Windows.Item(shtWindow).Document IsNot Nothing) Then
                        If (UCase(strDocumentFullName) = UCase(.Windows.Item(shtWindow).Document.FullName)) Then
                            .Windows.Item(shtWindow).Activate()
                            FindWindow = True
                        End If
                    End If
                    shtWindow = shtWindow + 1
                Loop
            End With
        End If

    End Function

#Region "Win32 API declarations"


    ''' <summary>
    ''' Window handles are passed as 32-bit Integer values, matching Visio's WindowHandle32.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (hwnd As Integer) As Integer
    Private Declare Function IsIconic Lib "user32" (hwnd As Integer) As Integer
    Private Declare Function OpenIcon Lib "user32" (hwnd As Integer) As Integer

#End Region


#End Region

#Region "Visio 2002 file manipulation (code needed for Header and footer files)"

    ''' <summary>
    ''' Inserts header and footer support into an exported frames script by finding fixed text
    ''' anchors and splicing text after them. It adds file-list entries after the _zoom.html entry,
    ''' indices 5 and 6 (or 5 alone) after FileIndex_Zoom = 4, frame variables, framesets, and a new
    ''' frmsetOutput definition. Header and footer rows are 56 high.
    ''' </summary>
    Private Sub ModifyVisio2002FramesFile(strFramesFileName As String, strFileName As String,
            blnIncludeHeader As Boolean, blnIncludeFooter As Boolean)

        Dim strFileContent As String, strInsertText As String, objStreamWriter As StreamWriter
        Dim objStreamReader As StreamReader
        Dim lngStartPosition As Integer, lngEndPosition As Integer

        strInsertText = Nothing

        'get file
        objStreamReader = New StreamReader(strFramesFileName)
        strFileContent = objStreamReader.ReadToEnd
        objStreamReader.Close()
        objStreamReader = Nothing

        ' variable g_SupportingFileList
        lngStartPosition = InStr(1, strFileContent, "var g_SupportingFileList = new Array (", vbTextCompare)
        If lngStartPosition > 0 Then
            ' The position is moved to the last character of the anchor. Left(pos) plus the insert
            ' plus Right(len - pos) then places the new text straight after the anchor's closing
            ' quote.
            lngStartPosition = InStr(lngStartPosition, strFileContent, "_zoom.html""", vbTextCompare) + Len("_zoom.html""") - 1
            If lngStartPosition > 0 Then
                strInsertText = "," & vbCrLf & "// Process Navigator - header and footer files added"
                If blnIncludeHeader And blnIncludeFooter Then
                    strInsertText = strInsertText & vbCrLf & """" & strFileName & "_header.html"","
                    strInsertText = strInsertText & vbCrLf & """" & strFileName & "_footer.html"""
                ElseIf blnIncludeHeader Then
                    strInsertText = strInsertText & vbCrLf & """" & strFileName & "_header.html"""
                ElseIf blnIncludeFooter Then
                    strInsertText = strInsertText & vbCrLf & """" & strFileName & "_footer.html"""
                End If
                strFileContent = Left(strFileContent, lngStartPosition) & strInsertText &
                    Right(strFileContent, Len(strFileContent) - lngStartPosition)
                strInsertText = ""
            End If
        End If

        ' variable FileIndex_Zoom
        lngStartPosition = InStr(1, strFileContent, "var FileIndex_Zoom" & vbTab & "= 4;", vbTextCompare) + Len("var FileIndex_Zoom" & vbTab & "= 4;") - 1
        If lngStartPosition > 0 Then
            strInsertText = vbCrLf & "// Process Navigator - header and footer file indices"
            If blnIncludeHeader And blnIncludeFooter Then
                strInsertText = strInsertText & vbCrLf & "var FileIndex_Header" & vbTab & "= 5;"
                strInsertText = strInsertText & vbCrLf & "var FileIndex_Footer" & vbTab & "= 6;"
            ElseIf blnIncludeHeader Then
                strInsertText = strInsertText & vbCrLf & "var FileIndex_Header" & vbTab & "= 5;"
            ElseIf blnIncludeFooter Then
                strInsertText = strInsertText & vbCrLf & "var FileIndex_Footer" & vbTab & "= 5;"
            End If
            strFileContent = Left(strFileContent, lngStartPosition) & strInsertText &
                Right(strFileContent, Len(strFileContent) - lngStartPosition)
            strInsertText = ""
        End If


        ' variable FramePlaceHolder
        lngStartPosition = InStr(1, strFileContent, "var FramePlaceHolder", vbTextCompare)
        If lngStartPosition > 0 Then
            lngStartPosition = InStr(lngStartPosition, strFileContent, ">';", vbTextCompare) + Len(">';") - 1
            If lngStartPosition > 0 Then
                strInsertText = vbCrLf & "// Process Navigator - header and footer file frames"
                If blnIncludeHeader Then strInsertText = strInsertText & vbCrLf & "var FrameHeader = '<frame name=""frmHeader"" src=""' + g_SupportingFileList[FileIndex_Header] + '"" frameborder=""no"" scrolling=""auto"">';"
                If blnIncludeFooter Then strInsertText = strInsertText & vbCrLf & "var FrameFooter = '<frame name=""frmFooter"" src=""' + g_SupportingFileList[FileIndex_Footer] + '"" frameborder=""no"" scrolling=""auto"">';"
                strFileContent = Left(strFileContent, lngStartPosition) & strInsertText &
                    Right(strFileContent, Len(strFileContent) - lngStartPosition)
                strInsertText = ""
            End If
        End If

        ' frameset frmsetNavZoom
        lngStartPosition = InStr(1, strFileContent, "var frmsetNavZoom", vbTextCompare)
        If lngStartPosition > 0 Then
            lngStartPosition = InStr(lngStartPosition, strFileContent, ");", vbTextCompare) + Len(");") - 1
            If lngStartPosition > 0 Then
                If blnIncludeHeader And blnIncludeFooter Then
                    strInsertText = vbCrLf & vbCrLf & "// Process Navigator - frameset for header and output page" & vbCrLf &
                        "var frmsetHeaderOutput = CreateFrameset (FrameHeader, FramePageView, 'name=""frmHeaderOutput"" rows=""56,*""',"""");" & vbCrLf & vbCrLf &
                        "// Process Navigator - frameset for header, output and footer page" & vbCrLf &
                        "var frmsetMainContent = CreateFrameset (frmsetHeaderOutput, FrameFooter, 'name=""frmsetMainContent"" rows=""*,56""',"""");"
                ElseIf blnIncludeHeader Then
                    strInsertText = vbCrLf & vbCrLf & "// Process Navigator - frameset for header and output page" & vbCrLf &
                        "var frmsetMainContent = CreateFrameset (FrameHeader, FramePageView, 'name=""frmsetMainContent"" rows=""56,*""',"""");"
                ElseIf blnIncludeFooter Then
                    strInsertText = vbCrLf & vbCrLf & "// Process Navigator - frameset for header, output and footer page" & vbCrLf &
                        "var frmsetMainContent = CreateFrameset (FramePageView, FrameFooter, 'name=""frmsetMainContent"" rows=""*,56""',"""");"
                End If
                strFileContent = Left(strFileContent, lngStartPosition) & strInsertText &
                    Right(strFileContent, Len(strFileContent) - lngStartPosition)
                strInsertText = ""
            End If
        End If


        ' frameset frmsetOutput
        lngStartPosition = InStr(1, strFileContent, "var frmsetOutput", vbTextCompare) - 1
        If lngStartPosition > 0 Then
            lngEndPosition = InStr(lngStartPosition, strFileContent, "()""');", vbTextCompare) + Len("()""');") - 1
            If lngEndPosition > 0 Then
                If lngEndPosition > lngStartPosition Then
                    strInsertText = vbCrLf & "// Process Navigator - amended to include header and footer" & vbCrLf &
                        "var frmsetOutput = CreateFrameset (frmsetMainContent, frmsetNavZoom, 'rows=""*,30"" framespacing=0 onload=""LoadFrames()""', '');" &
                        "//'rows=""*"" framespacing=0 onload=""LoadFrames()""');"
                    strFileContent = Left(strFileContent, lngStartPosition) & strInsertText &
                        Right(strFileContent, Len(strFileContent) - lngEndPosition)
                    strInsertText = ""
                End If
            End If
        End If

        objStreamWriter = New StreamWriter(strFramesFileName, False)
        objStreamWriter.Write(strFileContent)
        objStreamWriter.Flush()
        objStreamWriter.Close()
        objStreamWriter = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Finds the element with id="frmToolbar", then takes the next tag after it and wraps that tag
    ''' in a frameset with optional header and footer frames. Rows are "56,*,56" with both, "56,*"
    ''' with a header only and "*,56" with a footer only. The file is written only when every anchor
    ''' was found.
    ''' </summary>
    Private Sub ModifyVisio2003MainFile(strFileName As String, strBaseFileNameComponent As String,
            blnIncludeHeader As Boolean, blnIncludeFooter As Boolean, blnUseSubFolders As Boolean)

        ' Insert <frameset> code </frameset> at start of main file showing this code

        '' <table border="0" cellpadding="0" cellspacing="0" height="100%" id="frmstInner" width="100%">
        ''	<tableline>
        ''		<tablecell>

        '		<div class="sk" id="frmToolbar">

        ''		</tablecell>
        ''	</tableline>
        ''	<tableline>
        ''		<tablecell height="100%">
        ''             <div id="visioData">
        ''                  <p class="p2">this object could not be created. This version of Visio does not support this type of object or some components of the page have not been installed correctly</p>
        ''             </div>
        ''		</tablecell>
        ''		</tablecell>
        ''	</tableline>
        '' </table>


        Dim strMainFileContent As String, strStartKey As String, strReplacement As String, objStreamWriter As StreamWriter
        Dim strNewMainFileContent As String = Nothing
        Dim objStreamReader As StreamReader
        Dim lngStartPosition As Integer, lngEndPosition As Integer, blnCanReplace As Boolean

        strStartKey = "id=""frmToolbar"""

        'get file
        objStreamReader = New StreamReader(strFileName)
        strMainFileContent = objStreamReader.ReadToEnd
        objStreamReader.Close()
        objStreamReader = Nothing

        lngStartPosition = InStr(1, strMainFileContent, strStartKey, vbTextCompare)
        If lngStartPosition > 0 Then
            lngEndPosition = InStr(lngStartPosition, strMainFileContent, ">", vbTextCompare)
            If lngEndPosition > 0 Then
                ' Len of ">" plus CRLF and two tabs is 5, so the position moves past the ">" and
                ' assumes exactly a line break and two tabs before the next tag starts.
                lngStartPosition = lngEndPosition + Len(">" & vbCrLf & vbTab & vbTab)
                If lngStartPosition > 0 Then
                    lngEndPosition = InStr(lngStartPosition, strMainFileContent, ">",
                                               vbBinaryCompare)
                    If lngEndPosition > 0 Then
                        ' Mid takes the next tag from its first character through its ">",
                        ' inclusive, and that tag becomes the middle frame.
                        strReplacement = Mid(strMainFileContent, lngStartPosition, lngEndPosition - lngStartPosition + 1)
                        strNewMainFileContent = Left(strMainFileContent, lngStartPosition - 1)
                        strNewMainFileContent = strNewMainFileContent & "<frameset id=""frmstInner"" rows=""" &
                            IIf(blnIncludeHeader, "56,", "") &
                            "*" &
                            IIf(blnIncludeFooter, ",56", "") & """ title="""">"
                        ' With sub-folders, the frame source becomes
                        ' <base>_files/<base>_header.html, the same name CopyHTMLHeaderFooterFile
                        ' and WriteHTMLHeaderFooterFile write.
                        If blnIncludeHeader Then strNewMainFileContent = strNewMainFileContent & vbCrLf & New String(CChar(vbTab), 3) & "<frame name=""frmHeader"" src=""" &
                            IIf(blnUseSubFolders, strBaseFileNameComponent & "_files/", "") & strBaseFileNameComponent & "_header.html"" scrolling=""auto"" frameborder=""no"">"
                        strNewMainFileContent = strNewMainFileContent & vbCrLf & New String(CChar(vbTab), 3) & strReplacement
                        If blnIncludeFooter Then strNewMainFileContent = strNewMainFileContent & vbCrLf & New String(CChar(vbTab), 3) & "<frame name=""frmFooter"" src=""" &
                            IIf(blnUseSubFolders, strBaseFileNameComponent & "_files/", "") & strBaseFileNameComponent & "_footer.html""  scrolling=""auto"" frameborder=""no"">"
                        strNewMainFileContent = strNewMainFileContent & vbCrLf & New String(CChar(vbTab), 2) & "</frameset>"
                        ' Right keeps everything after the tag taken above, so that tag appears
                        ' only inside the new frameset.
                        strNewMainFileContent = strNewMainFileContent & Right(strMainFileContent, Len(strMainFileContent) - lngEndPosition)
                        blnCanReplace = True
                    End If
                End If
            End If
        End If

        If blnCanReplace Then
            objStreamWriter = New StreamWriter(strFileName, False)
            objStreamWriter.Write(strNewMainFileContent)
            objStreamWriter.Flush()
            objStreamWriter.Close()
            objStreamWriter = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Visits top-level shapes only. For each shape with hyperlinks, it asks the subclass once
    ''' whether to rebase, then works out a new address for each hyperlink from 0 to Count - 1.
    ''' Failures are reported per hyperlink, with the shape and address from
    ''' GetHyperlinkExceptionMessage, and the loop moves on.
    ''' </summary>
    Private Sub UpdateHyperlinks(strMultiMapRoot As String, strTargetRoot As String, strMapPageHTMLName As String, lngVisioVersion As VisioSupport.enumVisioVersion, blnUseSubFolders As Boolean, blnConvertHyperlinkCircleLinks As Boolean)

        Dim shpVisio As DataAccess.Entities.Diagram.Shape
        Dim hypLink As DataAccess.Entities.Diagram.Hyperlink
        Dim blnFirstPass As Boolean, msgMessage As String, strMessage As String
        Dim blnMultiMapRootIsUNC As Boolean
        Dim blnShapeUpdateHyperlinks As Boolean

        ' Worked out once for the page; UpdateShapeHyperlink uses it to put every path into the
        ' same UNC form.
        If FileSupport.IsUNCPath(strMultiMapRoot) Then blnMultiMapRootIsUNC = True

        For lngShapeCount As Integer = 1 To CInt(Me.DataAccessSource.Shapes.Count)
            blnFirstPass = True
            shpVisio = Me.DataAccessSource.Shapes.Item(lngShapeCount)

            If shpVisio.Hyperlinks.Count > 0 Then

                blnShapeUpdateHyperlinks = ShapeUpdateHyperlinks(shpVisio, blnConvertHyperlinkCircleLinks)
                For lngHypLinkCount As Integer = 0 To shpVisio.Hyperlinks.Count - 1

                    Try
                        hypLink = shpVisio.Hyperlinks(lngHypLinkCount)

                        ' UpdateShapeHyperlink takes the hyperlink by reference and returns the new address, which is then assigned here.
                        Dim strNewAddress = UpdateShapeHyperlink(hypLink, strMultiMapRoot, strTargetRoot, strMapPageHTMLName, blnShapeUpdateHyperlinks, lngVisioVersion, blnUseSubFolders, blnMultiMapRootIsUNC)

                        ' Written back when the address changed or a sub-address or extra info
                        ' exists. UpdateShapeHyperlink has already merged those into the address
                        ' with # and ?, so they are cleared to avoid applying them twice.
                        If Not (strNewAddress = hypLink.Address AndAlso String.Empty = hypLink.SubAddress) OrElse
                            Not (String.Empty = hypLink.ExtraInfo) Then
                            With hypLink
                                .Address = strNewAddress
                                .SubAddress = String.Empty
                                .ExtraInfo = String.Empty
                            End With
                        End If

                    Catch argEx As ArgumentException
                        strMessage = "There was a problem processing a hyperlink. It may contain illegal characters, eg. file and folder names cannot contain the following:\ / : * ? "" < > |"
                        msgMessage = GetHyperlinkExceptionMessage(shpVisio, shpVisio.Hyperlinks(lngHypLinkCount))
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strMessage, msgMessage)

                    Catch e As Exception
                        strMessage = "There was a problem processing a hyperlink."
                        msgMessage = GetHyperlinkExceptionMessage(shpVisio, shpVisio.Hyperlinks(lngHypLinkCount))
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strMessage, msgMessage)

                    Finally
                        hypLink = Nothing
                    End Try

                Next

            End If

            shpVisio = Nothing

        Next

    End Sub

    ''' <summary>
    ''' Builds the exported address from a hyperlink's address, sub-address and extra info. An empty
    ''' address means the parent document. When rebasing is on, a valid target file is made
    ''' absolute, put in the same UNC form as the root, mapped to its HTML name and made relative to
    ''' the map page HTML file. Sub-folders then add "../", and the sub-address and extra info are
    ''' appended. hlinkObj is only read here.
    ''' </summary>
    Friend Function UpdateShapeHyperlink(ByRef hlinkObj As DataAccess.Diagram.Interfaces.IHyperlink,
        strMultiMapRoot As String, strTargetRoot As String, strMapPageHTMLName As String,
        blnShapeUpdateHyperlinks As Boolean, lngVisioVersion As VisioSupport.enumVisioVersion,
        blnUseSubFolders As Boolean, blnMultiMapRootIsUNC As Boolean) As String

        Dim strProcAddress As String, strProcSubAddress As String, strProcExtraInfo As String
        Dim strProcAddressFullPath As String, strProcDocPath As String = Nothing
        Dim i As FileSupport.enumPathType

        'Use the Process Navigator API to change the hyperlink
        ' 1  Get the Address (probably a fully qualified file and path)
        ' 2  Get the SubAddress (A Visio page name)
        ' 3  Get the ExtraInfo (Usually blank)

        ' Link pointing to page in current image should usually be implied rather than specific
        ' address intended. However, as PN allows diagrams to be split into workbooks, it can
        ' be useful to preserve address as some pages are moved elsewhere.

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Transforming address " & hlinkObj.Address & " with subaddress " & hlinkObj.SubAddress, ProcessNavigatorConstants.MessageStatus.trLow)

        strProcAddress = hlinkObj.Address
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("1 Address: " & strProcAddress, ProcessNavigatorConstants.MessageStatus.trLow)
        strProcSubAddress = hlinkObj.SubAddress
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("2 SubAddress: " & strProcSubAddress, ProcessNavigatorConstants.MessageStatus.trLow)
        strProcExtraInfo = hlinkObj.ExtraInfo
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("3 Extra Info: " & strProcExtraInfo, ProcessNavigatorConstants.MessageStatus.trLow)
        If strProcAddress = "" Then
            'Use document link
            If (Me.GetType() Is GetType(MapPage)) Then
                strProcAddress = CType(Me, MapPage).ParentMap.FullPathAndFileName
            ElseIf (Me.GetType() Is GetType(ProcessHierarchyPage)) Then
                strProcAddress = CType(Me, ProcessHierarchyPage).ParentProcessHierarchy.FullPathAndFileName
            ElseIf (Me.GetType() Is GetType(PlanningChartPage)) Then
                strProcAddress = CType(Me, PlanningChartPage).ParentPlanningChart.FullPathAndFileName
            End If
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("4 Hyperlink Address changed to : " & strProcAddress, ProcessNavigatorConstants.MessageStatus.trLow)
        End If

        If (blnShapeUpdateHyperlinks) Then
            If FileSupport.IsRelativePath(strProcAddress) Then
                ' deal with relative path
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("5 Hyperlink is relative: " & strProcExtraInfo, ProcessNavigatorConstants.MessageStatus.trLow)
                If (Me.GetType() Is GetType(MapPage)) Then
                    strProcDocPath = CType(Me, MapPage).ParentMap.Path
                ElseIf (Me.GetType() Is GetType(ProcessHierarchyPage)) Then
                    strProcDocPath = CType(Me, ProcessHierarchyPage).ParentProcessHierarchy.Path
                ElseIf (Me.GetType() Is GetType(PlanningChartPage)) Then
                    strProcDocPath = CType(Me, PlanningChartPage).ParentPlanningChart.Path
                End If
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("6 Document Path: " & strProcDocPath, ProcessNavigatorConstants.MessageStatus.trLow)
                strProcAddressFullPath = FileSupport.GetFullPathFromRelative(strProcAddress, strProcDocPath)
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("7 Hyperlink Address Test: " & strProcAddressFullPath, ProcessNavigatorConstants.MessageStatus.trLow)
            Else
                'proceed with absolute path
                strProcAddressFullPath = strProcAddress
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("8 Hyperlink Address Test: " & strProcAddressFullPath, ProcessNavigatorConstants.MessageStatus.trLow)
            End If

            ' Only addresses that IsValidPNFile accepts are rebased; any other target keeps its
            ' resolved or original address.
            If mdlMain.IsValidPNFile(strProcAddressFullPath) Then

#Region "Ensure that all path stems are consistently the same to enable relative path to be generated"

                i = FileSupport.GetPathType(strProcAddressFullPath)

                ' If either the root or the target is UNC, both are converted, so the later
                ' root-length and relative-path steps compare paths in the same form.
                If blnMultiMapRootIsUNC OrElse
                    (i = FileSupport.enumPathType.trUNCPath) Then
                    strMultiMapRoot = FileSupport.GetEquivalentUNCPath(strMultiMapRoot)
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("9 Multi Map Root: " & strMultiMapRoot, ProcessNavigatorConstants.MessageStatus.trLow)
                    strProcAddressFullPath = FileSupport.GetEquivalentUNCPath(strProcAddressFullPath)
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("10 Hyperlink Address Test: " & strProcAddressFullPath, ProcessNavigatorConstants.MessageStatus.trLow)
                End If

#End Region

#Region "Rebase the path to MultiMapRoot"

                Dim lngLength = Len(strMultiMapRoot)
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("11 MMR Length: " & lngLength.ToString, ProcessNavigatorConstants.MessageStatus.trLow)
                If (lngLength > 0) Then
                    ' The root must be shorter than the target path, taken as a sign that the
                    ' target lies under it; otherwise the address is left as resolved.
                    If lngLength < Len(strProcAddressFullPath) Then
                        'update the address
                        strProcAddressFullPath = GetHTMLFileNameFromVSD(strMultiMapRoot,
                            strTargetRoot, strProcAddressFullPath, strProcSubAddress)
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("12 Hyperlink Address Test: " & strProcAddressFullPath, ProcessNavigatorConstants.MessageStatus.trLow)
                        ' At this point should have stripped off everything before root sub-folder
                        '
                        ' Now convert to relative path based on MapPage path and name
                        '
                        ' MapPage HTML file path and name
                        Dim filTarget = strMapPageHTMLName

                        ' Hyperlink as full filename; could be file or sub-folder(s) and file
                        Dim filSource = strProcAddressFullPath
                        Dim strFilename As String = Nothing

                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("13 Hyperlink Address Test Path: " & filSource, ProcessNavigatorConstants.MessageStatus.trLow)

                        ' Is UNC needed here? No, as source and target both have both been converted to UNC paths by this point,
                        ' if MMR was in UNC format. If MMR was in local alphabetical format all the files are in same format as
                        ' if it were UNC.
                        If Not FileSupport.IsFolder(filSource) Then
                            ' A file target is split into folder and file name, because
                            ' GetRelativePath takes the folder and file separately.
                            strFilename = FileSupport.GetFileName(filSource)
                            gProcessModel.EventProgress.RaiseDisplayProgressMessage("14 Filename: " & strFilename, ProcessNavigatorConstants.MessageStatus.trLow)

                            ' strip off filename
                            filSource = filSource.Remove(filSource.IndexOf(strFilename))
                            gProcessModel.EventProgress.RaiseDisplayProgressMessage("15 Hyperlink Address Test Path: " & filSource, ProcessNavigatorConstants.MessageStatus.trLow)
                        End If

                        strProcAddressFullPath = FileSupport.GetRelativePath(filTarget, filSource, strFilename)
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("16 Hyperlink Address Test: " & strProcAddressFullPath, ProcessNavigatorConstants.MessageStatus.trLow)

                        ' These are becoming relative to the Map HTML file, they are not to be
                        ' relative to the smart map if the smart map is part of a multi-map
                        '
                        strProcAddress = LCase(strProcAddressFullPath)
                        strProcSubAddress = ""
                        '
                    End If
                End If
#End Region
            End If

        End If

        If FileSupport.IsRelativePath(strProcAddress) Then
            'If it is to go into a sub-folder, then every relative link must be
            '  prefixed with the extra ../
            If (blnUseSubFolders) Then
                ' Only Visio 2002 and 2003 output gets the extra level; the Aspose engine (exported
                ' as 2003) adds its own in AsposePage. E.g. "./a.htm" becomes
                ' "../a.htm", "../a.htm" becomes "../../a.htm" and "a/b.htm" becomes "../a/b.htm".
                ' Addresses starting with "/" or "\" are kept.
                If (lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2002 OrElse lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2003) AndAlso Me.ParentDocumentBase.EngineName <> "Aspose" Then
                    Dim strTest = Mid(strProcAddress, 1, 1)
                    Select Case strTest

                        Case "."
                            If Mid(strProcAddress, 2, 1) = "\" Or Mid(strProcAddress, 2, 1) = "/" Then
                                strProcAddress = "." & strProcAddress
                            Else
                                strProcAddress = "../" & strProcAddress
                            End If

                        Case "/"
                            ' No change there needed, it is implied as root

                        Case "\"
                            ' No change, is format as required

                        Case Else
                            strProcAddress = "../" & strProcAddress

                    End Select

                End If
            End If

        End If

        strProcAddress = strProcAddress.Replace("\"c, "/"c)
        ' Visio has the habit of removing the file:///// when updating links manually due to UNC paths from the network share.
        ' They do this but do not verify that the links actually work or work as intended.
        If strProcAddress.StartsWith("//") Then strProcAddress = "file:" & strProcAddress

        ' The sub-address comes before the extra info. For example, ../b.htm with Page-2 and x=1
        ' becomes ../b.htm#Page-2?x=1.
        If strProcSubAddress <> "" Then
            strProcAddress = strProcAddress & "#" & strProcSubAddress
            strProcSubAddress = ""
        End If
        If strProcExtraInfo <> "" Then
            strProcAddress = strProcAddress & "?" & strProcExtraInfo
            strProcExtraInfo = ""
        End If
        ' hlinkObj has not been changed at this point, so this message repeats the original
        ' address and sub-address; the caller writes the returned value.
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("to " & hlinkObj.Address & " with subaddress " & hlinkObj.SubAddress, ProcessNavigatorConstants.MessageStatus.trLow)
        Return strProcAddress

    End Function


    ''' <summary>
    ''' Each detail is read in its own Try, so one failing lookup only blanks that field. The master
    ''' name is shown in parentheses only when it is not empty.
    ''' </summary>
    Private Function GetHyperlinkExceptionMessage(shpObj As DataAccess.Entities.Diagram.Shape, hlinkObj As DataAccess.Entities.Diagram.Hyperlink) As String

        Dim strReturnValue As String
        Dim strElement As String, strMasterName As String, strMapName As String
        Dim strMapPageName As String, strHyperlinkAddress As String, strHyperlinkSubAddress As String

        Try
            If shpObj.Text <> "" Then
                strElement = shpObj.Text
            Else
                strElement = "<Unknown element name>"
            End If
        Catch
            strElement = "<Unknown element name>"
        End Try
        Try
            If shpObj.Master IsNot Nothing Then
                strMasterName = shpObj.Master.Name
            Else
                strMasterName = ""
            End If

        Catch
            strMasterName = ""
        End Try
        Try
            strMapPageName = shpObj.ContainingPage.Name
        Catch
            strMapPageName = ""
        End Try
        Try
            strMapName = shpObj.Document.FullName
        Catch
            strMapName = ""
        End Try
        Try
            strHyperlinkAddress = hlinkObj.Address
        Catch
            strHyperlinkAddress = ""
        End Try
        Try
            strHyperlinkSubAddress = hlinkObj.SubAddress
        Catch
            strHyperlinkSubAddress = ""
        End Try

        Try
            strReturnValue = "Check the hyperlink in:" & Environment.NewLine &
                " Element: " & strElement & IIf(strMasterName <> "", " (" & strMasterName & ")", "") & Environment.NewLine &
                " Map page: " & strMapPageName & Environment.NewLine &
                " Map: " & strMapName & Environment.NewLine &
                " Hyperlink address: " & strHyperlinkAddress & Environment.NewLine &
                " Hyperlink sub-address: " & strHyperlinkSubAddress & Environment.NewLine &
                "This hyperlink has not been converted to link to the appropriate HTML page. " &
                "It may need to be amended, while ensuring it links to its intended target, and the export repeated."

        Catch
            strReturnValue = ""

        End Try

        Return strReturnValue

    End Function

#Region "Header and footer file content"

    ''' <summary>
    ''' The target is &lt;location&gt;\&lt;base&gt;_header.html or _footer.html;
    ''' EnsurePathWithTrailingSlash supplies the separator.
    ''' </summary>
    Private Sub CopyHTMLHeaderFooterFile(strLocation As String, strBaseFileNameComponent As String, lngType As enumHeaderFooter, strHTMLFileName As String)

        Dim strTarget As String
        ' copy HTML file

        strTarget = FileSupport.EnsurePathWithTrailingSlash(strLocation) & strBaseFileNameComponent & IIf(lngType = enumHeaderFooter.trHeader, "_header", "_footer") & ".html"
        FileSupport.CopyFile(strHTMLFileName, strTarget)
    End Sub

    ''' <summary>
    ''' Wraps the content file in a minimal page linked to visio.css inside a p2 paragraph. Every
    ''' %FILECONTENTS is replaced without regard to case, starting from the first character, and the
    ''' text is inserted as it stands, not HTML-encoded.
    ''' </summary>
    Private Sub WriteHTMLHeaderFooterFile(strLocation As String, strBaseFileNameComponent As String, lngType As enumHeaderFooter, strContentFileName As String)

        Dim strTarget As String, strHTMLTemplate As String, objStreamWriter As StreamWriter
        Dim objStreamReader As StreamReader
        Dim strHTMLContent As String

        strTarget = FileSupport.EnsurePathWithTrailingSlash(strLocation) & strBaseFileNameComponent & IIf(lngType = enumHeaderFooter.trHeader, "_header", "_footer") & ".html"

        objStreamReader = New StreamReader(strContentFileName)
        strHTMLContent = objStreamReader.ReadToEnd
        objStreamReader.Close()
        objStreamReader = Nothing

        strHTMLTemplate = "<html>" & vbCrLf &
                    "<head>" & vbCrLf &
                    "<link rel=""stylesheet"" type=""text/css"" href=""visio.css"">" & vbCrLf &
                    "</head>" & vbCrLf &
                    "<body>" & vbCrLf &
                    "<p class=""p2"">%FILECONTENTS</p>" & vbCrLf &
                    "</body>" & vbCrLf &
                    "</html>"

        objStreamWriter = New StreamWriter(strTarget, False)
        If Not (objStreamWriter Is Nothing) Then
            objStreamWriter.Write(Replace(strHTMLTemplate, "%FILECONTENTS", strHTMLContent, 1, -1, CompareMethod.Text))
            objStreamWriter.Flush()
            objStreamWriter.Close()
        End If
        objStreamWriter = Nothing

    End Sub

#End Region

End Class
