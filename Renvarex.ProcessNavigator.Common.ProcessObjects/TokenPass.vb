''' <summary>
''' Records one pass of a token from a giving element to a receiving element, with its token ID,
''' path probability and drill-up flag, all set by the constructor. The Equals overload treats two
''' passes as equal when they share a giving element and this token ID begins with the other's.
''' BackLoop flags passes that go to an element with a lower SimPathRank. StartLevel is shared by
''' every instance.
''' </summary>
Public Class TokenPass

#Region "Private Variables"


#End Region
#Region "Constructors"
    Public Sub New(ByVal objGivingElement As ElementBase, ByVal objReceivingElement As ElementBase, ByVal strTokenID As String, ByVal dblPathProbability As Double, Optional ByVal bolDrillUp As Boolean = False)
        GivingElement = objGivingElement
        ReceivingElement = objReceivingElement
        TokenID = strTokenID
        PathProbability = dblPathProbability
        DrillUpToken = bolDrillUp
    End Sub
#End Region
#Region "Public Properties"


    Public Shared Property StartLevel() As Integer


    Public Property GivingElement() As ElementBase


    Public Property ReceivingElement() As ElementBase


    Public Property ParentElement() As VariableConnectionPointsElementBase

    Public Property TokenID() As String
    Public Property PathProbability() As Double
    Public Property DrillUpToken() As Boolean = False
#End Region

    Public Overloads Function [Equals](obj As TokenPass) As Boolean
        Equals = False

        Try
            Dim thatToken As TokenPass = CType(obj, TokenPass)
            ' A prefix test, so "A1.2" equals "A1" but not the reverse. Any exception here leaves
            ' the result False.
            If Me.GivingElement.UniqueID = thatToken.GivingElement.UniqueID And Me.TokenID.StartsWith(thatToken.TokenID) Then
                Equals = True
            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function BackLoop() As Boolean
        BackLoop = False
        ' Strictly greater, so giving rank 5 to receiving rank 3 is a back loop, but equal ranks
        ' are not.
        If Me.GivingElement.SimPathRank > Me.ReceivingElement.SimPathRank Then
            BackLoop = True
        End If

    End Function
End Class
