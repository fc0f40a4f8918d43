' Records the product being activated in the shared gintProductToActivate, which ActivationManager
' checks for expiry.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic

Public Class trInterface


#Region "enum"

    Public Enum enumProducts
        trAnalystEdition
        trMappingEdition
    End Enum

#End Region

#Region " Public Methods - New "

    Public Sub New(ByVal intProductToActivate As enumProducts)

        ' Any value other than the two listed leaves the shared setting unchanged.
        Select Case intProductToActivate
            Case enumProducts.trAnalystEdition
                gintProductToActivate = enumProducts.trAnalystEdition
            Case enumProducts.trMappingEdition
                gintProductToActivate = enumProducts.trMappingEdition
        End Select

    End Sub

#End Region

End Class
