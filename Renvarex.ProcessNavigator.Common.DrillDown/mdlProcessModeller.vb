' Handles drill-down on activities and deliverables of a process map, and asks the user about
' double-click drill-down. ActivityDrill and DeliverableDrill both stop with a reported exception
' unless gobjParentMap and the element are set. They then choose by DrillDownBehaviour: follow the
' hyperlink, refuse external drill-down for an unsaved map, or call the element's DrillDown. For
' an activity, the drilled-down node is then given a back button, and its unattached inputs and
' outputs are placed on the new page. DoubleClickWarning returns whatever the dialog writes into
' blnDoubleClickWarningResult, unless a registry value turns the dialog off.
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Microsoft.Win32

Module mdlProcessModeller
    ''' <summary>
    ''' Both drill routines only check this is not Nothing; they do not read it otherwise.
    ''' </summary>
    Public gobjParentMap As Map
    ''' <summary>
    ''' Cleared to False before the dialog opens, so closing the dialog without setting it yields
    ''' False.
    ''' </summary>
    Public blnDoubleClickWarningResult As Boolean
    Friend gProcessObjects As ProcessModel
    Friend gEventProgress As New HelperEventProgress
    Friend gintCallingApplication As enumCallingApplication

    Public Sub ActivityDrill(ByRef objActivity As Activity)

        Dim objLinkedDeliverable As Deliverable
        Dim sngPageWidth As Single, sngPageHeight As Single
        Dim sngColumnX As Single, sngColumnY As Single
        Dim objColInputExceptions As Collection, objColOutputExceptions As Collection
        Dim intColumnCount As Int16, outputNode As Node, objOutputMapPage As MapPage
        Dim intDrillDownBehaviour As Integer
        Dim strFollowHyperlink As String

        If gobjParentMap Is Nothing Then
            gEventProgress.ReportEvent("An attempt to reference the ParentMap has failed. " & _
                "Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
            Exit Sub
        End If

        If objActivity Is Nothing Then
            gEventProgress.ReportEvent("An attempt to reference the Activity has failed. " & _
                "Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
            Exit Sub
        End If

        ' //  Look for any backwards compatibility conversion from mapping to modelling
        strFollowHyperlink = objActivity.Properties("FollowHyperlink").Value
        ' An empty legacy FollowHyperlink value counts as 0 (False), and any other value goes
        ' through CBool. So "True" or a nonzero number switches the activity to hyperlink
        ' drill-down, while a string CBool cannot convert raises an exception.
        If CBool(IIf(strFollowHyperlink = String.Empty, 0, strFollowHyperlink)) Then objActivity.Properties("DrillDownBehaviour").Value = CStr(CInt(ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink))
        ' The legacy flag is deleted after being read, so the conversion happens only on the first
        ' drill.
        objActivity.Properties.DeleteProperty("FollowHyperlink")

        intDrillDownBehaviour = objActivity.DrillDownBehaviour

        If intDrillDownBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink Then
            ' A hyperlink behaviour with both addresses blank does nothing at all; it never falls
            ' back to DrillDown.
            If Trim(objActivity.HyperlinkAddress) <> "" Or _
                Trim(objActivity.HyperlinkSubAddress) <> "" Then
                objActivity.FollowHyperlink()
            End If

        ElseIf intDrillDownBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownExternal And objActivity.ParentMap.ExistsOnDisk = False Then
            ' Only an unsaved map blocks external drill-down. A saved map reaches the Else branch,
            ' which also handles every other behaviour.
            gEventProgress.ReportEvent("The current document is not saved. You must first save this document before you can Drill-Down External. " & _
                "Please save this file and try again.", enumMessageType.trException)

        Else
            ' //  Call the Activity's Drill-Down method
            objActivity.DrillDown()

            ' //  Force the DoEvents command to wait until processing has completed
            ProcessNavigatorSupport.DoEvents()
            Dim intCounter As Int16
            ' Polls up to 25 more DoEvents passes for the node to appear. If it never does, the
            ' loop ends quietly and the Nothing check below reports the failure.
            Do Until objActivity.Node IsNot Nothing Or intCounter >= 25
                ProcessNavigatorSupport.DoEvents()
                intCounter += 1
            Loop

            ' //  Add the Drilled-Down Page to the current Map Window
            outputNode = objActivity.Node(False)
            If outputNode Is Nothing Then
                gEventProgress.ReportEvent("An attempt to reference the Node for " & objActivity.Name & " has failed. " & _
                                                    "Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
                Exit Sub
            End If

            ' The back button targets the parent map's file and the activity's page name, so the
            ' sub-map can return to where the drill started.
            With outputNode

                ' //  'Sub-Map:' push-button opens the parent window
                .AddBackButton(0.9F, 0.8F, _
                    objActivity.ParentMap.FullPathAndFileName(True), objActivity.MapPage.Name)

                ' //  Create local collections to hold the missing deliverables
                objColInputExceptions = .MissingInputs
                objColOutputExceptions = .MissingOutputs

                ' //  Add the 'dangling' deliverables, if any, to the new Map Page
                sngPageWidth = objActivity.MapPage.Width
                ' Page size is taken from the activity's own page, not from the new node's page.
                sngPageHeight = objActivity.MapPage.Height

                intColumnCount = 0

                ' Inputs stack from (2, height-2), with each one 0.7 lower. With a height of 11,
                ' the first seven sit at y 9, 8.3, down to 4.8, and the eighth starts a new column
                ' at (2.25, 8.75).
                sngColumnX = 2
                sngColumnY = sngPageHeight - 2

                objOutputMapPage = .MapPage

                ' //  Attach any unattached Inputs
                For Each objLinkedDeliverable In objColInputExceptions
                    ' After seven deliverables the column shifts by 0.25 on both axes so that the
                    ' new column is visibly offset.
                    If intColumnCount = 7 Then
                        sngColumnX = sngColumnX + 0.25
                        sngColumnY = sngColumnY - 0.25
                        intColumnCount = 0 'Start a New Column
                    End If
                    ' //  Disable BeforeShapeDelete Event Processing
                    objOutputMapPage.DisabledWindowsCount += 1

                    .AddDeliverable(objLinkedDeliverable.Name, sngColumnX, sngColumnY - intColumnCount * 0.7, "Input", objLinkedDeliverable)
                    intColumnCount += 1
                Next

                intColumnCount = 0

                ' Outputs mirror the inputs from the opposite corner and stack upward. With a
                ' width of 8.5, the first seven sit at x 6.5 and y 2 to 6.2, and the eighth moves
                ' to (6.25, 2.25).
                sngColumnX = sngPageWidth - 2
                sngColumnY = 2

                ' //  Attach any unattached Outputs
                For Each objLinkedDeliverable In objColOutputExceptions
                    ' The same seven-per-column rule as the inputs, shifting left and up instead.
                    If intColumnCount = 7 Then
                        sngColumnX = sngColumnX - 0.25
                        sngColumnY = sngColumnY + 0.25
                        intColumnCount = 0 'Start a New Column
                    End If
                    ' //  Disable BeforeShapeDelete Event Processing
                    objOutputMapPage.DisabledWindowsCount += 1

                    .AddDeliverable(objLinkedDeliverable.Name, sngColumnX, sngColumnY + intColumnCount * 0.7, "Output", objLinkedDeliverable)
                    intColumnCount += 1
                Next

                objOutputMapPage = Nothing

            End With

        End If

    End Sub

    ''' <summary>
    ''' Makes the same three-way behaviour decision as ActivityDrill, but adds no back button, does
    ''' not wait for a node and does not lay out any deliverables.
    ''' </summary>
    Public Sub DeliverableDrill(ByRef objDeliverable As Deliverable)

        If gobjParentMap Is Nothing Then
            gEventProgress.ReportEvent("An attempt to reference the Parent Map has failed. " & _
                "Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
            Exit Sub
        End If

        If objDeliverable Is Nothing Then
            gEventProgress.ReportEvent("An attempt to reference the Deliverable has failed. " & _
                "Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
            Exit Sub
        End If

        With objDeliverable

            Dim eDrillDownBehaviour As ElementBase.enumDrillDownBehaviour
            eDrillDownBehaviour = .DrillDownBehaviour

            If eDrillDownBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink Then
                If Trim(.HyperlinkAddress) <> "" Or _
                    Trim(.HyperlinkSubAddress) <> "" Then
                    .FollowHyperlink()
                End If

            ElseIf eDrillDownBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownExternal And .ParentMap.ExistsOnDisk = False Then
                gEventProgress.ReportEvent("The current document is not saved. You must first save this document before you can Drill-Down External. " & _
                    "Please save this file and try again.", enumMessageType.trException)

            Else
                .DrillDown()
            End If

        End With

    End Sub

    ''' <summary>
    ''' A missing registry value defaults to the string "True", so the dialog is shown unless the
    ''' user's registry entry holds a false value.
    ''' </summary>
    Public Function DoubleClickWarning() As Boolean

        ' //  Always show the warning, if not disabled in the registry
        If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, _
            "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show Double-Click Warning", CStr(True))) Then

            ' //  Set the return Value to False, by default.
            blnDoubleClickWarningResult = False

            With New frmDoubleClick
                .ShowDialog()
                ' The result is read after ShowDialog returns and before Dispose, so any value the
                ' form stored while it was open is kept.
                DoubleClickWarning = blnDoubleClickWarningResult
                .Dispose()
            End With

        Else

            ' //  Always return True, if the form is disabled.
            DoubleClickWarning = True

        End If

    End Function

End Module
