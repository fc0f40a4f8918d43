' Holds the field declarations of a Windows Forms options dialog: shared fields for a single
' default instance, constants for default file names and forbidden file-name characters, and a
' Win32 SendMessage import that can set tab stops in a list box.
Imports Renvarex.DataAccess.VisioFileInterface
Imports ADODB
Imports Renvarex.ProcessNavigator.Common.Helper.Core
Imports Renvarex.ProcessNavigator.Common.Helper.FileHelper
Imports System.ServiceProcess
Imports Renvarex.ProcessNavigator.AnalystEdition.My.Resources
Imports Renvarex.ProcessNavigator.Common.Helper.MessageWindow
Imports Renvarex.ProcessNavigator.Common.Helper.WinApi
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.MappingEdition.Forms.Interfaces
Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports Renvarex.ProcessNavigator.Common.Helper.AdoHelper
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess
Imports Renvarex.ProcessNavigator.Common.Helper.MicroDev
Imports Renvarex.DataAccess.Interfaces

Partial Friend Class frmOptions
  Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip

  Dim mblnIsInitialising As Boolean

#Region "DefInstance"
  ''' <summary>
  ''' Shared fields exist once per application domain, so every caller sees the same default
  ''' instance and initialising flag.
  ''' </summary>
  Private Shared m_vb6FormDefInstance As frmOptions
  Private Shared m_InitializingDefInstance As Boolean
#End Region

  Private mstrMultiMapRootInitial As String
  Private Const c_mstrDefaultStyleSheetFile As String = "styles.css"
  Private Const c_mstrDefaultPropertiesTextFile As String = "Properties.txt"
  ''' <summary>
  ''' This is the Win32 list box message for setting tab stops; with it, wParam gives the number of
  ''' stops and lParam points to the first stop in an array.
  ''' </summary>
  Private Const LB_SETTABSTOPS As Short = &H192
  ''' <summary>
  ''' Because lParam is passed ByRef, passing an array's first element sends its address, which the
  ''' list box message needs.
  ''' </summary>
  Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
  ''' <summary>
  ''' Each of these characters is not allowed by Windows in a file name.
  ''' </summary>
  Private Const c_mstrInvalidCharecters As String = "\/:*<>|?"
  Private mblnLoggingChanged As Boolean
  Private mInitialTaskFile As String
End Class
