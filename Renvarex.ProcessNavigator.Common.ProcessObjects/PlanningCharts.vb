' Registry of planning charts, keyed by GetPNFileName of the full path and filled in two ways. A
' live Visio Document goes through Add, which reuses an existing entry or builds a PlanningChart
' from the document. A bare path goes through AddUsingDOM, which reads the file's solution XML
' without Visio, builds the chart from its PlanningChart node and passes it to
' ProcessNewlyAddedPlanningChart for checking and storing. Both routes share the base-class store
' mencStore and report results through the global gProcessModel events.
Imports System.Xml
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.IO
Public Class PlanningCharts : Inherits DocumentsBase

    ' When a Map is loaded then if the map name isn't in the VDX collection then the collection
    ' creates the relevant MAP object and adds it to the VDX collection. The map object has 
    ' references to the shapes and started objects etc.
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes the document's own FullName as the path, so the key and the stored path both come
    ''' from the document.
    ''' </summary>
    Public Overrides Sub Add(docArg As Document, blnEnableUpgrades As Boolean)

        Add(docArg, blnEnableUpgrades, docArg.FullName)

    End Sub

    ''' <summary>
    ''' When the key is already stored, the existing chart is left unchanged and nothing else
    ''' happens. A new chart gets its FullPathAndFileName overridden only when the given path
    ''' differs from docArg.FullName.
    ''' </summary>
    Public Overrides Sub Add(docArg As Document, blnEnableUpgrades As Boolean, strFullPathAndFileName As String)
        Dim objPlanningChart As PlanningChart
        Dim strPNFileName As String

        strPNFileName = GetPNFileName(strFullPathAndFileName)
        If mencStore.Contains(strPNFileName) Then
            objPlanningChart = DirectCast(mencStore.Item(strPNFileName), PlanningChart)
        Else
            objPlanningChart = New PlanningChart(docArg, blnEnableUpgrades)
            If strFullPathAndFileName <> docArg.FullName Then
                objPlanningChart.FullPathAndFileName = strFullPathAndFileName
            End If
            mencStore.Add(objPlanningChart, strPNFileName)

            ' AddMenu is empty in this class, so this call does nothing unless a derived class
            ' overrides it.
            AddMenu(docArg)

        End If
    End Sub
    Public Overrides Sub Add(strFullPathAndFileName As String)
        AddUsingDOM(strFullPathAndFileName)
    End Sub
    ' Used to pre-load objects without loading into Visio
    Public Sub AddUsingDOM(strFullPathAndFileName As String)

        Dim objPlanningChart As PlanningChart = Nothing
        ' A chart that is already present is only marked fully loaded. No file is read and no
        ' VDXAdded event is raised.
        If IsLoaded(strFullPathAndFileName) Then
            Me.Item(strFullPathAndFileName).LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
        Else

            Dim objXMLFile As SolutionXmlFileInterface = Nothing
            Try
                Try
                    ' If opening read/write fails with IOException, the locked-by-other-process
                    ' status is fired first and the exception still propagates. The Finally block
                    ' runs, but the chart is never registered.
                    objXMLFile = VisioFileInterface.GetVisioFileInterface(strFullPathAndFileName, FileAccess.ReadWrite, False)
                Catch ex As IOException
                    gProcessModel.FireVDXLoadStatusChanged(strFullPathAndFileName, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)
                    Throw ex
                End Try

                ' 1. Get the pointer to the xmlnode that stores the data about the Planning Chart Object
                If objXMLFile.SolutionXmlElement IsNot Nothing Then

                    ' A file with no solution XML element, or no PlanningChart node under it,
                    ' leaves objPlanningChart as Nothing, which is later reported as an invalid
                    ' map.
                    Dim objXmlNamedNodeMap As XmlNode = objXMLFile.SolutionXmlElement.SelectSingleNode(UseVisioXMLNamespace("PlanningChart"), objXMLFile.SolutionXmlNamespaceManager)

                    If objXmlNamedNodeMap IsNot Nothing Then
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading " & strFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                        ' The chart is constructed while the file interface is still open, because
                        ' the Finally block disposes that interface before registration.
                        objPlanningChart = New PlanningChart(objXmlNamedNodeMap, strFullPathAndFileName, objXMLFile)
                    End If
                End If
            Finally
                objXMLFile?.Dispose()
                objXMLFile = Nothing
            End Try
            ' Runs only after a successful open, whether or not a chart was built, because the
            ' Nothing case is also reported there.
            ProcessNewlyAddedPlanningChart(objPlanningChart, strFullPathAndFileName)

            objPlanningChart = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Empty override, so Add attaches no menu for planning charts.
    ''' </summary>
    Protected Overrides Sub AddMenu(ByRef docObj As Document, Optional blnUseQueueMarkerAddon As Boolean = False)

    End Sub

    ''' <summary>
    ''' Supplies the planning chart template file name to the base scope setup.
    ''' </summary>
    Public Overrides Sub BeginVisioScope(strFullPathAndFilename As String)
        MyBase.BeginVisioScope(strFullPathAndFilename, ProcessNavigatorSupport.PlanningChartTemplateFileName)
    End Sub

    Public Function CreateOrOpenPlanningChart(strFullPathAndFileName As String) As PlanningChart
        ' DirectCast throws InvalidCastException if the base returns some other document type, and
        ' Nothing passes through unchanged.
        CreateOrOpenPlanningChart = DirectCast(CreateOrOpenDocument(strFullPathAndFileName, ProcessNavigatorSupport.PlanningChartTemplateFileName), PlanningChart)
    End Function

    ''' <summary>
    ''' Checks a freshly read chart before it enters mencStore. Nothing means the file could not be
    ''' read as a planning chart. Version is compared as a string, so "0.9" is rejected while "1"
    ''' and "2.0" pass. Only a chart that passes both checks is stored under its GetPNFileName key
    ''' and announced with FireVDXAdded.
    ''' </summary>
    Private Sub ProcessNewlyAddedPlanningChart(objPlanningChart As PlanningChart, strFullPathAndFileName As String)

        If objPlanningChart Is Nothing Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Cannot Initialise Planning Chart. This map may be corrupt or not be a Process Navigator Planning Chart.")
        ElseIf objPlanningChart.Version < "1" Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Wrong Version. Run the upgrade routine to convert this map to the latest version.")
        Else
            Dim strPNFileName As String = GetPNFileName(strFullPathAndFileName)
            mencStore.Add(objPlanningChart, strPNFileName)
            gProcessModel.FireVDXAdded(strFullPathAndFileName)
        End If
    End Sub

    ''' <summary>
    ''' An ArgumentException from the store is reported through RaiseUnanticipatedException and the
    ''' property returns Nothing instead of throwing. Any other exception is rethrown to the caller.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(intArg As Integer) As PlanningChart
        Get
            Dim objPlanningChart As PlanningChart
            Try
                objPlanningChart = DirectCast(mencStore.Item(intArg), PlanningChart)
            Catch ae As ArgumentException
                objPlanningChart = Nothing
                gProcessModel.EventProgress.RaiseUnanticipatedException("Argument to clsPlanningCharts.Item is invalid. Item set to Nothing.", ae)
            Catch ex As Exception
                Throw ex
            End Try
            Return objPlanningChart
        End Get
    End Property
    ''' <summary>
    ''' String lookup goes through the base indexer, and the result is cast to PlanningChart.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(strArg As String) As PlanningChart
        Get
            Item = DirectCast(MyBase.Item(strArg), PlanningChart)
        End Get
    End Property
End Class
