' Generates an end-to-end process diagram in Visio from the loaded process objects, building on
' the routes found by the inherited E2ERoutesFinder. GenerateE2EDiagram is the entry point: it
' notes whether Visio was already running, pauses file-change processing in interactive modes, and
' calls CreateE2EFile with the path held in FullPathAndFileName. CreateE2EFile runs that path back
' through the property's writability checks, unloads anything already open under the path, writes
' an XML catalogue to a temporary file and has the E2E diagram collection build the diagram with
' the chosen layout style. The Finally block reports completion or cancellation and decides
' whether to close Visio or only end this diagram's scope. State is shared through the globals
' gProcessObjects and gEventProgress.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Microsoft.Win32.Registry
Imports System.Xml
Imports System.Configuration.Install

Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.MappingEdition.Forms

Public Class E2EGenerator
    Inherits E2ERoutesFinder

    Private mstrFileName As String
    ''' <summary>
    ''' Read from the current user's registry once per instance, when the object is constructed;
    ''' LayoutStyle can replace it later, and CreateE2EFile passes it to the diagram builder.
    ''' </summary>
    Private mstrLayoutStyle As String = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "End-to-End Diagram Layout", "Single Row per Level, Multiple Levels"))
    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Assigns the name of the file to be generated.
    ''' value is the new end-to-end diagram file name.
    ''' </summary>
    ''' <value>String value indicating the new diagram file name.</value>
    ''' <remarks>
    ''' </remarks>
    ''' ---------------------------------------------------------------------------------------
    Public Property FullPathAndFileName() As String
        Get
            FullPathAndFileName = mstrFileName
        End Get
        Set(ByVal value As String)
            ' An existing file must be writable, and for a new file the path returned by
            ' GetExistingPath must be writable; on either failure an exception message is reported
            ' and the name becomes "", which callers use to skip generation.
            If FileExists(value) Then
                If IsFileWritable(value) Then
                    mstrFileName = value
                Else
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDGNLFileIsReadOnly), ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFileName = ""
                End If
            Else
                Dim strPath As String = GetExistingPath(value)
                If IsPathWritable(strPath) Then
                    mstrFileName = value
                Else
                    gEventProgress.ReportEvent("The path '" & GetPath(value) & "' is not accessible or could not be created. Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFileName = ""
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the path fails validation, when the run is cancelled, or when the
    ''' template is read-only.
    ''' </summary>
    Private Function CreateE2EFile(ByVal strFullPathAndFileName As String) As E2EDiagram
        Dim objE2EDiagram As E2EDiagram = Nothing
        ' Assigning through the property rather than the field re-runs the setter's checks, so an
        ' unusable path leaves "" and the whole block below is skipped.
        FullPathAndFileName = strFullPathAndFileName
        Dim strSummary As String, strSuggestion As String
        If Not (FullPathAndFileName = "") Then
            ' Remove the diagram from the list of open diagrams, in case the
            ' diagram already exists and visio is open so the diagram is currently
            ' open within visio.
            If gProcessObjects.Maps.IsLoaded(FullPathAndFileName) Then
                gProcessObjects.Maps.Delete(FullPathAndFileName)
            End If
            If gProcessObjects.ProcessHierarchies.IsLoaded(FullPathAndFileName) Then
                gProcessObjects.ProcessHierarchies.Delete(FullPathAndFileName)
            End If
            If gProcessObjects.PlanningCharts.IsLoaded(FullPathAndFileName) Then
                gProcessObjects.PlanningCharts.Delete(FullPathAndFileName)
            End If
            If gProcessObjects.E2EDiagrams.IsLoaded(FullPathAndFileName) Then
                gProcessObjects.E2EDiagrams.Delete(FullPathAndFileName)
            End If
            ' Checked only after unloading, so a cancelled run has still removed any open object
            ' with this path.
            If Not Cancelled Then
                Dim strTempFileName As String
                Dim objMap As Map, objMapPage As MapPage
                Dim objRoute As System.Collections.ObjectModel.Collection(Of ElementBase)
                Dim objRouteElement As VariableConnectionPointsElementBase
                Try
                    ' Write the XML Catalogue used to create the End-to-End diagram.
                    strTempFileName = FileSupport.GetUniqueFilename("tmp")
                    ' With a start deliverable, the catalogue holds only pages on the found
                    ' routes: every page is excluded first, each page containing a route element
                    ' is re-included, the catalogue is written, and then every flag is reset to
                    ' False so later catalogue writes include all pages.
                    If Not (StartDeliverable Is Nothing) Then
                        For Each objMap In gProcessObjects.Maps
                            For Each objMapPage In objMap.MapPages
                                objMapPage.ExcludeTreeFromSolutionXML = True
                            Next
                        Next objMap
                        For Each objRoute In mcolE2ERoutes
                            For Each objRouteElement In objRoute
                                objRouteElement.ContainingNode.MapPage.ExcludeTreeFromSolutionXML = False
                            Next
                        Next

                        gProcessObjects.WriteXMLCatalogue(strTempFileName)
                        For Each objMap In gProcessObjects.Maps
                            For Each objMapPage In objMap.MapPages
                                objMapPage.ExcludeTreeFromSolutionXML = False
                            Next
                        Next
                    Else
                        gProcessObjects.WriteXMLCatalogue(strTempFileName)
                    End If
                    ' The diagram is built from the temporary catalogue file and the layout style,
                    ' and then a Visio scope is opened on the new file.
                    gProcessObjects.E2EDiagrams.CreateNewMapWithMMoaPLTA(strFullPathAndFileName, strTempFileName, mstrLayoutStyle)
                    gProcessObjects.E2EDiagrams.BeginVisioScope(strFullPathAndFileName)
                    gEventProgress.RaiseProgressIncrement("Created " & strFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                Catch objTRO As TemplateReadOnlyException
                    objE2EDiagram = Nothing
                    strSummary = "The End-to-End Process Diagram could not be created."
                    strSuggestion = "Ensure the template file """ & objTRO.TemplateName & """ is not read-only, and then try generating the End-to-End Process Diagram again."
                    gEventProgress.RaiseAnticipatedExceptionFromString(strSummary, strSuggestion)
                End Try
            End If
        End If
        Return objE2EDiagram
    End Function
    Public Property LayoutStyle() As String
        Get
            Return mstrLayoutStyle
        End Get
        Set(ByVal Value As String)
            mstrLayoutStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' When blnLeaveChartOpen is True, the Finally block closes nothing and the generated diagram
    ''' stays open.
    ''' </summary>
    Public Sub GenerateE2EDiagram(ByVal blnLeaveChartOpen As Boolean)
        Dim objE2EDiagram As E2EDiagram = Nothing
        Dim strSummary As String
        Dim strSuggestion As String
        Dim blnVisioWasRunning As Boolean
        blnVisioWasRunning = False
        Try
            Try
                ' Captured before any work so that the Finally block closes Visio as a whole only
                ' if it was not already running.
                blnVisioWasRunning = gProcessObjects.IsVisioRunning
                ' Turned off during generation in interactive run modes and turned back on at the
                ' end of the Finally block; in non-user-interactive mode the main form is not
                ' touched.
                If Not (ProcessNavigatorSupport.RunMode = enumRunMode.trWindowsNonUserInteractive) Then gfrmMainMDI.ProcessFileChanges = False
                objE2EDiagram = CreateE2EFile(FullPathAndFileName)
            Catch objCOMException As System.Runtime.InteropServices.COMException
                Select Case objCOMException.ErrorCode
                    ' This one COM error code is reported as an anticipated problem with advice to
                    ' the user; every other COM error is rethrown and reaches the outer handler.
                    Case -2147418111
                        ' Visio gone away...
                        strSummary = "A problem occurred generating the End-to-End Process Diagram."
                        strSuggestion = "Visio doesn't appear to be responding." & Environment.NewLine & _
                                        "Check whether Visio is already open, and close any open Visio dialogs. Then try again."
                        gEventProgress.RaiseAnticipatedExceptionFromString(strSummary, strSuggestion)
                    Case Else
                        Throw
                End Select
            End Try
        Catch ex As System.Exception
            ' Catches rethrown COM errors and any other exception from CreateE2EFile and reports
            ' it as unanticipated.
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating the End-to-End Process Diagram.", ex)
        Finally
            ' Runs on success, failure and cancellation alike, so progress is always ended and
            ' CancelCompleted is always called.
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Generate End-to-End Process Diagram cancelled by user.", ProcessNavigatorConstants.MessageStatus.trLow, False)
            Else
                gEventProgress.RaiseProgressEnd("Completed generating the End-to-End Process Diagram", ProcessNavigatorConstants.MessageStatus.trLow, False)
            End If
            gEventProgress.CancelCompleted()
            ' For example, with blnLeaveChartOpen False and Visio not running beforehand, Visio is
            ' closed entirely; if Visio was already running, only this diagram's scope is ended
            ' and the user's Visio session stays open.
            If blnLeaveChartOpen = False Then
                If blnVisioWasRunning = False Then
                    gProcessObjects.CloseVisio()
                Else
                    If objE2EDiagram IsNot Nothing Then
                        gProcessObjects.E2EDiagrams.EndVisioScope(objE2EDiagram.FullPathAndFileName, False, True, True)
                    ElseIf gProcessObjects.E2EDiagrams.IsLoaded(FullPathAndFileName) Then
                        gProcessObjects.E2EDiagrams.EndVisioScope(FullPathAndFileName, False, True, True)
                    End If
                End If
            End If
            If Not (ProcessNavigatorSupport.RunMode = enumRunMode.trWindowsNonUserInteractive) Then gfrmMainMDI.ProcessFileChanges = True
        End Try
    End Sub
    ''' <summary>
    ''' Looks up a page by an empty name and, if none is found, asks for the template target page
    ''' with the same argument, returning whatever that fallback gives.
    ''' </summary>
    Private Function GetOrCreateE2EDiagramPage(ByVal objE2EDiagram As E2EDiagram) As E2EDiagramPage
        Dim objE2EDiagramPage As E2EDiagramPage
        objE2EDiagramPage = objE2EDiagram.GetE2EDiagramPageByName("")
        If objE2EDiagramPage Is Nothing Then
            objE2EDiagramPage = objE2EDiagram.GetTemplateTargetPage("")
        End If
        Return objE2EDiagramPage
    End Function
    ''' <summary>
    ''' Holds no state of its own; it mirrors gEventProgress.Cancelled, so a cancellation raised
    ''' anywhere through gEventProgress is seen here.
    ''' </summary>
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = gEventProgress.Cancelled
        End Get
    End Property

End Class
