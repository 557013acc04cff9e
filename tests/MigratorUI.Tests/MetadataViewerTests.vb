Imports System.Data
Imports System.IO
Imports System.Windows.Forms

' Job 5 of the migrator UI (039): the metadata viewer shows a metadata table in its grid; the status dialog's run fills
' it row by row on its worker.
Public Class MetadataViewerTests

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub ShownViewerFillsTheGridWithTheTablesRowsAndColumns()
        Dim table As New DataTable()
        table.Columns.Add("Name")
        table.Columns.Add("Title")
        table.Rows.Add("a.docx", "First")
        table.Rows.Add("b.docx", "Second")
        table.Rows.Add("c.docx", "Third")

        Using viewer As New MetadataViewer.MetadataViewForm("size")
            viewer.SourceTable = table
            viewer.Show()
            Dim grid As DataGridView = DirectCast(viewer.Controls.Find(ExportWizard.Strings2.MetadataDataGridView_Name(), True)(0), DataGridView)
            ' The status dialog fills the grid on its worker: wait for the fill's last row, as a user would.
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Application.DoEvents()
                System.Threading.Thread.Sleep(20)
            Loop Until grid.Rows.Cast(Of DataGridViewRow).Count(Function(row) Not row.IsNewRow) >= 3 OrElse DateTime.Now > until
            Application.DoEvents()
            Assert.Equal(2, grid.Columns.Count)
            Assert.Equal(3, grid.Rows.Cast(Of DataGridViewRow).Count(Function(row) Not row.IsNewRow))
            Assert.Equal("Second", grid.Rows(1).Cells(1).Value)
            Assert.Same(table, viewer.ProcessedTable)
        End Using
    End Sub

End Class

' Job 5, the data file browser (MetadataViewer.MetadataBrowserForm, opened by the lookup page and the activity reports
' with a task's lookup file as its source): once shown it counts the file's rows and reads the first page of 1000
' through the source, and fills its grid with the page's columns and rows. The source here is a table of the test's own
' (a lookup file is read through OLE DB, which Mono lacks).
Public Class DataFileBrowserTests

    Private Class PagedTable
        Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable

        Public ReadOnly File As New DataTable()
        Public ReadOnly Pages As New List(Of Tuple(Of Integer, Integer))()

        Public Property ContentTable As DataTable Implements Pelvera.XPlica.Exporting.Model.IDataFileReadable.ContentTable
        Public Property FileName As String Implements Pelvera.XPlica.Exporting.Model.IDataFileReadable.FileName
        Public Property SheetName As String Implements Pelvera.XPlica.Exporting.Model.IDataFileReadable.SheetName
        Public Property Connection As System.Data.OleDb.OleDbConnection Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.Connection
        Public Property Adapter As System.Data.OleDb.OleDbDataAdapter Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.Adapter
        Public Property Reader As Pelvera.Windows.Application.Data.TextReader Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.Reader
        Public Property OpenXMLReader As Pelvera.Windows.Application.Data.OpenXmlManager Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.OpenXMLReader

        Public Function Read() As Boolean Implements Pelvera.XPlica.Exporting.Model.IDataFileReadable.Read
            ContentTable = File.Copy()
            Return True
        End Function

        Public Function GetTotalRowCount() As Long Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.GetTotalRowCount
            Return File.Rows.Count
        End Function

        Public Sub ReadPage(ByVal startIndex As Integer) Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.ReadPage
            ReadPage(startIndex, 1)
        End Sub

        Public Sub ReadPage(ByVal startIndex As Integer, ByVal count As Integer) Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.ReadPage
            Pages.Add(Tuple.Create(startIndex, count))
            ContentTable = File.Clone()
            For Each row As DataRow In File.Rows.Cast(Of DataRow)().Skip(startIndex).Take(count)
                ContentTable.ImportRow(row)
            Next
        End Sub

        Public Sub CloseConnection() Implements Pelvera.XPlica.Exporting.Model.IDataFilePageable.CloseConnection
        End Sub
    End Class

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub ShownBrowserReadsTheFirstPageAndShowsItsRows()
        Dim source As New PagedTable()
        source.File.Columns.Add("FileName")
        source.File.Columns.Add("Title")
        source.File.Rows.Add("a.docx", "First")
        source.File.Rows.Add("b.docx", "Second")

        Using browser As New MetadataViewer.MetadataBrowserForm()
            browser.Source = source
            browser.HasTotalRowCount = True
            browser.Show()
            Application.DoEvents()
            Dim grid As DataGridView = FindGrid(browser)
            Assert.Equal({Tuple.Create(0, 1000)}, source.Pages)
            Assert.Equal(2.0, browser.TotalRowCount)
            Assert.Equal(2, grid.Columns.Count)
            Assert.Equal(2, grid.Rows.Cast(Of DataGridViewRow).Count(Function(row) Not row.IsNewRow))
            Assert.Equal("Second", grid.Rows(1).Cells(1).Value)
        End Using
    End Sub

    <Fact>
    Public Sub HiddenColumnLeavesTheShownColumnsWithTheirOwnValues()
        Dim source As New PagedTable()
        source.File.Columns.Add(ExportWizard.Strings2.dxh())
        source.File.Columns.Add("FileName")
        source.File.Columns.Add("Title")
        source.File.Rows.Add("x", "a.docx", "First")
        source.File.Rows.Add("y", "b.docx", "Second")

        Using browser As New MetadataViewer.MetadataBrowserForm()
            browser.Source = source
            browser.HasTotalRowCount = True
            browser.Show()
            Application.DoEvents()
            Dim grid As DataGridView = FindGrid(browser)
            Assert.Equal(2, grid.Columns.Count)
            Assert.Equal(2, grid.Rows.Cast(Of DataGridViewRow).Count(Function(row) Not row.IsNewRow))
            Assert.Equal("b.docx", grid.Rows(1).Cells(0).Value)
            Assert.Equal("Second", grid.Rows(1).Cells(1).Value)
        End Using
    End Sub

    Private Shared Function FindGrid(ByVal parent As Control) As DataGridView
        For Each child As Control In parent.Controls
            If TypeOf child Is DataGridView Then Return DirectCast(child, DataGridView)
            Dim found As DataGridView = FindGrid(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Class
