' Writes activity log reports into xlsx worksheets through nested writer classes. Each writer
' holds the owning report, an output path, an OpenXmlWriter, a shared string part, the spreadsheet
' document and the next row number. OnPrepare builds the column list and has the report create the
' sheet with a header row. AddRow passes each row to the report's WriteRow, and OnEnd closes the
' open elements, the writer and the document, in that order. Paged writers split TotalRowCount
' into pages of at most 1,048,576 rows in OnBeginPage, and the page begin and end calls drive the
' report's status updater.
Imports AppEnvironment
Imports App.Export.Forms
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging

Namespace ActivityReports
    Partial Public Class ActivityLogReport
        Inherits ReportBase

        ''' <summary>
        ''' Builds the paged sheet with the widest column set, the only one here that includes both
        ''' Version and Size.
        ''' </summary>
        Private Class PagedReportWriter

            Implements IDisposable

            Private report As ActivityLogReport
            Private totalRows As Long
            Private writer As OpenXmlWriter
            Private rowIndex As Integer
            Private sharedStrings As SharedStringTablePart
            Private pageRows As Integer
            Private document As SpreadsheetDocument
            Private outputPath As String

            ''' <summary>
            ''' Function is Called when the wizard prepare to get started.
            ''' </summary>
            Public Sub OnPrepare() Implements ReportWriter.OnPrepare
                Dim headers As List(Of String) = New List(Of String)
                headers.Add(ReportStrings.ColumnTitle)
                headers.Add(ReportStrings.ColumnSource)
                ' With ExportPhysicalFile on, the sheet has nine columns and File path is third.
                ' With it off there are eight, and every later column moves left by one, so the
                ' row values must follow the same setting.
                If report.Configuration.FileOptions.ExportPhysicalFile Then
                    headers.Add(ReportStrings.ColumnFilePath)
                End If
                headers.Add(ReportStrings.ColumnDestination)
                headers.Add(ReportStrings.ColumnVersion)
                headers.Add(ReportStrings.ColumnStatus)
                headers.Add(ReportStrings.ColumnMessage)
                headers.Add(ReportStrings.ColumnSize)
                headers.Add(ReportStrings.ColumnTime)
                ' Creates the document with a sheet named PagedSheetName and the header row. The
                ' document, writer and shared strings set up here are what later row writes and
                ' closing depend on.
                document = report.AddSheetWithHeaders(writer, outputPath, headers, ReportStrings.PagedSheetName, sharedStrings)
                ' Row 1 holds the headers, so the first data row is row 2.
                rowIndex = 2

            End Sub

            Public ReadOnly Property ProcessText As String Implements ReportWriter.ProcessText
                Get

                End Get
            End Property

            ''' <summary>
            ''' Only marks the object as disposed; the spreadsheet is not closed here.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                disposedValue = True
            End Sub

            ''' <summary>
            ''' Function is to Dispose the File Wizard.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose

                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)

            End Sub

            ''' <summary>
            ''' Property is to track Total number of rows.
            ''' </summary>
            ''' <value>Total count from all pages</value>
            ''' <returns>Total count</returns>
            Public Property TotalRowCount As Long Implements ReportWriter.TotalRowCount
                Set(ByVal value As Long)
                    totalRows = value
                End Set
                Get
                    Return totalRows
                End Get
            End Property


            Public ReadOnly Property PageRowCount As Long Implements ReportWriter.PageRowCount
                Get
                    Return pageRows
                End Get
            End Property

            ''' <summary>
            ''' The tree-view members accept calls and do nothing, because this writer produces flat
            ''' sheet rows only.
            ''' </summary>
            Public Sub OnPrepareTreeView() Implements ReportWriter.OnPrepareTreeView

            End Sub

            Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "") Implements ReportWriter.AddTreeGridRow

            End Sub

            Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String) Implements ReportWriter.AddTreeRootRow

            End Sub

            Public Sub AddSubNode() Implements ReportWriter.AddSubNode

            End Sub
        End Class

        ''' <summary>
        ''' Writes the detail sheet: seven columns with the file path and six without, with no
        ''' Version or Size column. Create it with the owning report and target file, then call
        ''' OnPrepare before any AddRow.
        ''' </summary>
        Private Class DetailExportTask

            Implements IDisposable

            Private disposedValue As Boolean = False
            Private totalRows As Long
            ''' <summary>
            ''' The initializer runs while totalRows is still 0, so pageRows starts at 0 until
            ''' OnBeginPage sets it.
            ''' </summary>
            Private pageRows As Integer = CInt(totalRows)
            Private report As ActivityLogReport
            Private outputPath As String
            Private writer As OpenXmlWriter
            ''' <summary>
            ''' The next 1-based sheet row to write. OnPrepare sets it to 2 and each AddRow advances
            ''' it by one.
            ''' </summary>
            Private rowIndex As Integer
            Private sharedStrings As SharedStringTablePart
            Private document As SpreadsheetDocument

            Public Sub New(ByVal owner As ActivityLogReport, ByVal filePath As String)
                report = owner
                outputPath = filePath
            End Sub

            ''' <summary>
            ''' Only values is used. The optional flags are not read, so every row goes to WriteRow
            ''' the same way. Values must follow the header order set in OnPrepare, because no count
            ''' check is made here.
            ''' </summary>
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False)

                ' The row number is passed as text, so a rowIndex of 5 becomes "5".
                report.WriteRow(writer, values, CStr(rowIndex), sharedStrings)
                rowIndex = rowIndex + 1
            End Sub

            ''' <summary>
            ''' Takes the next page off the remaining count, using 1,048,576, the row limit of one
            ''' xlsx worksheet. For example, a TotalRowCount of 2,500,000 gives pages of 1,048,576,
            ''' then 1,048,576, then 402,848, leaving 0. In the else branch the remainder is below
            ''' the limit, so CInt cannot overflow.
            ''' </summary>
            Public Sub OnBeginPage()
                If totalRows >= 1048576 Then
                    pageRows = 1048576
                    totalRows = totalRows - 1048576
                Else
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If

                ' Marks the status as in progress; OnEndPage sets it to completed again.
                report.processStatusUpdater1.SetCompleted(False)

            End Sub

            ''' <summary>
            ''' Ends the two XML elements still open from sheet setup, then closes the writer before
            ''' the document so the sheet part is finished when the package closes. AddRow must not
            ''' be called after this.
            ''' </summary>
            Public Sub OnEnd()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()
                document.Close()
            End Sub

            ''' <summary>
            ''' Reports the page at 100 percent, then flags completion.
            ''' </summary>
            Public Sub OnEndPage()
                report.processStatusUpdater1.UpdateProgress(ReportStrings.PageCompletedText, 100)
                report.processStatusUpdater1.SetCompleted(True)
            End Sub

            Public Sub OnPrepare()

                Dim headers As List(Of String) = New List(Of String)
                headers.Add(ReportStrings.ColumnTitle)
                headers.Add(ReportStrings.ColumnSource)
                If report.Configuration.FileOptions.ExportPhysicalFile Then
                    headers.Add(ReportStrings.ColumnFilePath)
                End If
                headers.Add(ReportStrings.ColumnDestination)
                headers.Add(ReportStrings.ColumnStatus)
                headers.Add(ReportStrings.ColumnMessage)
                headers.Add(ReportStrings.ColumnTime)
                ' Same column rules as the paged sheet, minus Version and Size, on the sheet named
                ' DetailSheetName.
                document = report.AddSheetWithHeaders(writer, outputPath, headers, ReportStrings.DetailSheetName, sharedStrings)
                rowIndex = 2
            End Sub

            Public ReadOnly Property PageRowCount As Long
                Get
                    Return pageRows
                End Get
            End Property

            Public ReadOnly Property ProcessText As String
                Get
                    Return ReportStrings.ExportProcessText
                End Get
            End Property

            Public Property TotalRowCount As Long
                Get
                    Return totalRows

                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Disposal leaves the file untouched. Only OnEnd closes the writer and document, so it
            ''' must run to finish the file.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub


            ''' <summary>
            ''' Tree calls are ignored; this writer only writes flat rows.
            ''' </summary>
            Public Sub OnPrepareTreeView()

            End Sub

            Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "")

            End Sub

            Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)

            End Sub

            Public Sub AddSubNode()

            End Sub

        End Class

        ''' <summary>
        ''' Same columns, paging and call order as DetailExportTask, but the sheet is named
        ''' ExcelSheetName.
        ''' </summary>
        Private Class ExcelSheetWriter2

            Implements IDisposable

            Private disposedValue As Boolean = False
            Private totalRows As Long
            Private pageRows As Integer = CInt(totalRows)
            Private report As ActivityLogReport
            Private outputPath As String
            Private writer As OpenXmlWriter
            Private rowIndex As Integer
            Private sharedStrings As SharedStringTablePart
            Private document As SpreadsheetDocument

            Public Sub New(ByVal owner As ActivityLogReport, ByVal filePath As String)
                report = owner
                outputPath = filePath
            End Sub
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False)

                report.WriteRow(writer, values, CStr(rowIndex), sharedStrings)
                rowIndex = rowIndex + 1
            End Sub

            Public Sub OnBeginPage()

                ' Same split as in DetailExportTask. For example, a remainder of 1,048,577 gives
                ' one full page, then a page of one row.
                If totalRows >= 1048576 Then
                    pageRows = 1048576
                    totalRows = totalRows - 1048576
                Else
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If

                report.processStatusUpdater1.SetCompleted(False)
            End Sub

            ''' <summary>
            ''' Closes the open elements, then the writer, then the document, in the same order as
            ''' the other writers.
            ''' </summary>
            Public Sub OnEnd()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()
                document.Close()
            End Sub

            Public Sub OnEndPage()
                report.processStatusUpdater1.UpdateProgress(ReportStrings.PageCompletedText, 100)
                report.processStatusUpdater1.SetCompleted(True)
            End Sub

            ''' <summary>
            ''' OnPrepare must come first; it fills document and sets rowIndex to 2 for the first
            ''' data row.
            ''' </summary>
            Public Sub OnPrepare()
                Dim headers As List(Of String) = New List(Of String)
                headers.Add(ReportStrings.ColumnTitle)
                headers.Add(ReportStrings.ColumnSource)
                If report.Configuration.FileOptions.ExportPhysicalFile Then
                    headers.Add(ReportStrings.ColumnFilePath)
                End If
                headers.Add(ReportStrings.ColumnDestination)
                headers.Add(ReportStrings.ColumnStatus)
                headers.Add(ReportStrings.ColumnMessage)
                headers.Add(ReportStrings.ColumnTime)
                document = report.AddSheetWithHeaders(writer, outputPath, headers, ReportStrings.ExcelSheetName, sharedStrings)
                rowIndex = 2
            End Sub

            Public ReadOnly Property PageRowCount As Long
                Get
                    Return pageRows
                End Get
            End Property

            Public ReadOnly Property ProcessText As String
                Get

                    Return ReportStrings.ExportProcessText
                End Get
            End Property

            Public Property TotalRowCount As Long
                Get
                    Return totalRows
                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Only sets the flag; closing the file is left to OnEnd.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub


            ''' <summary>
            ''' Tree calls are ignored by this flat-sheet writer.
            ''' </summary>
            Public Sub OnPrepareTreeView()

            End Sub

            Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "")

            End Sub

            Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)

            End Sub

            Public Sub AddSubNode()

            End Sub
        End Class

        ''' <summary>
        ''' Writes the catalog sheet. Version sits between Destination and Status, giving eight
        ''' columns with the file path and seven without; there is no Size column.
        ''' </summary>
        Private Class CatalogExportTask

            Implements IDisposable

            Private disposedValue As Boolean = False
            Private totalRows As Long
            Private pageRows As Integer = CInt(totalRows)
            Private report As ActivityLogReport
            Private outputPath As String
            Private writer As OpenXmlWriter
            Private rowIndex As Integer
            Private sharedStrings As SharedStringTablePart
            Private document As SpreadsheetDocument

            Public Sub New(ByVal owner As ActivityLogReport, ByVal filePath As String)
                report = owner
                outputPath = filePath
            End Sub
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False)

                report.WriteRow(writer, values, CStr(rowIndex), sharedStrings)
                rowIndex = rowIndex + 1
            End Sub

            Public Sub OnBeginPage()

                ' Pages at the worksheet row limit; a TotalRowCount of 1,048,576 gives exactly one
                ' full page and leaves 0.
                If totalRows >= 1048576 Then
                    pageRows = 1048576
                    totalRows = totalRows - 1048576
                Else
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If

                report.processStatusUpdater1.SetCompleted(False)
            End Sub

            ''' <summary>
            ''' The writer must close before the document, and no rows may follow.
            ''' </summary>
            Public Sub OnEnd()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()
                document.Close()
            End Sub

            Public Sub OnEndPage()
                report.processStatusUpdater1.UpdateProgress(ReportStrings.PageCompletedText, 100)
                report.processStatusUpdater1.SetCompleted(True)
            End Sub

            ''' <summary>
            ''' The header list sets the order the row values must follow, since AddRow passes them
            ''' through unchecked.
            ''' </summary>
            Public Sub OnPrepare()
                Dim headers As List(Of String) = New List(Of String)
                headers.Add(ReportStrings.ColumnTitle)
                headers.Add(ReportStrings.ColumnSource)
                If report.Configuration.FileOptions.ExportPhysicalFile Then
                    headers.Add(ReportStrings.ColumnFilePath)
                End If
                headers.Add(ReportStrings.ColumnDestination)
                headers.Add(ReportStrings.ColumnVersion)
                headers.Add(ReportStrings.ColumnStatus)
                headers.Add(ReportStrings.ColumnMessage)
                headers.Add(ReportStrings.ColumnTime)
                document = report.AddSheetWithHeaders(writer, outputPath, headers, ReportStrings.CatalogSheetName, sharedStrings)
                rowIndex = 2
            End Sub

            Public ReadOnly Property PageRowCount As Long
                Get
                    Return pageRows
                End Get
            End Property

            Public ReadOnly Property ProcessText As String
                Get

                    Return ReportStrings.ExportProcessText
                End Get
            End Property

            Public Property TotalRowCount As Long
                Get
                    Return totalRows
                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Marks disposal only; OnEnd closes the file.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub


            ''' <summary>
            ''' Tree calls are ignored by this flat-sheet writer.
            ''' </summary>
            Public Sub OnPrepareTreeView()

            End Sub

            Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "")

            End Sub

            Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)

            End Sub

            Public Sub AddSubNode()

            End Sub
        End Class

        ''' <summary>
        ''' Writes an unpaged summary sheet with three columns: Name, Title and Message. It uses the
        ''' same prepare, add, end order as the paged writers.
        ''' </summary>
        Private Class ExcelSummaryWriter

            Implements IDisposable

            Private disposedValue As Boolean = False
            Private report As ActivityLogReport
            Private outputPath As String
            Private writer As OpenXmlWriter
            Private rowIndex As Integer
            Private sharedStrings As SharedStringTablePart
            Private document As SpreadsheetDocument

            Public Sub New(ByVal owner As ActivityLogReport, ByVal filePath As String)
                report = owner
                outputPath = filePath

            End Sub
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False)

                report.WriteRow(writer, values, CStr(rowIndex), sharedStrings)
                rowIndex = rowIndex + 1
            End Sub

            ''' <summary>
            ''' There is no page split here; this only marks the status as in progress.
            ''' </summary>
            Public Sub OnBeginPage()

                report.processStatusUpdater1.SetCompleted(False)
            End Sub

            Public Sub OnEnd()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()
                document.Close()
            End Sub

            ''' <summary>
            ''' Uses the summary completion text instead of the page text.
            ''' </summary>
            Public Sub OnEndPage()
                report.processStatusUpdater1.UpdateProgress(ReportStrings.SummaryCompletedText, 100)
                report.processStatusUpdater1.SetCompleted(True)
            End Sub

            Public Sub OnPrepare()
                Dim headers As List(Of String) = New List(Of String)
                headers.Add(ReportStrings.ColumnName)
                headers.Add(ReportStrings.ColumnTitle)
                headers.Add(ReportStrings.ColumnMessage)
                document = report.AddSheetWithHeaders(writer, outputPath, headers, ReportStrings.SummarySheetName, sharedStrings)
                ' Data rows start under the header row.
                rowIndex = 2
            End Sub

            Public ReadOnly Property ProcessText As String
                Get
                    Return ReportStrings.SummaryProcessText
                End Get
            End Property

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

            ''' <summary>
            ''' The getter has no Return, so it yields 0, and the setter discards its value; the
            ''' summary keeps no row counts.
            ''' </summary>
            Public Property TotalRowCount As Long
                Get

                End Get
                Set(ByVal value As Long)

                End Set
            End Property

            ''' <summary>
            ''' Yields 0 for the same reason.
            ''' </summary>
            Public ReadOnly Property PageRowCount As Long
                Get

                End Get
            End Property

            ''' <summary>
            ''' Tree calls are ignored by this flat-sheet writer.
            ''' </summary>
            Public Sub OnPrepareTreeView()

            End Sub

            Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "")

            End Sub

            Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)

            End Sub

            Public Sub AddSubNode()

            End Sub
        End Class

    End Class
End Namespace
