Option Compare Text
Imports Renvarex.ProcessNavigator.Common.Helper
''' <summary>
''' Provides an interface to windows that need to interact with forms in this assembly
''' </summary>
Module mdlMain
    Private Const c_strAnalystEdition As String = "Analyst Edition"
    Private Const c_strMappingEdition As String = "Mapping Edition"

    ''' <summary>
    ''' Holds the name of the selected product being activated in the frmEditActivation form
    ''' </summary>
    Friend gintProductToActivate As trInterface.enumProducts

    Friend ReadOnly Property ProductToActivate() As String
        Get
            Select Case gintProductToActivate
                Case trInterface.enumProducts.trAnalystEdition
                    Return c_strAnalystEdition
                Case trInterface.enumProducts.trMappingEdition
                    Return c_strMappingEdition
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Friend Function GetActivationRegistryKey() As Microsoft.Win32.RegistryKey
        'Open the Renvarex SubKey or Open It
        Dim oSoftwareKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        Dim oRenvarexKey As Microsoft.Win32.RegistryKey = oSoftwareKey.CreateSubKey("Renvarex")
        'Open GaP Activation Subkey or Create It
        Dim oActivationKey As Microsoft.Win32.RegistryKey = oRenvarexKey.CreateSubKey("Activation")
        Return oActivationKey
    End Function

    Public Function GetResourceString(ByVal lngID As AssemblyConstants.enumResourceStringID) As String
        'Get a Standard Returnable in GaP Messages
        Dim rm As New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly)
        GetResourceString = rm.GetString("str" & lngID)
        GetResourceString = Replace(GetResourceString, "%\n%", Microsoft.VisualBasic.vbNewLine)
        GetResourceString = Replace(GetResourceString, "%\t%", vbTab)
    End Function

End Module
