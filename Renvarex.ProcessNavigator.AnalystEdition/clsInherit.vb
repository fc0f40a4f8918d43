Imports Renvarex.DataAccess.Entities.Properties
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Win32
''' <summary>
''' Copies inheritable property values from each element's Parent to the element, across all loaded
''' maps.
''' </summary>
Public Class clsInherit

    ''' <summary>
    ''' These are filled by InitialiseInheritance. Inherit must not run before it.
    ''' </summary>
    Private _activityInheritablePropertiesList As List(Of String)
    Private _deliverableInheritablePropertiesList As List(Of String)
    Private _nodeInheritablePropertiesList As List(Of String)

#Region "Inheritance"

    ' Perform inheritance. 
    Public Sub PerformInheritance()
        Dim objRollback As clsRollback

        If gProcessObjects.Maps.Count > 0 Then
            objRollback = New clsRollback
            ' The session is opened before any value changes, so the restore below covers
            ' everything this run changed.
            objRollback.InitiateRollbackSession("Refresh Property Inheritance")

            ' The progress total is the map count. Each processed map adds one step; maps after a
            ' cancel add none.
            gEventProgress.RaiseProgressBegin("Refreshing Property Inheritance", CInt(gProcessObjects.Maps.Count), ProcessNavigatorConstants.MessageStatus.trLow, True)

            ' Set all elements to HasInherited = False
            InitialiseInheritance()
            ' Perform inheritance for all maps
            For Each objMap As Map In gProcessObjects.Maps
                If Not gEventProgress.Cancelled Then
                    For Each objActivity As Activity In objMap.Activities
                        ' An element already reached as a parent through recursion has
                        ' HasInherited set. Each element is therefore processed once per run.
                        If Not objActivity.HasInherited Then
                            Inherit(objActivity, _activityInheritablePropertiesList)
                        End If
                    Next
                    For Each objDeliverable As Deliverable In objMap.Deliverables
                        If Not objDeliverable.HasInherited Then
                            Inherit(objDeliverable, _deliverableInheritablePropertiesList)
                        End If
                    Next
                    For Each objNode As Node In objMap.Nodes
                        If Not objNode.HasInherited Then
                            Inherit(objNode, _nodeInheritablePropertiesList)
                        End If
                    Next
                    gEventProgress.RaiseProgressIncrement(FileSupport.GetRelativePathFromMMR(objMap.FullPathAndFileName), ProcessNavigatorConstants.MessageStatus.trLow)

                End If
            Next
            gEventProgress.RaiseProgressEnd("Completed Property Inheritance", ProcessNavigatorConstants.MessageStatus.trLow)
            ' This runs whether or not the user cancelled. On cancel, the rollback below runs
            ' after these properties are persisted.
            PersistProperties()
            If gEventProgress.Cancelled Then
                objRollback.RestoreRollback()
                gEventProgress.CancelCompleted()
            End If
            objRollback.TerminateRollbackSession()
            objRollback = Nothing
        Else
            gEventProgress.ReportEvent("There are no maps loaded. Load at least one map before inheriting Properties.",
                                                    ProcessNavigatorConstants.enumMessageType.trException)
        End If
    End Sub

    ' Sets the HasInherited property to False for all elements.
    Private Sub InitialiseInheritance()
        ' The flags must be cleared before any Inherit call. Otherwise flags left from a previous
        ' run would make every element skip.
        For Each objElement As ElementBase In gProcessObjects.AllElements()
            objElement.HasInherited = False
        Next

        Dim properties As New Renvarex.DataAccess.Properties()

        ' When this registry setting is on, process metric properties are combined in, and their
        ' inheritable ones are copied too.
        If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then
            Dim processMetrics As New Renvarex.DataAccess.ProcessMetrics()

            processMetrics.CombineInto(properties)
        End If

        ' The lists hold only the names of properties marked Inheritable. They are rebuilt on
        ' every run.
        _activityInheritablePropertiesList = (From p In properties.ActivityProperties.FindProperties(Function(p) p.Inheritable) Select p.Name).ToList()
        _deliverableInheritablePropertiesList = (From p In properties.DeliverableProperties.FindProperties(Function(p) p.Inheritable) Select p.Name).ToList()
        _nodeInheritablePropertiesList = (From p In properties.NodeProperties.FindProperties(Function(p) p.Inheritable) Select p.Name).ToList()
    End Sub

    ' Performs inheritance for all inheritable Properties for a given element. 
    Private Sub Inherit(objElement As Node, colInheritableProperties As List(Of String))
        ' Recursion runs up the parent chain before copying, so values flow top-down in one pass.
        ' For a chain A→B→C where only A holds a value, calling this on C first updates B from A,
        ' then C from B. An element without a parent, or with InheritanceOff set, is only marked
        ' and keeps its own values. Its ancestors are not visited from here.
        Dim blnInheritanceOff As Boolean = False

        If objElement.Parent IsNot Nothing Then
            Try
                ' A missing InheritanceOff property, or a value CBool cannot convert, leaves the
                ' flag False, so inheritance goes ahead.
                blnInheritanceOff = CBool(objElement.Properties("InheritanceOff").Value)
            Catch ex As Exception
                ' An exception will be thrown here if this element doesn't have the InheritanceOff Property.
                ' This will never occur for activities or deliverables in maps, but will occur for nodes in version 1.0 maps.
            End Try
            If Not blnInheritanceOff Then
                ' First look up the hierarchy structure until the top is reached which has not yet been inherited from, or until InheritanceOff is encountered.
                If Not objElement.Parent.HasInherited Then
                    Inherit(objElement.Parent, colInheritableProperties)
                End If

                ' Now inherit from previously inherited Properties, walking back down the structure until we get to the original element.
                For Each strPropertyName In colInheritableProperties
                    ' Only differing values are assigned, so properties that already match are not
                    ' written.
                    If objElement.Properties(strPropertyName).Value <> objElement.Parent.Properties(strPropertyName).Value Then
                        objElement.Properties(strPropertyName).Value = objElement.Parent.Properties(strPropertyName).Value
                    End If
                Next
            End If
        End If
        ' Set on every path, including no parent and inheritance off. This stops the element being
        ' processed again in the same run.
        objElement.HasInherited = True
    End Sub
    ''' <summary>
    ''' Same rules as the Node overload.
    ''' </summary>
    Private Sub Inherit(objElement As Activity, colInheritableProperties As List(Of String))
        Dim blnInheritanceOff As Boolean = False

        If objElement.Parent IsNot Nothing Then
            Try
                blnInheritanceOff = CBool(objElement.Properties("InheritanceOff").Value)
            Catch ex As Exception
                ' An exception will be thrown here if this element doesn't have the InheritanceOff Property.
                ' This will never occur for activities or deliverables in maps, but will occur for nodes in version 1.0 maps.
            End Try
            If Not blnInheritanceOff Then
                ' First look up the hierarchy structure until the top is reached which has not yet been inherited from, or until InheritanceOff is encountered.
                If Not objElement.Parent.HasInherited Then
                    Inherit(objElement.Parent, colInheritableProperties)
                End If

                ' Now inherit from previously inherited Properties, walking back down the structure until we get to the original element.
                For Each strPropertyName In colInheritableProperties
                    If objElement.Properties(strPropertyName).Value <> objElement.Parent.Properties(strPropertyName).Value Then
                        objElement.Properties(strPropertyName).Value = objElement.Parent.Properties(strPropertyName).Value
                    End If
                Next
            End If
        End If
        objElement.HasInherited = True
    End Sub
    ''' <summary>
    ''' Same rules as the Node overload.
    ''' </summary>
    Private Sub Inherit(objElement As Deliverable, colInheritableProperties As List(Of String))
        Dim blnInheritanceOff As Boolean = False

        If objElement.Parent IsNot Nothing Then
            Try
                blnInheritanceOff = CBool(objElement.Properties("InheritanceOff").Value)
            Catch ex As Exception
                ' An exception will be thrown here if this element doesn't have the InheritanceOff Property.
                ' This will never occur for activities or deliverables in maps, but will occur for nodes in version 1.0 maps.
            End Try
            If Not blnInheritanceOff Then
                ' First look up the hierarchy structure until the top is reached which has not yet been inherited from, or until InheritanceOff is encountered.
                If Not objElement.Parent.HasInherited Then
                    Inherit(objElement.Parent, colInheritableProperties)
                End If

                ' Now inherit from previously inherited Properties, walking back down the structure until we get to the original element.
                For Each strPropertyName In colInheritableProperties
                    If objElement.Properties(strPropertyName).Value <> objElement.Parent.Properties(strPropertyName).Value Then
                        objElement.Properties(strPropertyName).Value = objElement.Parent.Properties(strPropertyName).Value
                    End If
                Next
            End If
        End If
        objElement.HasInherited = True
    End Sub

#End Region

End Class
