' Builds the rows of a wizard page that maps source columns to destination columns, and fills the
' grouped list of columns a row can pick from. A row's source is one of three: the task's saved
' mapping rows, a named mapping template, or the task's selected metadata columns.
' ClearColumnMappingControls disposes the old row controls, clears _mappedColumnsList, calls
' LoadColumnMappingUsingTemplate to add rows through AssignColumnMappingValue, then resets counter
' and calls LoadMappedColumns. LoadColumns gathers qualifying library column names into
' _spColumns, then starts the status-updater processes that load the mapping and the task.
' GroupingInitialization and SetGroupingColumns build _columnCollection, where each entry's Value
' is its position in that list.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports System
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.DMS
Imports System.Windows
Imports System.Collections
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Data
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList


Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Public Class ColumnMappingPage
    Inherits FormView



    ''' <summary>
    ''' Converts an option enum value into a source-group string, with selection naming the enum: 0
    ''' file name, 1 system date, 2 system user, 3 content type, 4 check-in comment. In each enum,
    ''' Blank and Previous give use_previous, and the other four options give grp_Mappedcolumns,
    ''' grp_FileProperties, offwindow and GroupCustomProperty in the order listed. For example,
    ''' (MetadataContentTypeOptions.UseSpecificContentType, 3) returns offwindow.
    ''' </summary>
    Private Function GetDefaultValues(ByVal prop As Object, ByVal selection As Integer) As String
        ' This start value is returned when prop is a defined member that no Case covers, or when
        ' an exception is thrown before any assignment.
        Dim str As String = mappedcolumns.use_previous
        Try
            ' IsDefined keeps CInt from running on a value that is not a member of the enum chosen
            ' by selection. An exception thrown while testing is caught below.
            If selection = 0 AndAlso [Enum].IsDefined(GetType(MetadataNameOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataNameOptions.Blank, MetadataNameOptions.Previous
                        str = mappedcolumns.use_previous
                    Case MetadataNameOptions.FileNameWithExtension
                        str = mappedcolumns.grp_Mappedcolumns
                    Case MetadataNameOptions.FileNameWithoutExtension
                        str = mappedcolumns.grp_FileProperties
                    Case MetadataNameOptions.ExtractNameFromContent
                        str = mappedcolumns.offwindow
                    Case MetadataNameOptions.UseCustomProperty
                        str = mappedcolumns.GroupCustomProperty
                End Select
            ElseIf selection = 1 AndAlso [Enum].IsDefined(GetType(MetadataSystemDateUpdateOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataSystemDateUpdateOptions.Blank, MetadataSystemDateUpdateOptions.Previous
                        str = mappedcolumns.use_previous
                    Case MetadataSystemDateUpdateOptions.UseFolderImportDate
                        str = mappedcolumns.grp_Mappedcolumns
                    Case MetadataSystemDateUpdateOptions.UseFolderCreationDate
                        str = mappedcolumns.grp_FileProperties
                    Case MetadataSystemDateUpdateOptions.UseFolderUpdationDate
                        str = mappedcolumns.offwindow
                    Case MetadataSystemDateUpdateOptions.UseFolderCreationDateTime
                        str = mappedcolumns.GroupCustomProperty
                End Select
            ElseIf selection = 2 AndAlso [Enum].IsDefined(GetType(MetadataSystemUserUpdateOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataSystemUserUpdateOptions.Blank, MetadataSystemUserUpdateOptions.Previous
                        str = mappedcolumns.use_previous
                    Case MetadataSystemUserUpdateOptions.UseFolderCreatedBy
                        str = mappedcolumns.grp_Mappedcolumns
                    Case MetadataSystemUserUpdateOptions.UseFolderCheckedOutBy
                        str = mappedcolumns.grp_FileProperties
                    Case MetadataSystemUserUpdateOptions.UseFolderModifiedBy
                        str = mappedcolumns.offwindow
                    Case MetadataSystemUserUpdateOptions.UseCustomProperty
                        str = mappedcolumns.GroupCustomProperty
                End Select
            ElseIf selection = 3 AndAlso [Enum].IsDefined(GetType(MetadataContentTypeOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataContentTypeOptions.Blank, MetadataContentTypeOptions.Previous
                        str = mappedcolumns.use_previous
                    Case MetadataContentTypeOptions.UseDocumentLibraryDefault
                        str = mappedcolumns.grp_Mappedcolumns
                    Case MetadataContentTypeOptions.UseFolderLibraryDefault
                        str = mappedcolumns.grp_FileProperties
                    Case MetadataContentTypeOptions.UseSpecificContentType
                        str = mappedcolumns.offwindow
                    Case MetadataContentTypeOptions.UseCustomProperty
                        str = mappedcolumns.GroupCustomProperty
                End Select
            ElseIf selection = 4 AndAlso [Enum].IsDefined(GetType(MetadataCheckInCommentOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataCheckInCommentOptions.Blank, MetadataCheckInCommentOptions.Previous
                        str = mappedcolumns.use_previous
                    Case MetadataCheckInCommentOptions.UseTitle
                        str = mappedcolumns.grp_Mappedcolumns
                    Case MetadataCheckInCommentOptions.UseComment
                        str = mappedcolumns.grp_FileProperties
                    Case MetadataCheckInCommentOptions.UseBoth
                        str = mappedcolumns.offwindow
                    Case MetadataCheckInCommentOptions.UseCustomProperty
                        str = mappedcolumns.GroupCustomProperty
                End Select
            Else
                ' A selection outside 0 to 4, or a prop that is not defined in the chosen enum,
                ' yields an empty string rather than use_previous.
                str = ""
            End If
        Catch ex As Exception
            ' The failure is only logged, and the caller still receives str.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, mappedcolumns.GetDefaultValues, ex.Message)
        End Try
        Return str
    End Function
    ''' <summary>
    ''' Leaves only the file name row, mapped to itself with no default and with overwrite on. It
    ''' passes 1 as the source-group argument.
    ''' </summary>
    Private Sub InitializeBlankColumns()
        _mappedColumnsList.Clear()
        AssignColumnMappingValue(mappedcolumns.filename, mappedcolumns.filename, "", 1, True)
    End Sub

    ''' <summary>
    ''' Replays the task's saved mapping rows into AssignColumnMappingValue. It returns True when
    ''' the table had at least one row, even if the row loop added nothing.
    ''' </summary>
    Private Function AssignTaskSettingsRows() As Boolean
        Dim IsRowsMigrated As Boolean = False
        For Each row As DataRow In m_TaskSettings.MappingMetadata.MappingColumns.Rows
            ' This is set for any row, so the caller treats the saved rows as used even when every
            ' row is later skipped.
            IsRowsMigrated = True
            ' This checks the table's schema, so either every row is processed or none is.
            If row.Table.Columns.Contains(mappedcolumns.metadatadest) Then
                ' Overwrite is on only for the fixed destinations filename, title, path, ext,
                ' fullpath, foldername, foldercount and checkoutstatus. Or evaluates every
                ' comparison.
                Dim OnUpdateOverwrite As Boolean = CType(IIf(row(mappedcolumns.metadatadest).Equals(mappedcolumns.filename) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.title) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.path) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.ext) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.fullpath) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.foldername) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.foldercount) Or row(mappedcolumns.metadatadest).Equals(mappedcolumns.checkoutstatus), True, False), Boolean)
                ' A mapped-column row is kept only while its source is still among
                ' SelectedColumns, so a metadata column that is no longer selected does not return
                ' as a row.
                If String.Equals(row(mappedcolumns.mometadatasource).ToString, mappedcolumns.grp_Mappedcolumns, StringComparison.InvariantCultureIgnoreCase) Then
                    If m_TaskSettings.MappingMetadata.SelectedColumns.Columns.Contains(row(mappedcolumns.mappedsource).ToString) Then
                        AssignColumnMappingValue(row(mappedcolumns.metadatadest).ToString, row(mappedcolumns.mappedsource).ToString, row(mappedcolumns.metadatadefaultvalue).ToString, row(mappedcolumns.mometadatasource).ToString, OnUpdateOverwrite)
                    End If
                Else
                    AssignColumnMappingValue(row(mappedcolumns.metadatadest).ToString, row(mappedcolumns.mappedsource).ToString, row(mappedcolumns.metadatadefaultvalue).ToString, row(mappedcolumns.mometadatasource).ToString, OnUpdateOverwrite)
                End If
                Try
                    ' The row fills the document content type only when the task has none, so a
                    ' source already set on the task is kept. Errors in this block are ignored.
                    If row(mappedcolumns.metadatadest).Equals(mappedcolumns.documentcontenttype) AndAlso String.IsNullOrEmpty(m_TaskSettings.DocumentContentType.Source) Then
                        m_TaskSettings.DocumentContentType.Source = row(mappedcolumns.mappedsource).ToString()
                        m_TaskSettings.DocumentContentType.SourceType = row(mappedcolumns.mometadatasource).ToString()
                    End If
                    If row(mappedcolumns.metadatadest).Equals(mappedcolumns.foldercontenttype) AndAlso String.IsNullOrEmpty(m_TaskSettings.FolderContentType.Source) Then
                        m_TaskSettings.FolderContentType.Source = row(mappedcolumns.mappedsource).ToString()
                        m_TaskSettings.FolderContentType.SourceType = row(mappedcolumns.mometadatasource).ToString()
                    End If
                Catch ex As Exception
                End Try
            End If
        Next
        Return IsRowsMigrated
    End Function
    ''' <summary>
    ''' Chooses where the rows come from: the task's saved rows, a named template, or a single blank
    ''' file name row. The selected metadata columns are then added whenever the saved rows were not
    ''' used.
    ''' </summary>
    Private Sub LoadColumnMappingUsingTemplate(ByVal templateName As String)
        Try
            Dim IsRowsMigrated As Boolean = False
            ' The new-task flag is read again from the wizard on each call.
            _isnew = CType(MyBase.ParentForm, WizardContainer).WizardBaseObject.ISNewTask
            ' Saved rows are used only for an existing task that has at least one saved row and
            ' while no template choice is pending. And evaluates all three conditions.
            If Not _isnew And m_TaskSettings.MappingMetadata.MappingColumns.Rows.Count > 0 And Me._isTemplatSelection = False Then
                IsRowsMigrated = AssignTaskSettingsRows()
            Else
                ' defaultMapping means no template, so _mappingSettings becomes Nothing and the
                ' page falls back to InitializeBlankColumns.
                If templateName <> mappedcolumns.defaultMapping Then
                    _mappingSettings = MappingSettings.CreateInstance(templateName, False)
                    ' When a named template has been saved, its mapping is copied into the task
                    ' settings and the task is saved, before the rows are built from it.
                    If Not String.IsNullOrEmpty(templateName) And MappingSettings.IsSavedExistingTemplate Then
                        m_TaskSettings.SaveTemplateMappingToTaskMapping(_mappingSettings)
                        m_TaskSettings.Save(False)
                    End If
                Else
                    _mappingSettings = Nothing
                End If

                If Not (_mappingSettings Is Nothing) Then
                    Dim filenamealt As String = String.Empty
                    ' An alternate file name equal to clear, compared without regard to case,
                    ' becomes an empty default value.
                    filenamealt = CType(IIf(String.Equals(_mappingSettings.MetadataSettings.AlternateFileName, mappedcolumns.clear, StringComparison.InvariantCultureIgnoreCase), "", _mappingSettings.MetadataSettings.AlternateFileName), String)
                    ' The file name row always comes first, with overwrite on. Its group comes
                    ' from FileNameOption through GetDefaultValues with selection 0.
                    AssignColumnMappingValue(mappedcolumns.filename, _mappingSettings.MetadataSettings.FileName, filenamealt, GetDefaultValues(_mappingSettings.MetadataSettings.FileNameOption, 0), True)
                    Dim metadatafrom As String
                    For Each mappings As MappingColumns In _mappingSettings.ColumnMapping.Columns
                        Try
                            metadatafrom = String.Empty
                            ' Only the five known group strings are passed through. Any other type
                            ' leaves metadatafrom empty.
                            Select Case mappings.type
                                Case mappedcolumns.use_previous
                                    metadatafrom = mappedcolumns.use_previous
                                Case mappedcolumns.grp_Mappedcolumns
                                    metadatafrom = mappedcolumns.grp_Mappedcolumns
                                Case mappedcolumns.grp_FileProperties
                                    metadatafrom = mappedcolumns.grp_FileProperties
                                Case mappedcolumns.GroupCustomProperty
                                    metadatafrom = mappedcolumns.GroupCustomProperty
                                Case mappedcolumns.offwindow
                                    metadatafrom = mappedcolumns.offwindow
                            End Select

                            ' Template rows are added with overwrite off, unlike the file name
                            ' row. A failing row is logged and the loop moves on to the next one.
                            AssignColumnMappingValue(mappings.Destination, mappings.Source, mappings.DefaultValue, metadatafrom, False)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, mappedcolumns.LoadingColumnFromTemplate, ex.Message)
                        End Try
                    Next

                    Try
                        ' The template's content types fill only task sources that are still
                        ' empty. Their source type is offwindow, from
                        ' GetDefaultValues(UseSpecificContentType, 3).
                        If Not String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileContentType) Then
                            If String.IsNullOrEmpty(m_TaskSettings.DocumentContentType.Source) Then
                                m_TaskSettings.DocumentContentType.Source = _mappingSettings.MetadataSettings.FileContentType
                                m_TaskSettings.DocumentContentType.SourceType = GetDefaultValues(MetadataContentTypeOptions.UseSpecificContentType, 3)
                            End If
                        End If
                        If Not String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderContentType) Then
                            If String.IsNullOrEmpty(m_TaskSettings.FolderContentType.Source) Then
                                m_TaskSettings.FolderContentType.Source = _mappingSettings.MetadataSettings.FolderContentType
                                m_TaskSettings.FolderContentType.SourceType = GetDefaultValues(MetadataContentTypeOptions.UseSpecificContentType, 3)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    InitializeBlankColumns()
                End If
            End If
            ' Selected metadata columns are appended after both the template route and the blank
            ' route, unless the template is blankMapping.
            If Not IsRowsMigrated Then
                If Not String.Equals(templateName, mappedcolumns.blankMapping, StringComparison.InvariantCultureIgnoreCase) Then
                    PopulateSelectedColumns()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, mappedcolumns.column_mapping_Template, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds all mapping rows for templateName. Null or empty becomes defaultMapping.
    ''' </summary>
    Private Sub ClearColumnMappingControls(ByVal templateName As String)
        Try
            _isnew = CType(MyBase.ParentForm, WizardContainer).WizardBaseObject.ISNewTask
            ' When _OffWindowUpdate is set, redrawing of the container is suspended during the
            ' rebuild. The Finally block lifts the lock even if loading throws.
            If _OffWindowUpdate Then
                GridView.LockWindowUpdate(Me.ColumnMappingContainer.Handle)
            End If
            ' ToList takes a snapshot first, because disposing a child control removes it from the
            ' Controls collection, which would change the collection during the loop.
            For Each oldControl As Control In ControlPanel.Controls.Cast(Of Control)().ToList()
                oldControl.Dispose()
            Next
            ControlPanel.Controls.Clear()
            Me._mappedColumnsList.Clear()
            If templateName Is Nothing Or String.IsNullOrEmpty(templateName) Then
                LoadColumnMappingUsingTemplate(mappedcolumns.defaultMapping)
            Else
                LoadColumnMappingUsingTemplate(templateName)
            End If
            ' counter is reset to zero before LoadMappedColumns builds the rows again.
            counter = 0
            LoadMappedColumns()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, mappedcolumns.ClearColumnMappingControls, ex.Message)
        Finally
            If _OffWindowUpdate Then
                GridView.LockWindowUpdate(IntPtr.Zero)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Maps each selected metadata column to itself in the mapped-columns group with no default.
    ''' Overwrite is on for the same fixed destinations as in AssignTaskSettingsRows.
    ''' </summary>
    Private Sub PopulateSelectedColumns()
        ' The guard checks MetadataTable.Columns, but the loop reads SelectedColumns.
        If m_TaskSettings.MetadataTable.Columns IsNot Nothing Then
            For Each source As String In m_TaskSettings.MappingMetadata.SelectedColumns.Columns
                Try
                    Dim OnUpdateOverwrite As Boolean = CType(IIf(source.Equals(mappedcolumns.filename) Or source.Equals(mappedcolumns.title) Or source.Equals(mappedcolumns.ext) Or source.Equals(mappedcolumns.path) Or source.Equals(mappedcolumns.fullpath) Or source.Equals(mappedcolumns.foldername) Or source.Equals(mappedcolumns.foldercount) Or source.Equals(mappedcolumns.checkoutstatus), True, False), Boolean)
                    AssignColumnMappingValue(source, source, "", mappedcolumns.grp_Mappedcolumns, OnUpdateOverwrite)
                Catch ex As Exception
                    ' A failing column is logged, and the remaining columns are still added.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, mappedcolumns.PopulateSelectedColumns, ex.Message)
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds _spColumns, then starts the processes that load the mapping and the task.
    ''' </summary>
    Private Sub LoadColumns()
        Try
            _spColumns.Clear()
            ' And evaluates the Navigator cast and the FieldsList null test for every task type. A
            ' failed cast is caught and logged. AndAlso reads Count only after the earlier
            ' conditions are true.
            If ((DirectCast(m_TaskSettings, TaskBase).TaskType = mappedcolumns.ImportFolderAction) Or (DirectCast(m_TaskSettings, TaskBase).TaskType = mappedcolumns.ImportFoldertoDMS)) And CType(Navigator, IFilesystemImporttoLibrary).FieldsList IsNot Nothing AndAlso _
            CType(Navigator, IFilesystemImporttoLibrary).FieldsList.Count > 0 Then
                For Each library As KeyValuePair(Of String, ColumnsInfoCollection) In CType(Navigator, IFilesystemImporttoLibrary).FieldsList
                    For Each spColumn As ColumnInfo In library.Value
                        ' A column name is kept when the column is not reserved and either its web
                        ' belongs to the SPVersion2010 family or the column is read-only.
                        If Not (spColumn.IsReserved) And ((spColumn.Column.ParentList.Web.Version = SPVersionFamily.SPVersion2010) Or spColumn.IsReadOnly) Then
                            _spColumns.Add(spColumn.SourceName)
                        End If
                    Next
                Next
            End If
            ' The column-mapping process is started before the panel is enabled and the combo is
            ' set to counter. The task process then receives the template name, or an empty string
            ' when there is none.
            Me.processStatusUpdater.StartProcess(Me, mappedcolumns.loadcolumnmapping, Nothing)
            ColumnMappingPanel.Enabled = True
            columnMappingCombo.SelectedIndex = counter
            Me.processStatusUpdater.StartProcess(Me, mappedcolumns.loadtask, CType(IIf(String.IsNullOrEmpty(m_TaskSettings.MappingMetadata.TemplateName), "", m_TaskSettings.MappingMetadata.TemplateName), Object))

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumnLoadingLogName, mappedcolumns.LoadColumns, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a new list holding the selected metadata column names. The list is empty when
    ''' MetadataTable.Columns is Nothing.
    ''' </summary>
    Private Function RetriveMetadataColumns() As List(Of String)
        Dim collection As New List(Of String)
        If m_TaskSettings.MetadataTable.Columns IsNot Nothing Then
            collection.AddRange(m_TaskSettings.MappingMetadata.SelectedColumns.Columns)
        End If
        Return collection
    End Function
    ''' <summary>
    ''' Returns a new list holding the file property columns from _columnmanager. The list is empty
    ''' when there is no manager.
    ''' </summary>
    Private Function RetriveFavouriteColumns() As List(Of String)
        Dim collection As New List(Of String)
        If _columnmanager IsNot Nothing Then
            collection.AddRange(_columnmanager.ColumnManager.FilePropertyColumns)
        End If
        Return collection
    End Function

    ''' <summary>
    ''' Rebuilds _columnCollection in a fixed order: a blank entry with Value 0, favourites under
    ''' GroupCustomProperty, file properties, one functional filepath entry, then the metadata
    ''' columns. For example, with two favourites and three file properties, the favourites get 1
    ''' and 2, the file properties get 3 to 5, and filepath gets 6.
    ''' </summary>
    Private Function GroupingInitialization()
        _columnCollection.Clear()
        _columnCollection.Add(SetGroupingColumns("", ""))

        For Each favouritecolumn As String In _favouriteColumns
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.GroupCustomProperty, favouritecolumn))
        Next


        For Each filePropertyColumn As String In _FileProperties
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.grp_FileProperties, filePropertyColumn))
        Next

        _columnCollection.Add(SetGroupingColumns(mappedcolumns.grp_FunctionalColumns, mappedcolumns.filepath))

        For Each metadataColumn As String In _MetadataColumns
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.grp_Mappedcolumns, metadataColumn))
        Next
    End Function
    ''' <summary>
    ''' Value is the collection count before the new entry is added, so it equals the entry's index
    ''' only when the caller adds the entry right away, as every caller in this file does.
    ''' </summary>
    Private Function SetGroupingColumns(group As String, value As String) As GroupingColumns
        Dim groupColumns As New GroupingColumns()
        groupColumns.Display = value
        groupColumns.Group = group
        groupColumns.Value = _columnCollection.Count
        Return groupColumns
    End Function
    ''' <summary>
    ''' Appends one entry grouped by information.From and then calls LoadAllComboColumns(index).
    ''' None and Specific return at once with nothing added. Every path returns True.
    ''' </summary>
    Private Function AddColumnCollectionAndUpdate(information As ColumnInfo, index As Integer) As Boolean
        If information.From = ColumnFrom.None Then
            Return True
        End If

        If information.From = ColumnFrom.UseFunction Then
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.grp_FunctionalColumns, information.SourceName))
        ElseIf information.From = ColumnFrom.FileProperties Then
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.grp_FileProperties, information.SourceName))
        ElseIf information.From = ColumnFrom.CustomProperties Then
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.GroupCustomProperty, information.SourceName))
        ElseIf information.From = ColumnFrom.MetadataFile Then
            _columnCollection.Add(SetGroupingColumns(mappedcolumns.grp_Mappedcolumns, information.SourceName))
        ElseIf information.From = ColumnFrom.Specific Then
            Return True
        End If
        LoadAllComboColumns(index)
        Return True
    End Function
End Class
End Namespace
