Imports Microsoft.Win32

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class RegistryInterface

	''' <summary>
	''' A Boolean is stored as 1 or 0 because the registry has no Boolean type; other values are
	''' passed to SetValue unchanged.
	''' </summary>
	Public Shared Sub WriteValue(ByVal rkeyParent As RegistryKey, ByVal strSubKey As String, ByVal strValueName As String, ByVal objValue As Object)
		Dim rkeySubKey As RegistryKey

		'Opens the parent key currently on the computer'
		rkeySubKey = rkeyParent.OpenSubKey(strSubKey, True)

		'If the parent key does not exist then create it,'
		If rkeySubKey Is Nothing Then
			' CreateSubKey also creates any missing intermediate keys in the path.
			rkeySubKey = rkeyParent.CreateSubKey(strSubKey)
		End If

		'Save a value in the new subkey(a setting)'
		If TypeOf objValue Is Boolean Then
			If objValue = True Then
				objValue = 1
			Else
				objValue = 0
			End If
		End If
		rkeySubKey.SetValue(strValueName, objValue)
		rkeySubKey.Close()
	End Sub 'WriteValue(StringObject)

	''' <summary>
	''' Only checks that the key opens for reading; a key that exists but cannot be opened counts as
	''' absent.
	''' </summary>
	Public Shared Function KeyExists(ByVal rkeyParent As RegistryKey, ByVal strSubKey As String) As Boolean
		Dim rkey As RegistryKey

		rkey = rkeyParent.OpenSubKey(strSubKey, False)
		If rkey Is Nothing Then
			Return False
		Else
			rkey.Close()
			Return True
		End If
	End Function

	Public Shared Function KeyValueExists(ByVal rkeyParent As RegistryKey, ByVal strSubKey As String, ByVal strValueName As String) As Boolean
		Dim rkey As RegistryKey

		rkey = rkeyParent.OpenSubKey(strSubKey, False)
		If rkey Is Nothing Then
			Return False 'No Parent key on the system.'
		Else
			' GetValue returns Nothing when the value name is missing.
			Dim objValue As Object = rkey.GetValue(strValueName)
			rkey.Close()
			If objValue Is Nothing Then
				Return False '(Default)'
			Else
				Return True
			End If
		End If
	End Function
	''' <summary>
	''' The default is returned both when the key is missing and when the value is missing.
	''' </summary>
	Public Shared Function ReadValue(ByVal rkeyParent As RegistryKey, ByVal strSubKey As String, ByVal strValueName As String, ByVal objDefaultValue As Object) As Object
		Dim rkeySubKey As RegistryKey

		'Opens the parent key '
		rkeySubKey = rkeyParent.OpenSubKey(strSubKey, False)

		'If the parent key does not exist, return the default value '
		If rkeySubKey Is Nothing Then
			Return objDefaultValue
		End If

		'Return a value in the new subkey which is a setting '
		Dim objValue As Object = rkeySubKey.GetValue(strValueName, objDefaultValue)
		rkeySubKey.Close()
		Return objValue
	End Function

End Class
