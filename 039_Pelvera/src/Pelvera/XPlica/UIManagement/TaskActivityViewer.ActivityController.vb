' Exports activity errors to Excel worksheets through OLE DB, and holds one history record for a
' validation task. The nested error handler works in pages. OnBeginPage takes up to 65535 rows
' from the remaining total, creates the next numbered sheet, opens a connection and builds a data
' adapter whose insert command maps eight text columns. OnEndPage writes the table's new rows with
' Update and closes the connection. The sheet counter and the remaining row total carry over from
' page to page, so each OnBeginPage needs its OnEndPage before the next one starts.
' TaskValidationActivityController keeps the values given to its constructor, offers no navigation
' and opens a modal log viewer.
#Region " Imports "
Imports Pelvera.XPlica.Engine
Imports Pelvera.XPlica.Exporting
Imports System.ServiceModel

Imports Dials = Pelvera.XPlica.UIManagement.Dialogs
#End Region


Imports Pelvera.Windows.Application.Logging
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>
    ''' Represents a TaskActivityViewer, which allows you to parse the activity 
    ''' log file and display all the log message in a treeview format.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase


#Region " Classes "

        Partial Private Class TaskErrorSaveHandlerForX301
            Implements TaskActivityViewer.IActivityHandler
            Implements IDisposable
            'Internal disposing

            'For Excel file save

#Region " Methods "
            Public Sub OnBeginPage() Implements TaskActivityViewer.IActivityHandler.OnBeginPage
                ' Splits the remaining total into pages of at most 65535 rows. With 150000 rows,
                ' the first page takes 65535 and leaves 84465, the second takes 65535 and leaves
                ' 18930, and the third takes 18930 and leaves 0.
                If Me.rowCount >= 65535 Then
                    maxRowCount = 65535
                    Me.rowCount -= 65535
                Else
                    ' The cast cannot overflow, because this branch only runs when fewer than
                    ' 65535 rows remain.
                    maxRowCount = CType(Me.rowCount, Int32)
                    Me.rowCount = 0
                End If

                ' Shows an indeterminate progress bar while the sheet is created and read, since
                ' these steps have no measurable progress.
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' The counter is advanced after the call, so sheet 0 gets the bare base name and
                ' later pages get numbered names.
                Me.sheetName = CreateErrorSheet(Me._xlsConnectionString, sheetNumber)
                sheetNumber += 1
                xlsConnection = New OleDbConnection(Me._xlsConnectionString)
                xlsConnection.Open()
                ' Selecting from the newly created sheet fills ErrorTable with that sheet's column
                ' layout, so rows added to the table line up with the insert command's source
                ' columns.
                activityErrorsAdapter = New OleDbDataAdapter("Select * from [" & Me.sheetName & "$]", xlsConnection)
                activityErrorsSet = New DataSet
                activityErrorsAdapter.Fill(activityErrorsSet, "ErrorTable")
                activityErrorsTable = Me.activityErrorsSet.Tables(0)
                ' OLE DB binds parameters by position, not by name, so the Parameters.Add calls
                ' below must follow the same order as the VALUES list.
                activityErrorsAdapter.InsertCommand = New OleDbCommand("Insert into [" & Me.sheetName & "$] " & _
                                                                      "([Process], [Description], [Start Time], [End Time], [Elapsed Time], " & _
                                                                          "[Remarks], [Source Path], [Destination Path])" & _
                                                                      "Values (@Process, @Description, @Start_Time, @End_Time, @Elapsed_Time, " & _
                                                                      "@Remarks, @Source_Path, @Destination_Path)", xlsConnection)
                ' Each parameter reads its value from the table column of the same name, and the
                ' size of 1024 matches the VarChar(1024) columns in CreateErrorSheet's Create
                ' Table command.
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Process", OleDb.OleDbType.VarChar, 1024, "Process")
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Description", OleDb.OleDbType.VarChar, 1024, "Description")
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Start_Time", OleDb.OleDbType.VarChar, 1024, "Start Time")
                activityErrorsAdapter.InsertCommand.Parameters.Add("@End_Time", OleDb.OleDbType.VarChar, 1024, "End Time")
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Elapsed_Time", OleDb.OleDbType.VarChar, 1024, "Elapsed Time")
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Remarks", OleDb.OleDbType.VarChar, 1024, "Remarks")
                ' Setting SourceColumn after Add has the same effect as passing it to Add, as the
                ' lines above do.
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Source_Path", OleDb.OleDbType.VarChar, 1024).SourceColumn = "Source Path"
                activityErrorsAdapter.InsertCommand.Parameters.Add("@Destination_Path", OleDb.OleDbType.VarChar, 1024).SourceColumn = "Destination Path"
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            Public Sub OnEnd() Implements TaskActivityViewer.IActivityHandler.OnEnd
                'Intentionally blank
            End Sub

            ''' <summary>
            ''' Ends a page by writing the rows collected since OnBeginPage to the current sheet and
            ''' then closing the connection that OnBeginPage opened.
            ''' </summary>
            Public Sub OnEndPage() Implements TaskActivityViewer.IActivityHandler.OnEndPage
                ' Shows 100 percent and then switches to marquee, because Update reports no
                ' progress while it writes.
                _viewer.processStatusUpdater.OnProcessStatusUpdate("Exporting...", 100)
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Update runs the insert command once for each row in ErrorTable marked as added.
                Me.activityErrorsAdapter.Update(activityErrorsSet, "ErrorTable")
                If xlsConnection IsNot Nothing Then
                    If xlsConnection.State <> ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Sub

            Public Sub OnPrepare() Implements TaskActivityViewer.IActivityHandler.OnPrepare
                'Intentionally blank
            End Sub

            ''' <summary>
            ''' Returns the number of rows assigned to the current page by the last OnBeginPage.
            ''' </summary>
            Public ReadOnly Property PageRowCount As Long Implements TaskActivityViewer.IActivityHandler.PageRowCount
                Get
                    Return Me.maxRowCount

                End Get
            End Property

            Public ReadOnly Property ProcessText As String Implements TaskActivityViewer.IActivityHandler.ProcessText
                Get
                    Return "Exporting...."

                End Get
            End Property

            ''' <summary>
            ''' Holds the rows not yet assigned to a page. It is set before the first page and
            ''' reduced by each OnBeginPage.
            ''' </summary>
            Public Property TotalRowCount As Long Implements TaskActivityViewer.IActivityHandler.TotalRowCount
                Get
                    Return Me.rowCount
                End Get
                Set(ByVal value As Long)
                    Me.rowCount = value
                End Set
            End Property
#End Region

#Region " IDisposable Support "
            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Releases the adapter, table, data set and connection from the last page. The
                ' flag is set even when disposing is False, so any later call does nothing.
                If Not Me.disposedValue Then
                    If disposing Then
                        If Me.activityErrorsAdapter IsNot Nothing Then
                            Me.activityErrorsAdapter.Dispose()
                            Me.activityErrorsAdapter = Nothing
                        End If
                        If activityErrorsTable IsNot Nothing Then
                            activityErrorsTable.Dispose()
                            activityErrorsTable = Nothing
                        End If
                        If Me.activityErrorsSet IsNot Nothing Then
                            activityErrorsSet.Dispose()
                            activityErrorsSet = Nothing
                        End If
                        If xlsConnection IsNot Nothing Then
                            If xlsConnection.State <> ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                ' Nothing is left for a finalizer to do once the managed objects have been
                ' released.
                GC.SuppressFinalize(Me)
            End Sub
#End Region
#End Region

            ''' <summary>
            ''' Creates the worksheet for a page and returns its name, or an empty string if the
            ''' viewer reports that the sheet could not be created.
            ''' </summary>
            Private Function CreateErrorSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
                Dim sheetName As String = Nothing
                Try
                    ' With base name "Errors", sheet number 0 gives "Errors" and 2 gives
                    ' "Errors2". IIf evaluates both branches, and & turns the number into text.
                    sheetName = Me._sheetBaseName & IIf(sheetNumber = 0, "", sheetNumber)
                    Dim createSheetCommandText As String = "Create Table [" & sheetName & "$] " & _
                                                           "([Process] VarChar(1024), [Description] VarChar(1024), [Start Time] VarChar(1024), [End Time] VarChar(1024), [Elapsed Time] VarChar(1024), " & _
                                                           "[Remarks] VarChar(1024), [Source Path] VarChar(1024), [Destination Path] VarChar(1024))"
                    ' The name of the new sheet is followed by "$" both here and in the Select and
                    ' Insert commands.
                    If Not Me._viewer.CreateSheet(xlsConnectionString, createSheetCommandText) Then
                        sheetName = ""
                    End If
                Catch ex As Exception
                    ' The exception is logged and not rethrown. If it came from CreateSheet, the
                    ' name built above is still returned.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("DB110921", "Scheduled task enabled.", ex.Message)
                End Try
                Return sheetName
            End Function

        End Class

#End Region

#Region " Delegates "
        ''' <summary>
        ''' These signatures match DataGridView members: Columns.Add(column) and Rows.Add(row)
        ''' return an Integer index, and Rows.Insert takes an index and a row.
        ''' </summary>
        Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)

        Private Delegate Function AddGridViewColumnCallBack(ByVal row As DataGridViewColumn) As Integer

        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        Private Delegate Sub InsertGridViewRowCallBack(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
        ''' <summary>
        ''' Takes no arguments, so one delegate instance can run a grid-clearing method through a
        ''' single call.
        ''' </summary>
        Private Delegate Sub ClearGridCallBack()

#End Region

#Region " Interfaces "
        ''' <summary>
        ''' In the handler above, OnBeginPage derives PageRowCount from TotalRowCount, and OnEndPage
        ''' saves and closes the page, so a caller must set TotalRowCount before paging and call
        ''' OnBeginPage once for each page.
        ''' </summary>
        Private Interface IActivityHandler
            Sub OnPrepare()
            Sub OnBeginPage()
            Sub OnEndPage()
            Sub OnEnd()
            ''' <summary>
            ''' The optional flags default to False and the message to an empty string, so a plain
            ''' data row needs only the values array.
            ''' </summary>
            Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            ReadOnly Property ProcessText As String
            ReadOnly Property PageRowCount As Long
            Property TotalRowCount As Long

        End Interface
#End Region


    End Class

    ''' <summary>
    ''' Represents the <c>ITaskActivityController</c> interface with reference to the <c>TaskValidationActivityController</c>.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class TaskValidationActivityController
        Implements ITask
        Implements ITaskHistory
        Implements ITaskActivityController
        Implements ITaskHistoryManager


#Region " Variables, Constants, Enumerations & Delegates "

#Region " Variables & Constants "

#Region " Control Value holding variables "

        ''' <summary>
        ''' These fields are set only in the constructor and exposed through read-only properties.
        ''' </summary>
        Private _taskName As String
        Private _taskType As String
        Private _startTime As String
        Private _endTime As String
        Private _elapsedTime As String
        Private _remarks As String
        Private _destinaitonDomainUserName As String
        Private _sourceDomainUserName As String

#End Region

        ''' <summary>
        ''' The flags start as True in the constructor and are the only mutable state, changed
        ''' through the Unread and Unlock properties.
        ''' </summary>
        Private _unread As Boolean
        Private _unlock As Boolean
        Private _activityLogPath As String
        Private _isRootNode As Boolean

#End Region

#End Region

#Region " Property "
#Region " ITask Property "
        ReadOnly Property TaskName As String Implements ITask.TaskName
            Get
                Return Me._taskName
            End Get
        End Property

        ReadOnly Property TaskType As String Implements ITask.TaskType
            Get
                Return Me._taskType
            End Get
        End Property

#End Region

#Region " ITaskHistory Property "

        ReadOnly Property ActivityLogPath As String Implements ITaskHistory.ActivityLogPath
            Get
                Return Me._activityLogPath
            End Get
        End Property
        ReadOnly Property DestinationDomainUserName As String Implements ITaskHistory.DestinationDomainUserName
            Get
                Return Me._destinaitonDomainUserName
            End Get
        End Property
        ReadOnly Property ElapsedTime As String Implements ITaskHistory.ElapsedTime
            Get
                Return Me._elapsedTime
            End Get
        End Property
        ReadOnly Property EndTime As String Implements ITaskHistory.EndTime
            Get
                Return Me._endTime
            End Get
        End Property

        ''' <summary>
        ''' Always returns Nothing, and the setter discards its value.
        ''' </summary>
        Property ParentNode As String Implements ITaskHistory.ParentNode
            Get
                Return Nothing
            End Get
            Set(ByVal value As String)
                'Do Nothing
            End Set
        End Property
        ReadOnly Property Remarks As String Implements ITaskHistory.Remarks
            Get
                Return Me._remarks
            End Get
        End Property
        ReadOnly Property SourceDomainUserName As String Implements ITaskHistory.SourceDomainUserName
            Get
                Return Me._sourceDomainUserName
            End Get
        End Property

        ReadOnly Property StartTime As String Implements ITaskHistory.StartTime
            Get
                Return Me._startTime
            End Get
        End Property


        ''' <summary>
        ''' Stores the value as given, with no checks or side effects.
        ''' </summary>
        Public Property Unlock As Boolean Implements ITaskHistory.Unlock
            Get
                Return Me._unlock
            End Get
            Set(ByVal value As Boolean)
                Me._unlock = value
            End Set
        End Property

        Public Property Unread As Boolean Implements ITaskHistory.Unread
            Get
                Return Me._unread
            End Get
            Set(ByVal value As Boolean)
                Me._unread = value
            End Set
        End Property

        ''' <summary>
        ''' This controller holds a single record, so all four navigation methods return False.
        ''' </summary>
        Function CanMoveNext() As Boolean Implements ITaskHistoryManager.CanMoveNext
            Return False
        End Function

        Function CanMovePrevious() As Boolean Implements ITaskHistoryManager.CanMovePrevious
            Return False
        End Function

        Function DoNext() As Boolean Implements ITaskHistoryManager.DoNext
            Return False
        End Function

        Function DoPrevious() As Boolean Implements ITaskHistoryManager.DoPrevious
            Return False
        End Function

        ''' <summary>
        ''' Does nothing here; the Unread property is the only place this record's read state
        ''' changes.
        ''' </summary>
        Sub SetFlagAsRead() Implements ITaskHistoryManager.SetFlagAsRead

        End Sub

        ''' <summary>
        ''' Always reports zero, whatever the Unread property holds.
        ''' </summary>
        ReadOnly Property UnreadItemCount As Integer Implements ITaskHistoryManager.UnreadItemCount
            Get
                Return 0
            End Get
        End Property

#End Region

#End Region

#Region " Constructor"


        ''' <summary>
        ''' ShowDialog blocks until the user closes the dialog. A form shown modally is not disposed
        ''' when it closes, so Dispose is called explicitly afterwards.
        ''' </summary>
        Sub LoadActivityLogViewerDialog(ByVal controller As ITaskActivityController, ByVal viewer As ITaskActivityViewer) Implements ITaskHistory.LoadActivityLogViewerDialog
            Dim logViewerDialog As New Dials.ActivityLogViewerDialog(controller, viewer)
            logViewerDialog.ShowDialog()
            logViewerDialog.Dispose()
        End Sub

        ''' <summary>
        ''' Copies each argument into its field without checks. A new record starts as unread and
        ''' unlocked.
        ''' </summary>
        Friend Sub New(ByVal taskName As String, ByVal taskType As String, ByVal startTime As String, ByVal endTime As String, ByVal elapsedTime As String, ByVal remarks As String, ByVal activityLogPath As String)
            Me._taskName = taskName
            Me._taskType = taskType
            Me._startTime = startTime
            Me._endTime = endTime
            Me._elapsedTime = elapsedTime
            Me._remarks = remarks
            Me._activityLogPath = activityLogPath
            Me._unread = True
            Me._unlock = True

        End Sub

#End Region

    End Class

End Namespace
