' Wraps a Visio interop shape behind the Shape abstraction. It forwards most members directly and
' builds new wrapper objects for cells, sections, pages, masters, hyperlinks, connects, child
' shapes and the document on each read. Cell and section accessors first check existence with
' visExistsAnywhere, so they return Nothing or throw ArgumentOutOfRangeException instead of
' letting interop errors escape. AddNamedRow validates its arguments before calling interop and
' maps two COM error codes to diagram exceptions. Delete removes the shape, releases the COM
' object and clears the reference, so the wrapper cannot be used afterwards.
Option Explicit On

Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.Exceptions.Diagram
Imports Vi = Microsoft.Office.Interop.Visio
Imports System.Runtime.InteropServices

Namespace Diagram.Implementations
	''' <summary>
	''' Visio implementation of <see cref="Shape">Shape</see>
	''' </summary>
	Friend NotInheritable Class VisioShape
		Inherits Shape
#Region "Private Fields"
		Private _Shape As Vi.Shape
#End Region

#Region "Construction"
		Friend Sub New(shape As Vi.Shape)
			_Shape = shape
		End Sub
#End Region


#Region "Implementations of Shape methods"
		''' <inheritdoc/>
		Public Overrides ReadOnly Property Connects As Connects
			Get
				Return New VisioConnects(_Shape.Connects)
			End Get
		End Property


		''' <inheritdoc/>
		Public Overrides Property Name As String
			Get
				Return _Shape.Name
			End Get
			Set(value As String)
				_Shape.Name = value
			End Set
		End Property

		''' <inheritdoc/>
		Public Overrides Property NameU As String
			Get
				Return _Shape.NameU
			End Get
			Set(value As String)
				_Shape.NameU = value
			End Set
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property OneD As Boolean
			Get
				Return _Shape.OneD
			End Get
		End Property

		''' <inheritdoc/>
		Default Public Overrides ReadOnly Property Cells(localeSpecificName As String) As Cell
			Get
				' Existence is checked first, so an unknown cell name yields Nothing rather than
				' an interop exception.
				If _Shape.CellExists(localeSpecificName, Vi.VisExistsFlags.visExistsAnywhere) Then
					Return New VisioCell(_Shape.Cells(localeSpecificName))
				End If
				Return Nothing
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property CellsSRC(section As SectionIndices, row As RowIndices, column As CellIndices) As Cell
			Get
				' The checks run section, then row, then column, so the exception names the first
				' invalid argument, and a row is only tested once its section is known to exist.
				If Not _Shape.SectionExists(section, Vi.VisExistsFlags.visExistsAnywhere) Then
					Throw New ArgumentOutOfRangeException(NameOf(section), section, "section is not a valid Section index.")
				End If
				If Not _Shape.RowExists(section, row, Vi.VisExistsFlags.visExistsAnywhere) Then
					Throw New ArgumentOutOfRangeException(NameOf(row), row, "row must be non-negative and below the number of rows of the section.")
				End If
				If Not _Shape.CellsSRCExists(section, row, column, Vi.VisExistsFlags.visExistsAnywhere) Then
					Throw New ArgumentOutOfRangeException(NameOf(column), column, "column index is not valid.")
				End If
				Return New VisioCell(_Shape.CellsSRC(section, row, column))
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Hyperlinks As Hyperlinks
			Get
				Return New VisioHyperlinks(_Shape.Hyperlinks)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property GeometryCount As Integer
			Get
				Return _Shape.GeometryCount
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Master() As Master
			Get
				Dim interopMaster As Vi.Master = _Shape.Master
				' When interop reports no master, the result is Nothing rather than a wrapper
				' around null.
				If interopMaster IsNot Nothing Then
					Return New VisioMaster(interopMaster)
				End If
				Return Nothing
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Shapes() As Shapes
			Get
				Return New VisioShapes(_Shape.Shapes)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property UniqueID(uniqueIDArgs As UniqueIDArgs) As Guid?
			Get
				' Only GetGUID and GetOrMakeGUID can return a value, while DeleteGUID and any
				' unmatched argument fall through to Nothing. GetGUID yields Nothing for an empty
				' interop string. GetOrMakeGUID always parses the returned string, and New Guid
				' throws FormatException if it is not a GUID.
				Dim returnValue As String = String.Empty
				Select Case uniqueIDArgs

					Case uniqueIDArgs.DeleteGUID
						returnValue = _Shape.UniqueID(Vi.VisUniqueIDArgs.visDeleteGUID)
					Case uniqueIDArgs.GetGUID
						returnValue = _Shape.UniqueID(Vi.VisUniqueIDArgs.visGetGUID)
						If Not String.IsNullOrEmpty(returnValue) Then Return New Guid(returnValue)
					Case uniqueIDArgs.GetOrMakeGUID
						returnValue = _Shape.UniqueID(Vi.VisUniqueIDArgs.visGetOrMakeGUID)
						Return New Guid(returnValue)
				End Select

				Return Nothing
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Hyperlink() As Hyperlink
			Get
				Try
					Return New VisioHyperlink(_Shape.Hyperlink)
				Catch ex As COMException When ex.ErrorCode = -2032465765
					'Ignore the exception and return nothing.
				End Try
				Return Nothing
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Document() As Document
			Get
				Return New VisioDocument(_Shape.Document)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property CellExists(localeSpecificName As String) As Boolean
			Get
				Return _Shape.CellExists(localeSpecificName, Vi.VisExistsFlags.visExistsAnywhere)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property ContainingPage() As Page
			Get
				Dim interopPage As Vi.Page = _Shape.ContainingPage
				If interopPage Is Nothing Then
					'The shape isn't on a page.
					Return Nothing
				End If
				Return New VisioPage(interopPage)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Text() As String
			Get
				Return _Shape.Text
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property Section(index As SectionIndices) As Section
			Get
				' Uses this class's SectionExists, which applies visExistsAnywhere, so an absent
				' section fails with ArgumentOutOfRangeException before interop is called.
				If Not SectionExists(index) Then
					Throw New ArgumentOutOfRangeException(NameOf(index), index, "section is not a valid Section index.")
				End If
				Return New VisioSection(_Shape.Section(index))
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property RowCount(section As SectionIndices) As Short
			Get
				If Not SectionExists(section) Then
					Throw New ArgumentOutOfRangeException(NameOf(section), section, "section is not a valid Section index.")
				End If
				Return _Shape.RowCount(section)
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides ReadOnly Property ID() As Integer
			Get
				Return _Shape.ID
			End Get
		End Property

		''' <inheritdoc/>
		Public Overrides Sub SendToBack()
			_Shape.SendToBack()
		End Sub

		''' <inheritdoc/>
		Public Overrides Function AddNamedRow(section As SectionIndices,
																		rowName As String,
																		rowTag As RowTags) As Short

			' Only the User and Prop sections and the default row tag are accepted; other values
			' are rejected before any interop call.
			If Not (section = SectionIndices.SectionUser _
				Or section = SectionIndices.SectionProp) Then
				Throw New ArgumentException(
					"section can only currently be SectionIndices.SectionUser or SectionIndices.SectionProp.",
					NameOf(section))
			End If

			If Not rowTag = RowTags.Default Then
				Throw New ArgumentException(
						"rowTag can only currently be RowTags.Default.", NameOf(rowTag))
			End If

			' The null check must come before the Contains calls, which would otherwise throw
			' NullReferenceException.
			If rowName Is Nothing Then
				Throw New ArgumentException("rowName cannot be null.", NameOf(rowName))
			End If

			If rowName.Contains(" ") Then
				Throw New ArgumentException("rowName cannot contain spaces.", NameOf(rowName))
			End If

			If rowName.Contains(".") Then
				Throw New ArgumentException("rowName cannot contain a period.", NameOf(rowName))
			End If

			' Names longer than 255 characters are cut rather than rejected. A 300-character name
			' becomes its first 255 characters, and an empty name passes every check unchanged.
			If rowName.Length > 255 Then
				rowName = rowName.Substring(0, 255)
			End If

			' The two recognised COM error codes become DuplicateNamedRowExistsDiagramException,
			' carrying the section and the possibly truncated name, or
			' PartOfAnUndoOperationException; other COM errors propagate.
			Try
				Return _Shape.AddNamedRow(section, rowName, rowTag)

			Catch ex As COMException When ex.ErrorCode = -2032464561
				Throw New DuplicateNamedRowExistsDiagramException(section, rowName)
			Catch ex As COMException When ex.ErrorCode = -2032464748
				Throw New PartOfAnUndoOperationException
			End Try
		End Function

		''' <inheritdoc/>
		Public Overrides Function SectionExists(section As SectionIndices) As Boolean
			Return _Shape.SectionExists(section, Vi.VisExistsFlags.visExistsAnywhere)
		End Function

		''' <inheritdoc/>
		Public Overrides Sub AddSection(section As SectionIndices)
			_Shape.AddSection(section)
		End Sub

		''' <inheritdoc/>
		Public Overrides Sub Delete()
			_Shape.Delete()
			' FinalReleaseComObject drops the runtime callable wrapper completely, so other
			' managed references to the same COM object also become unusable. Clearing the field
			' makes any later call on this instance throw NullReferenceException.
			If Marshal.IsComObject(_Shape) = True Then Marshal.FinalReleaseComObject(_Shape)
			_Shape = Nothing
		End Sub

		''' <inheritdoc/>
		Public Overrides Sub DeleteRow(section As SectionIndices, row As RowIndices)
			Try
				' A row deletion that fails with this COM error code is silently ignored; other
				' COM errors propagate to the caller.
				_Shape.DeleteRow(section, row)
			Catch ex As COMException When ex.ErrorCode = -2032465751
			End Try
		End Sub

#End Region

	End Class
End Namespace
