' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): documents, pages, masters,
' layers, styles, colours and fonts, held in memory; VisioFile.vb reads and writes them as files.

Imports System.IO

''' <summary>An open drawing, template or stencil.</summary>
Public Class IVDocument

    Friend mApp As Application
    Friend mFullName As String = ""
    Friend mUntitledName As String = ""
    Friend mSaved As Boolean = True
    Friend mReadOnly As Boolean
    Friend mPages As Pages
    Friend mMasters As Masters
    Friend mStyles As Styles
    Friend mDocSheet As Shape
    Friend mSolutionXml As New List(Of KeyValuePair(Of String, String))
    Friend mEventList As EventList
    Friend mNextPageID As Integer
    Friend mNextMasterID As Integer
    Friend mID As Integer
    Friend mTimeSaved As Date
    Friend mProperties As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Friend mClosed As Boolean
    Friend mTemplate As String = ""
    ''' <summary>The windows part the document was read with (Nothing when it had none).</summary>
    Friend mWindowsXml As System.Xml.XmlDocument

    Friend Sub New(ByVal app As Application)
        mApp = app
        mPages = New Pages(CType(Me, Document))
        mMasters = New Masters(CType(Me, Document))
        mStyles = New Styles(CType(Me, Document))
        mDocSheet = New Shape(Nothing, Nothing, CType(Me, Document))
        mDocSheet.mType = VisShapeTypes.visTypeDoc
        mEventList = New EventList(app, CType(Me, Document))
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mApp
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Return CShort(mApp.mDocuments.mList.IndexOf(CType(Me, Document)) + 1)
        End Get
    End Property

    ''' <summary>The file name with its extension; "Drawing1" and so on before the first save.</summary>
    Public ReadOnly Property Name As String
        Get
            If mFullName.Length = 0 Then Return mUntitledName
            Return System.IO.Path.GetFileName(mFullName)
        End Get
    End Property

    Public ReadOnly Property FullName As String
        Get
            If mFullName.Length = 0 Then Return mUntitledName
            Return mFullName
        End Get
    End Property

    ''' <summary>The folder of the file, ending with a separator; "" before the first save.</summary>
    Public ReadOnly Property Path As String
        Get
            If mFullName.Length = 0 Then Return ""
            Return System.IO.Path.GetDirectoryName(mFullName) & System.IO.Path.DirectorySeparatorChar
        End Get
    End Property

    Public Property Saved As Boolean
        Get
            Return mSaved
        End Get
        Set(ByVal value As Boolean)
            mSaved = value
        End Set
    End Property

    Public ReadOnly Property [ReadOnly] As Boolean
        Get
            Return mReadOnly
        End Get
    End Property

    Public ReadOnly Property Type As Short
        Get
            Select Case System.IO.Path.GetExtension(FullName).ToLowerInvariant()
                Case ".vss", ".vssx", ".vssm", ".vsx" : Return VisDocumentTypes.visTypeStencil
                Case ".vst", ".vstx", ".vstm", ".vtx" : Return VisDocumentTypes.visTypeTemplate
                Case Else : Return VisDocumentTypes.visTypeDrawing
            End Select
        End Get
    End Property

    Public ReadOnly Property Pages As Pages
        Get
            Return mPages
        End Get
    End Property

    Public ReadOnly Property Masters As Masters
        Get
            Return mMasters
        End Get
    End Property

    Public ReadOnly Property Styles As Styles
        Get
            Return mStyles
        End Get
    End Property

    Public ReadOnly Property Colors As Colors
        Get
            Return New Colors()
        End Get
    End Property

    Public ReadOnly Property Fonts As Fonts
        Get
            Return New Fonts()
        End Get
    End Property

    Public ReadOnly Property DocumentSheet As Shape
        Get
            Return mDocSheet
        End Get
    End Property

    Public ReadOnly Property EventList As EventList
        Get
            Return mEventList
        End Get
    End Property

    Public ReadOnly Property TimeSaved As Date
        Get
            Return mTimeSaved
        End Get
    End Property

    Public Property AutoRecover As Boolean

    ''' <summary>The template the document was made from ("" when none).</summary>
    Public ReadOnly Property Template As String
        Get
            Return mTemplate
        End Get
    End Property

    ''' <summary>The document's VBA project (VBProject.vb).</summary>
    Public ReadOnly Property VBProject As Object = New VBProject

    ''' <summary>
    ''' Always returns one fixed value and cannot be set, whatever file was read; Visio's
    ''' Document.Version reports the file format the document is saved in and can be set to save in
    ''' an earlier one.
    ''' </summary>
    Public ReadOnly Property Version As Integer
        Get
            Return &H10000F
        End Get
    End Property

    Friend Property DocProperty(ByVal name As String) As String
        Get
            Dim s As String = Nothing
            If mProperties.TryGetValue(name, s) Then Return s
            Return ""
        End Get
        Set(ByVal value As String)
            mProperties(name) = If(value, "")
            mSaved = False
        End Set
    End Property

    Public Property Title As String
        Get
            Return DocProperty("Title")
        End Get
        Set(ByVal value As String)
            DocProperty("Title") = value
        End Set
    End Property

    Public Property Subject As String
        Get
            Return DocProperty("Subject")
        End Get
        Set(ByVal value As String)
            DocProperty("Subject") = value
        End Set
    End Property

    Public Property Creator As String
        Get
            Return DocProperty("Creator")
        End Get
        Set(ByVal value As String)
            DocProperty("Creator") = value
        End Set
    End Property

    Public Property Keywords As String
        Get
            Return DocProperty("Keywords")
        End Get
        Set(ByVal value As String)
            DocProperty("Keywords") = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return DocProperty("Description")
        End Get
        Set(ByVal value As String)
            DocProperty("Description") = value
        End Set
    End Property

    Public Property Category As String
        Get
            Return DocProperty("Category")
        End Get
        Set(ByVal value As String)
            DocProperty("Category") = value
        End Set
    End Property

    Public Property Manager As String
        Get
            Return DocProperty("Manager")
        End Get
        Set(ByVal value As String)
            DocProperty("Manager") = value
        End Set
    End Property

    Public Property Company As String
        Get
            Return DocProperty("Company")
        End Get
        Set(ByVal value As String)
            DocProperty("Company") = value
        End Set
    End Property

#Region "SolutionXML"

    ''' <summary>A named SolutionXML element, the whole "&lt;SolutionXML Name=...&gt;...&lt;/SolutionXML&gt;" text.</summary>
    Public Property SolutionXMLElement(ByVal bstrName As String) As String
        Get
            For Each kv As KeyValuePair(Of String, String) In mSolutionXml
                If String.Equals(kv.Key, bstrName, StringComparison.OrdinalIgnoreCase) Then Return kv.Value
            Next
            Throw New System.Runtime.InteropServices.COMException("No SolutionXML element named " & bstrName & ".", -2032465660)
        End Get
        Set(ByVal value As String)
            For i As Integer = 0 To mSolutionXml.Count - 1
                If String.Equals(mSolutionXml(i).Key, bstrName, StringComparison.OrdinalIgnoreCase) Then
                    mSolutionXml(i) = New KeyValuePair(Of String, String)(bstrName, value)
                    mSaved = False
                    Return
                End If
            Next
            mSolutionXml.Add(New KeyValuePair(Of String, String)(bstrName, value))
            mSaved = False
        End Set
    End Property

    Public ReadOnly Property SolutionXMLElementExists(ByVal bstrName As String) As Boolean
        Get
            Return mSolutionXml.Exists(Function(kv) String.Equals(kv.Key, bstrName, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    Public ReadOnly Property SolutionXMLElementCount As Integer
        Get
            Return mSolutionXml.Count
        End Get
    End Property

    Public ReadOnly Property SolutionXMLElementName(ByVal Index As Integer) As String
        Get
            Return mSolutionXml(Index - 1).Key
        End Get
    End Property

    Public Sub DeleteSolutionXMLElement(ByVal bstrName As String)
        If mSolutionXml.RemoveAll(Function(kv) String.Equals(kv.Key, bstrName, StringComparison.OrdinalIgnoreCase)) > 0 Then mSaved = False
    End Sub

#End Region

#Region "Saving and closing"

    Public Sub Save()
        ' Nothing here refuses a document opened with visOpenRO, so Save writes over its file;
        ' Visio rejects Save on a read-only document.
        If mFullName.Length = 0 Then Throw New System.Runtime.InteropServices.COMException("The document has no file name yet; use SaveAs.", -2032465766)
        mApp.FireEvent(VisEventCodes.visEvtCodeBefDocSave, CType(Me, Document), CType(Me, Document), Nothing)
        VisioFile.Save(CType(Me, Document), mFullName)
        mSaved = True
        mTimeSaved = Date.Now
        mApp.FireEvent(VisEventCodes.visEvtCodeDocSave, CType(Me, Document), CType(Me, Document), Nothing)
    End Sub

    Public Function SaveAs(ByVal FileName As String) As Short
        SaveAsEx(FileName, 0)
        Return 0
    End Function

    ''' <summary>
    ''' SaveFlags is never read, so none of Visio's SaveAsEx options, such as saving the copy as
    ''' read-only, take effect in this stub.
    ''' </summary>
    Public Sub SaveAsEx(ByVal NewFileName As String, ByVal SaveFlags As Short)
        Dim strFile As String = System.IO.Path.GetFullPath(NewFileName)
        Dim strMore As String = "/saveasfile=" & strFile
        mApp.FireEvent(VisEventCodes.visEvtCodeBefDocSaveAs, CType(Me, Document), CType(Me, Document), strMore)
        VisioFile.Save(CType(Me, Document), strFile)
        mFullName = strFile
        mSaved = True
        mTimeSaved = Date.Now
        mApp.FireEvent(VisEventCodes.visEvtCodeDocSaveAs, CType(Me, Document), CType(Me, Document), strMore)
    End Sub

    Public Sub Close()
        If mClosed Then Return
        mApp.FireEvent(VisEventCodes.visEvtCodeBefDocClose, CType(Me, Document), CType(Me, Document), Nothing)
        mClosed = True
        mApp.mDocuments.mList.Remove(CType(Me, Document))
        mApp.CloseWindowsOf(CType(Me, Document))
    End Sub

    ''' <summary>
    ''' An empty body: Visio prints the document, and this stub does nothing.
    ''' </summary>
    Public Sub Print()
    End Sub

    ''' <summary>
    ''' An empty body: Visio replaces the document's menus with MenusObject, but this stub keeps no
    ''' menus.
    ''' </summary>
    Public Sub SetCustomMenus(ByVal MenusObject As UIObject)
    End Sub

    ''' <summary>
    ''' An empty body: Visio restores the built-in menus here, while this stub has none to restore.
    ''' </summary>
    Public Sub ClearCustomMenus()
    End Sub

    ''' <summary>Document clean-up reports nothing to clean in this stand-in.</summary>
    Public Function Clean(Optional ByVal Targets As VisDocCleanTargets = VisDocCleanTargets.visCleanAll, Optional ByVal Actions As VisDocCleanActions = 0, Optional ByVal Alerts As Object = Nothing, Optional ByVal Errors As Object = Nothing) As Integer
        Return 0
    End Function

#End Region

End Class

Public Class Document
    Inherits IVDocument
    Friend Sub New(ByVal app As Application)
        MyBase.New(app)
    End Sub
End Class

''' <summary>The open documents.</summary>
Public Class IVDocuments
    Implements IEnumerable

    Friend mApp As Application
    Friend mList As New List(Of Document)
    Private mUntitled As Integer

    Friend Sub New(ByVal app As Application)
        mApp = app
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mApp
        End Get
    End Property

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    ''' <summary>A document by 1-based index, by name or by full name.</summary>
    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Document
        Get
            If TypeOf NameOrIndex Is String Then
                Dim d As Document = Find(CStr(NameOrIndex))
                If d Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Invalid document identifier.", -2032465760)
                Return d
            End If
            Dim i As Integer = Convert.ToInt32(NameOrIndex)
            If i < 1 OrElse i > mList.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid document identifier.", -2032465760)
            Return mList(i - 1)
        End Get
    End Property

    Friend Function Find(ByVal name As String) As Document
        For Each d As Document In mList
            If String.Equals(d.FullName, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase) Then Return d
        Next
        Dim strFull As String = Nothing
        Try
            strFull = System.IO.Path.GetFullPath(name)
        Catch ex As Exception
        End Try
        If strFull IsNot Nothing Then
            For Each d As Document In mList
                If String.Equals(d.mFullName, strFull, StringComparison.OrdinalIgnoreCase) Then Return d
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>A new drawing: blank for "", else a copy of the template (or of the stencil, opened as a stencil).</summary>
    Public Function Add(ByVal FileName As String) As Document
        Dim doc As Document
        If String.IsNullOrEmpty(FileName) Then
            doc = New Document(mApp)
            doc.Pages.Add()
        Else
            Dim strExt As String = System.IO.Path.GetExtension(FileName).ToLowerInvariant()
            If strExt = ".vss" OrElse strExt = ".vssx" OrElse strExt = ".vssm" OrElse strExt = ".vsx" Then
                Return OpenEx(FileName, 0)
            End If
            doc = New Document(mApp)
            VisioFile.Load(doc, ResolvePath(FileName))
            doc.mTemplate = ResolvePath(FileName)
            If doc.mPages.mList.Count = 0 Then doc.Pages.Add()
        End If
        mUntitled += 1
        doc.mUntitledName = "Drawing" & mUntitled
        doc.mSaved = True
        Register(doc, True)
        If Not String.IsNullOrEmpty(FileName) Then RestoreWindows(doc, ResolvePath(FileName))
        mApp.FireEvent(VisEventCodes.visEvtCodeDocCreate, doc, doc, Nothing)
        Return doc
    End Function

    Public Function Open(ByVal FileName As String) As Document
        Return OpenEx(FileName, 0)
    End Function

    Public Function OpenEx(ByVal FileName As String, ByVal Flags As Short) As Document
        Dim strFull As String = ResolvePath(FileName)
        If (Flags And VisOpenSaveArgs.visOpenCopy) = 0 Then
            Dim existing As Document = Find(strFull)
            If existing IsNot Nothing Then Return existing
        End If
        Dim doc As New Document(mApp)
        VisioFile.Load(doc, strFull)
        If (Flags And VisOpenSaveArgs.visOpenCopy) <> 0 Then
            mUntitled += 1
            doc.mUntitledName = System.IO.Path.GetFileNameWithoutExtension(strFull) & mUntitled & System.IO.Path.GetExtension(strFull)
        Else
            doc.mFullName = strFull
        End If
        doc.mReadOnly = (Flags And VisOpenSaveArgs.visOpenRO) <> 0
        doc.mSaved = True
        Register(doc, (Flags And VisOpenSaveArgs.visOpenHidden) = 0)
        RestoreWindows(doc, strFull)
        mApp.FireEvent(VisEventCodes.visEvtCodeDocOpen, doc, doc, Nothing)
        Return doc
    End Function

    Private Function ResolvePath(ByVal fileName As String) As String
        Dim strFull As String = System.IO.Path.GetFullPath(fileName)
        If Not File.Exists(strFull) Then
            Throw New System.Runtime.InteropServices.COMException("File not found: " & fileName, -2032465466)
        End If
        Return strFull
    End Function

    ''' <summary>As Visio does on opening a file: its drawing window shows the page the windows part names and
    ''' docks the stencils listed for it. A stencil is looked for by file name beside the file first (a template ships
    ''' with its stencils), then at the path written, then in the folders of StencilPaths and below them.</summary>
    Private Sub RestoreWindows(ByVal doc As Document, ByVal fileName As String)
        If doc.mWindowsXml Is Nothing Then Return
        Dim win As Window = mApp.mWindows.mList.Find(Function(w) w.mDocument Is doc AndAlso w.mType = VisWinTypes.visDrawing)
        If win Is Nothing Then Return
        Dim ns As New System.Xml.XmlNamespaceManager(doc.mWindowsXml.NameTable)
        ns.AddNamespace("v", VisioPackage.NS_MAIN)
        Dim xDrawing As System.Xml.XmlElement = CType(doc.mWindowsXml.SelectSingleNode("/v:Windows/v:Window[@WindowType='Drawing']", ns), System.Xml.XmlElement)
        If xDrawing Is Nothing Then Return
        Dim p As Page = doc.mPages.mList.Find(Function(q) CStr(q.mID) = xDrawing.GetAttribute("Page"))
        If p IsNot Nothing Then win.mPage = p
        For Each xStencil As System.Xml.XmlElement In doc.mWindowsXml.SelectNodes("/v:Windows/v:Window[@WindowType='Stencil'][@ParentWindow='" & xDrawing.GetAttribute("ID") & "']", ns)
            Dim strName As String = Path.GetFileName(xStencil.GetAttribute("Document").Replace("\"c, "/"c))
            Dim strPath As String = Path.Combine(Path.GetDirectoryName(fileName), strName)
            If Not File.Exists(strPath) Then strPath = xStencil.GetAttribute("Document")
            If Not File.Exists(strPath) Then strPath = mApp.StencilPaths.Split(";"c).Where(Function(d) d <> "" AndAlso Directory.Exists(d)).SelectMany(Function(d) Directory.GetFiles(d, strName, SearchOption.AllDirectories)).FirstOrDefault()
            If Not File.Exists(strPath) Then Continue For
            Dim st As Document = OpenEx(strPath, VisOpenSaveArgs.visOpenDocked Or VisOpenSaveArgs.visOpenRO)
            If Not win.mDocked.Contains(st) Then win.mDocked.Add(st)
        Next
    End Sub

    Private Sub Register(ByVal doc As Document, ByVal withWindow As Boolean)
        mApp.mNextDocID += 1
        doc.mID = mApp.mNextDocID
        mList.Add(doc)
        If withWindow Then mApp.OpenWindow(doc)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Documents
    Inherits IVDocuments
    Friend Sub New(ByVal app As Application)
        MyBase.New(app)
    End Sub
End Class

''' <summary>A drawing page (foreground or background).</summary>
Public Class IVPage

    Friend mDoc As Document
    Friend mID As Integer
    Friend mName As String = ""
    Friend mNameU As String = ""
    Friend mShapes As Shapes
    Friend mSheet As Shape
    Friend mConnects As New List(Of Connect)
    Friend mNextID As Integer
    Friend mBackground As Boolean
    Friend mBackPage As Page
    Friend mLayers As Layers

    Friend Sub New(ByVal doc As Document)
        mDoc = doc
        mShapes = New Shapes(CType(Me, Page), Nothing)
        mSheet = New Shape(CType(Me, Page), Nothing, doc)
        mSheet.mType = VisShapeTypes.visTypePage
        mSheet.mShapes = mShapes
        mLayers = New Layers(mSheet)
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mDoc.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDoc
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Return CShort(mDoc.mPages.mList.IndexOf(CType(Me, Page)) + 1)
        End Get
    End Property

    Public ReadOnly Property Type As Short
        Get
            Return VisShapeTypes.visTypePage
        End Get
    End Property

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            If value = mName Then Return
            mName = If(value, "")
            mNameU = mName
            mDoc.mSaved = False
            mDoc.mApp.FireEvent(VisEventCodes.visEvtMod + VisEventCodes.visEvtPage, mDoc, Me, Nothing)
        End Set
    End Property

    Public Property NameU As String
        Get
            If mNameU.Length = 0 Then Return mName
            Return mNameU
        End Get
        Set(ByVal value As String)
            mNameU = If(value, "")
            mDoc.mSaved = False
        End Set
    End Property

    Public ReadOnly Property Shapes As Shapes
        Get
            Return mShapes
        End Get
    End Property

    Public ReadOnly Property PageSheet As Shape
        Get
            Return mSheet
        End Get
    End Property

    Public ReadOnly Property Connects As Connects
        Get
            Return New Connects(New List(Of Connect)(mConnects))
        End Get
    End Property

    Public ReadOnly Property Layers As Layers
        Get
            Return mLayers
        End Get
    End Property

    Public Property Background As Integer
        Get
            Return If(mBackground, -1, 0)
        End Get
        Set(ByVal value As Integer)
            mBackground = (value <> 0)
            mDoc.mSaved = False
        End Set
    End Property

    ''' <summary>The background page: a Page, or set by a Page or its name.</summary>
    Public Property BackPage As Object
        Get
            Return mBackPage
        End Get
        Set(ByVal value As Object)
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0) Then
                mBackPage = Nothing
            ElseIf TypeOf value Is String Then
                mBackPage = mDoc.Pages.Item(CStr(value))
            Else
                mBackPage = CType(value, Page)
            End If
            mDoc.mSaved = False
        End Set
    End Property

    Public ReadOnly Property BackPageAsObj As Page
        Get
            Return mBackPage
        End Get
    End Property

    ''' <summary>Writes the page as a picture (SVG, or PNG/JPEG/GIF/BMP by the extension): a box and the text of each shape.</summary>
    Public Sub Export(ByVal FileName As String)
        PageExport.Write(CType(Me, Page), FileName)
    End Sub

    Public Function Drop(ByVal ObjectToDrop As Object, ByVal xPos As Double, ByVal yPos As Double) As Shape
        Return mShapes.DropInto(ObjectToDrop, xPos, yPos)
    End Function

    Public Function DrawRectangle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Shape
        Return mShapes.AddRectangle(x1, y1, x2, y2)
    End Function

    ''' <summary>Sets the page size round its shapes (their pin boxes) with a small margin.</summary>
    Public Sub ResizeToFitContents()
        If mShapes.mList.Count = 0 Then Return
        Dim dblMaxX As Double = 0
        Dim dblMaxY As Double = 0
        For Each shp As Shape In mShapes.mList
            Dim dblW As Double = shp.Cells("Width").ResultIU
            Dim dblH As Double = shp.Cells("Height").ResultIU
            dblMaxX = Math.Max(dblMaxX, shp.Cells("PinX").ResultIU + dblW / 2)
            dblMaxY = Math.Max(dblMaxY, shp.Cells("PinY").ResultIU + dblH / 2)
        Next
        mSheet.Cells("PageWidth").ResultIU = dblMaxX + 0.25
        mSheet.Cells("PageHeight").ResultIU = dblMaxY + 0.25
    End Sub

    ''' <summary>Automatic layout is Visio's drawing engine: shapes stay where they are.</summary>
    Public Sub Layout()
    End Sub

    ''' <summary>
    ''' An empty body: Visio moves the shapes so the drawing sits in the middle of the page, but in
    ''' this stub every shape stays where it is.
    ''' </summary>
    Public Sub CenterDrawing()
    End Sub

    ''' <summary>Pastes the shapes last copied with Selection.Copy.</summary>
    Public Sub Paste(Optional ByVal Flags As Object = Nothing)
        ' Flags is never read, so none of Visio's paste options take effect in this stub.
        Dim clip As List(Of Shape) = mDoc.mApp.mClipboard
        If clip Is Nothing Then Return
        Dim win As Window = mDoc.mApp.ActiveWindow
        ' The pasted shapes are selected in the window that shows this page, active or not.
        If win Is Nothing OrElse win.mPage IsNot Me Then win = mDoc.mApp.mWindows.mList.Find(Function(w) w.mPage Is Me)
        Dim sel As Selection = Nothing
        If win IsNot Nothing AndAlso win.mPage Is Me Then
            sel = win.Selection
            win.DeselectAll()
        End If
        For Each shp As Shape In clip
            Dim copy As Shape = shp.CopyTo(CType(Me, Page), Nothing, mDoc, Nothing)
            mShapes.Adopt(copy, True)
            If win IsNot Nothing AndAlso win.mPage Is Me Then win.mSelected.Add(copy)
        Next
    End Sub

    ''' <summary>Sets many formulas at once: SRCStream holds (sheet ID, section, row, cell) quadruples.</summary>
    Public Function SetFormulas(ByRef SRCStream As Short(), ByRef formulaArray As Object(), ByVal Flags As Short) As Integer
        ' Flags is never read, so Visio options such as skipping guarded cells have no effect in
        ' this stub.
        Dim n As Integer = SRCStream.Length \ 4
        For i As Integer = 0 To n - 1
            Dim shp As Shape = If(SRCStream(i * 4) = 0, mSheet, mShapes.ItemFromID(SRCStream(i * 4)))
            shp.CellsSRC(SRCStream(i * 4 + 1), SRCStream(i * 4 + 2), SRCStream(i * 4 + 3)).Formula = CStr(formulaArray(i))
        Next
        Return n
    End Function

    ''' <summary>
    ''' fRenumberPages is ignored, so pages keep their names after a deletion; Visio renumbers
    ''' default-named pages when it is nonzero.
    ''' </summary>
    Public Sub Delete(ByVal fRenumberPages As Short)
        ' A sink answering True to the query cancels the deletion, as in Visio.
        If mDoc.mApp.FireEvent(VisEventCodes.visEvtCodeQueryCancelPageDel, mDoc, Me, Nothing) Then
            mDoc.mApp.FireEvent(VisEventCodes.visEvtCodeCancelPageDel, mDoc, Me, Nothing)
            Return
        End If
        mDoc.mApp.FireEvent(VisEventCodes.visEvtDel + VisEventCodes.visEvtPage, mDoc, Me, Nothing)
        mDoc.mPages.mList.Remove(CType(Me, Page))
        For Each p As Page In mDoc.mPages.mList
            If p.mBackPage Is Me Then p.mBackPage = Nothing
        Next
        mDoc.mSaved = False
    End Sub

    ''' <summary>
    ''' SelType, IterationMode and Data are ignored, and the selection always holds every top-level
    ''' shape of the page; Visio picks shapes by the kind asked for, such as by layer or by master.
    ''' </summary>
    Public Function CreateSelection(ByVal SelType As Integer, Optional ByVal IterationMode As Integer = 0, Optional ByVal Data As Object = Nothing) As Selection
        Dim sel As New Selection(CType(Me, Page))
        sel.mShapes.AddRange(mShapes.mList)
        Return sel
    End Function

End Class

Public Class Page
    Inherits IVPage
    Friend Sub New(ByVal doc As Document)
        MyBase.New(doc)
    End Sub
End Class

Public Class IVPages
    Implements IEnumerable

    Friend mDoc As Document
    Friend mList As New List(Of Page)

    Friend Sub New(ByVal doc As Document)
        mDoc = doc
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mDoc.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDoc
        End Get
    End Property

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    ''' <summary>A page by 1-based index or by name.</summary>
    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Page
        Get
            If TypeOf NameOrIndex Is String Then
                For Each p As Page In mList
                    If String.Equals(p.mName, CStr(NameOrIndex), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(p.NameU, CStr(NameOrIndex), StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
            End If
            Dim i As Integer = Convert.ToInt32(NameOrIndex)
            If i < 1 OrElse i > mList.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid page index.", -2032465758)
            Return mList(i - 1)
        End Get
    End Property

    Public ReadOnly Property ItemU(ByVal NameOrIndex As Object) As Page
        Get
            Return Item(NameOrIndex)
        End Get
    End Property

    Public ReadOnly Property ItemFromID(ByVal ObjectID As Integer) As Page
        Get
            Dim p As Page = mList.Find(Function(x) x.mID = ObjectID)
            If p Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Invalid page identifier.", -2032465765)
            Return p
        End Get
    End Property

    ''' <summary>Adds a foreground page named "Page-n".</summary>
    Public Function Add() As Page
        Dim p As Page = NewPage()
        Dim n As Integer = mList.Count + 1
        While mList.Exists(Function(x) String.Equals(x.mName, "Page-" & n, StringComparison.OrdinalIgnoreCase))
            n += 1
        End While
        p.mName = "Page-" & n
        p.mNameU = p.mName
        p.mSheet.mUniqueID = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}" ' a new page's sheet has its unique ID from the start
        p.mSheet.Cells("PageWidth").mFormula = "8.5 in"
        p.mSheet.Cells("PageHeight").mFormula = "11 in"
        p.mSheet.Cells("AvenueSizeX").mFormula = "0.375 in"
        p.mSheet.Cells("AvenueSizeY").mFormula = "0.375 in"
        mList.Add(p)
        ' Visio shows the new page in the document's drawing window.
        Dim win As Window = mDoc.mApp.mWindows.mList.Find(Function(w) w.mDocument Is mDoc AndAlso w.mType = VisWinTypes.visDrawing)
        If win IsNot Nothing Then win.mPage = p
        mDoc.mSaved = False
        mDoc.mApp.FireEvent(VisEventCodes.visEvtAdd + VisEventCodes.visEvtPage, mDoc, p, Nothing)
        Return p
    End Function

    Friend Function NewPage() As Page
        Dim p As New Page(mDoc)
        p.mID = mDoc.mNextPageID
        mDoc.mNextPageID += 1
        Return p
    End Function

    Public Sub GetNames(ByRef NameArray As String())
        NameArray = mList.ConvertAll(Function(p) p.mName).ToArray()
    End Sub

    Public Sub GetNamesU(ByRef NameArray As String())
        NameArray = mList.ConvertAll(Function(p) p.NameU).ToArray()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Pages
    Inherits IVPages
    Friend Sub New(ByVal doc As Document)
        MyBase.New(doc)
    End Sub
End Class

''' <summary>A master: shapes to drop, with a sheet of its own.</summary>
Public Class IVMaster

    Friend mDoc As Document
    Friend mID As Integer
    Friend mName As String = ""
    Friend mNameU As String = ""
    Friend mPrompt As String = ""
    Friend mUniqueID As String = ""
    Friend mBaseID As String = ""
    Friend mShapes As Shapes
    Friend mSheet As Shape
    Friend mConnects As New List(Of Connect)
    Friend mNextID As Integer
    Friend mHidden As Boolean
    Friend mMatchByName As Boolean
    Friend mIconSize As Short = 1

    Friend Sub New(ByVal doc As Document)
        mDoc = doc
        mShapes = New Shapes(Nothing, CType(Me, Master))
        mSheet = New Shape(Nothing, CType(Me, Master), doc)
        mSheet.mType = VisShapeTypes.visTypePage
        mSheet.mShapes = mShapes
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mDoc.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDoc
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Return CShort(mDoc.mMasters.mList.IndexOf(CType(Me, Master)) + 1)
        End Get
    End Property

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            If mNameU.Length = 0 OrElse mNameU = mName Then mNameU = If(value, "")
            mName = If(value, "")
            mDoc.mSaved = False
        End Set
    End Property

    Public Property NameU As String
        Get
            If mNameU.Length = 0 Then Return mName
            Return mNameU
        End Get
        Set(ByVal value As String)
            mNameU = If(value, "")
            mDoc.mSaved = False
        End Set
    End Property

    Public Property Prompt As String
        Get
            Return mPrompt
        End Get
        Set(ByVal value As String)
            mPrompt = If(value, "")
        End Set
    End Property

    Public Property Hidden As Short
        Get
            Return If(mHidden, CShort(-1), CShort(0))
        End Get
        Set(ByVal value As Short)
            mHidden = (value <> 0)
        End Set
    End Property

    Public Property MatchByName As Short
        Get
            Return If(mMatchByName, CShort(-1), CShort(0))
        End Get
        Set(ByVal value As Short)
            mMatchByName = (value <> 0)
        End Set
    End Property

    Public Property IconSize As Short
        Get
            Return mIconSize
        End Get
        Set(ByVal value As Short)
            mIconSize = value
        End Set
    End Property

    Public ReadOnly Property Type As Short
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property UniqueID As String
        Get
            If mUniqueID.Length = 0 Then mUniqueID = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
            Return mUniqueID
        End Get
    End Property

    Public ReadOnly Property BaseID As String
        Get
            If mBaseID.Length = 0 Then mBaseID = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
            Return mBaseID
        End Get
    End Property

    Public ReadOnly Property Shapes As Shapes
        Get
            Return mShapes
        End Get
    End Property

    Public ReadOnly Property PageSheet As Shape
        Get
            Return mSheet
        End Get
    End Property

    Public ReadOnly Property Connects As Connects
        Get
            Return New Connects(New List(Of Connect)(mConnects))
        End Get
    End Property

    Public ReadOnly Property Layers As Layers
        Get
            Return New Layers(mSheet)
        End Get
    End Property

    ''' <summary>Editing a master happens on the master itself here: Open gives it, Close ends the edit.</summary>
    Public Function Open() As Master
        Return CType(Me, Master)
    End Function

    Public Sub Close()
    End Sub

    Public Sub Delete()
        mDoc.mMasters.mList.Remove(CType(Me, Master))
        mDoc.mSaved = False
    End Sub

    Public Function DrawRectangle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Shape
        Return mShapes.AddRectangle(x1, y1, x2, y2)
    End Function

    Public Function Drop(ByVal ObjectToDrop As Object, ByVal xPos As Double, ByVal yPos As Double) As Shape
        Return mShapes.DropInto(ObjectToDrop, xPos, yPos)
    End Function

End Class

Public Class Master
    Inherits IVMaster
    Friend Sub New(ByVal doc As Document)
        MyBase.New(doc)
    End Sub
End Class

Public Class IVMasters
    Implements IEnumerable

    Friend mDoc As Document
    Friend mList As New List(Of Master)

    Friend Sub New(ByVal doc As Document)
        mDoc = doc
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mDoc.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDoc
        End Get
    End Property

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    ''' <summary>A master by 1-based index, by name or by universal name.</summary>
    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Master
        Get
            If TypeOf NameOrIndex Is String Then
                Dim m As Master = Find(CStr(NameOrIndex))
                If m Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
                Return m
            End If
            Dim i As Integer = Convert.ToInt32(NameOrIndex)
            If i < 1 OrElse i > mList.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid index.", -2032465756)
            Return mList(i - 1)
        End Get
    End Property

    Public ReadOnly Property ItemU(ByVal NameOrIndex As Object) As Master
        Get
            Return Item(NameOrIndex)
        End Get
    End Property

    Public ReadOnly Property ItemFromID(ByVal ObjectID As Integer) As Master
        Get
            ' An unknown ID gives Nothing in this stub, unlike Visio, which raises an error.
            Return mList.Find(Function(m) m.mID = ObjectID)
        End Get
    End Property

    Friend Function Find(ByVal name As String) As Master
        For Each m As Master In mList
            If String.Equals(m.mName, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(m.NameU, name, StringComparison.OrdinalIgnoreCase) Then Return m
        Next
        Return Nothing
    End Function

    Public Function Add() As Master
        Dim m As Master = NewMaster()
        Dim n As Integer = mList.Count + 1
        While Find("Master." & n) IsNot Nothing
            n += 1
        End While
        m.mName = "Master." & n
        m.mNameU = m.mName
        mList.Add(m)
        mDoc.mSaved = False
        mDoc.mApp.FireEvent(VisEventCodes.visEvtAdd + VisEventCodes.visEvtMaster, mDoc, m, Nothing)
        Return m
    End Function

    ''' <summary>
    ''' Type is ignored, and every master added is an ordinary one; Visio's AddEx makes a master of
    ''' the kind asked for, such as a fill or line pattern.
    ''' </summary>
    Public Function AddEx(ByVal Type As Integer) As Master
        Return Add()
    End Function

    Friend Function NewMaster() As Master
        Dim m As New Master(mDoc)
        mDoc.mNextMasterID += 1
        m.mID = mDoc.mNextMasterID
        Return m
    End Function

    ''' <summary>Makes a master from a shape (a copy) or copies a master from another document.</summary>
    Public Function Drop(ByVal ObjectToDrop As Object, ByVal xPos As Double, ByVal yPos As Double) As Master
        Dim src As Master = TryCast(ObjectToDrop, Master)
        If src IsNot Nothing Then Return Import(src)
        Dim shp As Shape = CType(ObjectToDrop, Shape)
        Dim m As Master = NewMaster()
        m.mName = shp.Name
        m.mNameU = m.mName
        Dim copy As Shape = shp.CopyTo(Nothing, m, mDoc, Nothing)
        m.mShapes.Adopt(copy, False)
        mList.Add(m)
        mDoc.mSaved = False
        mDoc.mApp.FireEvent(VisEventCodes.visEvtAdd + VisEventCodes.visEvtMaster, mDoc, m, Nothing)
        Return m
    End Function

    ''' <summary>The document's master of the same universal name, or a copy of the master made here.</summary>
    Friend Function Import(ByVal src As Master) As Master
        Dim m As Master = Find(src.NameU)
        If m IsNot Nothing Then Return m
        m = NewMaster()
        m.mName = src.mName
        m.mNameU = src.NameU
        m.mPrompt = src.mPrompt
        m.mUniqueID = src.UniqueID
        m.mBaseID = src.BaseID
        m.mHidden = src.mHidden
        m.mMatchByName = src.mMatchByName
        src.mSheet.CopySheetTo(m.mSheet)
        For Each shp As Shape In src.mShapes.mList
            m.mShapes.Adopt(shp.CopyTo(Nothing, m, mDoc, Nothing), False)
        Next
        mList.Add(m)
        mDoc.mSaved = False
        mDoc.mApp.FireEvent(VisEventCodes.visEvtAdd + VisEventCodes.visEvtMaster, mDoc, m, Nothing)
        Return m
    End Function

    Public Sub GetNames(ByRef NameArray As String())
        NameArray = mList.ConvertAll(Function(m) m.mName).ToArray()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Masters
    Inherits IVMasters
    Friend Sub New(ByVal doc As Document)
        MyBase.New(doc)
    End Sub
End Class

''' <summary>A layer of a page or master: a row of its sheet's Layers section.</summary>
Public Class IVLayer

    Friend mSheet As Shape
    Friend mRow As Row

    Friend Sub New(ByVal sheet As Shape, ByVal row As Row)
        mSheet = sheet
        mRow = row
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mRow.GetCell(VisCellIndices.visLayerName).ResultStr(VisUnitCodes.visNoCast)
        End Get
    End Property

    Public ReadOnly Property NameU As String
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Return CShort(mRow.Index + 1)
        End Get
    End Property

    Public ReadOnly Property Row As Short
        Get
            Return mRow.Index
        End Get
    End Property

    Public ReadOnly Property Page As Page
        Get
            Return mSheet.mPage
        End Get
    End Property

    Public ReadOnly Property Master As Master
        Get
            Return mSheet.mMaster
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mSheet.mDoc
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return mSheet.mApp
        End Get
    End Property

    Public ReadOnly Property CellsC(ByVal Column As Short) As Cell
        Get
            Return mRow.GetCell(Column)
        End Get
    End Property

    ''' <summary>Puts a shape on this layer.</summary>
    Public Sub Add(ByVal SheetObject As Shape, ByVal fPresMems As Short)
        ' fPresMems is ignored here and in Remove, so only the shape passed is put on or taken off
        ' the layer; Visio uses this flag to decide whether a group's members are kept as they
        ' are.
        If Not SheetObject.mLayers.Contains(Name) Then SheetObject.mLayers.Add(Name)
        SheetObject.MarkDirty()
    End Sub

    ''' <summary>Takes a shape off this layer.</summary>
    Public Sub Remove(ByVal SheetObject As Shape, ByVal fPresMems As Short)
        SheetObject.mLayers.Remove(Name)
        SheetObject.MarkDirty()
    End Sub

    ''' <summary>
    ''' fDeleteShapes is ignored, so the shapes on the layer are only taken off it; Visio deletes
    ''' them when the flag is nonzero.
    ''' </summary>
    Public Sub Delete(ByVal fDeleteShapes As Short)
        Dim strName As String = Name
        For Each shp As Shape In mSheet.AllShapesOfOwner()
            shp.mLayers.Remove(strName)
        Next
        mSheet.DeleteRow(VisSectionIndices.visSectionLayer, mRow.Index)
    End Sub

End Class

Public Class Layer
    Inherits IVLayer
    Friend Sub New(ByVal sheet As Shape, ByVal row As Row)
        MyBase.New(sheet, row)
    End Sub
End Class

Public Class IVLayers
    Implements IEnumerable

    Friend mSheet As Shape

    Friend Sub New(ByVal sheet As Shape)
        mSheet = sheet
    End Sub

    Private Function Rows() As List(Of Row)
        Dim s As Section = mSheet.GetSection(VisSectionIndices.visSectionLayer, False)
        If s Is Nothing Then Return New List(Of Row)
        Return s.mRows
    End Function

    Public ReadOnly Property Count As Short
        Get
            Return CShort(Rows().Count)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Layer
        Get
            If TypeOf NameOrIndex Is String Then
                For Each r As Row In Rows()
                    Dim lyr As New Layer(mSheet, r)
                    If String.Equals(lyr.Name, CStr(NameOrIndex), StringComparison.OrdinalIgnoreCase) Then Return lyr
                Next
                Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
            End If
            ' No range check is made, so a bad index throws the list's
            ' ArgumentOutOfRangeException; Visio raises a COM error.
            Return New Layer(mSheet, Rows()(Convert.ToInt32(NameOrIndex) - 1))
        End Get
    End Property

    ''' <summary>Adds a layer (or gives the one of that name).</summary>
    Public Function Add(ByVal LayerName As String) As Layer
        For Each r As Row In Rows()
            Dim lyr As New Layer(mSheet, r)
            If String.Equals(lyr.Name, LayerName, StringComparison.OrdinalIgnoreCase) Then Return lyr
        Next
        Dim intRow As Short = mSheet.InsertRow(VisSectionIndices.visSectionLayer, -1, "", 0)
        Dim rNew As Row = mSheet.GetSection(VisSectionIndices.visSectionLayer, False).mRows(intRow)
        rNew.GetCell(VisCellIndices.visLayerName).mFormula = """" & LayerName.Replace("""", """""") & """"
        rNew.GetCell(VisCellIndices.visLayerVisible).mFormula = "1"
        rNew.GetCell(VisCellIndices.visLayerPrint).mFormula = "1"
        rNew.GetCell(VisCellIndices.visLayerLock).mFormula = "0"
        Return New Layer(mSheet, rNew)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Rows().ConvertAll(Function(r) New Layer(mSheet, r)).GetEnumerator()
    End Function

End Class

Public Class Layers
    Inherits IVLayers
    Friend Sub New(ByVal sheet As Shape)
        MyBase.New(sheet)
    End Sub
End Class

''' <summary>A named style: which kinds of format it carries and its cells.</summary>
Public Class IVStyle

    Friend mDoc As Document
    Friend mName As String = ""
    Friend mSheet As Shape
    Friend mIncludesLine As Boolean = True
    Friend mIncludesFill As Boolean = True
    Friend mIncludesText As Boolean = True

    Friend Sub New(ByVal doc As Document)
        mDoc = doc
        mSheet = New Shape(Nothing, Nothing, doc)
    End Sub

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = If(value, "")
        End Set
    End Property

    Public ReadOnly Property NameU As String
        Get
            Return mName
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDoc
        End Get
    End Property

    Public Property IncludesLine As Integer
        Get
            Return If(mIncludesLine, -1, 0)
        End Get
        Set(ByVal value As Integer)
            mIncludesLine = (value <> 0)
        End Set
    End Property

    Public Property IncludesFill As Integer
        Get
            Return If(mIncludesFill, -1, 0)
        End Get
        Set(ByVal value As Integer)
            mIncludesFill = (value <> 0)
        End Set
    End Property

    Public Property IncludesText As Integer
        Get
            Return If(mIncludesText, -1, 0)
        End Get
        Set(ByVal value As Integer)
            mIncludesText = (value <> 0)
        End Set
    End Property

    Public ReadOnly Property Cells(ByVal localeSpecificCellName As String) As Cell
        Get
            Return mSheet.Cells(localeSpecificCellName)
        End Get
    End Property

End Class

Public Class Style
    Inherits IVStyle
    Friend Sub New(ByVal doc As Document)
        MyBase.New(doc)
    End Sub
End Class

Public Class IVStyles
    Implements IEnumerable

    Friend mDoc As Document
    Friend mList As New List(Of Style)

    Friend Sub New(ByVal doc As Document)
        mDoc = doc
        For Each strName As String In New String() {"No Style", "Normal", "None"}
            Dim st As New Style(doc)
            st.mName = strName
            mList.Add(st)
        Next
    End Sub

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Style
        Get
            If TypeOf NameOrIndex Is String Then
                Dim st As Style = mList.Find(Function(x) String.Equals(x.mName, CStr(NameOrIndex), StringComparison.OrdinalIgnoreCase))
                If st Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
                Return st
            End If
            ' No range check is made, so a bad index throws the list's
            ' ArgumentOutOfRangeException; Visio raises a COM error.
            Return mList(Convert.ToInt32(NameOrIndex) - 1)
        End Get
    End Property

    ''' <summary>Adds a style based on another (its cells copied).</summary>
    Public Function Add(ByVal StyleName As String, ByVal BasedOn As String, ByVal fIncludesText As Short, ByVal fIncludesLine As Short, ByVal fIncludesFill As Short) As Style
        Dim st As New Style(mDoc)
        st.mName = StyleName
        st.mIncludesText = fIncludesText <> 0
        st.mIncludesLine = fIncludesLine <> 0
        st.mIncludesFill = fIncludesFill <> 0
        Dim based As Style = mList.Find(Function(x) String.Equals(x.mName, BasedOn, StringComparison.OrdinalIgnoreCase))
        If based IsNot Nothing Then based.mSheet.CopySheetTo(st.mSheet)
        mList.Add(st)
        mDoc.mSaved = False
        Return st
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Styles
    Inherits IVStyles
    Friend Sub New(ByVal doc As Document)
        MyBase.New(doc)
    End Sub
End Class

''' <summary>A colour of the document's colour table (Visio's first 24 default colours).</summary>
Public Class IVColor

    Friend mIndex As Integer
    Friend mRGB As Integer

    Friend Sub New(ByVal index As Integer, ByVal rgb As Integer)
        mIndex = index
        mRGB = rgb
    End Sub

    Public ReadOnly Property Red As Short
        Get
            Return CShort((mRGB >> 16) And &HFF)
        End Get
    End Property

    Public ReadOnly Property Green As Short
        Get
            Return CShort((mRGB >> 8) And &HFF)
        End Get
    End Property

    Public ReadOnly Property Blue As Short
        Get
            Return CShort(mRGB And &HFF)
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Return CShort(mIndex)
        End Get
    End Property

End Class

Public Class Color
    Inherits IVColor
    Friend Sub New(ByVal index As Integer, ByVal rgb As Integer)
        MyBase.New(index, rgb)
    End Sub
End Class

Public Class IVColors

    Friend Shared ReadOnly mTable As Integer() = {&H0, &HFFFFFF, &HFF0000, &H00FF00, &H0000FF, &HFFFF00, &HFF00FF, &H00FFFF,
                                                  &H800000, &H008000, &H000080, &H808000, &H800080, &H008080, &HC0C0C0, &HE6E6E6,
                                                  &HCDCDCD, &HB3B3B3, &H9A9A9A, &H808080, &H666666, &H4D4D4D, &H333333, &H1A1A1A}

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mTable.Length)
        End Get
    End Property

    ''' <summary>A colour by its 0-based index in the colour table.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Short) As Color
        Get
            Return New Color(Index, mTable(Index))
        End Get
    End Property

End Class

Public Class Colors
    Inherits IVColors
End Class

Public Class IVFont

    Friend mID As Integer
    Friend mName As String

    Friend Sub New(ByVal id As Integer, ByVal name As String)
        mID = id
        mName = name
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

End Class

Public Class Font
    Inherits IVFont
    Friend Sub New(ByVal id As Integer, ByVal name As String)
        MyBase.New(id, name)
    End Sub
End Class

''' <summary>The document's fonts: every font installed here, by name or 1-based index; the ID is its place.</summary>
Public Class IVFonts

    Private Shared Function Names() As String()
        Dim list As New List(Of String) From {"Calibri", "Arial"}
        Try
            For Each ff As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
                If Not list.Contains(ff.Name) Then list.Add(ff.Name)
            Next
        Catch ex As Exception
        End Try
        Return list.ToArray()
    End Function

    Public ReadOnly Property Count As Short
        Get
            Return CShort(Names().Length)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Font
        Get
            Dim arr() As String = Names()
            If TypeOf NameOrIndex Is String Then
                Dim i As Integer = Array.FindIndex(arr, Function(n) String.Equals(n, CStr(NameOrIndex), StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
                Return New Font(i, arr(i))
            End If
            Dim intIndex As Integer = Convert.ToInt32(NameOrIndex) - 1
            ' No range check is made, so a bad index throws the array's IndexOutOfRangeException;
            ' Visio raises a COM error.
            Return New Font(intIndex, arr(intIndex))
        End Get
    End Property

End Class

Public Class Fonts
    Inherits IVFonts
End Class
