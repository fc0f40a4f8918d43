Imports System.Reflection

''' <summary>
''' The state a passing licence check of the Mapping Edition add-in leaves (or its clearing): the tests of the add-in's
''' jobs begin behind the check, so the events Visio sends reach the add-in's handlers.
''' </summary>
Friend Module AddInLicence

    Friend Sub PassedLicenceCheck(ByVal blnPassed As Boolean)
        Type.GetType("Renvarex.ProcessNavigator.MappingEdition.Wrapper.mdlMain, Renvarex.ProcessNavigator.MappingEdition.Wrapper").GetField("mblnCalledRegistration", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, blnPassed)
    End Sub

End Module
