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
            Application.DoEvents()
            Dim grid As DataGridView = DirectCast(viewer.Controls.Find(ExportWizard.Strings2.MetadataDataGridView_Name(), True)(0), DataGridView)
            Assert.Equal(2, grid.Columns.Count)
            Assert.Equal(3, grid.Rows.Cast(Of DataGridViewRow).Count(Function(row) Not row.IsNewRow))
            Assert.Equal("Second", grid.Rows(1).Cells(1).Value)
            Assert.Same(table, viewer.ProcessedTable)
        End Using
    End Sub

End Class
