Option Compare Text

Imports System.Resources
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants

Module mdlMain

	Public Function GetResourceString(ByVal lngID As enumResourceStringIDs) As String
		Dim objResourceManager As ResourceManager
		Dim strResult As String

		objResourceManager = New ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly)
		' The resource name is "str" followed by the enum's numeric value, e.g. ID 12 reads
		' "str12".
		strResult = objResourceManager.GetString("str" & lngID)

		''Replace carriage return In constant by vbcrlf '
		strResult = Replace(strResult, "%\n%", vbCrLf)

		''Replace tabulator In constant by vbtab '
		strResult = Replace(strResult, "%\t%", vbTab)

		Return strResult
	End Function
End Module
