' Registry of process hierarchies, keyed by GetPNFileName of the full path, with the same two
' loading routes as the planning chart registry. Add takes an open Visio Document and reuses or
' creates a ProcessHierarchy from it. AddUsingDOM reads only the file's solution XML, builds the
' hierarchy from its ProcessHierarchy node and sends it through ProcessNewlyAddedProcessHierarchy,
' which checks it and then stores it. Every entry lives in the inherited mencStore, and load
' outcomes are reported through gProcessModel events.
Imports System.Xml
Imports Renvarex.DataAccess.VisioFileInterface
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.IO
Public Class ProcessHierarchies : Inherits DocumentsBase

    ' When a Map is loaded then if the map name isn't in the VDX collection then the collection
    ' creates the relevant MAP object and adds it to the VDX collection. The map object has 
    ' references to the shapes and started objects etc.

    Default Public Overloads ReadOnly Property Item(intArg As Integer) As ProcessHierarchy
        Get
            ' An ArgumentException from the store is reported as an unanticipated exception and
            ' yields Nothing. Other exceptions are rethrown.
            Dim objProcessHierarchy As ProcessHierarchy
            Try
                objProcessHierarchy = DirectCast(mencStore.Item(intArg), ProcessHierarchy)
            Catch ae As ArgumentException
                objProcessHierarchy = Nothing
                gProcessModel.EventProgress.RaiseUnanticipatedException("Argument to clsProcessHierarchies.Item is invalid. Item set to Nothing.", ae)
            Catch ex As Exception
                Throw ex
            End Try
            Return objProcessHierarchy
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(strArg As String) As ProcessHierarchy
        Get
            ' Looks the item up through the base string indexer and casts it to ProcessHierarchy.
            Item = DirectCast(MyBase.Item(strArg), ProcessHierarchy)
        End Get
    End Property
    Public Sub New()

    End Sub
    Public Overrides Sub Add(strFullPathAndFileName As String)
        ' Loading by path alone always goes through the XML route, never through Visio.
        AddUsingDOM(strFullPathAndFileName)
    End Sub
    Public Sub AddUsingDOM(strFullPathAndFileName As String)

        Dim objProcessHierarchy As ProcessHierarchy = Nothing
        ' An existing entry is only promoted to fully loaded. The file is not reopened and no
        ' added event fires.
        If IsLoaded(strFullPathAndFileName) Then
            Me.Item(strFullPathAndFileName).LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
        Else

            Dim objXMLFile As SolutionXmlFileInterface = Nothing
            Try
                Try
                    ' A file held by another process raises IOException. The locked status event
                    ' fires and the exception is rethrown, so registration below is skipped.
                    objXMLFile = VisioFileInterface.GetVisioFileInterface(strFullPathAndFileName, FileAccess.ReadWrite, False)
                Catch ex As IOException
                    gProcessModel.FireVDXLoadStatusChanged(strFullPathAndFileName, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)
                    Throw ex
                End Try

                ' 1. Get the pointer to the xmlnode that stores the data about the Process Hierarchy Object
                If objXMLFile.SolutionXmlElement IsNot Nothing Then
                    ' Without a solution element or a ProcessHierarchy node, objProcessHierarchy
                    ' stays Nothing and is reported as invalid below.
                    Dim objXmlNamedNodeMap As XmlNode = objXMLFile.SolutionXmlElement.SelectSingleNode(UseVisioXMLNamespace("ProcessHierarchy"), objXMLFile.SolutionXmlNamespaceManager)

                    If objXmlNamedNodeMap IsNot Nothing Then
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading " & strFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                        ' Built from the XML node while the file interface is open, because the
                        ' Finally block disposes it before the hierarchy is registered.
                        objProcessHierarchy = New ProcessHierarchy(objXmlNamedNodeMap, strFullPathAndFileName, objXMLFile)
                    End If
                End If
            Finally
                objXMLFile?.Dispose()
                objXMLFile = Nothing
            End Try
            ' Reached after any successful open, including when no hierarchy was built, so the
            ' invalid-file report also happens here.
            ProcessNewlyAddedProcessHierarchy(objProcessHierarchy, strFullPathAndFileName)

            objProcessHierarchy = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Gatekeeper for the XML route. Nothing is reported as a corrupt or foreign file. Version is
    ''' compared as a string, so values below "1" such as "0.5" are turned away with an upgrade
    ''' message. Only a hierarchy that passes both checks is added under its GetPNFileName key,
    ''' followed by FireVDXAdded.
    ''' </summary>
    Private Sub ProcessNewlyAddedProcessHierarchy(objProcessHierarchy As ProcessHierarchy, strFullPathAndFileName As String)

        If objProcessHierarchy Is Nothing Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Cannot Initialise Process Hierarchy. This map may be corrupt or not be a Process Navigator Process Hierarchy.")
        ElseIf objProcessHierarchy.Version < "1" Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Wrong Version. Run the upgrade routine to convert this map to the latest version.")
        Else
            Dim strPNFileName As String = GetPNFileName(strFullPathAndFileName)
            mencStore.Add(objProcessHierarchy, strPNFileName)
            gProcessModel.FireVDXAdded(strFullPathAndFileName)
        End If
    End Sub
    ''' <summary>
    ''' Uses the document's FullName as both the key source and the stored path.
    ''' </summary>
    Public Overrides Sub Add(docArg As Document, blnEnableUpgrades As Boolean)

        Add(docArg, blnEnableUpgrades, docArg.FullName)

    End Sub

    ''' <summary>
    ''' An existing key returns without changes or events. A new hierarchy has its
    ''' FullPathAndFileName replaced only when the supplied path differs from docArg.FullName.
    ''' </summary>
    Public Overrides Sub Add(docArg As Document, blnEnableUpgrades As Boolean, strFullPathAndFileName As String)
        Dim objProcessHierarchy As ProcessHierarchy
        Dim strPNFileName As String

        strPNFileName = GetPNFileName(strFullPathAndFileName)
        If mencStore.Contains(strPNFileName) Then
            objProcessHierarchy = DirectCast(mencStore.Item(strPNFileName), ProcessHierarchy)
        Else
            objProcessHierarchy = New ProcessHierarchy(docArg, blnEnableUpgrades)
            If strFullPathAndFileName <> docArg.FullName Then
                objProcessHierarchy.FullPathAndFileName = strFullPathAndFileName
            End If
            mencStore.Add(objProcessHierarchy, strPNFileName)

            ' AddMenu is empty here, so this call has no effect unless a subclass overrides it.
            AddMenu(docArg)

        End If
    End Sub

    ''' <summary>
    ''' Empty override, so process hierarchies get no menu when added.
    ''' </summary>
    Protected Overrides Sub AddMenu(ByRef docObj As Document, Optional blnUseQueueMarkerAddon As Boolean = False)

    End Sub

    ''' <summary>
    ''' Forwards to the base scope setup with the process hierarchy template file name.
    ''' </summary>
    Public Overrides Sub BeginVisioScope(strFullPathAndFilename As String)
        MyBase.BeginVisioScope(strFullPathAndFilename, ProcessNavigatorSupport.ProcessHierarchyTemplateFileName)
    End Sub

    Public Function CreateOrOpenProcessHierarchy(strFullPathAndFileName As String) As ProcessHierarchy
        ' DirectCast throws InvalidCastException if the base creates or opens a document of
        ' another type. A Nothing result is returned as Nothing.
        CreateOrOpenProcessHierarchy = DirectCast(CreateOrOpenDocument(strFullPathAndFileName, ProcessNavigatorSupport.ProcessHierarchyTemplateFileName), ProcessHierarchy)
    End Function

End Class
