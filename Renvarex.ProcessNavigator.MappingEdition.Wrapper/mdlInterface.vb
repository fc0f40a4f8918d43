' Provides the public entry points that open mapping-edition dialogs and tools. Most follow one
' sequence: create a trInterface over gProcessModel, hook its EventProgress into
' gobjEventProgress, show the UI only if CheckRegistration returns True, then unhook and dispose.
' The hook must come before the UI call so that its progress events reach the shared reporter, and
' each Initialise has a matching Terminate. ActivationStatus and LayoutShapes skip the
' registration check. ShowInvalidConnection finds a document, page and connector by index strings
' and tolerates specific COM errors at each level.
Option Explicit On
Option Strict On

Public Module mdlInterface

    Public Sub About()

        Dim objTr As New Forms.trInterface(gProcessModel)

        gobjEventProgress.InitialiseMEFormsEvents(objTr.EventProgress)

        ' When CheckRegistration returns False, it has already closed the current map. Only the
        ' show step is skipped here; the hook is still removed and the object disposed.
        If CheckRegistration() Then
            objTr.ShowAbout()
        End If

        gobjEventProgress.TerminateMEFormsEvents()

        objTr.Dispose()
        objTr = Nothing

    End Sub

    Public Sub Configure()

        Dim objTr As New Forms.trInterface(gProcessModel)

        gobjEventProgress.InitialiseMEFormsEvents(objTr.EventProgress)

        If CheckRegistration() Then
            objTr.ShowConfigure()
        End If

        gobjEventProgress.TerminateMEFormsEvents()

        objTr.Dispose()
        objTr = Nothing

    End Sub

    ''' <summary>
    ''' Uses the shared DrillDown component, tagged as called from the mapping edition, with its own
    ''' pair of initialise and terminate calls. When objElement is omitted, Nothing is passed on
    ''' unchanged.
    ''' </summary>
    Public Sub DrillDown(Optional ByVal objElement As Object = Nothing)

        Dim objTr As New Common.DrillDown.trInterface(gProcessModel, Common.Helper.ProcessNavigatorConstants.enumCallingApplication.trMappingEdition)

        gobjEventProgress.InitialiseMEDrillDownEvents(objTr.EventProgress)

        If CheckRegistration() Then
            objTr.DrillDown(objElement)
        End If

        gobjEventProgress.TerminateMEDrillDownEvents()

        objTr.Dispose()
        objTr = Nothing

    End Sub

    Public Sub Properties(Optional ByVal objElement As Common.ProcessObjects.ElementBase = Nothing)

        Dim objTr As New Renvarex.ProcessNavigator.MappingEdition.Properties.trInterface(gProcessModel)

        gobjEventProgress.InitialiseMEPropertiesEvents(objTr.EventProgress)

        If CheckRegistration() Then
            objTr.Properties(objElement)
        End If

        gobjEventProgress.TerminateMEPropertiesEvents()

        objTr.Dispose()
        objTr = Nothing

    End Sub

    ''' <summary>
    ''' No event hookup and no registration check, so the activation status can be shown whatever
    ''' the licence state.
    ''' </summary>
    Public Sub ActivationStatus()

        Dim objA As New Common.Activation.ActivationManager(Renvarex.ProcessNavigator.Common.Activation.trInterface.enumProducts.trMappingEdition)

        objA.ShowActivationStatus()

    End Sub

    Public Sub PositionalOverride()

        Dim objTr As New Forms.trInterface(gProcessModel)

        gobjEventProgress.InitialiseMEFormsEvents(objTr.EventProgress)

        If CheckRegistration() Then
            objTr.ShowPositionalOverride()
        End If

        gobjEventProgress.TerminateMEFormsEvents()

        objTr.Dispose()
        objTr = Nothing

    End Sub

    Public Sub LayoutShapes(ByVal strDocIndex As String, ByVal strPagIndex As String)

        ' The document and page indices are keys into the Maps and MapPages collections.
        gProcessModel.Maps.Item(strDocIndex).MapPages.Item(strPagIndex).LayoutShapes()

    End Sub

    Public Sub ShowInvalidConnection(ByVal appVisio As Microsoft.Office.Interop.Visio.Application, ByVal strDocIndex As String, ByVal strPagIndex As String, ByVal strConnectorShapeIndex As String)

        Dim objTr As Forms.trInterface
        Dim objDocument As Microsoft.Office.Interop.Visio.Document = Nothing
        Dim objPage As Microsoft.Office.Interop.Visio.Page = Nothing
        Dim objShape As Microsoft.Office.Interop.Visio.Shape = Nothing

        ' Each lookup level accepts only the listed COM error codes, each of which is commented as
        ' meaning the object has closed, and rethrows everything else. When an error is accepted,
        ' the variable stays Nothing, so the deeper lookups and the form are skipped and the
        ' method simply returns.
        Try
            objDocument = appVisio.Documents.Item(strDocIndex)
        Catch ex As System.Runtime.InteropServices.COMException
            Select Case ex.ErrorCode
                Case -2032465760
                    'if the the Document has been closed, ignore the error
                Case Else
                    Throw ex
            End Select
        Catch ex As Exception
            Throw ex
        End Try

        If Not objDocument Is Nothing Then
            Try
                objPage = objDocument.Pages.Item(strPagIndex)
            Catch ex As System.Runtime.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        'if the the Page has been closed, ignore the error
                    Case Else
                        Throw ex
                End Select
            Catch ex As Exception
                Throw ex
            End Try

            If Not objPage Is Nothing Then
                Try
                    objShape = objPage.Shapes.Item(strConnectorShapeIndex)
                Catch ex As System.Runtime.InteropServices.COMException
                    Select Case ex.ErrorCode
                        ' The shape lookup accepts two codes, one of them the same code the page
                        ' lookup accepts.
                        Case -2032465756, -2032465660
                            'if the the ConnectorShape has been closed, ignore the error
                        Case Else
                            Throw ex
                    End Select
                Catch ex As Exception
                    Throw ex
                End Try

                If Not objShape Is Nothing Then
                    ' No CheckRegistration here: the invalid-connection form opens whenever the
                    ' connector shape was found.
                    objTr = New Forms.trInterface(gProcessModel)

                    gobjEventProgress.InitialiseMEFormsEvents(objTr.EventProgress)

                    objTr.ShowInvalidConnection(objShape)

                    gobjEventProgress.TerminateMEFormsEvents()

                    objTr.Dispose()
                    objTr = Nothing
                End If
            End If
        End If


    End Sub

End Module
