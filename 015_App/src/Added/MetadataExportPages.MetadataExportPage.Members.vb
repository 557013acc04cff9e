' What the metadata file page (MetadataExportPages/MetadataExportPage, another version of the search rule wizard's
' MetadataSettingsWizardPage) names and no file holds. Where the twin page does the same work under other names, these
' hand on to it: the log (Logging.LogProvider), the data folder (AppCore.AppPaths.GetApplicationDataPath), the default
' metadata folder, the favorites file and the messages (the twin's StringResources), the favorites store
' (SettingsFile = SettingsStorage.SettingsFileStore), EnableDisableControls (the twin's UpdateControls), the designer's
' help topic (WizardPageBase.HelpString). PATH_NOTFOUND/PATH_NOTFOUND_TITLE are missing string-table members (each
' returns its own name); GetExistingFolder is written from the page's check (the folder the path names, if it exists).
' AlternateHeadersDialog is the dialog the page opens on the task (its per-column formats and alternate headers): no
' file holds it, so it is written with only what the page reads back.
Imports System.Windows.Forms
Imports Pelvera.SPListX.Exporting.Model

Namespace MetadataExportPages

    Partial Public Class MetadataExportPage

        Private Shared ReadOnly BACKUP_TASK_FOLDER As String = AdvancedSearchRuleWizard.StringResources.DefaultMetadataFolder()
        Private Shared ReadOnly MY_FAVORITES_XML_FILE As String = AdvancedSearchRuleWizard.StringResources.FavoriteSettingsFileName()
        Private Shared ReadOnly MESSAGE_CAPTION As String = AdvancedSearchRuleWizard.StringResources.EssentialMessage()

        ''' <summary>The page's help topic as its designer sets it.</summary>
        Public Property HelpFile As String
            Get
                Return HelpString
            End Get
            Set(ByVal value As String)
                HelpString = value
            End Set
        End Property

        Private Sub EnableDisableControls()
            Panel2.Enabled = DifferentLocationOption.Checked
            FileFormatOptionComboBox.Enabled = ListFolderLocationOption.Checked
        End Sub

        ''' <summary>The folder the path names when it exists; else an empty text.</summary>
        Private Shared Function GetExistingFolder(ByVal path As String) As String
            If IO.Directory.Exists(path) Then
                Return path
            End If
            Return String.Empty
        End Function

    End Class

    Friend NotInheritable Class Strings
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property PATH_MANDATED As String = AdvancedSearchRuleWizard.StringResources.Valid_FileSystemExportPath_Empty()
        Public Shared ReadOnly Property PATH_NOTFOUND As String = NameOf(PATH_NOTFOUND)
        Public Shared ReadOnly Property PATH_NOTFOUND_TITLE As String = NameOf(PATH_NOTFOUND_TITLE)
    End Class

    Partial Friend NotInheritable Class AppServices
        Public Shared Function GetInstance() As Diagnostics.LogProvider
            Return Global.Logging.LogProvider.GetInstance()
        End Function
    End Class

    Partial Friend NotInheritable Class AccountHelper
        Public Shared Function GetAllUserFolderPath() As String
            Return Global.AppCore.AppPaths.GetApplicationDataPath()
        End Function
    End Class

    Partial Friend NotInheritable Class SettingsFile(Of T As Class)
        Public Shared Function Deserialize(ByVal filePath As String) As T
            Return LoadFromXml(filePath)
        End Function
        Public Shared Sub Serialize(ByVal settings As T, ByVal filePath As String)
            SaveAsXml(settings, filePath)
        End Sub
    End Class

    ''' <summary>
    ''' The task's per-column metadata formats (Metadata.MetadataCustomFormats: column, type, format) and alternate
    ''' headers (AlternateHeaders), a row each; OK writes the rows back into the task.
    ''' </summary>
    Public Class AlternateHeadersDialog
        Inherits Form

        Private ReadOnly taskSettings As TaskSettings
        Friend FormatsGrid As New DataGridView()
        Friend WithEvents OkButton As New Button()
        Private ReadOnly CancelDialogButton As New Button()

        Public Sub New(ByVal taskSettings As TaskSettings)
            Me.taskSettings = taskSettings
            FormatsGrid.Dock = DockStyle.Fill
            FormatsGrid.Columns.Add("ColumnName", "Column")
            FormatsGrid.Columns.Add("ColumnType", "Type")
            FormatsGrid.Columns.Add("CustomFormat", "Format")
            FormatsGrid.Columns.Add("AlternateName", "Alternate header")
            OkButton.Text = "OK"
            OkButton.DialogResult = DialogResult.OK
            OkButton.Dock = DockStyle.Bottom
            CancelDialogButton.Text = "Cancel"
            CancelDialogButton.DialogResult = DialogResult.Cancel
            CancelDialogButton.Dock = DockStyle.Bottom
            Controls.Add(FormatsGrid)
            Controls.Add(OkButton)
            Controls.Add(CancelDialogButton)
            AcceptButton = OkButton
            CancelButton = CancelDialogButton
            For Each mc As MetadataFormats In taskSettings.Metadata.MetadataCustomFormats
                Dim ah As AlternateHeader = taskSettings.AlternateHeaders.Find(Function(c) c.ColumnName.Equals(mc.columnName))
                FormatsGrid.Rows.Add(mc.columnName, mc.columnType, mc.customFormat, If(ah Is Nothing, Nothing, ah.AlternateName))
            Next
            For Each ah As AlternateHeader In taskSettings.AlternateHeaders
                If taskSettings.Metadata.MetadataCustomFormats.Find(Function(c) c.columnName.Equals(ah.ColumnName)) Is Nothing Then
                    FormatsGrid.Rows.Add(ah.ColumnName, Nothing, Nothing, ah.AlternateName)
                End If
            Next
        End Sub

        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
            FormatsGrid.EndEdit()
            Dim formats As New List(Of MetadataFormats)
            Dim headers As New List(Of AlternateHeader)
            For Each row As DataGridViewRow In FormatsGrid.Rows
                Dim columnName As String = CellText(row, 0)
                If row.IsNewRow OrElse columnName.Length = 0 Then Continue For
                If CellText(row, 1).Length > 0 OrElse CellText(row, 2).Length > 0 Then
                    Dim saved As MetadataFormats = taskSettings.Metadata.MetadataCustomFormats.Find(Function(c) columnName.Equals(c.columnName))
                    formats.Add(New MetadataFormats With {.columnName = columnName, .columnType = CellText(row, 1),
                        .customFormat = CellText(row, 2), .defaultFormat = If(saved Is Nothing, Nothing, saved.defaultFormat)})
                End If
                If CellText(row, 3).Length > 0 Then
                    headers.Add(New AlternateHeader With {.ColumnName = columnName, .AlternateName = CellText(row, 3)})
                End If
            Next
            taskSettings.Metadata.MetadataCustomFormats.Clear()
            taskSettings.Metadata.MetadataCustomFormats.AddRange(formats)
            taskSettings.AlternateHeaders.Clear()
            taskSettings.AlternateHeaders.AddRange(headers)
        End Sub

        Private Shared Function CellText(ByVal row As DataGridViewRow, ByVal index As Integer) As String
            Return Convert.ToString(row.Cells(index).Value).Trim()
        End Function

    End Class

End Namespace
