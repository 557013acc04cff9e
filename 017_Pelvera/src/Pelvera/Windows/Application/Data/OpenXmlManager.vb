Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Windows.Application.Data

    ''' <summary>
    ''' Reads and writes Excel workbooks (.xlsx) with the Open XML SDK. A sheet read as metadata has
    ''' its column names in the first row; the rows below are the data rows. Write adds the rows of
    ''' a table (values only) as a new sheet, or in place of a sheet of the same name.
    ''' </summary>
    Public Class OpenXmlManager

        ''' <summary>
        ''' The names of the workbook's sheets, in workbook order.
        ''' </summary>
        Public Shared Function Getsheets(ByVal filePath As String) As List(Of String)
            Dim names As New List(Of String)
            Using document As SpreadsheetDocument = SpreadsheetDocument.Open(filePath, False)
                For Each sheet As Sheet In document.WorkbookPart.Workbook.Sheets.Elements(Of Sheet)()
                    names.Add(sheet.Name.Value)
                Next
            End Using
            Return names
        End Function

        ''' <summary>
        ''' False also when the workbook does not exist.
        ''' </summary>
        Public Shared Function IssheetExists(ByVal filePath As String, ByVal sheetName As String) As Boolean
            If Not File.Exists(filePath) Then Return False
            Return Getsheets(filePath).Exists(Function(name) String.Equals(name, sheetName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Number of data rows (the header row is not counted).
        ''' </summary>
        Public Shared Function GetRowCount(ByVal filePath As String, ByVal sheetName As String, ByRef errorMessage As String) As Integer
            errorMessage = String.Empty
            Try
                Dim rows As List(Of List(Of String)) = ReadSheet(filePath, sheetName)
                Return System.Math.Max(rows.Count - 1, 0)
            Catch ex As Exception
                LogError("GetRowCount", filePath, ex)
                errorMessage = ex.Message
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' The whole sheet: the first row gives the column names.
        ''' </summary>
        Public Shared Function GetExtractedMetadataTable(ByVal filePath As String, ByVal sheetName As String, ByRef errorMessage As String) As DataTable
            Return GetExtractedMetadataTable(filePath, sheetName, 1, Integer.MaxValue, errorMessage)
        End Function

        ''' <summary>
        ''' The column names and the data rows among count sheet rows from the 1-based sheet row startIndex
        ''' on, as the paging callers pass it (row 1 holds the column names, so (1, 1) reads the names alone).
        ''' </summary>
        Public Shared Function GetExtractedMetadataTable(ByVal filePath As String, ByVal sheetName As String, ByVal startIndex As Integer, ByVal count As Integer, ByRef errorMessage As String) As DataTable
            Dim table As New DataTable()
            errorMessage = String.Empty
            Try
                Dim rows As List(Of List(Of String)) = ReadSheet(filePath, sheetName)
                If rows.Count = 0 Then Return table
                Dim columnNumber As Integer = 1
                For Each header As String In rows(0)
                    Dim columnName As String = header
                    If String.IsNullOrEmpty(columnName) Then
                        columnName = "Column" & columnNumber.ToString()
                    End If
                    While table.Columns.Contains(columnName)
                        columnName = columnName & "_" & columnNumber.ToString()
                    End While
                    table.Columns.Add(columnName)
                    columnNumber += 1
                Next
                Dim lastIndex As Long = System.Math.Min(CLng(startIndex) + count - 2, rows.Count - 1)
                For index As Long = System.Math.Max(startIndex - 1, 1) To lastIndex
                    Dim values As List(Of String) = rows(CInt(index))
                    Dim row As DataRow = table.NewRow()
                    For column As Integer = 0 To System.Math.Min(values.Count, table.Columns.Count) - 1
                        row(column) = values(column)
                    Next
                    table.Rows.Add(row)
                Next
            Catch ex As Exception
                LogError("GetExtractedMetadataTable", filePath, ex)
                errorMessage = ex.Message
            End Try
            Return table
        End Function

        ''' <summary>
        ''' Writes the table's rows as the sheet sheetName of the workbook, which is created when
        ''' it does not exist. A sheet of the same name is replaced.
        ''' </summary>
        Public Shared Sub Write(ByVal filePath As String, ByVal sheetName As String, ByVal table As DataTable)
            Dim document As SpreadsheetDocument
            If File.Exists(filePath) Then
                document = SpreadsheetDocument.Open(filePath, True)
            Else
                document = SpreadsheetDocument.Create(filePath, SpreadsheetDocumentType.Workbook)
                Dim newWorkbookPart As WorkbookPart = document.AddWorkbookPart()
                newWorkbookPart.Workbook = New Workbook(New Sheets())
            End If
            Using document
                Dim workbookPart As WorkbookPart = document.WorkbookPart
                Dim sheets As Sheets = workbookPart.Workbook.GetFirstChild(Of Sheets)()
                Dim existing As Sheet = sheets.Elements(Of Sheet)().FirstOrDefault(Function(s) String.Equals(s.Name.Value, sheetName, StringComparison.OrdinalIgnoreCase))
                Dim sheetId As UInteger = 1
                If existing IsNot Nothing Then
                    sheetId = existing.SheetId.Value
                    workbookPart.DeletePart(existing.Id.Value)
                    existing.Remove()
                ElseIf sheets.Elements(Of Sheet)().Any() Then
                    sheetId = sheets.Elements(Of Sheet)().Max(Function(s) s.SheetId.Value) + 1UI
                End If

                Dim data As New SheetData()
                Dim rowNumber As UInteger = 1
                For Each tableRow As DataRow In table.Rows
                    Dim row As New Row() With {.RowIndex = rowNumber}
                    For column As Integer = 0 To table.Columns.Count - 1
                        Dim value As Object = tableRow(column)
                        row.Append(New Cell() With {
                            .CellReference = ColumnName(column) & rowNumber.ToString(),
                            .DataType = CellValues.InlineString,
                            .InlineString = New InlineString(New DocumentFormat.OpenXml.Spreadsheet.Text(If(value Is Nothing OrElse IsDBNull(value), String.Empty, value.ToString())) With {.Space = SpaceProcessingModeValues.Preserve})})
                    Next
                    data.Append(row)
                    rowNumber += 1UI
                Next

                Dim worksheetPart As WorksheetPart = workbookPart.AddNewPart(Of WorksheetPart)()
                worksheetPart.Worksheet = New Worksheet(data)
                sheets.Append(New Sheet() With {.Id = workbookPart.GetIdOfPart(worksheetPart), .SheetId = sheetId, .Name = sheetName})
                workbookPart.Workbook.Save()
            End Using
        End Sub

#Region " Private Routines "

        ''' <summary>
        ''' The sheet's cell texts row by row; a missing cell reads as an empty string.
        ''' </summary>
        Private Shared Function ReadSheet(ByVal filePath As String, ByVal sheetName As String) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Using document As SpreadsheetDocument = SpreadsheetDocument.Open(filePath, False)
                Dim workbookPart As WorkbookPart = document.WorkbookPart
                Dim sheet As Sheet = workbookPart.Workbook.Sheets.Elements(Of Sheet)().FirstOrDefault(Function(s) String.Equals(s.Name.Value, sheetName, StringComparison.OrdinalIgnoreCase))
                If sheet Is Nothing Then
                    Throw New ArgumentException("The workbook has no sheet named " & sheetName & ".", "sheetName")
                End If
                Dim sharedStrings As SharedStringTable = Nothing
                If workbookPart.SharedStringTablePart IsNot Nothing Then
                    sharedStrings = workbookPart.SharedStringTablePart.SharedStringTable
                End If
                Dim worksheetPart As WorksheetPart = CType(workbookPart.GetPartById(sheet.Id.Value), WorksheetPart)
                For Each row As Row In worksheetPart.Worksheet.Descendants(Of Row)()
                    Dim values As New List(Of String)
                    For Each cell As Cell In row.Elements(Of Cell)()
                        Dim column As Integer = If(cell.CellReference Is Nothing, values.Count, ColumnIndex(cell.CellReference.Value))
                        While values.Count < column
                            values.Add(String.Empty)
                        End While
                        values.Add(CellText(cell, sharedStrings))
                    Next
                    If row.RowIndex IsNot Nothing Then
                        While rows.Count < CInt(row.RowIndex.Value) - 1
                            rows.Add(New List(Of String))
                        End While
                    End If
                    rows.Add(values)
                Next
            End Using
            Return rows
        End Function

        Private Shared Function CellText(ByVal cell As Cell, ByVal sharedStrings As SharedStringTable) As String
            If cell.DataType IsNot Nothing Then
                If cell.DataType.Value = CellValues.SharedString AndAlso sharedStrings IsNot Nothing AndAlso cell.CellValue IsNot Nothing Then
                    Return sharedStrings.ElementAt(Integer.Parse(cell.CellValue.Text)).InnerText
                ElseIf cell.DataType.Value = CellValues.InlineString AndAlso cell.InlineString IsNot Nothing Then
                    Return cell.InlineString.InnerText
                End If
            End If
            Return If(cell.CellValue Is Nothing, String.Empty, cell.CellValue.Text)
        End Function

        ''' <summary>
        ''' 0-based column of a cell reference such as "AB12".
        ''' </summary>
        Private Shared Function ColumnIndex(ByVal cellReference As String) As Integer
            Dim index As Integer = 0
            For Each c As Char In cellReference
                If Not Char.IsLetter(c) Then Exit For
                index = index * 26 + (AscW(Char.ToUpperInvariant(c)) - AscW("A"c) + 1)
            Next
            Return index - 1
        End Function

        Private Shared Function ColumnName(ByVal index As Integer) As String
            Dim name As String = String.Empty
            index += 1
            While index > 0
                Dim remainder As Integer = (index - 1) Mod 26
                name = ChrW(AscW("A"c) + remainder) & name
                index = (index - 1) \ 26
            End While
            Return name
        End Function

        Private Shared Sub LogError(ByVal functionName As String, ByVal filePath As String, ByVal ex As Exception)
            If ErrorLog.ActiveErrorLogWriter IsNot Nothing Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(OpenXmlManager).Name, functionName, filePath, ex.Message)
            End If
        End Sub

#End Region

#Region " Workbook of a run "

        ' The importer's runs (010 TaskRunner.LibraryProcess, InventoryProcess) keep their content workbook open while they run.
        Private _document As SpreadsheetDocument

        ''' <summary>
        ''' Whether the workbook is opened to prepare a run (count its items) rather than to run it.
        ''' </summary>
        Public Property IsPreparation As Boolean

        ''' <summary>
        ''' Opens the workbook read-only for a run; Close releases it.
        ''' </summary>
        Public Sub Initialize(ByVal filePath As String, ByVal sheetName As String)
            Close()
            _document = SpreadsheetDocument.Open(filePath, False)
            _filePath = filePath
            _sheetName = sheetName
        End Sub

        ' The workbook and sheet Initialize opened, which the one-row read below takes.
        Private _filePath As String
        Private _sheetName As String

        ''' <summary>
        ''' The column names and the data row at the 1-based sheet row rowIndex of the sheet Initialize opened
        ''' (the other version's preview reads, 010 App.Models and Export.Data ImportJob).
        ''' </summary>
        Public Function GetExtractedMetadataTable(ByVal rowIndex As Integer) As DataTable
            Dim errorMessage As String = String.Empty
            Return GetExtractedMetadataTable(_filePath, _sheetName, rowIndex, 1, errorMessage)
        End Function

        Public Sub Close()
            If _document IsNot Nothing Then
                _document.Dispose()
                _document = Nothing
            End If
        End Sub

#End Region

    End Class
End Namespace
