' Builds the pieces of an HTML report and manages its file: it picks a date-stamped path in a
' registry-configured reports folder, writes a header with a stylesheet link and an embedded
' VBScript that opens a Visio map at a given page, and turns elements and property values into
' links, click handlers and display text. The chosen path is kept in ReportFileName, which
' GetHeader, DisplayReport and CancelReport all read, so a constructor or GetFileName must set it
' before those run. Report items can be put in order in place by a quicksort over a 1-based
' Collection, using a level, name and page-URL comparison that only report IDs 2009 and 2010
' define. Option Strict Off lets element members such as ParentMap and MapPage be called late
' bound on plain Object values.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Helper

Friend Class clsReportGenerator

    Private Const c_mstrModuleName As String = "clsReportGenerator"

    ''' <summary>
    ''' Registry key under HKEY_CURRENT_USER that holds both the "Reports" folder value and the
    ''' "Save Reports" flag read by GetReportsFolder.
    ''' </summary>
    Private Const c_mstrReportsFolderKey As String = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"
    Private Const c_mstrReportsFolderValueName As String = "Reports"

    'Constants defining the indexes of the fields in the recordset
    Private Const c_mlngFieldPropertyName As Integer = 0
    Private Const c_mlngFieldPropertyCaption As Integer = 1
    Private Const c_mlngFieldReportType As Integer = 2
    Private Const c_mstrFieldPropertyName As String = "PropertyName"
    Private Const c_mstrFieldPropertyCaption As String = "PropertyCaption"
    Private Const c_mstrFieldReportType As String = "ReportType"
    Private Const c_mstrPropertyDescription As String = "Description"
    Private Const c_mstrPropertyTotalEffort As String = "TotalEffort"
    Private Const c_mstrPropertyTotalCost As String = "TotalCost"
    Private Const c_mstrPropertyErrors As String = "Errors"
    Private Const c_mstrPropertyComplaints As String = "Complaints"
    Private Const c_mstrPropertyLapsedTime As String = "LapsedTime"
    Private Const c_mstrPropertyPeople As String = "People"
    Private Const c_mstrPropertyHSInvolvesChildren As String = "HSInvolvesChildren"
    Private Const c_mstrPropertyHSInvolvesAnimals As String = "HSInvolvesAnimals"
    Private Const c_mstrPropertyHSInvolvesPublic As String = "HSInvolvesPublic"
    Private Const c_mstrPropertyHSInvolvesHazEnv As String = "HSInvolvesHazEnv"
    Private Const c_mstrPropertyHSInvolvesHazSub As String = "HSInvolvesHazSub"
    Private Const c_mstrPropertyHSInvolvesOtherRisk As String = "HSInvolvesOtherRisk"
    Private Const c_mstrPropertyHSDescription As String = "HSDescription"
    Private Const c_mstrPropertyHSDiscuss As String = "HSDiscuss"
    Private Const c_mstrPropertyCONMoneyDepartments As String = "CONMoneyDepartments"
    Private Const c_mstrPropertyCONMoneySuppliers As String = "CONMoneySuppliers"
    Private Const c_mstrPropertyCONMoneyStaff As String = "CONMoneyStaff"
    Private Const c_mstrPropertyCONMoneyAnyoneElse As String = "CONMoneyAnyoneElse"
    Private Const c_mstrPropertyCONMoneyDescription As String = "CONMoneyDescription"
    Private Const c_mstrPropertyCONCheckingProcess As String = "CONCheckingProcess"
    Private Const c_mstrPropertyCONAuthorisingProcess As String = "CONAuthorisingProcess"
    Private Const c_mstrPropertyINDInvolvesManual As String = "INDInvolvesManual"
    Private Const c_mstrPropertyINDInvolvesConversion As String = "INDInvolvesConversion"
    Private Const c_mstrPropertyINDInvolvesHandovers As String = "INDInvolvesHandovers"
    Private Const c_mstrPropertyINDInvolvesDescription As String = "INDInvolvesDescription"
    Private Const c_mstrPropertyINDIsTRM As String = "INDIsTRM"
    Private Const c_mstrPropertyINDTRMDescription As String = "INDTRMDescription"
    Private Const c_mstrPropertyOPPImprove1 As String = "OPPImprove1"
    Private Const c_mstrPropertyOPPImprove2 As String = "OPPImprove2"
    Private Const c_mstrPropertyOPPImprove3 As String = "OPPImprove3"
    Private Const c_mstrPropertyOPPDiscuss As String = "OPPDiscuss"
    Private Const c_mstrPropertyQuality As String = "Quality"
    Private Const c_mstrPropertyImproved As String = "Improved"
    Private Const c_mstrPropertyImprovedHow As String = "ImprovedHow"
    Private Const c_mstrPropertyOnTime As String = "OnTime"
    Private Const c_mstrPropertyReduced As String = "Reduced"
    Private Const c_mstrPropertyReducedHow As String = "ReducedHow"

    ''' <summary>
    ''' Stored numeric answers for the yes/no/don't-know properties; GetPropertyValue turns them
    ''' into text and treats 0 as no answer.
    ''' </summary>
    Private Const c_mlngPropertyValueYes As Integer = 1
    Private Const c_mlngPropertyValueNo As Integer = 2
    Private Const c_mlngPropertyValueDontKnow As Integer = 3

    ''' <summary>
    ''' Result type of CompareItemAWithItemB; trUnknown (0) is also what that function returns for
    ''' report IDs it has no rules for, and the sort treats it like "not smaller".
    ''' </summary>
    Private Enum enumComparison
        trUnknown = 0
        trItemAGreaterThanItemB = 1
        trItemASmallerThanItemB = 2
        trEqual = 3
    End Enum

    ''' <summary>
    ''' Full path of the report being built; set by GetFileName or the string constructor and read
    ''' by GetHeader for the stylesheet link, by DisplayReport and by CancelReport.
    ''' </summary>
    Private mstrReportFileName As String
    ''' <summary>
    ''' Read through ReportID to choose the comparison rules in CompareItemAWithItemB.
    ''' </summary>
    Private mintReportID As Integer

    Private Const c_mstrHTMLBlank As String = "&nbsp;"

    Private Const c_mstrFolderDelimiter As String = "\"
    Private Const c_mstrFolderDelimiterForHTML As String = "/"

    ''' <summary>
    ''' Same name as the VBScript Sub written by CreateScriptFile and called by the text from
    ''' GetOnClickAttribute.
    ''' </summary>
    Private Const c_mstrRoutineName As String = "OpenMapAndPage"

    Private mlngCurrentDetailedProgress As Integer
    Private mlngCurrentTotalProgress As Integer
    Private Const c_mlngMaxTotalProgress As Integer = 3

    Private Sub CancelReport()

        ' Removes the partly written report so a cancelled run leaves no file behind; the
        ' existence check skips a path that was never created.
        If FileSupport.FileExists(ReportFileName) Then
            FileSupport.DeleteFile(ReportFileName)
        End If
        gEventProgress.RaiseProgressCancel("Report cancelled.")
        gEventProgress.CancelCompleted()

    End Sub

    Public Sub DisplayReport()

        Dim strReportURL As String

        strReportURL = Replace(ReportFileName, c_mstrFolderDelimiter, c_mstrFolderDelimiterForHTML)
        strReportURL = "file:///" & strReportURL

        ' Shows the report in the main form's report view, using the form reference cached by
        ' Browser.
        Browser.OpenBrowser(frmMain.enumHTMLView.trReport, strReportURL)

    End Sub

    ''' <summary>
    ''' Writes a VBScript block defining OpenMapAndPage(varMap, varPage), which GetScript places in
    ''' every report header. The script cancels the hyperlink's default navigation, starts Visio
    ''' with CreateObject, opens the map and follows a hyperlink to the page. An error 429 from
    ''' CreateObject shows a localised message instead. Because the script runs under On Error
    ''' Resume Next, other failures pass without a message.
    ''' </summary>
    Private Sub CreateScriptFile(ByRef strScriptFile As String)

        'Create the script file with the defined script
        Dim strScriptContents As String
        Dim objStreamWriter As System.IO.StreamWriter

        strScriptContents = "<SCRIPT LANGUAGE=""VBScript"">" & vbCrLf & vbCrLf
        strScriptContents = strScriptContents & "Sub OpenMapAndPage(varMap, varPage)" & vbCrLf & vbCrLf
        strScriptContents = strScriptContents & vbTab & "'Opens a map at a designated page" & vbCrLf & vbCrLf
        strScriptContents = strScriptContents & vbTab & "'Carriage Return and Line Feed" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "Dim strCrLf" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "'Message Box constants" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "Const trMBCritical = 16" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "Const trDialogTitle = ""Process Navigator""" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "'Visio" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "Dim objApplication, objMap" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "On Error Resume Next" & vbCrLf & vbCrLf
        strScriptContents = strScriptContents & vbTab & "strCrLf = Chr(13) & Chr(10)" & vbCrLf & vbCrLf
        strScriptContents = strScriptContents & vbTab & "'Check for a suitable version of the scripting engine" & vbCrLf
        ' Engines with a major version below 2 get only the upgrade message from the outer Else
        ' branch.
        strScriptContents = strScriptContents & vbTab & "If ScriptEngineMajorVersion >= 2 Then" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "'Cancel default action of hyperlink click" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "window.event.returnvalue = False" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "'Use ProcessObjects to open map at designated page" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "Set objApplication = CreateObject(""Visio.Application"")" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "'Test that Visio has been initialised" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "If Err.Number = 429 Then" & vbCrLf
        ' The three resource strings are spliced into a single VBScript string literal and
        ' separated by blank lines built from strCrLf, so they appear as one message box.
        strScriptContents = strScriptContents & vbTab & vbTab & vbTab & "MsgBox """ & GetResourceString(AssemblyConstants.enumResourceStringID.trIDReportScriptCannotOpenMap1) & """ & strCrLf & strCrLf & """ & GetResourceString(AssemblyConstants.enumResourceStringID.trIDReportScriptCannotOpenMap2) & """ & strCrLf & strCrLf & """ & GetResourceString(AssemblyConstants.enumResourceStringID.trIDReportScriptCannotOpenMap3) & """, trMBCritical, trDialogTitle" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "Else" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & vbTab & vbTab & "Set objMap = objApplication.Documents.Open(varMap)" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & vbTab & vbTab & "objMap.FollowHyperlink varMap, varPage" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "End If" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "Else" & vbCrLf
        strScriptContents = strScriptContents & vbTab & vbTab & "MsgBox """ & GetResourceString(AssemblyConstants.enumResourceStringID.trIDReportScriptUpgradeVBScript) & """, trMBCritical, trDialogTitle" & vbCrLf
        strScriptContents = strScriptContents & vbTab & "End If" & vbCrLf
        strScriptContents = strScriptContents & "End Sub" & vbCrLf & vbCrLf
        strScriptContents = strScriptContents & "</SCRIPT>"

        ' StreamWriter created from a path overwrites any existing file and writes UTF-8.
        objStreamWriter = New StreamWriter(strScriptFile)
        objStreamWriter.Write(strScriptContents)
        objStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Returns the script block from Script.txt in the application folder and calls
    ''' CreateScriptFile only when that file is missing. An existing file is reused as it is, so the
    ''' file's contents, not CreateScriptFile, decide what goes into each report.
    ''' </summary>
    Private Function GetScript() As String

        Dim strScriptFile As String
        Dim objStreamReader As StreamReader
        Dim strFileLine As String
        Dim objMessage As New System.Text.StringBuilder

        GetScript = ""

        'Get an existing copy of the script, or create one if necessary
        strScriptFile = FileSupport.EnsurePathWithTrailingSlash(App.Path) & "Script.txt"
        If Not FileSupport.FileExists(strScriptFile) Then
            CreateScriptFile(strScriptFile)
        End If

        'Read the file contents
        objStreamReader = New StreamReader(strScriptFile)
        ' The test comes after the append, so the final Nothing from ReadLine is appended too and
        ' the text ends with one extra line break; an empty file gives just vbCrLf.
        Do
            strFileLine = objStreamReader.ReadLine()
            objMessage.Append(strFileLine & vbCrLf)
        Loop While Not strFileLine Is Nothing
        objStreamReader.Close()

        GetScript = objMessage.ToString

    End Function

    ''' <summary>
    ''' In-place quicksort of colItems between the 1-based positions lngLower and lngUpper, ordered
    ''' by CompareItemAWithItemB; pass 1 and Count to sort the whole collection, and an empty
    ''' collection is left alone. The pivot value is copied into varMiddle, so swaps that move the
    ''' pivot item do not change what is compared against. After the partition, the left part
    ''' [lngLower, j] and the right part [i, lngUpper] are sorted recursively, and a one-item range
    ''' stops the recursion.
    ''' </summary>
    Private Sub SortItemsForReport(ByRef colItems As Collection, ByVal lngLower As Integer, ByVal lngUpper As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim varMiddle As Object

        If colItems.Count > 0 Then
            'Swap
            '   lngLower & lngUpper are constant for this access to the routine
            '   i & j are used to iterate up and down the collection
            i = lngLower
            j = lngUpper
            'Compare item at [0.5*(lngLower+lngUpper)] with another item
            'Initially, this is the item in the middle of the group to be sorted
            'Points i & j toward this item, not constant after first access
            varMiddle = colItems.Item((lngLower + lngUpper) / 2)
            Do Until i > j
                ' i stops at the first item not smaller than the pivot without passing lngUpper,
                ' and j stops at the first item the pivot is not smaller than without passing
                ' lngLower. When the comparer gives trUnknown or trEqual, both scans stop at once.
                Do While CompareItemAWithItemB(colItems.Item(i), varMiddle) = enumComparison.trItemASmallerThanItemB And i < lngUpper
                    i = i + 1
                Loop
                Do While CompareItemAWithItemB(varMiddle, colItems.Item(j)) = enumComparison.trItemASmallerThanItemB And j > lngLower
                    j = j - 1
                Loop
                ' Swapping only while i <= j and then stepping past the pair makes the outer loop
                ' end. Example: for 3,1,2 the pivot is 1 at position 2, so i stops at 1 and j
                ' moves from 3 to 2. The swap gives 1,3,2 with i=2 and j=1, and the loop ends.
                If i <= j Then
                    SwapItemsInCollection(colItems, i, j)
                    i = i + 1 : j = j - 1
                End If
            Loop
            'This part of the collection is sorted
            'Actually sort the other parts of the collection bounded by the left and right i/j
            'So sort the rest of the collection recursively
            If lngLower < j Then SortItemsForReport(colItems, lngLower, j)
            If i < lngUpper Then SortItemsForReport(colItems, i, lngUpper)

        End If

    End Sub

    ''' <summary>
    ''' Collection has no assignment by index, so each item is inserted after the other's position
    ''' and the old entry there is removed. Example: swapping 1 and 3 in A,B,C: adding A after 3
    ''' gives A,B,C,A and removing 3 gives A,B,A; adding C after 1 gives A,C,B,A and removing 1
    ''' gives C,B,A. Equal indexes leave the collection unchanged.
    ''' </summary>
    Private Sub SwapItemsInCollection(ByRef colItems As Collection, ByRef lngIndex1 As Integer, ByRef lngIndex2 As Integer)

        Dim varItem1 As Object
        Dim varItem2 As Object

        If colItems.Count > 0 Then

            varItem1 = colItems.Item(lngIndex1)
            varItem2 = colItems.Item(lngIndex2)

            colItems.Add(varItem1, , , lngIndex2)
            colItems.Remove(lngIndex2)

            colItems.Add(varItem2, , , lngIndex1)
            colItems.Remove(lngIndex1)

        End If

    End Sub

    ''' <summary>
    ''' Orders late-bound items by Level, then by Name, then by MapPage.HTMLURL; only identical
    ''' values on all three give trEqual. An exception while reading Name or HTMLURL is swallowed
    ''' and leaves the result at trUnknown, so such items are never seen as smaller.
    ''' </summary>
    Private Function CompareItemAWithItemB(ByVal itemA As Object, ByVal itemB As Object) As enumComparison

        'Compares itemA with itemB
        'enumComparison is defined in the declarations area

        Dim enumRetVal As enumComparison
        Dim lngNameComparison As Integer
        Dim strItemName As String
        Dim strItemLevel As String

        ' Only IDs 2009 and 2010 have rules, and any other ID returns the default trUnknown. The
        ' Level comparison sits outside the Try, so an item without Level raises to the caller.
        Select Case ReportID
            Case 2009, 2010

                'Comparison level 1
                'Both are items, compare them by level

                If itemA.Level < itemB.Level Then
                    enumRetVal = enumComparison.trItemASmallerThanItemB
                ElseIf itemA.Level > itemB.Level Then
                    enumRetVal = enumComparison.trItemAGreaterThanItemB
                Else
                    'Comparison level 2
                    'Both items have the same level, compare by name
                    'Name is the name in the tree

                    Try
                        strItemName = itemA.Name
                        strItemLevel = itemB.Name
                        ' False makes case significant, so "Alpha" and "alpha" differ, and the
                        ' order follows the current culture's rules.
                        lngNameComparison = String.Compare(strItemName, strItemLevel, False)
                        Select Case lngNameComparison
                            Case Is < 0
                                enumRetVal = enumComparison.trItemASmallerThanItemB
                            Case Is > 0
                                enumRetVal = enumComparison.trItemAGreaterThanItemB
                            Case 0
                                'Comparison level 3
                                'Names are the same, compare by URL
                                strItemName = itemA.MapPage.HTMLURL

                                strItemLevel = itemB.MapPage.HTMLURL
                                lngNameComparison = String.Compare(strItemName, strItemLevel, False)
                                Select Case lngNameComparison
                                    Case Is < 0
                                        enumRetVal = enumComparison.trItemASmallerThanItemB
                                    Case Is > 0
                                        enumRetVal = enumComparison.trItemAGreaterThanItemB
                                    Case 0
                                        enumRetVal = enumComparison.trEqual
                                End Select
                        End Select
                    Catch ex As Exception

                    End Try
                End If

        End Select

        CompareItemAWithItemB = enumRetVal

    End Function

    ''' <summary>
    ''' Builds a unique .html path in the reports folder from today's date and the name, stores it
    ''' in ReportFileName and returns it. For "Summary" the first try is "yyyymmdd Summary.html"
    ''' with today's date; if that exists, "yyyymmdd 1 Summary.html" is tried, then "yyyymmdd 2
    ''' Summary.html", and so on. The name is only checked as free, not reserved, so the caller
    ''' creates the file.
    ''' </summary>
    Public Function GetFileName(ByVal strReportName As String) As String

        Dim strReportsFolder As String
        Dim strFileName As String
        Dim strReportFileName As String
        Dim strDateTimeStamp As String
        Dim intCount As Short

        strReportsFolder = GetReportsFolder()
        ' The eight-digit year-month-day stamp makes the report files sort by day.
        strDateTimeStamp = VB6.Format(Today, "yyyymmdd")

        strFileName = strDateTimeStamp & " " & strReportName & ".html"

        strReportFileName = FileSupport.EnsurePathWithTrailingSlash(strReportsFolder) & strFileName

        intCount = 0
        ' Each retry is rebuilt from the stamp and the name, so the counter replaces the previous
        ' number instead of piling up, and the loop ends at the first path that does not exist.
        Do While FileSupport.FileExists(strReportFileName)
            intCount = intCount + 1
            strFileName = strDateTimeStamp & " " & intCount & " " & strReportName & ".html"
            strReportFileName = FileSupport.EnsurePathWithTrailingSlash(strReportsFolder) & strFileName
        Loop

        ReportFileName = strReportFileName
        GetFileName = strReportFileName

    End Function

    ''' <summary>
    ''' Uses the resource string with this ID as the report name; if that lookup throws, the fixed
    ''' name "AEReports" is used instead.
    ''' </summary>
    Public Function GetFileName(ByVal lngReportID As Integer) As String

        Dim strReportName As String

        Try
            strReportName = GetResourceString(lngReportID)
        Catch ex As Exception
            strReportName = "AEReports"
        End Try

        Return GetFileName(strReportName)

    End Function

    ''' <summary>
    ''' Decides where reports are saved. When the "Save Reports" registry flag (default True) is
    ''' set, it uses the configured folder and asks the user once through SetReportsFolder if none
    ''' is stored. A cancelled prompt, an unwritable folder or an exception from the writability
    ''' check leads to the default folder, with a message raised for the last two. When the flag is
    ''' False, reports go to the temp folder.
    ''' </summary>
    Public Function GetReportsFolder() As String

        Dim strReportsFolder As String = Nothing
        Dim blnFolderIsGood As Boolean
        Dim blnAccessDenied As Boolean
        Dim strDefaultReportsFolder As String

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, c_mstrReportsFolderKey, "Save Reports", True)) Then

            ' ReportsFolder rereads the registry on every access, so the second test sees a folder
            ' just chosen in SetReportsFolder.
            If ReportsFolder = "" Then SetReportsFolder()

            If ReportsFolder = "" Then

                'The user has clicked cancel or kept the following property empty.
                'Use the default folder
                strReportsFolder = GetDefaultReportsFolder()
            Else
                'Check we have access to the default reports folder
                'If not, then create a default reports folder specifically for this app
                Try
                    blnFolderIsGood = (FileSupport.IsPathWritable(ReportsFolder))
                Catch ex As Exception
                    blnAccessDenied = True
                    strDefaultReportsFolder = GetDefaultReportsFolder()
                    ' The message names both the configured folder that failed and the default
                    ' folder used instead.
                    gEventProgress.RaiseUnanticipatedException(GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError1) & ReportsFolder & GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError2) & vbCrLf & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError3) & strDefaultReportsFolder & GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError2), ex)
                    strReportsFolder = strDefaultReportsFolder
                End Try
                ' blnAccessDenied marks the catch path, so the default folder chosen there is kept
                ' and blnFolderIsGood is only used when the check finished without throwing.
                If Not blnAccessDenied Then
                    If blnFolderIsGood Then
                        strReportsFolder = ReportsFolder
                    Else
                        'Use the default folder
                        'Show an error that the directory could not be accessed
                        strDefaultReportsFolder = GetDefaultReportsFolder()
                        gEventProgress.RaiseAnticipatedExceptionFromString(GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError4) & ReportsFolder & GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError5) & vbCrLf & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError3) & strDefaultReportsFolder & GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenFolderAccessError2), "")
                        strReportsFolder = strDefaultReportsFolder
                    End If
                End If
            End If
        Else
            'The user has chosen not to save application reports.  Save them to the temp folder
            strReportsFolder = FileSupport.GetTempFolder()
        End If

        Return strReportsFolder

    End Function

    ''' <summary>
    ''' Builds the HEAD element from an IE9 emulation meta tag, a stylesheet link computed from
    ''' ReportFileName, and the script from GetScript. ReportFileName must therefore be set before
    ''' this runs.
    ''' </summary>
    Private Function GetHeader() As String

        'Create the header

        GetHeader = ""

        Dim strHeader As String = "<HEAD>" & vbCrLf & vbCrLf
        strHeader = strHeader & "<meta http-equiv=""X-UA-Compatible"" content=""IE=EmulateIE9"" />" & vbCrLf & vbCrLf
        strHeader = strHeader & "<LINK REL=""stylesheet"" "

        strHeader = strHeader & "HREF=""" & mdlMain.GetStyleSheetLink(ReportFileName) & """ "

        strHeader = strHeader & "TYPE=""text/css"">" & vbCrLf & vbCrLf
        strHeader = strHeader & GetScript() & vbCrLf
        strHeader = strHeader & "</HEAD>"

        GetHeader = strHeader

    End Function

    Private Function GetHyperlink(ByRef objElement As Object) As String

        'Create a hyperlink to the element

        GetHyperlink = ""

        Dim strHyperlink As String

        strHyperlink = "file:///" & objElement.ParentMap.FullPathAndFileName & "#" & objElement.mappage.name
        strHyperlink = Replace(strHyperlink, c_mstrFolderDelimiter, c_mstrFolderDelimiterForHTML)

        GetHyperlink = strHyperlink

    End Function

    Private Function EnsureJavascriptFriendlyArgument(ByVal strFileName As String) As String
        ' Doubles every double quote, written as &quot;&quot; so the HTML attribute stays intact.
        Return Replace(strFileName, """", "&quot;&quot;", , , vbTextCompare)
    End Function

    ''' <summary>
    ''' The text calls the OpenMapAndPage Sub that GetHeader embeds, so it works only in a report
    ''' whose header carries that script. The &amp;quot; entities let the whole command sit inside a
    ''' double-quoted HTML attribute.
    ''' </summary>
    Private Function GetOnClickAttribute(ByRef objElement As Object) As String

        'Create a javascript command to open the map at the appropriate page in visio

        GetOnClickAttribute = ""

        Dim strOnClickAttribute As String

        ' Produces, for example, OpenMapAndPage &quot;C:\Maps\a.vsd&quot;, &quot;Page-1&quot;. The arguments are
        ' wrapped in double quotes, so any double quote inside them is doubled first.
        strOnClickAttribute = "OpenMapAndPage &quot;" & EnsureJavascriptFriendlyArgument(objElement.ParentMap.FullPathAndFileName) & _
                              "&quot;, &quot;" & EnsureJavascriptFriendlyArgument(objElement.mappage.name) & "&quot;"
        GetOnClickAttribute = strOnClickAttribute

    End Function

    ''' <summary>
    ''' For the listed answer properties, numeric values map 1 to "Yes", 2 to "No", 3 to "Don't
    ''' Know" and 0 to blank. Other numbers are shown as CInt's rounded whole number, e.g. "4.6"
    ''' shows "5" and "2.0" shows "No". Non-numeric values, and all values of other properties, pass
    ''' through unchanged. A value equal to VisioSupport.NoFormulaResult that cases 0 to 3 do not
    ''' catch becomes blank. A numeric string outside the Integer range makes CInt throw an
    ''' OverflowException.
    ''' </summary>
    Private Function GetPropertyValue(ByVal strPropertyValue As String, _
                                      ByVal strPropertyFieldName As String) As String

        'Receives a value for a property to appear in the report and returns
        'the display text

        GetPropertyValue = ""

        Dim strPropertyText As String

        Select Case strPropertyFieldName
            Case c_mstrPropertyHSInvolvesChildren, _
                 c_mstrPropertyHSInvolvesAnimals, _
                 c_mstrPropertyHSInvolvesPublic, _
                 c_mstrPropertyHSInvolvesHazEnv, _
                 c_mstrPropertyHSInvolvesHazSub, _
                 c_mstrPropertyHSInvolvesOtherRisk, _
                 c_mstrPropertyHSDiscuss, _
                 c_mstrPropertyCONMoneyDepartments, _
                 c_mstrPropertyCONMoneySuppliers, _
                 c_mstrPropertyCONMoneyStaff, _
                 c_mstrPropertyCONMoneyAnyoneElse, _
                 c_mstrPropertyCONCheckingProcess, _
                 c_mstrPropertyCONAuthorisingProcess, _
                 c_mstrPropertyINDInvolvesManual, _
                 c_mstrPropertyINDInvolvesConversion, _
                 c_mstrPropertyINDInvolvesHandovers, _
                 c_mstrPropertyINDIsTRM, _
                 c_mstrPropertyOPPDiscuss, _
                 c_mstrPropertyQuality, _
                 c_mstrPropertyImproved, _
                 c_mstrPropertyOnTime, _
                 c_mstrPropertyReduced

                'Yes/No/Don't Know
                If IsNumeric(strPropertyValue) Then

                    Select Case CInt(strPropertyValue)
                        Case c_mlngPropertyValueYes
                            strPropertyText = "Yes"
                        Case c_mlngPropertyValueNo
                            strPropertyText = "No"
                        Case c_mlngPropertyValueDontKnow
                            strPropertyText = "Don't Know"
                        Case 0
                            strPropertyText = ""
                        Case Else
                            If strPropertyValue = VisioSupport.NoFormulaResult Then
                                strPropertyText = ""
                            Else
                                strPropertyText = CStr(CInt(strPropertyValue))
                            End If
                    End Select

                Else

                    If strPropertyValue = VisioSupport.NoFormulaResult Then
                        strPropertyText = ""
                    Else
                        strPropertyText = strPropertyValue
                    End If

                End If

            Case Else
                'Default
                If strPropertyValue = VisioSupport.NoFormulaResult Then
                    strPropertyText = ""
                Else
                    strPropertyText = strPropertyValue
                End If

        End Select

        GetPropertyValue = strPropertyText

    End Function

    ''' <summary>
    ''' Reads cancellation from the shared gEventProgress object, so a cancel requested anywhere
    ''' else is seen here.
    ''' </summary>
    Private ReadOnly Property ReportCancelled() As Boolean
        Get
            ReportCancelled = gEventProgress.Cancelled
        End Get
    End Property

    Private Property ReportFileName() As String
        Get
            ReportFileName = mstrReportFileName
        End Get
        Set(ByVal Value As String)
            mstrReportFileName = Value
        End Set
    End Property

    Private ReadOnly Property ReportID() As Integer
        Get
            ReportID = mintReportID
        End Get
    End Property

    ''' <summary>
    ''' Rereads HKEY_CURRENT_USER on each access, with an empty string meaning that no folder is
    ''' configured.
    ''' </summary>
    Public ReadOnly Property ReportsFolder() As String
        Get

            Dim varReportsFolder As Object

            varReportsFolder = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, c_mstrReportsFolderKey, c_mstrReportsFolderValueName, "")

            ReportsFolder = CType(varReportsFolder, String)

        End Get
    End Property

    ''' <summary>
    ''' Asks for a folder with the main MDI form as owner and stores it; an empty result, as from a
    ''' cancelled dialog, leaves the stored value unchanged.
    ''' </summary>
    Public Sub SetReportsFolder()
        Dim strFolder As String
        strFolder = mdlMain.BrowseForFolder2(gfrmMainMDI, GetResourceString(AssemblyConstants.enumResourceStringID.trIDclsRepGenSpecifyFolder), "")
        If Not strFolder = "" Then
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, c_mstrReportsFolderKey, c_mstrReportsFolderValueName, strFolder)
        End If
    End Sub

    Private mfrmBrowser As frmMain
    ''' <summary>
    ''' Caches frmMain.DefInstance on first use, and later calls return the cached reference.
    ''' </summary>
    Private ReadOnly Property Browser() As frmMain
        Get
            If mfrmBrowser Is Nothing Then
                mfrmBrowser = frmMain.DefInstance
            End If
            Return mfrmBrowser
        End Get
    End Property

    Public Sub New()
        'Nothing to do here
    End Sub

    ''' <summary>
    ''' Uses the given path as it is, without consulting the reports folder or checking for an
    ''' existing file.
    ''' </summary>
    Public Sub New(ByVal strFile As String)
        mstrReportFileName = strFile
    End Sub

    ''' <summary>
    ''' Derives a unique path from the resource name for this ID; GetFileName stores it in
    ''' ReportFileName as a side effect.
    ''' </summary>
    Public Sub New(ByVal lngReportID As Integer)
        GetFileName(lngReportID)
    End Sub

End Class
