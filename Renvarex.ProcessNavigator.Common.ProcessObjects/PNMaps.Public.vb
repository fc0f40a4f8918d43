' Gives Maps typed indexers, change events that the assembly raises, start-point generation,
' property-descriptor lists and an Excel export. Each event is a public event paired with a Friend
' Fire method, so only code in this assembly can raise it. Start-point generation and the
' descriptor lists read the cached Deliverables and Activities views and the Nodes list from the
' main part of the class, so they see the state as of the last calc-flag rebuild.
Option Strict On
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Office.Interop
Imports Renvarex.DataAccess.VisioFileInterface

Partial Public Class Maps
    ''' <summary>
    ''' Shadows the base indexer to return a Map. An index that the store rejects with
    ''' ArgumentException is reported and gives Nothing; any other exception propagates to the
    ''' caller.
    ''' </summary>
    Public Shadows ReadOnly Property Item(ByVal intArg As Integer) As Map
        Get
            Try
                Item = CType(mencStore.Item(intArg), Map)
            Catch objArgumentException As ArgumentException
                Item = Nothing
                gProcessModel.EventProgress.RaiseUnanticipatedException("Argument to clsMaps.Item is invalid. Item set to Nothing.", objArgumentException)
            Catch objException As Exception
                Throw objException
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Looks the key up through the base indexer and casts the result to Map.
    ''' </summary>
    Public Shadows ReadOnly Property Item(ByVal strArg As String) As Map
        Get
            Return CType(MyBase.Item(strArg), Map)
        End Get
    End Property

    Public Event ActivityAdded()
    Friend Sub FireActivityAdded()
        RaiseEvent ActivityAdded()
    End Sub
    Public Event ActivityDeleted()
    Friend Sub FireActivityDeleted()
        RaiseEvent ActivityDeleted()
    End Sub
    Public Event DeliverableAdded()
    Friend Sub FireDeliverableAdded()
        RaiseEvent DeliverableAdded()
    End Sub
    Public Event DeliverableDeleted()
    Friend Sub FireDeliverableDeleted()
        RaiseEvent DeliverableDeleted()
    End Sub
    Public Event ElementConstructed()
    Friend Sub FireElementConstructed()
        RaiseEvent ElementConstructed()
    End Sub
    Public Event ElementDisposed()
    Friend Sub FireElementDisposed()
        RaiseEvent ElementDisposed()
    End Sub
    Public Event ElementFinalized()
    Friend Sub FireElementFinalized()
        RaiseEvent ElementFinalized()
    End Sub
    Public Event PropertiesAdded(ByVal intNumberAdded As Integer)
    Friend Sub FirePropertiesAdded(ByVal intNumberAdded As Integer)
        RaiseEvent PropertiesAdded(intNumberAdded)
    End Sub
    Public Event PropertiesDeleted(ByVal intNumberDeleted As Integer)
    Friend Sub FirePropertiesDeleted(ByVal intNumberDeleted As Integer)
        RaiseEvent PropertiesDeleted(intNumberDeleted)
    End Sub

    ''' <summary>
    ''' Runs for each external level-1 deliverable with no suppliers. It sets the deliverable's
    ''' E2EPID property to its name, then creates a shallow E2EP on its page, keyed by its UniqueID
    ''' and starting at that deliverable. If an E2EP on the page already has that UniqueID, the
    ''' ArgumentException is reported and no E2EP is made, but the E2EPID property has already been
    ''' set.
    ''' </summary>
    Public Sub simAutoGenerateStartPointsAndE2EPs()
        Dim intE2EPUID As Integer = 1
        Dim objE2EP As E2EP

        For Each objDeliverable As Deliverable In Deliverables
            Dim blnST As Boolean = False
            If objDeliverable.InternalStatus = Deliverable.trInternalStatus.trExternal And objDeliverable.Level = 1 Then
                If objDeliverable.Suppliers.Count = 0 Then
                    objDeliverable.Properties("E2EPID", True).Value = objDeliverable.Name
                    ' If there are no suppliers and the Deliverable is external, then this could be the start of an E2EP violating a needed Start Point
                    Try
                        objE2EP = objDeliverable.MapPage.CreateAndAddShallowE2EP(objDeliverable.UniqueID)
                        objE2EP.StartPointID = objDeliverable.Name
                        objE2EP.StartDeliverable = objDeliverable
                    Catch objArgumentException As System.ArgumentException
                        Dim expDuplicateKeyException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An E2EP on " & objDeliverable.MapPage.Name & " has the same Unique ID as another E2EP on the same page. Load " & objDeliverable.ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The E2EP will not be included in the Process Navigator scope.", expDuplicateKeyException)
                    End Try
                    intE2EPUID += 1
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Unique descriptors of the visible activity properties, keyed by the descriptor's ToString,
    ''' so the first descriptor seen for each text is the one kept. The deliverable and node
    ''' versions below follow the same rule.
    ''' </summary>
    Public Function GetActivityPropertyDescriptors() As Encyclopaedia
        Dim objPropertyDescriptor As PropertyDescriptor
        Dim objActivity As Activity
        Dim objProperty As [Property]
        Dim eryPropertyDescriptors As New Encyclopaedia

        For Each objActivity In Activities
            For Each objProperty In objActivity.Properties
                If objProperty.Visible Then
                    objPropertyDescriptor = objProperty.GetDescriptor
                    If Not eryPropertyDescriptors.Contains(objPropertyDescriptor.ToString) Then eryPropertyDescriptors.Add(objPropertyDescriptor, objPropertyDescriptor.ToString)
                End If
            Next
        Next

        Return eryPropertyDescriptors
    End Function

    Public Function GetDeliverablePropertyDescriptors() As Encyclopaedia
        Dim objPropertyDescriptor As PropertyDescriptor
        Dim objDeliverable As Deliverable
        Dim objProperty As [Property]
        Dim eryPropertyDescriptors As New Encyclopaedia

        For Each objDeliverable In Deliverables
            For Each objProperty In objDeliverable.Properties
                If objProperty.Visible Then
                    objPropertyDescriptor = objProperty.GetDescriptor
                    If Not eryPropertyDescriptors.Contains(objPropertyDescriptor.ToString) Then eryPropertyDescriptors.Add(objPropertyDescriptor, objPropertyDescriptor.ToString)
                End If
            Next
        Next

        Return eryPropertyDescriptors
    End Function
    Public Function GetNodePropertyDescriptors() As Encyclopaedia
        Dim objPropertyDescriptor As PropertyDescriptor
        Dim objNode As Node
        Dim objProperty As [Property]
        Dim eryPropertyDescriptors As New Encyclopaedia

        For Each objNode In Nodes
            For Each objProperty In objNode.Properties
                If objProperty.Visible Then
                    objPropertyDescriptor = objProperty.GetDescriptor
                    If Not eryPropertyDescriptors.Contains(objPropertyDescriptor.ToString) Then eryPropertyDescriptors.Add(objPropertyDescriptor, objPropertyDescriptor.ToString)
                End If
            Next
        Next

        Return eryPropertyDescriptors
    End Function

    ''' <summary>
    ''' One cache per Maps instance, exposed read-only so every caller uses the same object.
    ''' </summary>
    Private mobjMatchedMapPagesByDelTypeCache As New MatchedMapPagesByDelTypeCache

    Public ReadOnly Property MatchedMapPagesByDelTypeCache As MatchedMapPagesByDelTypeCache
        Get
            Return mobjMatchedMapPagesByDelTypeCache
        End Get
    End Property

    ''' <summary>
    ''' Fills the export helper from this Maps object and writes it into a memory stream. If
    ''' progress was cancelled, the stream is returned empty. The helper is disposed in both cases.
    ''' Any exception is reported and not rethrown, and the function then returns Nothing.
    ''' </summary>
    Public Function ExportToExcel(ByVal strExcelXMLFile As String) As System.IO.Stream
        Try
            Dim objExcelExportHelper As New ExcelExportHelper
            Dim objStream As New System.IO.MemoryStream

            Try
                objExcelExportHelper.PopulateXML(Me)
                If Not gProcessModel.EventProgress.Cancelled Then objStream = CType(objExcelExportHelper.SaveStream(objStream), System.IO.MemoryStream)
            Finally
                objExcelExportHelper.Dispose()
            End Try
            objExcelExportHelper = Nothing
            Return objStream
        Catch objRenvarexGeneralException As RenvarexGeneralException
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("This file has not been exported to Excel.", "")
        Catch objException As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Failure exporting selected maps to Excel.", objException)
        End Try
    End Function
End Class
