' Keeps a single, lazily created frmMain reachable through a shared property, and declares the
' form's event-bound fields for maps, the process model, two file system watchers and the toolbar
' buttons. Each is WithEvents, so the form's Handles clauses follow whatever object the field
' currently holds.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Public Shared Property DefInstance() As frmMain
        Get
            ' A disposed form cannot be shown again, so a closed instance is replaced rather than
            ' returned. The first Get after closing builds a new form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is True only while the constructor runs from this getter, so code
                ' reached during construction can detect that case.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMain()
                m_InitializingDefInstance = False
            End If
            Return m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMain)
            ' Assigning Nothing makes the next Get create a fresh form.
            m_vb6FormDefInstance = Value
        End Set
    End Property

#Region " PROPERTIES "

    ''' <summary>
    ''' Reassigning a WithEvents field detaches the handlers from the old object and attaches them
    ''' to the new one.
    ''' </summary>
    Private WithEvents mobjMaps As Common.ProcessObjects.Maps
    Private WithEvents mobjProcessModel As Common.ProcessObjects.ProcessModel

#End Region

#Region " PUBLIC METHODS "
    Private WithEvents mWatcher As System.IO.FileSystemWatcher
    Private mstrWatcherFilter As String
    Private WithEvents mLockFileWatcher As System.IO.FileSystemWatcher
#End Region

#Region "TOOLBAR BUTTONS"

    ''' <summary>
    ''' While a button field is Nothing, no handler for it can fire.
    ''' </summary>
    Private WithEvents tbarReplaceHyperlinks As PNToolBarButton
    Private WithEvents tbarReplaceData As PNToolBarButton
    Private WithEvents tbarOptions As PNToolBarButton
    Private WithEvents tbarMappingOptions As PNToolBarButton
    Private WithEvents tbarRefreshOffPageConnectors As PNToolBarButton
    Private WithEvents tbarGenerateNextLevel As PNToolBarButton
    Private WithEvents tbarGenerateProcessHierarchy As PNToolBarButton
    Private WithEvents tbarExportToDatabase As PNToolBarButton
    Private WithEvents tbarExportToHTML As PNToolBarButton
    Private WithEvents tbarExportToXMLHierarchy As PNToolBarButton
    Private WithEvents tbarExportToXMLCatalogue As PNToolBarButton
    Private WithEvents tbarExportToProject As PNToolBarButton
    Private WithEvents tbarOtherReport As PNToolBarButton
    Private WithEvents tbarHelp As PNToolBarButton
    Private WithEvents tbarCheckForUpdates As PNToolBarButton
    Private WithEvents tbarNewVisioProcess As PNToolBarButton
    Private WithEvents tbarNewExcelProcess As PNToolBarButton
    Private WithEvents tbarReplaceShapes As PNToolBarButton
    Private WithEvents tbarGeneratePlanningChart As PNToolBarButton
    Private WithEvents tbarExportToMultipleExcel As PNToolBarButton
    Private WithEvents tbarExportToSingleExcel As PNToolBarButton
    Private WithEvents tbarExportToVisio As PNToolBarButton
    Private WithEvents tbarImportFromXMLCatalogue As PNToolBarButton

#End Region

End Class
