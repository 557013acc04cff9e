Imports Pelvera.DocKIT.Controls
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The importer's favourite-columns dialog (027's ColumnManagerDialog): it shows the stored SharePoint and metadata
''' columns one a line, and closing it saves the lines back as the stored columns.
''' </summary>
Public Class ColumnManagerDialogTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "column-manager-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "data", "Config"))
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>Opening the dialog on stored columns and closing it keeps exactly those columns, with no empty one.</summary>
    <Fact>
    Public Sub OpenAndCloseKeepsTheStoredColumns()
        Dim stored As New ColumnManagerSettings()
        stored.ColumnManager.Columns.AddRange(New String() {"Title", "Project"})
        stored.ColumnManager.MetadataColumns.Add("Author")
        stored.Save()

        Using dialog As New ColumnManagerDialog()
            dialog.Show()
            Application.DoEvents()
            Dim shown As RichTextBox = CType(dialog.Controls.Find("RtxtSharePointColumns", True)(0), RichTextBox)
            Assert.Equal(New String() {"Title", "Project"}, shown.Lines.Take(2).ToArray())
            dialog.Close()
        End Using

        Dim saved As ColumnManagerSettings = ColumnManagerSettings.LoadOrCreate()
        Assert.Equal(New String() {"Title", "Project"}, saved.ColumnManager.Columns.ToArray())
        Assert.Equal(New String() {"Author"}, saved.ColumnManager.MetadataColumns.ToArray())
    End Sub

End Class
