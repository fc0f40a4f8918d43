' Keeps one worksheet of an Excel workbook as a translation table, with source texts in column A
' under a "Text" header in row 0 and language names as other row-0 headers. The constructor opens
' or creates the file and sheet and saves at once, so later calls can rely on the in-memory
' workbook and worksheet. UpdateLanguageTranslationDatabase inserts missing catalogue strings in
' sorted position and saves again, while GetTranslation reads a cell found by text row and
' language column.
Imports System.IO
Imports System.Collections
Imports Aspose.Cells
Imports Renvarex.Infrastructure
Imports System.Collections.Generic

Public Class LanguageTranslationDatabase

#Region "Fields"

	Private _workbook As Workbook
	Private _worksheet As Aspose.Cells.Worksheet

	Private _excelFilepath As String
	Private _sheetNameToProcess As String
#End Region

	Public Sub New(excelFilepath As String, sheetNameToProcess As String)
		FileSupport.CallAsposeLicence()

		_excelFilepath = excelFilepath
		_sheetNameToProcess = sheetNameToProcess

		If File.Exists(_excelFilepath) Then
			Try
				' Opening with ReadWrite and closing at once only checks that the file is not
				' locked; any IOException is rethrown before Aspose loads it.
				Using fs As New FileStream(_excelFilepath, FileMode.Open, FileAccess.ReadWrite)
				End Using
			Catch objException As IOException
				Throw
			End Try
			_workbook = New Workbook(_excelFilepath)
			_worksheet = CheckIfWorksheetExists(_workbook.Worksheets, _sheetNameToProcess)
			If _worksheet Is Nothing Then
				_worksheet = _workbook.Worksheets.Add(_sheetNameToProcess)
				_worksheet.Cells("A1").Value = "Text"
			End If
		Else
			_workbook = New Workbook
			_worksheet = _workbook.Worksheets.Add(_sheetNameToProcess)
			_worksheet.Cells("A1").Value = "Text"
			' A new Workbook comes with a default "Sheet1", so removing it leaves only the named
			' sheet.
			_workbook.Worksheets.RemoveAt("Sheet1")
		End If

		' FileMode.Create truncates, so the file is rewritten in both branches, even when the
		' sheet already existed.
		Using fs1 As New FileStream(_excelFilepath, FileMode.Create, FileAccess.ReadWrite)
			_workbook.Save(fs1, SaveFormat.Xlsx)
		End Using

	End Sub

	Private Function CheckIfWorksheetExists(worksheets As Aspose.Cells.WorksheetCollection, sheetName As String) As Aspose.Cells.Worksheet
		Dim result As Worksheet = Nothing

		For Each objSheet As Worksheet In worksheets
			If objSheet.Name = sheetName Then
				result = objSheet
				Exit For
			End If
		Next
		Return result
	End Function

	Public Sub UpdateLanguageTranslationDatabase(stringsInCatalogue As List(Of String))

		'Load texts from Excel if file exists
		Dim itemsInWorksheetList = _worksheet.Cells.Rows.AsEnumerable(Of Row)()
		Dim existingTranslations As New List(Of String)
		For Each item As Row In itemsInWorksheetList.Exclude(0, 1)
			existingTranslations.Add(CStr(item(0).Value))
		Next


		' Except gives distinct catalogue strings not yet in column A, so a catalogue duplicate is
		' added once.
		Dim itemsNotFound As New ArrayList(stringsInCatalogue.Except(existingTranslations).ToArray)

		itemsNotFound.Sort()

		'Write not existing items into sheet
		Try
			Using fs3 As New FileStream(_excelFilepath, FileMode.Open, FileAccess.ReadWrite)
			End Using
		Catch objException As IOException
			Throw
		End Try

		Dim sorter As DataSorter = _workbook.DataSorter
		sorter.Order1 = SortOrder.Ascending
		sorter.Key1 = 0
		sorter.HasHeaders = False
		' Starting at row 1 keeps the header row out of the sort.
		Dim objCellArea = New CellArea With {
		.StartRow = 1,
		.StartColumn = 0,
		.EndRow = _worksheet.Cells.MaxRow,
		.EndColumn = _worksheet.Cells.MaxColumn
		}

		sorter.Sort(_worksheet.Cells, objCellArea)

		For Each item As String In itemsNotFound
			Dim objRow As Row
			Try
				objRow = itemsInWorksheetList.Exclude(0, 1).FirstOrDefault(Function(x) x.FirstCell.Value = item)
			Catch objException As NullReferenceException

			End Try
			If objRow Is Nothing Then
				' With the rows sorted, the first row comparing greater is the insertion point:
				' for "Apple","Cherry" and new "Banana", Banana takes Cherry's index and pushes
				' Cherry down; with no greater row, the item goes after the last data row.
				objRow = itemsInWorksheetList.Exclude(0, 1).FirstOrDefault(Function(x) x.FirstCell.Value > item)
				If objRow Is Nothing Then
					Dim newRowIndex As Integer = _worksheet.Cells.MaxDataRow + 1
					_worksheet.Cells.InsertRow(newRowIndex)
					_worksheet.Cells.Rows(newRowIndex)(0).Value = item
				Else
					Dim newRowIndex As Integer = objRow.Index
					_worksheet.Cells.InsertRow(newRowIndex)
					_worksheet.Cells.Rows(newRowIndex)(0).Value = item
				End If
			End If
		Next

		Using fs4 As New FileStream(_excelFilepath, FileMode.Create, FileAccess.ReadWrite)
			_workbook.Save(fs4, SaveFormat.Xlsx)
		End Using
	End Sub


	Public Function GetTranslation(text As String, language As String) As String
		'Load texts from Excel if file exists
		Dim itemsInWorksheetList = _worksheet.Cells.Rows.AsEnumerable(Of Row)()
		Dim rowIndex As Integer
		Try
			' An unmatched text makes FirstOrDefault return Nothing, so .Index throws and the
			' result is Nothing.
			rowIndex = itemsInWorksheetList.Exclude(0, 1).FirstOrDefault(Function(x) x.FirstCell.Value = text).Index
		Catch objException As NullReferenceException
			Return Nothing
		End Try

		'Check row for column with language
		Dim colIndex As Integer = -1
		' If a language header repeats, the last matching column wins.
		For Each item As Cell In _worksheet.Cells.Rows(0)
			If item.Value = language Then
				colIndex = item.Column
			End If
		Next
		If colIndex < 0 Then
			Return Nothing
		End If

		Dim objCell As Cell
		Try
			objCell = _worksheet.Cells(rowIndex, colIndex)
			Return CStr(objCell.Value)
		Catch objException As NullReferenceException
			Return Nothing
		End Try
	End Function

End Class
