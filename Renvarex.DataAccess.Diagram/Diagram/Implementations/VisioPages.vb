' Adapts a Visio interop Pages collection to the Pages abstraction and wraps each interop page in
' a new VisioPage on every lookup or enumeration step. Lookups by index and by ID turn specific
' COM error codes into an ArgumentOutOfRangeException or a null result. Lookups by name and by
' universal name let interop errors propagate unchanged.
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.Exceptions.Diagram
Imports Vi = Microsoft.Office.Interop.Visio
Imports System.Runtime.InteropServices

Namespace Diagram.Implementations
	''' <summary>
	''' Visio implementation of <see cref="Pages">Pages</see>
	''' </summary>
	Friend NotInheritable Class VisioPages
		Inherits Pages
		Friend Sub New(pages As Vi.Pages)
			_Pages = pages
		End Sub

#Region "Private fields"
		Private _Pages As Vi.Pages
#End Region

		
#Region "Implementations of Pages methods"
		''' <inheritdoc/>
		Public Overrides ReadOnly Property Count As Integer
			Get
				Return _Pages.Count
			End Get
		End Property

		''' <inheritdoc/>
		Default Public Overrides ReadOnly Property Item(index As Integer) As Page
			Get
				Try
					Return New VisioPage(_Pages.Item(index))
				Catch ex As COMException When ex.ErrorCode = -2032465758
					Throw New ArgumentOutOfRangeException
				End Try
			End Get
		End Property

		''' <inheritdoc/>
		Default Public Overrides ReadOnly Property Item(name As String) As Page
			Get
				Return New VisioPage(_Pages.Item(name))
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property ItemFromID(id As Integer) As Page
			Get
				Try
					Return New VisioPage(_Pages.ItemFromID(id))
				Catch ex As COMException When ex.ErrorCode = -2032465765
					Return Nothing
				End Try
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property ItemU(nameU As String) As Page
			Get
				Return New VisioPage(_Pages.ItemU(nameU))
			End Get
		End Property

		''' <inheritdoc/>
		Protected Overrides Iterator Function GetEnumerator() As IEnumerator(Of Page)
			' Enumeration is lazy: each page is wrapped only as the caller advances, and the
			' generic and non-generic enumerators wrap pages the same way.
			For Each interopPage As Vi.Page In _Pages
				Yield New VisioPage(interopPage)
			Next
		End Function

		''' <inheritdoc/>
		Protected Overrides Iterator Function IEnumerable_GetEnumerator() As IEnumerator
			For Each interopPage As Vi.Page In _Pages
				Yield New VisioPage(interopPage)
			Next
		End Function
#End Region

	End Class
End Namespace
