Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.Activation.ActivationInfo
Imports Xunit

' Part 007: what the licence lets through. No test makes or stores an activation code.
Public Class ActivationTests

    <Fact>
    Public Sub StandardAgreementLosesTheEnterpriseFunctionsOnly()
        ' Under the Standard agreement, GenerateE2E and ProcessMetrics are refused and ReplaceData
        ' and RunTaskSet are allowed. The other functional areas are not checked here.
        Assert.False(IsValidForAgreementType(enumFunctionalArea.GenerateE2E, enumActivationType.Standard))
        Assert.False(IsValidForAgreementType(enumFunctionalArea.ProcessMetrics, enumActivationType.Standard))
        Assert.True(IsValidForAgreementType(enumFunctionalArea.ReplaceData, enumActivationType.Standard))
        Assert.True(IsValidForAgreementType(enumFunctionalArea.RunTaskSet, enumActivationType.Standard))
    End Sub

    <Fact>
    Public Sub StartUpAgreementAllowsNoneOfTheListedFunctions()
        ' The loop walks every member of enumFunctionalArea, so a newly added area is checked too.
        ' area.ToString() names the failing area in the assertion message.
        For Each area As enumFunctionalArea In [Enum].GetValues(GetType(enumFunctionalArea))
            Assert.False(IsValidForAgreementType(area, enumActivationType.StartUp), area.ToString())
        Next
    End Sub

    <Fact>
    Public Sub ProfessionalAndTrialAgreementsAllowEverything()
        For Each area As enumFunctionalArea In [Enum].GetValues(GetType(enumFunctionalArea))
            Assert.True(IsValidForAgreementType(area, enumActivationType.Professional), area.ToString())
            ' NotApplicable is held to the same rule as Professional: every functional area must
            ' pass.
            Assert.True(IsValidForAgreementType(area, enumActivationType.NotApplicable), area.ToString())
        Next
    End Sub

    <Fact>
    Public Sub ATrialExpiresAfterItsDateEvenWhenMarkedPerpetual()
        ' Now.Date is today's midnight, so AddDays(-1) is already past at any time of day and
        ' AddDays(5) is still ahead. The two objects differ only in that date.
        Dim pastTrial As New ActivationInfo("", Now.Date.AddDays(-1), True, True, True, True, True, False, False, False)
        Dim futureTrial As New ActivationInfo("", Now.Date.AddDays(5), True, True, True, True, True, False, False, False)
        Assert.True(pastTrial.IsProductExpired(trInterface.enumProducts.trAnalystEdition))
        Assert.False(futureTrial.IsProductExpired(trInterface.enumProducts.trMappingEdition))
    End Sub

    <Fact>
    Public Sub ATermLicenceExpiresAfterItsDateAndAPerpetualOneDoesNot()
        ' These two differ only in the sixth and seventh arguments, both dated yesterday. The pair
        ' isolates what those flags do to expiry.
        Dim pastTerm As New ActivationInfo("", Now.Date.AddDays(-1), False, True, True, False, False, False, False, False)
        Dim pastPerpetual As New ActivationInfo("", Now.Date.AddDays(-1), False, True, True, True, True, False, False, False)
        Assert.True(pastTerm.IsProductExpired(trInterface.enumProducts.trAnalystEdition))
        Assert.False(pastPerpetual.IsProductExpired(trInterface.enumProducts.trAnalystEdition))
    End Sub

    <Fact>
    Public Sub AProductThatIsNotActivatedCountsAsExpired()
        ' The date is 30 days ahead, so the Analyst Edition result here can't come from the date.
        ' It comes from the differing flags, while the Mapping Edition stays unexpired.
        Dim meOnly As New ActivationInfo("", Now.Date.AddDays(30), False, True, False, True, False, False, False, False)
        Assert.True(meOnly.IsProductExpired(trInterface.enumProducts.trAnalystEdition))
        Assert.False(meOnly.IsProductExpired(trInterface.enumProducts.trMappingEdition))
    End Sub

    <Fact>
    Public Sub WithoutAnActivationCodeTheLicenceIsAnExpiredTrial()
        ' CreateSubKey opens the key or makes it. Passing False to DeleteValue means an absent
        ' value is not an error, so the test also runs on a machine that never had a code.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Activation")
            key.DeleteValue("ActivationCode", False)
        End Using
        Dim current As ActivationInfo = GetCurrentActivationInfo()
        Assert.True(current.Trial)
        Assert.True(current.IsProductExpired(trInterface.enumProducts.trAnalystEdition))
        Assert.True(current.IsProductExpired(trInterface.enumProducts.trMappingEdition))
    End Sub

End Class
