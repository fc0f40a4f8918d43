' Wraps a Visio interop document behind the Document abstraction and forwards each member to the
' held interop object. Pages builds a new VisioPages around the interop collection on every read,
' so callers get fresh wrappers rather than cached ones. Solution XML reads and writes each turn
' one specific COM error code into a null result or a diagram exception, and other COM errors pass
' through. After DisposeManaged the reference is cleared, so any later member use throws
' NullReferenceException.
Imports Renvarex.DataAccess.Entities.Diagram
Imports Vi = Microsoft.Office.Interop.Visio
Imports Renvarex.DataAccess.Exceptions.Diagram
Imports System.Runtime.InteropServices

Namespace Diagram.Implementations
	''' <summary>
	''' Visio implementation of <see cref="Document">Document</see>
	''' </summary>
	Friend NotInheritable Class VisioDocument
		Inherits Document
		Friend Sub New(document As Vi.Document)
			_Document = document
		End Sub

#Region "Private Fields"
		Private _Document As Vi.Document
#End Region

#Region "Implementations of Document methods"


		''' <inheritdoc/>
		Public Overrides Property Saved() As Boolean
			Get
				Return _Document.Saved
			End Get
			Set(ByVal value As Boolean)
				_Document.Saved = value
			End Set
		End Property

		''' <inheritdoc/>
		Public Overrides Property SolutionXMLElement(ByVal elementName As String) As String
			Get
				Try
					Return _Document.SolutionXMLElement(elementName)
				Catch ex As COMException When ex.ErrorCode = -2032465660
					Return Nothing
				End Try
			End Get
			Set(value As String)
				Try
					_Document.SolutionXMLElement(elementName) = value
				Catch e As COMException When e.ErrorCode = -2032465751
					Throw New InvalidSolutionXMLDiagramException(elementName)
				End Try
			End Set
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property SolutionXMLElementExists(elementName As String) As Boolean
			Get
				Return _Document.SolutionXMLElementExists(elementName)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property TimeSaved() As Date
			Get
				Return _Document.TimeSaved
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides Sub Save()
			_Document.Save()
		End Sub

		''' <inheritdoc/>
		Public Overrides Sub SaveAs(fileName As String)
			' Saves through SaveAsEx with the visSaveAsWS flag rather than plain SaveAs; this is
			' the only flag passed.
			_Document.SaveAsEx(fileName, Vi.VisSaveAsFlags.visSaveAsWS)
		End Sub

		''' <inheritdoc/>
		Public Overrides ReadOnly Property FullName() As String
			Get
				Return _Document.FullName
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Path() As String
			Get
				Return _Document.Path
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Name() As String
			Get
				Return _Document.Name
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Pages() As Pages
			Get
				Return New VisioPages(_Document.Pages)
			End Get
		End Property

		''' <inheritdoc/>
		Protected Overrides Sub DisposeManaged()
			MyBase.DisposeManaged()
			_Document = Nothing
		End Sub

#End Region

	End Class

End Namespace
