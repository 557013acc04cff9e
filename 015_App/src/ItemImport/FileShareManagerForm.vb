' Keeps a per-user list of file share entries in a two-column DataTable keyed on its first column,
' stored as XML in the application data folder. The constructor builds the table and loads the
' file. Adding hands the shared table to a dialog, then reloads from disk. Removing deletes the
' selected grid row's entry and rewrites the file. Handler errors are logged instead of raised.
Imports System.IO
Imports App.Strings
Imports Logging
Imports ConfigHelpers

Namespace ItemImport
Public Class FileShareManagerForm

    Private SNDataColumn As New DataColumn(StringTable.DecodeAt84410Len26(), GetType(String))
    Private PNDataColumn As New DataColumn(StringTable.DecodeAt78796Len22(), GetType(String))

    Private FileShareManagerContentDatatable As DataTable = Nothing

    Public Sub New()
        InitializeComponent()
        ' InitTable must run before RefreshList, which does nothing while the table is Nothing.
        InitTable()
        RefreshList()
    End Sub

    Private Sub InitTable()
        FileShareManagerContentDatatable = New DataTable(StringTable.DecodeAt69938Len32())
        FileShareManagerContentDatatable.Columns.AddRange(New DataColumn() {SNDataColumn, PNDataColumn})
        ' The key on the first column lets the remove handler look up rows with Rows.Find.
        FileShareManagerContentDatatable.PrimaryKey = New DataColumn() {SNDataColumn}
        ' The grid shows only its designer-defined columns; the remove handler reads the key from
        ' cell 0 of the selected row.
        FileShareManagerDataGridView.AutoGenerateColumns = False
    End Sub

    Private Sub btAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAdd.Click
        Try
            Dim FileShareManagerAddEditPopupFormInstance As New FileShareDialog(FileShareManagerContentDatatable)
            If FileShareManagerAddEditPopupFormInstance.ShowDialog() = DialogResult.OK Then
                ' RefreshList clears the table and refills it from the file, so the grid shows
                ' only what is stored on disk.
                RefreshList()
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt71690Len44(), StringTable.DecodeAt69368Len22(), ex.Message)
        End Try
    End Sub

    Private Sub RefreshList()
        Try
            If (FileShareManagerContentDatatable IsNot Nothing) Then
                ' Clearing first keeps rows from the previous load out of the new one.
                FileShareManagerContentDatatable.Clear()
                Dim FileShareManagerContentFileName As String = String.Format(StringTable.DecodeAt78480Len48(), AppDataPaths.GetUserKey())
                Dim FileShareManagerContentFilePath As String = Path.Combine(AppDataPaths.GetAppDataFolder(), FileShareManagerContentFileName)
                ' With no file, the table stays empty and the grid's DataSource is left unchanged.
                If File.Exists(FileShareManagerContentFilePath) Then
                    FileShareManagerContentDatatable.ReadXml(FileShareManagerContentFilePath)
                    FileShareManagerDataGridView.DataSource = FileShareManagerContentDatatable
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt71690Len44(), StringTable.GetTableText377(), ex.Message)
        End Try
    End Sub

    Private Sub btRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btRemove.Click
        Try
            If FileShareManagerContentDatatable IsNot Nothing AndAlso FileShareManagerContentDatatable.Rows.Count > 0 Then

                Dim fileSharePath As String = CStr(FileShareManagerDataGridView.SelectedRows(0).Cells(0).Value)
                Dim fileShareManagerRow As DataRow = FileShareManagerContentDatatable.Rows.Find(New Object() {fileSharePath})

                If (fileShareManagerRow IsNot Nothing) Then
                    FileShareManagerContentDatatable.Rows.Remove(fileShareManagerRow)
                End If
                FileShareManagerDataGridView.DataSource = FileShareManagerContentDatatable

                ' The file is rewritten after every remove, even when no matching row was found.
                UpdateFileShareManagerContentToFileSystem()
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt71690Len44(), StringTable.DecodeAt68928Len28(), ex.Message)
        End Try
    End Sub

    Private Sub UpdateFileShareManagerContentToFileSystem()
        Dim FileShareManagerContentFileName As String = String.Format(StringTable.DecodeAt78480Len48(), AppDataPaths.GetUserKey())
        Dim FileShareManagerContentFilePath As String = Path.Combine(AppDataPaths.GetAppDataFolder(), FileShareManagerContentFileName)
        ' Creating the folder first lets the first save succeed.
        If (Not Directory.Exists(AppDataPaths.GetAppDataFolder())) Then
            Directory.CreateDirectory(AppDataPaths.GetAppDataFolder())
        End If
        ' FileMode.Create truncates any existing file, so the saved XML holds exactly the current
        ' table.
        Using FileSharePopupFormFileStream As New FileStream(FileShareManagerContentFilePath, FileMode.Create, FileAccess.ReadWrite)
            FileShareManagerContentDatatable.WriteXml(FileSharePopupFormFileStream)
        End Using
    End Sub

End Class
End Namespace
