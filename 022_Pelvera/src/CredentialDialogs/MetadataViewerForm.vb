' Shows a caller-supplied DataTable in a grid and releases the page reader's connection when the
' form closes. The caller sets DataTable and DataFilePageReader before showing the form; the other
' flags are stored for the caller. IsUpdateMode does more than store its value, because assigning
' it also sets the window title. When the form is shown it repaints first and then binds the
' table. On close, any exception from closing the connection is logged as ignorable rather than
' raised. This includes the null reference thrown when no reader was assigned.
Option Strict Off
Option Explicit On

Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports AllListUpdatingWizard

Namespace CredentialDialogs

Public Class MetadataViewerForm
    Private Const PageSize As Integer = 1000
    Private _dataFilePageReader As Pelvera.Dockit.AllList.Updating.Model.IDataFilePageable

    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundThread)
    Private _dataTable As DataTable

    Private _prepareRowCountByItself As Boolean = False
    Private _updateItemsMode As Boolean = False
    Private _isUpdateMode As Boolean = False

    Public Property DataFilePageReader() As Pelvera.Dockit.AllList.Updating.Model.IDataFilePageable
        Get
            Return Me._dataFilePageReader
        End Get
        Set(ByVal value As Pelvera.Dockit.AllList.Updating.Model.IDataFilePageable)
            Me._dataFilePageReader = value
        End Set
    End Property

    Public Property PrepareRowCountByItself() As Boolean
        Get
            Return Me._prepareRowCountByItself
        End Get
        Set(ByVal value As Boolean)
            Me._prepareRowCountByItself = value
        End Set
    End Property

    Public Property DataTable() As DataTable
        Get
            Return Me._dataTable
        End Get
        Set(ByVal value As DataTable)
            Me._dataTable = value
        End Set
    End Property

    Public Property UpdateItemsMode() As Boolean
        Get
            Return Me._updateItemsMode
        End Get
        Set(ByVal value As Boolean)
            Me._updateItemsMode = value
        End Set
    End Property

    Public Property IsUpdateMode() As Boolean
        Get
            Return Me._isUpdateMode
        End Get
        Set(ByVal value As Boolean)
            ' The title changes only when this setter runs, so the title stays unchanged from
            ' construction until IsUpdateMode is first assigned, even though the field starts as
            ' False.
            Me._isUpdateMode = value
            If value Then
                Me.Text = ResourceStrings.UpdateModeTitle
            Else
                Me.Text = ResourceStrings.NormalModeTitle
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Private Sub Metadata_Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Failures here are caught so that closing the form never raises; the message goes to
            ' the active error log instead.
            Me.DataFilePageReader.CloseConnection()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.IgnorableExceptionLoggingCategory, ResourceStrings.IgnorableExceptionLoggingItem, ex.Message)
        End Try
    End Sub

    Private Sub MetadataForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Repainting before binding lets the form draw its frame before the grid starts filling
        ' from the table.
        Me.Refresh()
        Me.MetadataDataGridView.DataSource = Me.DataTable
    End Sub


End Class
End Namespace
