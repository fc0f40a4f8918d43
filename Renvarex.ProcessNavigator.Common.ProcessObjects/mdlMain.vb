' Provides shared helpers for the process-navigation object layer: sorting and swapping items in
' VB collections, checking whether a Visio drawing file is a navigator document, building HTML
' output file names and hand-written XML element strings, loading resources by numeric ID,
' matching deliverables for off-page connector linking, and replacing the VBA code held in a Visio
' document. Many helpers read module-wide state. gProcessModel supplies loaded documents, the link
' type and progress reporting, so it must be set before those helpers run. The WithAttributes flag
' decides whether the attribute-taking XML builders write their attribute. UpgradeVBA relies on
' VBAVersion to skip documents already at the target version, and a second module turns the
' solution-XML document-type string into the product's enum.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports Renvarex.ProcessNavigator.Common.Helper

Imports Microsoft.Office.Interop




Friend Module mdlMain

#Region "Module-level variables"
    Public mblncheckLTA As Boolean = True
    ''' <summary>
    ''' Tag names shared by the solution XML of the documents and pages. The element classes
    ''' declare their own in ElementBase.
    ''' </summary>
    Friend Const c_strVersionTagName As String = "Version"
    ''' <summary>
    ''' The process-hierarchy tag reuses the document-type string of the solution XML interface, so
    ''' the tag written here and the value PNDocumentType compares against cannot drift apart.
    ''' </summary>
    Friend Const c_strProcessHierarchyTagName As String = Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface.PN_DOCUMENT_TYPE_PROCESSHIERARCHY
    Friend Const c_strProcessHierarchyPagesTagName As String = "ProcessHierarchyPages"
    Friend Const c_strNameTagName As String = "Name"
    Friend Const c_strUniqueIDTagName As String = "UniqueID"
    Friend Const c_strHeightTagName As String = "Height"
    Friend Const c_strWidthTagName As String = "Width"
    Friend Const c_strHTMLURLTagName As String = "HTMLURL"
    Friend Const c_strIsBackgroundTagName As String = "IsBackground"

#End Region 'Module-level variables

#Region "Global variables"
    ''' <summary>
    ''' Shared process model read by IsValidPNFile, ProcessLockedFileException,
    ''' DeliverableQualifiesForOPCProcessing, vaoGetObjectWrapper and UpgradeVBA for loaded
    ''' documents, the link type and progress reporting. It must be assigned before any of them run,
    ''' or they fail on a null reference.
    ''' </summary>
    Friend gProcessModel As ProcessModel
    Friend genumCallingApplication As ProcessNavigatorConstants.enumCallingApplication
    ''' <summary>
    ''' Switches every WithAttributes-style XML builder between writing its attribute and writing
    ''' the bare element. While it stays False, those builders give the same text as the plain ones.
    ''' </summary>
    Public WithAttributes As Boolean = False

#End Region 'Global variables

    ''' <summary>
    ''' Backing field for gPropertiesXML; Nothing means the instance has not been created yet.
    ''' </summary>
    Private _gPropertiesXML As PropertiesXML = Nothing
    ''' <summary>
    ''' Created lazily on first read. Assigning Nothing makes the next read build a fresh instance,
    ''' so the getter never returns Nothing.
    ''' </summary>
    Friend Property gPropertiesXML() As PropertiesXML
        Get
            If _gPropertiesXML Is Nothing
                _gPropertiesXML = New PropertiesXML
            End If
            return _gPropertiesXML
        End Get
        Set
            _gPropertiesXML = Value
        End Set
    End Property
#Region "Functions and procedures"
    ''' <summary>
    ''' In-place recursive quicksort of a late-bound array between two inclusive indices, comparing
    ''' items with the &lt; operator. The pivot value is taken from the midpoint and copied before
    ''' partitioning, so swaps do not change it. After each swap both cursors step past the pair,
    ''' and when they cross, each side is sorted only if it holds more than one item. Example:
    ''' [3,1,2] over 0..2 picks pivot 1, swaps 3 and 1 to give [1,3,2], then sorts 1..2.
    ''' </summary>
    Public Sub SortArray(ByRef vArray As Object, ByVal lngLower As Integer, ByVal lngUpper As Integer)

        Dim lngFirst As Integer
        Dim lngLast As Integer
        Dim vBoundary As Object

        lngFirst = lngLower
        lngLast = lngUpper
        vBoundary = vArray((lngLower + lngUpper) / 2)

        Do While lngFirst <= lngLast

            ' The bound checks stop each scan at the edge of the range even if no item compares as
            ' the pivot does.
            Do While vArray(lngFirst) < vBoundary And lngFirst < lngUpper
                lngFirst = lngFirst + 1
            Loop

            Do While vBoundary < vArray(lngLast) And lngLast > lngLower
                lngLast = lngLast - 1
            Loop

            If lngFirst <= lngLast Then
                Dim vSwap As Object
                vSwap = vArray(lngFirst)
                vArray(lngFirst) = vArray(lngLast)
                vArray(lngLast) = vSwap
                lngFirst = lngFirst + 1
                lngLast = lngLast - 1
            End If

        Loop

        If lngLower < lngLast Then SortArray(vArray, lngLower, lngLast)
        If lngFirst < lngUpper Then SortArray(vArray, lngFirst, lngUpper)

    End Sub


    ''' <summary>
    ''' Swaps two positions of a 1-based VB Collection, which has no item setter. Each object is
    ''' inserted right after the target position, and the old occupant of that position is then
    ''' removed, shifting the new copy into it. Example: [A,B,C] with 1 and 3 becomes [A,B,C,A],
    ''' [A,B,A], [A,C,B,A], then [C,B,A]. Items are re-added without keys, so any key they had no
    ''' longer finds them. Equal indices leave the order unchanged.
    ''' </summary>
    Public Sub SwapItemsInCollection(ByRef colItems As Collection, ByRef lngIndex1 As Integer, ByRef lngIndex2 As Integer)

        Dim obj1 As Object
        Dim obj2 As Object

        obj1 = colItems(lngIndex1)
        obj2 = colItems(lngIndex2)

        ' Each add-then-remove pair leaves the count and every other position as they were, so the
        ' second pair can still use lngIndex1 whichever index is larger.
        colItems.Add(obj1, , , lngIndex2)
        colItems.Remove(lngIndex2)
        colItems.Add(obj2, , , lngIndex1)
        colItems.Remove(lngIndex1)

    End Sub


    ''' <summary>
    ''' The match ignores case, so "ShowLevelAndID" and "helpContextID" are both excluded and every
    ''' other name is kept. A Nothing name throws on ToLower.
    ''' </summary>
    Friend Function ExcludePropertyFromOutput(ByVal strPropertyName As String) As Boolean

        Dim blnResult As Boolean

        Select Case strPropertyName.ToLower()
            Case "showlevelandid", _
                 "helpcontextid"

                blnResult = True

            Case Else
                'For the rest
                blnResult = False

        End Select

        Return blnResult

    End Function


    ''' <summary>
    ''' Same quicksort as SortArray, but over a 1-based Collection, ordered by each item's
    ''' late-bound Name and swapped through SwapItemsInCollection. With blnCasesensitive False,
    ''' names are upper-cased first, so "apple" and "Apple" compare equal. The flag is passed down
    ''' so every recursion level uses the same ordering. A full sort is called with 1 and
    ''' colItems.Count.
    ''' </summary>
    Public Sub SortCollection1(ByRef colItems As Collection, ByVal lngLower As Integer, ByVal lngUpper As Integer, Optional ByRef blnCasesensitive As Boolean = True)

        Dim lngFirst As Integer
        Dim lngLast As Integer
        Dim objBoundary As Object

        lngFirst = lngLower
        lngLast = lngUpper
        ' The pivot is held as an object reference and its Name is read at each comparison, so the
        ' pivot object may move during swaps without changing the value being compared.
        objBoundary = colItems((lngLower + lngUpper) / 2)

        Do While lngFirst <= lngLast

            If blnCasesensitive Then

                Do While colItems(lngFirst).Name < objBoundary.Name And lngFirst < lngUpper
                    lngFirst = lngFirst + 1
                Loop

                Do While objBoundary.Name < colItems(lngLast).Name And lngLast > lngLower
                    lngLast = lngLast - 1
                Loop

            Else

                ' Appending an empty string turns a Nothing name into "" before UCase, so items
                ' without a name sort first rather than failing.
                Do While UCase(colItems(lngFirst).Name & "") < UCase(objBoundary.Name & "") And lngFirst < lngUpper
                    lngFirst = lngFirst + 1
                Loop

                Do While UCase(objBoundary.Name & "") < UCase(colItems(lngLast).Name & "") And lngLast > lngLower
                    lngLast = lngLast - 1
                Loop

            End If

            If lngFirst <= lngLast Then

                SwapItemsInCollection(colItems, lngFirst, lngLast)

                lngFirst = lngFirst + 1
                lngLast = lngLast - 1

            End If

        Loop

        If lngLower < lngLast Then SortCollection1(colItems, lngLower, lngLast, blnCasesensitive)
        If lngFirst < lngUpper Then SortCollection1(colItems, lngFirst, lngUpper, blnCasesensitive)

    End Sub

    ''' <summary>
    ''' Removes from the last index down to 1 so each index still exists when it is removed.
    ''' Removing upward from 1 would skip items as later ones shift down. An empty collection runs
    ''' no iterations.
    ''' </summary>
    Public Sub ClearCollection(ByRef col As collection)
        Dim i as Integer
        Dim j as Integer = col.Count()
        For i = j To 1 Step -1
            col.Remove(i)
        Next i
    End Sub

    ''' <summary>
    ''' Returns True when the file passes IsValidPNFile, or when the user answers Yes to the modal
    ''' drill-down prompt; answering No gives False.
    ''' </summary>
    Public Function VerifyFile(ByVal strFileName As String) As Boolean

        If IsValidPNFile(strFileName) Then
            Return True
        Else
            If MsgBox(strFileName & " does not appear to be a Process Navigator document. Are you sure you wish to drill down to this document?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Process Navigator") = MsgBoxResult.Yes Then Return True Else Return False
        End If

    End Function

    ''' <summary>
    ''' The extension check ignores case, and only .vdx, .vsdm and .vsdx can pass, so "Map.vsd"
    ''' gives False. A path with an accepted extension that does not exist returns True, since only
    ''' the type matters here. An existing file already loaded in the model as a map, process
    ''' hierarchy or planning chart returns True without being opened. Otherwise an HTTP path is
    ''' converted to its UNC equivalent, and the file is opened read-only to ask whether its
    ''' solution XML marks it as a navigator document.
    ''' </summary>
    Public Function IsValidPNFile(ByVal strFileName As String) As Boolean

        Select Case UCase(FileSupport.GetExtension(strFileName))

            Case "VDX", _
                 "VSDM", _
                 "VSDX"

                'Check that file exists
                If FileSupport.FileExists(strFileName) Then

                    'Check whether the process navigator map is loaded or is the current process hierarchy or planning chart

                    If gProcessModel.Maps.IsLoaded(strFileName) OrElse gProcessModel.ProcessHierarchies.IsLoaded(strFileName) OrElse _
                       gProcessModel.PlanningCharts.IsLoaded(strFileName) Then

                        Return True

                    Else

                        If FileSupport.IsHTTPPath(strFileName) Then
                            strFileName = FileSupport.GetEquivalentUNCPath(strFileName)
                        End If

                        ' The Using block disposes the file interface even though the Return
                        ' leaves from inside it.
                        Using sxfi As DataAccess.VisioFileInterface.SolutionXmlFileInterface = DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strFileName, IO.FileAccess.Read, False)

                            Return sxfi.IsProcessNavigatorFile

                        End Using

                    End If

                Else

                    'Ignore this - the main thing is whether it's a map of some type
                    Return True

                End If

            Case Else

                'Doesn't appear to be a drawing file
                Return False

        End Select

    End Function


    Public Function GetValidCustomPropertyValue(ByVal strText As String) As String
        Dim strResult As String
        ' Doubles each double quote, as a quoted string literal needs: a"b becomes a""b.
        strResult = Replace(strText, """", """""", , , CompareMethod.Text)
        Return strResult
    End Function


    ''' <summary>
    ''' Joins the folder, the subfolder and the fixed file name data.xml through
    ''' GetVisioSubFolderFile.
    ''' </summary>
    Public Function GetDataXMLFile(ByVal strFolder As String, ByVal strSubFolder As String) As String

        Return GetVisioSubFolderFile(strFolder, strSubFolder, "data.xml")

    End Function

    Public Function GetVisioSubFolderFile(ByVal strFolder As String, ByVal strSubFolder As String, ByVal strFile As String) As String

        Dim strResult As String

        strFolder = FileSupport.EnsurePathWithTrailingSlash(strFolder)
        ' Leading backslashes are trimmed from the subfolder so that joining it to the slashed
        ' folder leaves one separator: "C:\maps\" with "\pages\" and "data.xml" gives
        ' "C:\maps\pages\data.xml".
        strSubFolder = strSubFolder.TrimStart("\"c)
        strSubFolder = strFolder & strSubFolder
        strSubFolder = FileSupport.EnsurePathWithTrailingSlash(strSubFolder)

        strResult = strSubFolder & strFile

        Return strResult

    End Function

    ''' <summary>
    ''' Builds the HTML file name for one page of a target map. An ArgumentException from slashing
    ''' the target root is rethrown as HTMLTargetNotSpecifiedException, with the original kept as
    ''' the inner exception. The folder part is added only when the map's path contains the server
    ''' map store of the source root, compared without case. Otherwise the folder part stays
    ''' Nothing, which concatenates as empty, so the result is just the base name plus ".html".
    ''' </summary>
    Public Function GetHTMLFileNameFromVSD(ByVal strSourceMultiMapRoot As String, ByVal strTargetRoot As String, ByVal strTargetMapFullPathAndFileName As String, ByVal strTargetMapPageName As String) As String

        Dim strResult As String = Nothing

        Dim strTargetMapFileFolder As String
        strTargetMapFileFolder = FileSupport.GetPath(strTargetMapFullPathAndFileName)
        strTargetMapFileFolder = FileSupport.EnsurePathWithTrailingSlash(strTargetMapFileFolder)

        strSourceMultiMapRoot = FileSupport.EnsurePathWithTrailingSlash(strSourceMultiMapRoot)
        Dim strTargetFolderComponent As String
        Try
            strTargetRoot = FileSupport.EnsurePathWithTrailingSlash(strTargetRoot)
        Catch ex As ArgumentException
            Dim strMessage As String
            strMessage = "The HTML Export Target has not been specified."
            Throw New HTMLTargetNotSpecifiedException(strMessage, ex)
        End Try

        If (strTargetMapFullPathAndFileName.ToLower().Contains(ProcessNavigatorSupport.GetServerMapStore(strSourceMultiMapRoot).ToLower())) Then
            strTargetFolderComponent = ProcessNavigatorSupport.GetHTMLFolderComponent(strSourceMultiMapRoot, strTargetRoot, strTargetMapFullPathAndFileName)
        End If

        Dim strBaseFileName As String = ProcessNavigatorSupport.GetHTMLBaseFileNameComponent(strTargetMapFullPathAndFileName, strTargetMapPageName )

        Dim strFullFileName As String = strTargetFolderComponent & strBaseFileName & ".html"

        ' If any forward slash appears, the whole name is treated as URL-style and every backslash
        ' becomes a forward slash: "pages/sub\Map.html" becomes "pages/sub/Map.html". A name with
        ' only backslashes is left as built.
        If strFullFileName.Contains("/")
            strResult = strFullFileName.Replace("\", "/")
        Else
            strResult = strFullFileName
        End If

        Return strResult

    End Function

    Friend Function GetPNFileName(ByVal strFileName As String) As String

        Dim strUNCPath As String

        ' The UNC form is preferred; when the helper returns an empty string, the name is returned
        ' as given.
        strUNCPath = FileSupport.GetEquivalentUNCPath(strFileName)

        Dim strResult As String

        If strUNCPath = "" Then

            strResult = strFileName

        Else

            strResult = strUNCPath

        End If

        Return strResult

    End Function


    'Open resources by id or name.  
    'This shouldnt be used if stored in assembly but is fine if stored as file.   

    Public Function GetResourceString(ByVal intID As Integer) As String

        ' Looks up the string named "str" followed by the ID, so ID 101 reads resource str101,
        ' from a resource manager created anew on each call. The literal two-character sequences
        ' \n and \t in the stored text are then turned into a newline and a tab, matched
        ' case-sensitively.
        Dim strResult As String
        Dim oRM As ResourceManager
        Dim strID As String

        'Create a resource manager to retrieve resources. 
        oRM = New ResourceManager(App.ResourceBaseName, _
                Assembly.GetExecutingAssembly())

        strID = "str" & intID

        'Returns any strings stored in the resx files 
        strResult = oRM.GetString(strID)

        'Replace escaped characters with their proper equivalents
        strResult = Replace(strResult, "\n", vbNewLine, , , CompareMethod.Binary)
        strResult = Replace(strResult, "\t", vbTab, , , CompareMethod.Binary)

        Return strResult

    End Function

    ''' <summary>
    ''' Bitmap resources are named "bmp" plus the ID, so 5 reads bmp5. GetObject returns Nothing for
    ''' a missing name, which DirectCast passes through, and a resource of another type throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer) As Bitmap

        Dim oRM As ResourceManager
        Dim strID As String
        Dim imageData As Object
        Dim bmp As Bitmap

        oRM = New ResourceManager(App.ResourceBaseName, _
                Assembly.GetExecutingAssembly())

        strID = "bmp" & intID

        imageData = oRM.GetObject(strID)
        bmp = DirectCast(imageData, Global.System.Drawing.Bitmap)

        Return bmp

    End Function

    ''' <summary>
    ''' Same lookup as the one-argument overload. When blnTransparency is True, magenta pixels are
    ''' made transparent on the returned bitmap, and a missing resource then throws a
    ''' NullReferenceException at MakeTransparent.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer, ByVal blnTransparency As Boolean) As Bitmap

        Dim oRM As ResourceManager
        Dim strID As String
        Dim imageData As Object
        Dim bmp As Bitmap

        oRM = New ResourceManager(App.ResourceBaseName, _
                Assembly.GetExecutingAssembly())

        strID = "bmp" & intID

        imageData = oRM.GetObject(strID)
        bmp = DirectCast(imageData, Global.System.Drawing.Bitmap)

        If blnTransparency Then bmp.MakeTransparent(Color.Magenta)

        Return bmp

    End Function

    ''' <summary>
    ''' Same again with a colour chosen by the caller; colourTransparency is ignored when
    ''' blnTransparency is False.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer, ByVal blnTransparency As Boolean, ByVal colourTransparency As Color) As Bitmap

        Dim oRM As ResourceManager
        Dim strID As String
        Dim imageData As Object
        Dim bmp As Bitmap

        oRM = New ResourceManager(App.ResourceBaseName, _
                Assembly.GetExecutingAssembly())

        strID = "bmp" & intID

        imageData = oRM.GetObject(strID)
        bmp = DirectCast(imageData, Global.System.Drawing.Bitmap)

        If blnTransparency Then bmp.MakeTransparent(colourTransparency)

        Return bmp

    End Function


    ''' <summary>
    ''' Icon resources are named "ico" plus the ID and follow the same lookup and cast rules as the
    ''' bitmaps.
    ''' </summary>
    Public Function GetResourceIcon(ByVal intID As Integer) As Icon

        Dim strID As String
        Dim oRM As ResourceManager
        Dim icoResult As Icon

        oRM = New ResourceManager(App.ResourceBaseName, _
                Assembly.GetExecutingAssembly())

        strID = "ico" & intID

        icoResult = DirectCast(oRM.GetObject(strID), Icon)

        Return icoResult

    End Function

    ''' <summary>
    ''' HTML-encodes the text, then replaces character code 14, which HtmlEncode leaves as is, with
    ''' the numeric reference &amp;#xE00E;. HTMLDecodeString has no step for that reference, and
    ''' HtmlDecode turns it into the character U+E00E.
    ''' </summary>
    Public Function HTMLEncodeString(ByVal strString As String) As String

        Dim strResult As String

        Dim buildString As New System.text.StringBuilder(HttpUtility.HtmlEncode(strString))
        buildString.Replace(Chr(14).ToString(), "&#xE00E;")
        strResult = buildString.ToString()


        Return strResult

    End Function

    Public Function HTMLDecodeString(ByVal strString As String) As String

        Dim strResult As String

        Dim buildString As New System.Text.StringBuilder(strString)
        ' The marker becomes U+2028, the Unicode line separator, only with its surrounding spaces;
        ' the bare word stays in the text. This runs before HtmlDecode, so an entity-encoded
        ' marker is not matched.
        buildString.Replace(" trEncodeShiftReturn ", CStr(ChrW(&H2028)))

        strResult = HttpUtility.HtmlDecode(buildString.ToString())

        Return strResult

    End Function


    ''' <summary>
    ''' Returns one element followed by a newline. VB string comparison treats an empty string as
    ''' equal to Nothing, so both give the self-closing form: ("Name", "") gives &lt;Name/&gt;.
    ''' Otherwise the value passes through HTMLEncodeString, so ("Name", "A&amp;B") gives
    ''' &lt;Name&gt;A&amp;amp;B&lt;/Name&gt;. The element name is written unencoded.
    ''' </summary>
    Public Function GetXMLElement(ByVal strElementName As String, ByVal strElementValue As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        If strElementValue = Nothing Then

            strBuffer.Append("<")
            strBuffer.Append(strElementName)
            strBuffer.Append("/>")

        Else

            strBuffer.Append("<")
            strBuffer.Append(strElementName)
            strBuffer.Append(">")
            strBuffer.Append(HTMLEncodeString(strElementValue))
            strBuffer.Append("</")
            strBuffer.Append(strElementName)
            strBuffer.Append(">")

        End If

        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function

    ''' <summary>
    ''' Like GetXMLElement, but while WithAttributes is True the start tag carries one attribute,
    ''' quoted and not encoded: ("Step", "x", "ID", "7") gives &lt;Step ID="7"&gt;x&lt;/Step&gt;.
    ''' With the flag False, both attribute arguments are ignored.
    ''' </summary>
    Public Function GetXMLElementWithAttributes(ByVal strElementName As String, ByVal strElementValue As String, ByVal strAttName As String, ByVal strAttValue As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        If strElementValue = Nothing Then

            strBuffer.Append("<")
             If WithAttributes Then
                strBuffer.Append(strElementName & " " & strAttName & "=" & """" & strAttValue & """")
            Else

                strBuffer.Append(strElementName )
            End If


            strBuffer.Append("/>")

        Else

            strBuffer.Append("<")
             If WithAttributes Then
                strBuffer.Append(strElementName  & " " & strAttName & "=" & """" & strAttValue & """" )
            Else

                strBuffer.Append(strElementName)
            End If

            strBuffer.Append(">")
            strBuffer.Append(HTMLEncodeString(strElementValue))
            strBuffer.Append("</")
            strBuffer.Append(strElementName)
            strBuffer.Append(">")

        End If

        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function


    ''' <summary>
    ''' Writes only the start tag and a newline; GetXMLElementClose writes the matching end tag.
    ''' </summary>
    Public Function GetXMLElementOpen(ByVal strElementName As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        strBuffer.Append("<")
        strBuffer.Append(strElementName)
        strBuffer.Append(">")
        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function

    Public Function GetXMLElementOpenWithAttributes(ByVal strElementName As String, ByVal strAttName As String, ByVal strAttValue As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        ' The attribute names UniqueID and Name are written as MR instead, so ("Map", "Name", "X")
        ' gives <Map MR="X"> while WithAttributes is True. With the flag False, the tag has no
        ' attribute and the rename has no effect. The other attribute builders write strAttName
        ' unchanged.
        If strAttName="UniqueID" OR strAttName="Name"
            strAttName="MR"
        End If

        strBuffer.Append("<")
        If WithAttributes Then
            strBuffer.Append(strElementName & " " & strAttName & "=" & """" & strAttValue & """")
        Else
            strBuffer.Append(strElementName)
        End If
        strBuffer.Append(">")
        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function

    Public Function GetXMLElementClose(ByVal strElementName As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        strBuffer.Append("</")
        strBuffer.Append(strElementName)
        strBuffer.Append(">")
        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function

    ''' <summary>
    ''' Self-closing element with no content, such as &lt;Pages/&gt;, followed by a newline.
    ''' </summary>
    Public Function GetXMLElementEmpty(ByVal strElementName As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        strBuffer.Append("<")
        strBuffer.Append(strElementName)
        strBuffer.Append("/>")
        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function

    ''' <summary>
    ''' Self-closing element carrying one quoted, unencoded attribute only while WithAttributes is
    ''' True, giving &lt;Shape ID="3"/&gt;; otherwise it gives &lt;Shape/&gt;.
    ''' </summary>
    Public Function GetXMLElementEmptyWithAttributes(ByVal strElementName As String, ByVal strAttName As String, ByVal strAttValue As String) As String

        Dim strBuffer As New System.Text.StringBuilder

        strBuffer.Append("<")
        If WithAttributes Then
            strBuffer.Append(strElementName & " " & strAttName & "=" & """" & strAttValue & """")
        Else
            strBuffer.Append(strElementName)
        End If
        strBuffer.Append("/>")
        strBuffer.AppendLine()

        Return strBuffer.ToString()

    End Function


    ''' <summary>
    ''' Handles a map whose file was locked. The map is removed from the model's map list by full
    ''' path and marked trInvalidMap. An anticipated exception is then raised with a message naming
    ''' the running operation, plus the IO error text. The removal happens first, so the map is
    ''' already gone from the model when the event is raised. An operation not listed leaves the
    ''' message as Nothing, and that is still raised.
    ''' </summary>
    Friend Sub ProcessLockedFileException(ByVal objMap As Map, ByVal intAEFunctionality As AssemblyConstants.enumAEFunctionality, ByVal ex As IOException)

        Dim strResolution As String
        strResolution = Environment.NewLine & "Check that the map isn't in use elsewhere, for instance, already open in Visio."

        ' strEnd1 ends a sentence whose quoted path was already closed; strEnd2 also closes the
        ' quote, for sentences that end on the path. Both append the advice line.
        Dim strEnd1 As String = "." & strResolution
        Dim strEnd2 As String = """." & strResolution
        Dim strMessage As String = Nothing

        gProcessModel.Maps.Delete (objMap.FullPathAndFileName)

        objMap.LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trInvalidMap

        Select Case intAEFunctionality

            Case AssemblyConstants.enumAEFunctionality.trExportToDatabase

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the database export" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trExportToXMLCatalogue

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the XML catalogue" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trExportToXMLHierarchy

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the XML hierarchy" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trGenerateNextLevel

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the next level" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trGenerateProcessHierarchy

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the process hierarchy" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trGeneratePlanningChart

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the planning chart" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trReports

                strMessage = "The map """ & objMap.FullPathAndFileName & """ could not be included in the report" & strEnd1

            Case AssemblyConstants.enumAEFunctionality.trFormatShapes

                strMessage = "Could not format Shapes for the map """ & objMap.FullPathAndFileName & strEnd2

            Case AssemblyConstants.enumAEFunctionality.trRefreshOffPageConnectors

                strMessage = "Could not refresh Off-Page Connectors for the map """ & objMap.FullPathAndFileName & strEnd2

            Case AssemblyConstants.enumAEFunctionality.trReplaceHyperlink

                strMessage = "Could not replace hyperlinks for the map """ & objMap.FullPathAndFileName & strEnd2

        End Select

        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString (strMessage, ex.Message)

    End Sub

    Friend Function UseVisioXMLNamespace(ByVal strXPathString As String) As String

        Dim strResult As String

        strResult = strXPathString

        ' The first step gets the prefix unless the path is absolute or starts with an attribute:
        ' "Shapes/Shape" becomes "visio:Shapes/visio:Shape", while "@ID" is left as is.
        If Not strResult.StartsWith("@") AndAlso Not strResult.StartsWith("/") Then
            strResult = "visio" & ":" & strResult
        End If

        ' Puts the "visio:" prefix on every step and on every predicate that starts with an
        ' element. Attribute steps are then put back, so "Shapes/Shape[@ID]" becomes
        ' "visio:Shapes/visio:Shape[@ID]" and "Shape[Name='x']" becomes
        ' "visio:Shape[visio:Name='x']". Every "/", and every "[" before an element name, is
        ' rewritten, even inside quoted literals. The caller's namespace manager must define
        ' the "visio" prefix.
        strResult = strResult.Replace("/", "/" & "visio" & ":")

        ' A "/" before "@" was prefixed by the previous replace, so "Shape/@ID" had become
        ' "visio:Shape/visio:@ID"; this turns it back into "visio:Shape/@ID".
        strResult = strResult.Replace("/" & "visio" & ":" & "@", "/@")
        ' The lookahead only prefixes a predicate that opens with a name not followed by "(".
        ' "Shape[1]" and "Shape[last()]" keep their predicates unchanged, because a number is not
        ' a name and last is a function call.
        strResult = System.Text.RegularExpressions.Regex.Replace(strResult, "\[(?=[A-Za-z_][\w.-]*(?![\w.-]|\s*\())", "[" & "visio:")
        strResult = strResult.Replace("[" & "visio:" & "@", "[@")

        Return strResult

    End Function

    ''' <summary>
    ''' Decides whether two deliverables link across pages under the given link type: by name, by
    ''' the OFFPAGELINKREFERENCE property, or by either when both are allowed. A link type not
    ''' listed gives False. Both helpers treat blank values as never matching.
    ''' </summary>
    Friend Function AreDeliverablesLinked(ByVal objDeliverable1 As Deliverable, ByVal objDeliverable2 As Deliverable, ByVal intOPCLinkType As ProcessNavigatorConstants.enumOPCLinkType) As Boolean

        Dim blnResult As Boolean = False

        Select Case intOPCLinkType
            Case ProcessNavigatorConstants.enumOPCLinkType.trNameOnly

                blnResult = NameMatch(objDeliverable1, objDeliverable2)

            Case ProcessNavigatorConstants.enumOPCLinkType.trPropertyOnly

                blnResult = PropertyMatch(objDeliverable1, objDeliverable2)

            Case ProcessNavigatorConstants.enumOPCLinkType.trBothNameAndProperty

                If NameMatch(objDeliverable1, objDeliverable2) OrElse _
                   PropertyMatch(objDeliverable1, objDeliverable2) Then

                    blnResult = True

                End If

        End Select

        Return blnResult

    End Function

    ''' <summary>
    ''' Compares names without regard to case: "Invoice" and "INVOICE" match, while two blank names
    ''' do not, so unnamed deliverables never link by name. A Nothing name throws on ToUpper.
    ''' </summary>
    Private Function NameMatch(ByVal objDeliverable1 As Deliverable, ByVal objDeliverable2 As Deliverable) As Boolean

        Dim strName1 As String = objDeliverable1.Name.ToUpper
        Dim strName2 As String = objDeliverable2.Name.ToUpper

        Dim blnResult As Boolean = False

        If strName1 = strName2 Then

            If strName1 <> "" AndAlso _
               strName2 <> "" Then

                blnResult = True

            End If

        End If

        Return blnResult

    End Function

    ''' <summary>
    ''' Applies the same rule to the OFFPAGELINKREFERENCE property value of both deliverables: equal
    ''' after upper-casing and not blank.
    ''' </summary>
    Private Function PropertyMatch(ByVal objDeliverable1 As Deliverable, ByVal objDeliverable2 As Deliverable) As Boolean

        Dim strRef1 As String = objDeliverable1.Properties("OFFPAGELINKREFERENCE").Value.ToUpper
        Dim strRef2 As String = objDeliverable2.Properties("OFFPAGELINKREFERENCE").Value.ToUpper

        Dim blnResult As Boolean = False

        If strRef1 = strRef2 Then

            If strRef1 <> "" And strRef2 <> "" Then

                blnResult = True

            End If

        End If

        Return blnResult

    End Function

    ''' <summary>
    ''' Filters deliverables before linking. Only internal deliverables connected as an input or an
    ''' output qualify, and then only when a field that the model's link type compares is non-blank.
    ''' This mirrors the blank rule of NameMatch and PropertyMatch, so a deliverable rejected for
    ''' blank fields could never link under that link type anyway. Example: under
    ''' trBothNameAndProperty, a deliverable with a blank name but reference "R1" qualifies.
    ''' </summary>
    Friend Function DeliverableQualifiesForOPCProcessing(ByVal objDeliverable As Deliverable) As Boolean

        Dim blnResult As Boolean = False

        If objDeliverable.InternalStatus = Deliverable.trInternalStatus.trInternal Then

            Select Case objDeliverable.ConnectedStatus

                Case Deliverable.trConnectedStatus.trInput, _
                     Deliverable.trConnectedStatus.trOutput

                    Dim intLinkType As ProcessNavigatorConstants.enumOPCLinkType
                    Dim blnNameNonBlank As Boolean
                    Dim blnPropertyNonBlank As Boolean

                    intLinkType = gProcessModel.OPCLinkType
                    blnNameNonBlank = objDeliverable.Name <> ""
                    blnPropertyNonBlank = objDeliverable.Properties("OFFPAGELINKREFERENCE").Value <> ""

                    Select Case intLinkType

                        Case ProcessNavigatorConstants.enumOPCLinkType.trNameOnly

                            If blnNameNonBlank Then blnResult = True

                        Case ProcessNavigatorConstants.enumOPCLinkType.trPropertyOnly

                            If blnPropertyNonBlank Then blnResult = True

                        Case ProcessNavigatorConstants.enumOPCLinkType.trBothNameAndProperty

                            If blnNameNonBlank OrElse blnPropertyNonBlank Then blnResult = True

                    End Select

            End Select

        End If

        Return blnResult

    End Function

    ''' <summary>
    ''' Calls visreg.vaoGetObject and retries it at most once. The first COMException with error
    ''' code -2147418111 in normal run mode is reported through the model's progress events, and the
    ''' loop calls again. In any other run mode that exception is rethrown. Any other error code, or
    ''' a second COMException of any kind, is rethrown because intErrNum is already 1. Exceptions
    ''' that are not COMException pass straight out.
    ''' </summary>
    Friend Function vaoGetObjectWrapper() As Short

        Dim intResult As Short
        Dim intErrNum As Integer

        Dim blnCompleted As Boolean = False

        Do While Not blnCompleted
            Try

                intResult = visreg.vaoGetObject()
                blnCompleted = True

            Catch ex As  system.Runtime.InteropServices.COMException

                If intErrNum = 0 Then

                    intErrNum = intErrNum + 1

                    Select Case ex.ErrorCode

                        Case -2147418111

                            Dim blnResult As Boolean

                            ' blnResult marks the rethrow case; it stays False in normal mode, so
                            ' blnCompleted stays False and the call is repeated.
                            If ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trNormal Then

                                Dim strMessage As String

                                strMessage = "Visio doesn't appear to be responding." & vbNewLine & _
                                             "Check whether Visio is already open, and close any open Visio dialogs. Then click OK to continue."

                                gProcessModel.EventProgress.ReportEvent(strMessage, ProcessNavigatorConstants.enumMessageType.trException)
                                blnCompleted = False

                            Else

                                blnResult = True

                            End If

                            If blnResult Then
                                Throw ex
                            End If

                        Case Else

                            Throw ex

                    End Select

                Else

                    Throw ex

                End If

            End Try
        Loop

        Return intResult

    End Function


    'TEMPORARY code to replace the VBA in the loaded stencil
    Friend Sub UpgradeVBA(ByVal docObj As Visio.Document)
        ' Replaces the code in the document's ThisDocument VBA module with the HTML-decoded text
        ' of resource VBACODE, unless VBAVersion already reads "2.14". The first declaration line
        ' containing 'Key is kept and put back below the new code's 'Version line. The Saved flag
        ' is restored at the end, so the swap alone does not leave the document marked as changed.
        ' The resource is read and decoded before the version check, so that happens on every
        ' call.
        Const VBA_ONE_RESOURCE_NAME As String = "VBACODE"
        Const VBCOMMENT_STRING As String = "'"

        Dim strDeclarationLines As String = Nothing
        Dim oRM As ResourceManager
        Dim strCurrentVersion As String
        Dim objProjectObject As Object
        Dim colVBComps As Object
        Dim objModule As Object
        Dim intLineNumber As Integer
        Dim blnDeclarationsVersionFound As Boolean
        Dim blnDocumentSavedState As Boolean

        'Create a resource manager to retrieve resources. 
        oRM = New ResourceManager(App.ResourceBaseName, _
                        Assembly.GetExecutingAssembly())


        'Get the VBA code module from resource because
        'Visio forms might break otherwise.
        Dim VBCodeString As String = System.Web.HttpUtility.HTMLDecode(oRM.GetString(VBA_ONE_RESOURCE_NAME))

        strCurrentVersion = VBAVersion(docObj)

        'Upgrade only if needed
        If strCurrentVersion = "2.14" Then
            Exit Sub
        End If

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading VBA", ProcessNavigatorConstants.MessageStatus.trMedium )

        'Save current state
        blnDocumentSavedState = docObj.Saved

        'Add the code
        objProjectObject = docObj.VBProject
        colVBComps = objProjectObject.VBComponents("ThisDocument")
        objModule = colVBComps.CodeModule

        'Find the '''Key=ThisDocument''' comment
        intLineNumber = 1

        ' Scans only the declarations section, the lines before the first procedure, and stops at
        ' the first line containing 'Key, compared without case; intLineNumber then points at that
        ' line.
        While Not (intLineNumber > objModule.CountOfDeclarationLines Or _
              blnDeclarationsVersionFound)

            If InStr(1, objModule.Lines(intLineNumber, 1), VBCOMMENT_STRING & "Key", CompareMethod.Text) > 0 Then
                blnDeclarationsVersionFound = True
            Else
                intLineNumber = intLineNumber + 1
            End If

        End While

        If blnDeclarationsVersionFound Then
            'Grab the current declaration text (to insert it later back into the module)
            strDeclarationLines = objModule.Lines(intLineNumber, 1)
        End If

        With objModule
            'Delete all contents in code module
            .DeleteLines(1, .CountOfLines)

            'Add the ThisDocument.VBCode string.
            'It works on a document-module and holds extensive
            'code, which would have to be added by hand otherwise. But you can only reassign it
            'during runtime, so you have to avoid executing it in a normal document
            .AddFromString(VBCodeString)
        End With

        'Add the declaration version lines
        If strDeclarationLines <> "" Then

            intLineNumber = 1
            blnDeclarationsVersionFound = False

            ' Searches the new code's declarations for 'Version in the same way, so a Version line
            ' at 2 puts the kept Key line at 3.
            While Not (intLineNumber > objModule.CountOfDeclarationLines Or _
                  blnDeclarationsVersionFound)

                If InStr(1, objModule.Lines(intLineNumber, 1), VBCOMMENT_STRING & "Version", CompareMethod.Text) > 0 Then
                    blnDeclarationsVersionFound = True
                Else
                    intLineNumber = intLineNumber + 1
                End If

            End While

            'Version line not found, placing it as the first line
            If Not blnDeclarationsVersionFound Then intLineNumber = 1

            objModule.InsertLines(intLineNumber + 1, strDeclarationLines)
        End If

        'Restore previous saved state
        docObj.Saved = blnDocumentSavedState

    End Sub


    'Check the current vba Version
    Private Function VBAVersion(ByVal docObj As Visio.Document) As String
        ' Reads the version from the ThisDocument module. The first line containing "Version = ",
        ' matched case-sensitively, is split on " = " and its second part is returned, so 'Version
        ' = 2.14 gives "2.14". Any exception is swallowed and "0" is returned, as it is when no
        ' line matches. Both results differ from the target in UpgradeVBA, so such documents go on
        ' to be upgraded.
        Const VXEOL_STRING As String = vbCrLf
        Dim objProjectObject As Object
        Dim colVBComps As Object
        Dim objModule As Object
        Dim strTmp As String
        Dim arrVersion() As String
        Dim blnVersionFound As Boolean
        Dim intLineNumber As Integer
        Dim intIntFound As Integer
        Dim strResult As String = "0"

        Try

            objProjectObject = docObj.VBProject
            colVBComps = objProjectObject.VBComponents("ThisDocument")
            objModule = colVBComps.CodeModule
            intLineNumber = 1

            While Not (intLineNumber > objModule.CountOfLines Or blnVersionFound)

                ' Lines returns up to 20 lines joined by CRLF, and cutting at the first CRLF
                ' leaves just line n, so each pass tests one line.
                strTmp = objModule.Lines(intLineNumber, 20)
                intIntFound = InStr(1, strTmp, VXEOL_STRING,  vbTextCompare)

                If intIntFound Then
                    strTmp = Left(strTmp, intIntFound - 1)
                End If

                If InStr(1, strTmp, "Version = ", vbBinaryCompare) Then
                    ' Only the part between the first and second " = " is kept, so a line "x = 1 =
                    ' 2" gives "1".
                    arrVersion = Split(strTmp, " = ", , vbTextCompare)
                    strResult = arrVersion(1)
                    blnVersionFound = True
                End If

                intLineNumber = intLineNumber + 1

            End While

        Catch ex As Exception
        End Try

        'Set results
        Return strResult

    End Function

#End Region 'Functions and procedures

End Module

''' <summary>
''' The solution-XML document type as the product's enum, for 001 and 012 alike.
''' </summary>
Public Module SolutionXmlFileInterfaceExtensions
    ''' <summary>
    ''' The document type named by the first element of a file's solution XML.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PNDocumentType(ByVal objSolutionXmlFileInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface) As ProcessNavigatorConstants.enumPNDocumentType
        ' Maps the document-type constants of the solution XML interface onto the enum; any other
        ' string gives trUnknown instead of throwing.
        Select Case objSolutionXmlFileInterface.PNDocumentTypeString
            Case Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface.PN_DOCUMENT_TYPE_MAP
                Return ProcessNavigatorConstants.enumPNDocumentType.trMap
            Case Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface.PN_DOCUMENT_TYPE_PROCESSHIERARCHY
                Return ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
            Case Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface.PN_DOCUMENT_TYPE_PLANNINGCHART
                Return ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
            Case Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface.PN_DOCUMENT_TYPE_E2EDIAGRAM
                Return ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
            Case Else
                Return ProcessNavigatorConstants.enumPNDocumentType.trUnknown
        End Select
    End Function
End Module
