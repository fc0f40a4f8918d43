' Sets up the main analyst form: its constructor, the menu, tooltip and timer controls, and the
' counters and collections that its other partial parts use. Construction runs in a fixed order.
' The base form is built first, then the field initializers attach three progress sinks to objects
' held in mdlMain. After that the designer layout is created and two defaults are assigned. Shared
' fields hold one flag and three collections common to every instance of the form, while instance
' fields hold file counters, a set of extensions and a list of strings.
Imports System.IO
Imports System.Threading
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.Infrastructure
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.ProcessNavigator.Common.Activation

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"


    ''' <summary>
    ''' Shared, so this flag and the three collections below are one copy for every frmMain instance
    ''' and last for the life of the process; the flag starts True and the collections start empty.
    ''' </summary>
    Private Shared mblnSafeToProcessFileChanges As Boolean = True
    ''' <summary>
    ''' The non-generic Collection here is Microsoft.VisualBasic.Collection, indexed from 1, unlike
    ''' the zero-based generic Collection(Of String) used for m_FileDeleteCache.
    ''' </summary>
    Private Shared m_colStoredChangeEvents As New Collection
    Private Shared m_colStoredRenameEvents As New Collection
    Private Shared m_colStoredErrorEvents As New Collection

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Only the first frmMain constructed is stored in m_vb6FormDefInstance, and later instances
    ''' leave it unchanged. IsInitialising is True only while InitializeComponent runs, so code that
    ''' checks it can tell designer setup apart from later changes.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me

        Me.IsInitialising = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.IsInitialising = False

        ' These two values are assigned after the layout is built, so they override anything set
        ' on them during InitializeComponent.
        msglInfoExceptionSplit = 0.5

        mblnMapsItemCheckEnabled = True

    End Sub


#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Because these fields are WithEvents, any Handles clause on them moves to the new control
    ''' whenever a field is reassigned.
    ''' </summary>
    Public WithEvents mnuViewSeperator1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuEditReplaceHyperlink As System.Windows.Forms.MenuItem
    Public WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Public WithEvents mnuView As System.Windows.Forms.MenuItem
    Public WithEvents mnuToolsOption As System.Windows.Forms.MenuItem
    Public WithEvents mnuTools As System.Windows.Forms.MenuItem
    Public WithEvents mnuMultiMapRefresh As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewSeperator3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuDatabase As System.Windows.Forms.MenuItem
    Public WithEvents mnuHTMLWizard As System.Windows.Forms.MenuItem
    Public WithEvents mnuExport As System.Windows.Forms.MenuItem
    Public WithEvents mnuMultiMap As System.Windows.Forms.MenuItem
    Public WithEvents mnuAEHelp As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewSeperator7 As System.Windows.Forms.MenuItem
    Public WithEvents mnuCheckforUpdates As System.Windows.Forms.MenuItem
    Public WithEvents mnuSpace8 As System.Windows.Forms.MenuItem
    Public WithEvents mnuSupportHome As System.Windows.Forms.MenuItem
    Public WithEvents mnuFAQs As System.Windows.Forms.MenuItem
    Public WithEvents mnuSpace9 As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Public WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Public WithEvents timTimer As System.Windows.Forms.Timer

#End Region

#Region "Events From Classes"

    'UPGRADE_WARNING: Event mEventProgressSink.Progress may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
    Private WithEvents mEventProgressSink As HelperEventProgress = mdlMain.gEventProgress
    'UPGRADE_WARNING: Event ProcessObjects.EventProgress may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
    Private WithEvents mProcessObjectsEventProgressSink As HelperEventProgress = mdlMain.gProcessObjects.EventProgress
    ''' <summary>
    ''' VB runs these initializers right after MyBase.New and before the constructor body, so the
    ''' progress handlers are wired before InitializeComponent. mdlMain.gProcessObjects and
    ''' mdlMain.gfrmConfigure must already exist, or reading their EventProgress fails during
    ''' construction.
    ''' </summary>
    Private WithEvents mMappingOptionsEventProgressSink As HelperEventProgress = mdlMain.gfrmConfigure.EventProgress

#End Region

#Region "Variables"

    Private mblnUserTrigger As Boolean = False

    ''' <summary>
    ''' Uses the default string comparer, so matching is case-sensitive and adding the same
    ''' extension twice stores it once.
    ''' </summary>
    Friend mIncorrectFileExtensions As HashSet(Of String) = New HashSet(Of String)()

    Private mBeginCount As Integer = 0
    Private mintTotal As Integer = 0 'log total number of files
    Private mlngCurrent As Long = 1  'log current file number


    Private m_FileDeleteCache As Collection(Of String) = New Collection(Of String)

#End Region


#Region "File Menu Bar"

#Region "File Exit Menu Item"


#End Region


#End Region


#Region "Database Menu"

#Region "Network Version Menu Item"


#End Region
#Region "Maps without database connection Menu Item"


#End Region

#End Region

#Region "Export Menu"


#End Region

#Region "Multimap Menu"


#End Region

#Region "Help Menu"

#Region "Check for updates menu item"

#End Region

#Region "Support_Home Menu Item"

#End Region


#Region "Help Menu Item"


#End Region

#Region "About Menu Item"


#End Region


#End Region

#Region "Reports Menu"

#End Region

#Region "Error Handlers"

#End Region


End Class
