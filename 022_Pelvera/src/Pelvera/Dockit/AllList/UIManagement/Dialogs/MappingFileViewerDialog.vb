' Displays a caller-supplied DataTable in a grid once the dialog is shown, and closes the
' caller-supplied page reader's connection when the dialog closes. Callers set DataTable and
' DataFilePageReader before showing the dialog. The Boolean properties only store their values,
' except IsUpdateMode, which also sets the window title. Errors from closing the reader are
' logged, not raised.
Imports My.Resources

Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Public Class MappingFileViewerDialog

    Private Const PAGE_ROW_COUNT As Integer = 1000

    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.usethreadqueue)
    Private _dataTable As DataTable
    Private _reader As IDataFilePageable
    Private _prepareRowCountByItself As Boolean = False

    Private _updateItemsMode As Boolean = False
    Private _isUpdateMode As Boolean = False

    Public Property DataFilePageReader() As IDataFilePageable
        Set(ByVal value As IDataFilePageable)
            _reader = value
        End Set
        Get
            Return _reader
        End Get
    End Property

    Public Property PrepareRowCountByItself() As Boolean
        Set(ByVal value As Boolean)
            _prepareRowCountByItself = value
        End Set
        Get
            Return _prepareRowCountByItself
        End Get
    End Property

    Public Property DataTable() As DataTable
        Set(ByVal value As DataTable)
            _dataTable = value
        End Set
        Get
            Return _dataTable
        End Get
    End Property

    Public Property UpdateItemsMode() As Boolean
        Set(ByVal value As Boolean)
            _updateItemsMode = value
        End Set
        Get
            Return _updateItemsMode
        End Get
    End Property

    Public Property IsUpdateMode() As Boolean
        Set(ByVal value As Boolean)
            _isUpdateMode = value
            ' The title comes from resource strings, so setting this flag at any time switches the
            ' window between update and browse wording.
            If value Then
                Me.Text = _ShowMetadataTitleForm_LoadUpdate_Text
            Else
                Me.Text = _ShowMetadataTitleForm_LoadBrowse_Text
            End If
        End Set
        Get
            Return _isUpdateMode
        End Get
    End Property

    Private Sub ShowMetadataForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' If no reader was ever assigned, this call throws; that error and any other close
            ' failure are caught and logged with the exception message, so the form still closes.
            Me.DataFilePageReader.CloseConnection()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(_DockIT_AllList_UI_Management_ErrorId_Unknown, _ShowMetadataTitleForm_FormClosed, ex.Message)
        End Try
    End Sub

    Private Sub ShowMetadataForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Refreshing first paints the form before the grid binds. The grid is bound to DataTable
        ' only here, so a table assigned after Shown is not displayed.
        Me.Refresh()
        Me.MetadataDataGridView.DataSource = Me.DataTable
    End Sub

End Class
End Namespace
