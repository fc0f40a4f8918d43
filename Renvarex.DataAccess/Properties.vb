' Holds three trees of property entities (activity, deliverable and node) read from an XML file,
' with embedded XML used as a fallback. The default path is a per-user registry value; when that
' is missing, it is the machine-recorded install folder plus "Process Navigator" and a fixed file
' name. Subclasses replace the fallback XML and the default path.
Imports System.Xml
Imports Renvarex.DataAccess.Exceptions

Public Class Properties

#Region " Constructors "

	Public Sub New()
		Me.New(DefaultFileName)
	End Sub

	Public Sub New(ByVal fileName As String)
		' The roots start as empty lists and are replaced only once the file has been read.
		Me.ActivityProperties = New Entities.Properties.Entities(New List(Of Entities.Properties.Entity))
		Me.DeliverableProperties = New Entities.Properties.Entities(New List(Of Entities.Properties.Entity))
		Me.NodeProperties = New Entities.Properties.Entities(New List(Of Entities.Properties.Entity))
		Me.FileName = fileName

		Try
			' FallbackXML is overridable and is read inside this constructor, so a subclass
			' override runs before the subclass constructor body. Any failure here is rethrown as
			' a read FileDataAccessException that carries the path.
			Using xmlProperties As New IO.PropertiesXmlDocumentFile(fileName, FallbackXML)
				Me.ActivityProperties = xmlProperties.GetActivityProperties
				Me.DeliverableProperties = xmlProperties.GetDeliverableProperties
				Me.NodeProperties = xmlProperties.GetNodeProperties
			End Using
		Catch ex As Exception
			Throw New FileDataAccessException(fileName, ex, FileDataAccessException.Operation.Read)
		End Try
	End Sub

#End Region

	''' <summary>
	''' Removes the entity from its parent's children, or from rootEntities when it has no parent.
	''' It then recurses while the parent is left childless, so removing the only leaf under two
	''' nested groups deletes all three. An emptied root list stays.
	''' </summary>
	Public Shared Sub RemoveEntity(ByVal entity As Entities.Properties.Entity, ByVal rootEntities As Entities.Properties.Entities)
		Dim parent = entity.Parent
		Dim children As Entities.Properties.Entities
		If parent IsNot Nothing Then
			children = parent.Children
		Else
			children = rootEntities
		End If

		children.Remove(entity)

		If parent IsNot Nothing AndAlso children.Count = 0 Then
			RemoveEntity(parent, rootEntities)
		End If
	End Sub

	Protected Overridable ReadOnly Property FallbackXML() As String
		Get
			Return My.[Resources].DefaultPropertiesXML
		End Get
	End Property

	Protected Shared Function DefaultFileName() As String
		Dim fileName As String = Nothing
		Dim installFolder As String = ProcessNavigatorFolder
		If Not String.IsNullOrEmpty(installFolder) Then
			fileName = Infrastructure.CommonCode.PathConcat(installFolder, DEFAULT_FILENAME)
		End If

		' A registry value takes precedence. The install-folder path is only the default, and it
		' is Nothing when no install folder is recorded.
		Return Properties.GetRegistryValue(Of String)(Microsoft.Win32.Registry.CurrentUser, REGKEY_ME, REGVALUE_PROPERTIESFILE, fileName)
	End Function

	Private Shared ReadOnly Property BaseInstallationFolder() As String
		Get
			Return Properties.GetRegistryValue(Of String)(Microsoft.Win32.Registry.LocalMachine, "SOFTWARE\Renvarex\Process Navigator", "Installation Folder", Nothing)
		End Get
	End Property

	Private Shared ReadOnly Property ProcessNavigatorFolder() As String
		Get
			Dim baseFolder = BaseInstallationFolder
			If Not String.IsNullOrEmpty(baseFolder) Then
				Return Infrastructure.CommonCode.PathConcat(baseFolder, "Process Navigator")
			End If

			Return Nothing
		End Get
	End Property

	Protected Shared Function GetRegistryValue(Of T)(ByVal hive As Microsoft.Win32.RegistryKey, ByVal subKey As String, ByVal valueName As String, Optional ByVal defaultValue As T = Nothing) As T
		Dim regKey = hive.OpenSubKey(subKey)
		If regKey Is Nothing Then
			' When the key is missing, the lookup is retried under Wow6432Node, where 64-bit
			' Windows keeps keys written by 32-bit programs.
			regKey = hive.OpenSubKey(subKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"))
		End If

		If regKey IsNot Nothing Then
			Using regKey
				' GetValue returns defaultValue for a missing value name, and the Using block
				' disposes the key after the cast to T.
				Return CType(regKey.GetValue(valueName, defaultValue), T)
			End Using
		Else
			Return defaultValue
		End If
	End Function

#Region " Properties "

	Public Property FileName() As String

	Public Property ActivityProperties() As Entities.Properties.Entities

	Public Property DeliverableProperties() As Entities.Properties.Entities

	Public Property NodeProperties() As Entities.Properties.Entities

#End Region

#Region " Private Constants "

	Private Const DEFAULT_FILENAME As String = "Properties.xml"

	Private Const REGKEY_ME As String = "SOFTWARE\Renvarex\Process Navigator\Mapping Edition"

	Private Const REGVALUE_PROPERTIESFILE As String = "Properties XML File"

#End Region

End Class
