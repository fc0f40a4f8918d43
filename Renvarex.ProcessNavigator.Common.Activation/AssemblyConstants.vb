' Holds the numeric identifiers for the activation, proxy and connection-failure strings, and the
' codes for the ways an activation attempt can fail. frmActivationFailure turns a failure code
' into a message identifier and passes it to GetResourceString.
Option Strict On
Option Explicit On

Friend Class AssemblyConstants

#Region "Enums"

    ''' <summary>
    ''' Identifiers are grouped by dialog: 100 to 600 for activation, 1100 to 1190 for the proxy
    ''' dialog, and 2100 onwards for connection failures. In the activation and connection-failure
    ''' groups, captions and labels come first and messages start at 500 and 2500.
    ''' </summary>
    Friend Enum enumResourceStringID
        trActivationDialogTitle = 100
        trActivationLabelActivationReference = 110
        trActivationLabelActivationPassword = 120
        trActivationLabelYourReference = 130
        trActivationLabelActivateOnlineText = 140
        trActivationLabelActivateLaterText = 150
        trActivationLabelActivateOfflineText = 160
        trActivationLabelManualOverride = 170
        trActivationButtonActivateLater = 180
        trActivationButtonBack = 190
        trActivationButtonNext = 200
        trActivationButtonFinish = 210
        trActivationLabelWelcomeText = 220
        trActivationLabelPleaseSelectText = 230
        trActivationOptionActivateOnline = 240
        trActivationOptionActivateOffline = 250
        trActivationLabelDaysRemaining = 260
        trActivationLabelEvalExpired = 270
        trActivationMsgProductActivated = 500
        trActivationMsgActivationFailed = 510
        trActivationMsgInvalidReference = 520
        trActivationMsgInvalidPassword = 530
        trActivationMsgMaxExceeded = 540
        trActivationMsgNoMaintenance = 550
        trActivationMsgEvalExtended10 = 560
        trActivationMsgEvalExtended30 = 570
        trActivationMsgEvalExpireOnX = 575
        trActivationMsgOverrideExpired = 580
        trActivationMsgOverrideProblem = 590
        trActivationMsgEnterValidOverride = 600

        trProxyDialogTitle = 1100
        trProxyLabelBlurb1 = 1110
        trProxyLabelBlurb2 = 1120
        trProxyLabelBlurb3 = 1130
        trProxyLabelProxyServerLabel = 1140
        trProxyLabelUserName = 1150
        trProxyLabelPassword = 1160
        trProxyLabelDomain = 1170
        trProxyButtonOK = 1180
        trProxyButtonCancel = 1190

        trConxFailButtonOK = 2100
        trConxFailButtonMoreDetails = 2110
        trConxFailButtonLessDetails = 2120
        trConxFailMsgUnknownConnectionError = 2500
        trConxFailMsgProxyAuthenticationFailed = 2510
        trConxFailMsgNoDNS = 2520
        trConxFailMsgNoDNSOrMissingProxy = 2530
        trConxFailMsgWebServiceDown = 2540
        trConxFailMsgWebServiceDownOrMissingProxy = 2550
        trConxFailMsgTryAgainContactRenvarex = 2560
        trConxFailMsgUnknownError = 2570
    End Enum

    ''' <summary>
    ''' Codes 0 to 5 map to message 2500 plus ten times the code, so trNoDNS, 2, gives
    ''' trConxFailMsgNoDNS, 2520, while trUnknownError, -1, maps to 2570. frmActivationFailure
    ''' spells out this mapping case by case, so a new code also needs a new case there.
    ''' </summary>
    Friend Enum enumActivationFailures
        trUnknownError = -1
        trUnknownConnectionError = 0
        trProxyAuthenticationFailed = 1
        trNoDNS = 2
        trNoDNSOrMissingProxy = 3
        trWebServiceDown = 4
        trWebServiceDownOrMissingProxy = 5
    End Enum

#End Region

End Class
