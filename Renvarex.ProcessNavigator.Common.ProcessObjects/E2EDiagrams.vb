Imports System.Xml
Imports Renvarex.DataAccess.VisioFileInterface
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.IO
Public Class E2EDiagrams : Inherits DocumentsBase

    ' The end-to-end diagrams of the model, beside the maps, process hierarchies and planning
    ' charts: loaded from a file's solution XML or from a document open in Visio.

    Default Public Overloads ReadOnly Property Item(intArg As Integer) As E2EDiagram
        Get
            Dim objE2EDiagram As E2EDiagram
            Try
                ' A bad index reports the ArgumentException and returns Nothing instead of
                ' throwing. Other exceptions propagate.
                objE2EDiagram = DirectCast(mencStore.Item(intArg), E2EDiagram)
            Catch ae As ArgumentException
                objE2EDiagram = Nothing
                gProcessModel.EventProgress.RaiseUnanticipatedException("Argument to clsE2EDiagrams.Item is invalid. Item set to Nothing.", ae)
            Catch ex As Exception
                Throw ex
            End Try
            Return objE2EDiagram
        End Get
    End Property
    ''' <summary>
    ''' The key is resolved by DocumentsBase. The cast throws if the stored document is not an
    ''' E2EDiagram.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(strArg As String) As E2EDiagram
        Get
            Item = DirectCast(MyBase.Item(strArg), E2EDiagram)
        End Get
    End Property
    Public Sub New()

    End Sub
    Public Overrides Sub Add(strFullPathAndFileName As String)
        AddUsingDOM(strFullPathAndFileName)
    End Sub
    ''' <summary>
    ''' Reads the diagram from the file's embedded solution XML without opening it in Visio. An
    ''' entry that is already loaded is not re-read; only its LoadStatus changes.
    ''' </summary>
    Public Sub AddUsingDOM(strFullPathAndFileName As String)

        Dim objE2EDiagram As E2EDiagram = Nothing
        If IsLoaded(strFullPathAndFileName) Then
            Me.Item(strFullPathAndFileName).LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
        Else

            Dim objXMLFile As SolutionXmlFileInterface = Nothing
            Try
                Try
                    ' The file is opened ReadWrite. An IOException is reported as FileLocked and
                    ' then rethrown, so the caller still sees the failure and nothing is stored.
                    objXMLFile = VisioFileInterface.GetVisioFileInterface(strFullPathAndFileName, FileAccess.ReadWrite, False)
                Catch ex As IOException
                    gProcessModel.FireVDXLoadStatusChanged(strFullPathAndFileName, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)
                    Throw ex
                End Try

                ' 1. Get the pointer to the xmlnode that stores the data about the End-to-End Diagram Object
                If objXMLFile.SolutionXmlElement IsNot Nothing Then
                    Dim objXmlNamedNodeMap As XmlNode = objXMLFile.SolutionXmlElement.SelectSingleNode(UseVisioXMLNamespace("E2EDiagram"), objXMLFile.SolutionXmlNamespaceManager)

                    If objXmlNamedNodeMap IsNot Nothing Then
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading " & strFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                        objE2EDiagram = New E2EDiagram(objXmlNamedNodeMap, strFullPathAndFileName, objXMLFile)
                    End If
                End If
            Finally
                ' The file interface is disposed even when reading fails. The E2EDiagram
                ' constructor must finish using objXMLFile before it returns.
                objXMLFile?.Dispose()
                objXMLFile = Nothing
            End Try
            ' Reached only when no exception escaped the Try.
            ProcessNewlyAddedE2EDiagram(objE2EDiagram, strFullPathAndFileName)

            objE2EDiagram = Nothing

        End If

    End Sub

    Private Sub ProcessNewlyAddedE2EDiagram(objE2EDiagram As E2EDiagram, strFullPathAndFileName As String)

        If objE2EDiagram Is Nothing Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Cannot Initialise End-to-End Diagram. This map may be corrupt or not be a Process Navigator End-to-End Diagram.")
        ElseIf objE2EDiagram.Version < "1" Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Wrong Version. Run the upgrade routine to convert this map to the latest version.")
        Else
            Dim strPNFileName As String = GetPNFileName(strFullPathAndFileName)
            ' The diagram is stored and FireVDXAdded raised only after both checks pass.
            mencStore.Add(objE2EDiagram, strPNFileName)
            gProcessModel.FireVDXAdded(strFullPathAndFileName)
        End If
    End Sub
    Public Overrides Sub Add(docArg As Document, blnEnableUpgrades As Boolean)

        Add(docArg, blnEnableUpgrades, docArg.FullName)

    End Sub

    ''' <summary>
    ''' The entry is keyed by the supplied path, not by docArg.FullName. If the key already exists,
    ''' the stored object is kept and the arguments are ignored. AddMenu runs only for new entries.
    ''' </summary>
    Public Overrides Sub Add(docArg As Document, blnEnableUpgrades As Boolean, strFullPathAndFileName As String)
        Dim objE2EDiagram As E2EDiagram
        Dim strPNFileName As String

        strPNFileName = GetPNFileName(strFullPathAndFileName)
        If mencStore.Contains(strPNFileName) Then
            objE2EDiagram = DirectCast(mencStore.Item(strPNFileName), E2EDiagram)
        Else
            objE2EDiagram = New E2EDiagram(docArg, blnEnableUpgrades)
            ' FullPathAndFileName is overridden only when the supplied path differs from the
            ' document's own.
            If strFullPathAndFileName <> docArg.FullName Then
                objE2EDiagram.FullPathAndFileName = strFullPathAndFileName
            End If
            mencStore.Add(objE2EDiagram, strPNFileName)

            AddMenu(docArg)

        End If
    End Sub

    Protected Overrides Sub AddMenu(ByRef docObj As Document, Optional blnUseQueueMarkerAddon As Boolean = False)

    End Sub

    Public Overrides Sub BeginVisioScope(strFullPathAndFilename As String)
        MyBase.BeginVisioScope(strFullPathAndFilename, ProcessNavigatorSupport.E2ETemplateFileName)
    End Sub

End Class
