' Loads a second property set and merges it into another Properties object. The file path comes
' from a per-user registry value, and built-in XML is the fallback. For each of the three entity
' roots, entries in the target whose names match this set's names are first deleted, ignoring
' case. Then this set's entities are appended, so they replace entries rather than duplicate them.
Imports System.Diagnostics.CodeAnalysis
Imports Renvarex.DataAccess.Exceptions

Public Class ProcessMetrics
	Inherits Properties

#Region " Constructor "

	Public Sub New()
		' Here DefaultFileName resolves to the shadowing function below, so the path passed is the
		' metrics path, which is Nothing when the registry value is absent.
		MyBase.New(DefaultFileName)
	End Sub

#End Region

#Region " Public Methods "

	Public Sub CombineInto(ByVal props As Properties)
		' Removal must come before appending, or the name lookup could find and delete the entries
		' just appended.
		RemoveDuplicates(props, Function(p As Properties) p.ActivityProperties)
		AppendMetrics(props, Function(p As Properties) p.ActivityProperties)

		RemoveDuplicates(props, Function(p As Properties) p.DeliverableProperties)
		AppendMetrics(props, Function(p As Properties) p.DeliverableProperties)

		RemoveDuplicates(props, Function(p As Properties) p.NodeProperties)
		AppendMetrics(props, Function(p As Properties) p.NodeProperties)
	End Sub

#End Region

#Region " Private Methods "

	Private Sub RemoveDuplicates(ByVal props As Properties, ByVal rootSelector As Func(Of Properties, Entities.Properties.Entities))
		Dim baseRoot = rootSelector(Me)
		Dim otherRoot = rootSelector(props)

		' The always-true predicate yields every property, and each one removes only the first
		' name match in the target.
		For Each prop In baseRoot.FindProperties(Function(p As Entities.Properties.Property) True)
			Dim match = otherRoot.FindProperties(Function(p As Entities.Properties.Property) String.Compare(p.Name, prop.Name, True) = 0).FirstOrDefault
			If match IsNot Nothing Then
				Properties.RemoveEntity(match, otherRoot)
			End If
		Next
	End Sub

	Private Sub AppendMetrics(ByVal props As Properties, ByVal rootSelector As Func(Of Properties, Entities.Properties.Entities))
		Dim baseRoot = rootSelector(Me)
		rootSelector(props).AddRange(baseRoot)
	End Sub

#End Region

#Region " Protected "

	Protected Overrides ReadOnly Property FallbackXML() As String
		Get
			Return My.Resources.DefaultProcessMetricsXML
		End Get
	End Property

	''' <summary>
	''' Unlike the base version, this has no install-folder default.
	''' </summary>
	Protected Shared Shadows Function DefaultFileName() As String
		Return Properties.GetRegistryValue(Of String)(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics File", Nothing)
	End Function

#End Region

End Class
