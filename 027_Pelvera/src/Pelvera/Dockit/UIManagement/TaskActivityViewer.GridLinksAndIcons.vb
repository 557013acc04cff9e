' Intercepts clicks on special links in the task details browser, cancels the navigation and opens
' a dialog instead: a paged viewer over the task's content CSV, metadata file or batch file, the
' web SSO dashboard, or the prevalidation viewer. Each dialog branch builds a fresh TaskSettings,
' points its content or metadata file at the chosen source and hands it to the dialog as its paged
' reader. Grid link rows open their file on a left-button double-click or a plain Enter; MouseUp
' records which button was used so that DoubleClick can check it. Icon cells take their tooltip
' from the cell Tag, and two helpers scale an image to the system small-icon size.
#Region "Imports"
Imports System.IO
Imports System.Windows.Forms

Imports Pelvera.Dockit.Importing.Model
Imports TaskManager = Pelvera.DMS.TaskManager
Imports Pelvera.DMS.Controls


Imports Pelvera.Windows.Application.Components.WinForms

Imports Pelvera.DMS
Imports Pelvera.Dockit.AllList.Updating

Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Imports ListView = System.Windows.Forms.ListView
Imports ListViewItem = System.Windows.Forms.ListViewItem
Imports TabControl = System.Windows.Forms.TabControl
Imports TreeView = System.Windows.Forms.TreeView
Imports TreeNode = System.Windows.Forms.TreeNode

Imports Pelvera.SharePoint.Remoting.Generic.Model
Imports SharepointList = Pelvera.SharePoint.Remoting.Generic.Model.List
Imports Pelvera.SharePoint.Remoting

Imports System.ServiceModel
Imports Pelvera.DMS.AllList
Imports Pelvera.DMS.AllList.ConnectivityInfo
Imports Pelvera.DMS.AllList.Connectors
Imports Pelvera.DMS.AllList.Connectivity
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Web
Imports System.DirectoryServices.AccountManagement

#Disable Warning BC42105
#End Region

Namespace Pelvera.Dockit.UIManagement


    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase

#Region "Event"



        Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)

            Dim task As TaskSettings = Nothing
            Try

                ' Only the URL path is compared, so a link matches whatever its host or query
                ' string. Setting e.Cancel keeps the browser on the current page, and the dialog
                ' is shown in its place.
                If e.Url.AbsolutePath = BrowserConstants.NAVIGATE_EXTENDED_COMPARISONS OrElse e.Url.AbsolutePath = BrowserConstants.NAVIGATE_SIMPLE_COMPARISONS Then

                    e.Cancel = True

                    Dim task1Filepath As String = String.Empty

                    ' This branch and the batch branch pass False to the form constructor, while
                    ' the metadata branch passes True.
                    Using showData As New Dialogs.ShowMetadataForm(False)
                    showData.ShowComputation = False

                    ' The settings location here is the activity log path joined with
                    ' NAVIGATE_CONTENTCHECK, whereas the other branches use
                    ' TaskManager.TasksFolderPath.
                    task = New TaskSettings(Me.TaskName, Me.TaskType, Me.ActivityLogPath & BrowserConstants.NAVIGATE_CONTENTCHECK)
                    task.IsPagewiseWork = True


                    ' A task created through the reimport feature reads its items from the
                    ' reimport CSV; any other task reads from the regular settings CSV.
                    If task.CreatedThroughReimportFeature Then
                        task1Filepath = task.TaskSettingsReimportCSVFile
                    Else
                        task1Filepath = task.TaskSettingsCSVFile
                    End If

                    If File.Exists(task1Filepath) Then

                        Try

                            ' The file name is set before IsValidContentTable runs, and only then
                            ' are the reader and TotalSourceCount passed to the dialog.
                            task.ContentFileName = task1Filepath
                            task.IsValidContentTable()
                            showData.PagewiseReader = task
                            showData.RecordCount = task.TotalSourceCount
                            showData.PrepareRecordCountByItself = True
                            showData.ItemsToImportMode = True
                            showData.ShowDialog(_settingsActivityView.View)
                        Catch ex As Exception
                            ' Errors while reading the file are shown to the user here; they do
                            ' not reach the outer handler, which only writes to the error log.
                            MessageBox.Show(ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try

                    Else

                        MessageBox.Show(String.Format("File '{0}' not found", task1Filepath), "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If

                    End Using

                ElseIf e.Url.AbsolutePath = BrowserConstants.NAVIGATE_CONTENT_VERSION_METADATA_FILE OrElse e.Url.AbsolutePath = BrowserConstants.NAVIGATE_PROPERTIES_METADATA_FILE Then

                    e.Cancel = True
                    Using showData As New Dialogs.ShowMetadataForm(True)
                    showData.ShowComputation = False

                    task = New TaskSettings(Me.TaskName, Me.TaskType, TaskManager.TasksFolderPath)
                    task.IsPagewiseWork = True

                    If File.Exists(task.MappingMetadata.MetadataFile) Then

                        Try

                            ' The mapping template named by the task is set up before its metadata
                            ' file and sheet are assigned and checked.
                            MappingSettings.CreateInstance(task.MappingMetadata.TemplateName, False)

                            task.MetadataFileName = task.MappingMetadata.MetadataFile
                            task.MetadataSheetName = task.MappingMetadata.MetadataSheet
                            task.IsValidMetadataTable()
                            ' The record count comes from TotalMeatadataCount, because this branch
                            ' reads the metadata table rather than the content table.
                            showData.RecordCount = task.TotalMeatadataCount
                            showData.PagewiseReader = task
                            showData.PrepareRecordCountByItself = True
                            showData.ShowDialog(_settingsActivityView.View)
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "Metadata File Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try

                    Else

                        MessageBox.Show(String.Format("File '{0}' not found", task.MappingMetadata.MetadataFile), "Metadata File Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If

                    End Using

                ElseIf e.Url.AbsolutePath = BrowserConstants.NAVIGATE_CONTENT_VERSION_BATCH_FILE OrElse e.Url.AbsolutePath = BrowserConstants.NAVIGATE_PROPERTIES_BATCH_FILE Then


                    e.Cancel = True
                    Using showData As New Dialogs.ShowMetadataForm(False)
                    showData.ShowComputation = False

                    task = New TaskSettings(Me.TaskName, Me.TaskType, TaskManager.TasksFolderPath)
                    task.IsPagewiseWork = True
                    ' Of the dialog branches, only this one also gives the form the TaskSettings
                    ' object directly.
                    showData.m_tasksettings = task


                    If File.Exists(task.BatchFile.BatchFileName) Then

                        Try

                            ' The batch file and its sheet become the content source, so the same
                            ' content-table path used for CSV files reads the batch data.
                            task.ContentFileName = task.BatchFile.BatchFileName
                            task.ContentSheetName = task.BatchFile.BatchSheetName
                            task.IsValidContentTable()
                            showData.PagewiseReader = task
                            showData.RecordCount = task.TotalSourceCount
                            showData.PrepareRecordCountByItself = True
                            showData.ShowDialog(_settingsActivityView.View)

                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "Batch File Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try

                    Else

                        MessageBox.Show(String.Format("File '{0}' not found", task.BatchFile.BatchFileName), "Batch File Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If

                    End Using

                ElseIf e.Url.AbsolutePath = BrowserConstants.NAVIGATE_WEB_SSO_SYNC Then

                    e.Cancel = True

                    ' The assistant is launched first; the dashboard dialog opens after that call
                    ' returns.
                    Dialogs.WebSsoDashboardDialog.LaunchAssistant()

                    Using ssoDialog As New Dialogs.WebSsoDashboardDialog(String.Empty)
                        ssoDialog.ShowDialog()
                    End Using

                ElseIf e.Url.AbsolutePath = BrowserConstants.NAVIGATE_PREVALIDATE_VIEW Then

                    e.Cancel = True

                    Dim filepath As String = ""

                    task = New TaskSettings(Me.TaskName, Me.TaskType, TaskManager.TasksFolderPath)

                    Dim _dtLastRunChecking As String = task.ValidationLastRun

                    ' When the task has no recorded validation run, nothing opens, although the
                    ' navigation stays cancelled.
                    If Not String.IsNullOrEmpty(_dtLastRunChecking) Then

                        Using _previewFrm As New Dialogs.PrevalidationViewer
                        _previewFrm.TaskName = task.TaskName
                        _previewFrm.TaskType = task.TaskType

                        ' The source depends on the task type. Importing and status-updating tasks
                        ' read the batch file, exporting and list-comparison tasks read the
                        ' metadata file, and any other type reads the reimport or regular CSV. A
                        ' missing file leaves ContentFileName as it was.
                        If task.TaskType = BrowserConstants.TASKTYPE_IMPORTING OrElse task.TaskType = BrowserConstants.TASKTYPE_STATUSUPDATING Then

                            If File.Exists(task.BatchFile.BatchFileName) Then
                                task.ContentFileName = task.BatchFile.BatchFileName
                                task.ContentSheetName = task.BatchFile.BatchSheetName
                            End If

                        ElseIf task.TaskType = BrowserConstants.TASKTYPE_EXPORTING OrElse task.TaskType = BrowserConstants.TASKTYPE_LIST_COMPARISON Then

                            If File.Exists(task.MappingMetadata.MetadataFile) Then
                                task.ContentFileName = task.MappingMetadata.MetadataFile
                                task.ContentSheetName = task.MappingMetadata.MetadataSheet
                            End If

                        Else

                            If task.CreatedThroughReimportFeature Then

                                filepath = task.TaskSettingsReimportCSVFile

                                If File.Exists(filepath) Then
                                    task.ContentFileName = filepath
                                End If

                            Else

                                filepath = task.TaskSettingsCSVFile

                                If File.Exists(filepath) Then
                                    task.ContentFileName = filepath
                                End If

                            End If

                        End If

                        ' Validation and paged mode are set only after the source file is chosen,
                        ' whichever branch picked it.
                        task.IsValidContentTable()
                        task.IsPagewiseWork = True
                        _previewFrm.PagewiseReader = task
                        _previewFrm.ItemsToImportMode = True
                        ' VALIDATION_XMLPath is filled with the tasks folder as {0} and the task
                        ' name as {1}.
                        _previewFrm.ActivityLogPath = String.Format(BrowserConstants.VALIDATION_XMLPath, TaskManager.TasksFolderPath, Me.TaskName)
                        Dim _tmpdtLastruntime As DateTime = DateTime.Now
                        ' The stored last-run text is parsed with the current culture, and the
                        ' result is shown by the viewer as its last run time.
                        DateTime.TryParse(_dtLastRunChecking, _tmpdtLastruntime)
                        _previewFrm.lastRun = _tmpdtLastruntime
                        _previewFrm.ShowDialog()
                        End Using

                    End If

                End If

            Catch ex As Exception

                ' Any other failure in the handler is logged under the navigation category and is
                ' not shown to the user.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(BrowserConstants.ERROR_LOG_AREA_CATEGORY, BrowserConstants.ERROR_LOG_NAVIGATED_EVENTS, ex.Message)

            Finally

                ' The reference is cleared whichever branch ran, including after an exception.
                task = Nothing

            End Try

        End Sub


        Private Sub GridView_LinkRow_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

            ' IsLeftButtonUsed holds the value stored by the preceding MouseUp, so a right- or
            ' middle-button double-click opens nothing.
            If IsLeftButtonUsed Then
                LoadLinkRowFile(sender)
            End If
        End Sub

        Private Sub GridView_LinkRow_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

            ' And does not short-circuit, so all four checks run. Only Enter pressed without Alt,
            ' Control or Shift opens the file.
            If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
                LoadLinkRowFile(sender)
                ' Marking the key as handled stops later handlers from acting on the same Enter
                ' press.
                e.Handled = True
            End If

        End Sub

        Private Sub GridView_LinkRow_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

            ' The button is stored on each mouse release and read later by the DoubleClick
            ' handler.
            IsLeftButtonUsed = e.Button = MouseButtons.Left

        End Sub

        Private Sub GridView_Icon_ToolTip(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)

            Dim gridView As DataGridView = DirectCast(sender, DataGridView)

            ' Only cells whose formatted value is exactly an Icon get a tooltip. The text is the
            ' cell's Tag cast to String, so a cell with no Tag gets no text.
            If (e.Value IsNot Nothing) AndAlso (e.Value.[GetType]() = GetType(Icon)) Then

                'Define the message and show it
                gridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = CType(gridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag, String)

            End If

        End Sub

        ''' <summary>
        ''' Scales the given bitmap into a new bitmap of the system small-icon size with bicubic
        ''' interpolation. For example, a 32×32 source drawn into a 16×16 target is halved on each
        ''' side.
        ''' </summary>
        Private Function ResizeIcon(ByVal bitmapSource As Bitmap) As Icon

            Dim iconSize As Size = SystemInformation.SmallIconSize

            Dim bitmapTarget As New Bitmap(iconSize.Width, iconSize.Height)

            Using g As Graphics = Graphics.FromImage(bitmapTarget)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(bitmapSource, New Rectangle(Point.Empty, iconSize))
            End Using

            ' The returned icon wraps the HICON created from the scaled bitmap.
            Return Icon.FromHandle(bitmapTarget.GetHicon())

        End Function

        ''' <summary>
        ''' Same scaling as the other overload, applied to the system Information icon. Both bitmaps
        ''' are disposed once the icon is made.
        ''' </summary>
        Private Function ResizeIcon() As Icon

            Dim iconSize As Size = SystemInformation.SmallIconSize

            Dim resizedIcon As Icon

            Using bitmapTarget As New Bitmap(iconSize.Width, iconSize.Height), bitmapSource As Bitmap = SystemIcons.Information.ToBitmap()
                Using g As Graphics = Graphics.FromImage(bitmapTarget)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(bitmapSource, New Rectangle(Point.Empty, iconSize))
                End Using
                ' Icon.FromHandle does not own the handle from GetHicon, so the icon is cloned before
                ' the handle is destroyed.
                Dim iconHandle As IntPtr = bitmapTarget.GetHicon()
                ' The clone holds its own copy of the icon data, so the returned icon stays usable
                ' after the handle is destroyed below.
                resizedIcon = CType(Icon.FromHandle(iconHandle).Clone(), Icon)
                Try
                    DestroyIcon(iconHandle)
                Catch ex As DllNotFoundException
                    ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
                Catch ex As EntryPointNotFoundException
                End Try
            End Using

            Return resizedIcon

        End Function

        ''' <summary>
        ''' Frees an icon handle created by Bitmap.GetHicon; it is used by the parameterless
        ''' ResizeIcon.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

#End Region

        ''' <summary>
        ''' These signatures match DataGridView operations. Column and row Add both return the new
        ''' index as an Integer, and Rows.Insert takes an index and a row.
        ''' </summary>
        Private Delegate Function AddGridViewColumnCallBack(ByVal column As DataGridViewColumn) As Integer
        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        Private Delegate Sub ClearGridCallBack()
        Private Delegate Sub GeneralMethodCallBack()
        ''' <summary>
        ''' Takes the grid to act on as an argument, unlike GeneralMethodCallBack and
        ''' ClearGridCallBack, which take none.
        ''' </summary>
        Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
        Private Delegate Sub InsertGridViewRowCallBack(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)


    End Class


End Namespace
