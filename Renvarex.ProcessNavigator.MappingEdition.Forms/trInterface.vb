' Acts as the COM-visible entry point that opens this assembly's dialogs, with each method
' building one form, handing it a Visio shape, element or selection, and showing it modally. The
' constructor stores the process model in the module-wide gProcessObjects, which
' ShowPositionalOverride reads, and Dispose sets it back to Nothing. Because that field is shared,
' the model from the most recent constructor is the one every instance sees, and disposing any
' instance clears it for all of them. EventProgress hands out the single progress object that the
' module creates at load.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.Helper.HelperEventProgress
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.Helper.FormsSupport
Imports Visio = Microsoft.Office.Interop.Visio
<ProgId("trMEForms_NET.trInterface")>
Public Class trInterface
    Implements IDisposable

    '--------------------------------------------------------
    'Module Name: trInterface
    'Description: Controller class which is used to the forms (all Interface) for
    '             individual entities
    '
    '--------------------------------------------------------

    Private Const c_mstrModuleName As String = "trInterface"


#Region "Form wrapper Functions"

    Public Sub ShowConfigure()
        Dim frmMyForm As New frmConfigure()
        frmMyForm.ShowDialog()
        frmMyForm.Dispose()
        frmMyForm = Nothing
    End Sub

    Public Sub ShowAbout()
        About()
    End Sub

    Public Sub ShowElementDrop(ByVal lngElementType As StencilMaster, _
                                      Optional ByVal objElement As Object = Nothing)


        Dim frmMyForm As New frmDrop(lngElementType)
        Dim blnDisplay As Boolean = False
        ' A connector dialog always opens, even with no element. Any other type opens only when an
        ' element is passed in; otherwise the form is built but never shown.
        Select Case lngElementType
            Case StencilMaster.etConnector
                blnDisplay = True
            Case Else
                If objElement IsNot Nothing Then
                    frmMyForm.Element = objElement
                    blnDisplay = True
                End If
        End Select

        If blnDisplay = True Then
            frmMyForm.ShowDialog()
        End If
        frmMyForm = Nothing
    End Sub

    ''' <summary>
    ''' Determines whether the currently selected shapes should have a positional override applied to them
    ''' </summary>
    Public Sub ShowPositionalOverride()
        Dim selSelection As Visio.Selection

        selSelection = gProcessObjects.CurrentSelection

        ' With nothing selected, no dialog appears and the call returns silently.
        If selSelection.Count > 0 Then
            Dim frmPositionalOverride As New frmPositionalOverride(selSelection)
            frmPositionalOverride.ShowDialog()
        End If
    End Sub

    Public Sub ShowRightSideInput(ByVal shpConnector As Visio.Shape)
        Dim frmMyForm As New frmRightSide
        ' Connector must be set before ShowDialog, because the form's Closed handler moves that
        ' shape's end point.
        frmMyForm.Connector = shpConnector
        frmMyForm.ShowDialog()
        frmMyForm.Dispose()
    End Sub

    Public Sub ShowInvalidConnection(ByVal shpConnector As Visio.Shape)
        Dim frmMyForm As New frmValidConnection
        frmMyForm.Connector = shpConnector
        frmMyForm.ShowDialog()
        frmMyForm.Dispose()
        frmMyForm = Nothing
    End Sub

    Private Sub Class_Initialize_Renamed()

    End Sub

    Public Sub New(ByRef objProcessObjects As ProcessObjects.ProcessModel)

        gProcessObjects = objProcessObjects

        Class_Initialize_Renamed()

    End Sub


    Private Sub Class_Terminate_Renamed()
        gProcessObjects = Nothing
    End Sub

    Public Sub ShowMultipleConnectors(ByVal lngSide As Integer, ByVal shpConnector As Visio.Shape)
        ' lngSide and the connector go straight to the frmMultiple constructor, and this class
        ' checks neither of them.
        Dim frmMyForm As New frmMultiple(lngSide, shpConnector)
        frmMyForm.ShowDialog()
        frmMyForm.Dispose()
    End Sub

    Public ReadOnly Property CheckRegistrationValue() As Boolean

        Get

        End Get
    End Property

    Public ReadOnly Property ShowCheckRegistration() As Boolean

        Get

        End Get
    End Property

    Public ReadOnly Property RegistrationCacheUpdated() As Boolean

        Get

        End Get
    End Property

    Public Function PromptUserToCloseFile(ByVal strProductCode As String) As Boolean

    End Function

    Public ReadOnly Property EventProgress() As Helper.HelperEventProgress

        Get
            ' Returns the same HelperEventProgress instance on every call, created once with
            ' mdlMain, so every caller shares one object and whatever state it carries.
            EventProgress = gEventProgress
        End Get

    End Property

    ''' <summary>
    ''' Handles the clean up of the class
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears gProcessObjects, after which ShowPositionalOverride has no model to read until a
        ' new instance is constructed.
        Class_Terminate_Renamed()
    End Sub

#End Region

End Class
