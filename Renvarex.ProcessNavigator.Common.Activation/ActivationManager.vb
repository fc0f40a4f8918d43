' Reads and stores the activation state, and decides whether the chosen product has expired,
' showing the activation status dialog when needed. The constructor records the product in the
' shared gintProductToActivate, which IsProductExpired later checks against. The Activation
' property reads the current ActivationInfo again on every get and writes it to the registry on
' every set. IsProductExpired may open frmActivation, where a new activation can be entered, so it
' reads the activation again afterwards rather than trusting its first copy.
Option Strict On
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper

Public Class ActivationManager

#Region "enum"

    Public Enum enumOptionPacks
        trAEExcelInterface
        trAEProjectExport
        trAEVisioImport
    End Enum

#End Region

#Region " Public Methods - New "

    ''' <summary>
    ''' Only the two listed products are recognised; any other value leaves gintProductToActivate as
    ''' it was.
    ''' </summary>
    Public Sub New(ByVal intProductToActivate As trInterface.enumProducts)

        Select Case intProductToActivate
            Case trInterface.enumProducts.trAnalystEdition
                gintProductToActivate = trInterface.enumProducts.trAnalystEdition
            Case trInterface.enumProducts.trMappingEdition
                gintProductToActivate = trInterface.enumProducts.trMappingEdition
        End Select

    End Sub

#End Region

#Region " Public Properties "

    Public Shared Property Activation() As ActivationInfo
        Get
            Dim objActivation As ActivationInfo = ActivationInfo.GetCurrentActivationInfo()
            Return objActivation
        End Get
        Set(ByVal value As ActivationInfo)
            Dim regKey As Microsoft.Win32.RegistryKey = GetActivationRegistryKey()
            ' The ActivationInfo is stored as its string form under the value name
            ' "ActivationCode".
            RegistryInterface.WriteValue(regKey, "", "ActivationCode", value.ToString)
        End Set
    End Property

#End Region

#Region " Public Methods "

    Public Function IsProductExpired() As Boolean

        Dim objActivation As ActivationInfo = Activation

        With objActivation
            ' Show the status dialog if the product has expired or is a trial
            If .IsProductExpired(gintProductToActivate) OrElse .Trial Then
                ShowActivationStatus()
            End If
        End With

        ' Re-read the activation and store it again
        objActivation = Activation
        ' Reading again after the dialog picks up any activation entered there, and the set writes
        ' that state back before the expiry result is taken.
        Activation = objActivation

        Return objActivation.IsProductExpired(gintProductToActivate)

    End Function

    Public Function IsActivated() As Boolean

        Dim objActivation As New ActivationInfo

        ' A server activation returns False at once, so the dialog inside IsProductExpired is
        ' never reached for it; otherwise the result is whatever IsProductExpired returns.
        If objActivation.CheckServerActivation Then
            Return False
        ElseIf IsProductExpired() Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function GetOptionPackStatus(ByVal intOptionPack As enumOptionPacks) As Boolean

        Dim blnStatus As Boolean
        Dim objActivation As ActivationInfo = Activation

        ' An option pack with no case here leaves blnStatus at its default of False.
        Select Case intOptionPack
            Case enumOptionPacks.trAEExcelInterface
                blnStatus = objActivation.AEOptionExcelInterface
            Case enumOptionPacks.trAEProjectExport
                blnStatus = objActivation.AEOptionProjectExport
            Case enumOptionPacks.trAEVisioImport
                blnStatus = objActivation.AEOptionVisioImport
        End Select

        objActivation = Nothing

        Return blnStatus

    End Function

    Public Sub ShowActivationStatus()

        Dim frmStatus As New frmActivation
        frmStatus.ShowDialog()

    End Sub

#End Region

End Class
