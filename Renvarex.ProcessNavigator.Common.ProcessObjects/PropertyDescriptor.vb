' Captures a property's name and description once, as a fixed pair for display; ToString shows the
' description, falling back to the name when it is empty or Nothing, since VB treats Nothing as
' equal to String.Empty.
Option Explicit On
Option Infer Off
Public Class PropertyDescriptor
	Private mstrRowName As String
	Private mstrRowCaption As String

	Friend Sub New(ByVal objProperty As [Property])
		mstrRowName = objProperty.Name
		mstrRowCaption = objProperty.Description
	End Sub

	Public ReadOnly Property Caption() As String
		Get
			Return mstrRowCaption
		End Get
	End Property

	Public ReadOnly Property Name() As String
		Get
			Return mstrRowName
		End Get
	End Property

	Public Overrides Function ToString() As String
		Dim strCaption As String
		strCaption = Caption
		If strCaption = String.Empty Then strCaption = Name
		Return strCaption
	End Function
End Class
