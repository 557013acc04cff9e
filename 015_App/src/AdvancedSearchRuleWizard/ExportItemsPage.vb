Imports Pelvera.SPListX.Exporting.Model

Namespace AdvancedSearchRuleWizard
Public Class ExportItemsPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.VIPageBase

    Private taskSettings As TaskSettings

    ' Web from which the items are exported
    Private sourceWeb As SourceSiteContext

    ' Dialog used to add or edit the items to export
    Private exportDialog As New ItemImport.ItemImportForm()

    ''' <summary>
    ''' Instantiates the new ExportItemsPage object
    ''' </summary>
    ''' <param name="Caption">Caption.</param>
    ''' <param name="taskSetting">TaskSettings.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Caption As String, ByVal taskSetting As TaskSettings)
        MyBase.New(Caption)
        taskSettings = taskSetting
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Indicates whether the user can cancel the wizard from this page.
    ''' </summary>
    ''' <value>Sets whether user can cancel the wizard.</value>
    ''' <returns>Always returns the value as True.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.VIPageBase.SupportsCancel
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Indicates whether the user can finish the wizard from this page.
    ''' </summary>
    ''' <value>Sets whether user can finish the wizard.</value>
    ''' <returns>Returns the value based on Navigator.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.VIPageBase.SupportsFinish
        Get
            ' Finish is offered only on the last page, where there is no next view.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Indicates whether the user can return to the previous page in the navigation.
    ''' </summary>
    ''' <value>Sets whether user can return to the previous page</value>
    ''' <returns>Returns the value based on Navigator.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.VIPageBase.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Indicates whether the user can move to the next page in the navigation.
    ''' </summary>
    ''' <value>Sets whether user can move to the next page</value>
    ''' <returns>Returns the value based on Navigator.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.VIPageBase.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Indicates wheter the previous page in sequence should be validated before navigation
    ''' </summary>
    ''' <value>Sets whether Previous page validation is must</value>
    ''' <returns>Always returns the value as False.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.VIPageBase.ValidateOnBack
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Event handler for AddEdit_Button click
    ''' </summary>
    ''' <param name="sender">Sender of this event.</param>
    ''' <param name="e">This carries the event data type EventArgs 
    ''' </param>
    ''' <remarks>Shows the dialog to add or edit the items to export</remarks>
    Private Sub AddEdit_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddEdit_Button.Click
        Try

            ' The settings and web are passed on every click because Load may have replaced them
            ' since the dialog was created.
            exportDialog.TaskSettings = taskSettings
            exportDialog.SourceWeb = sourceWeb

            exportDialog.ShowDialog(Me.FindForm())

        Catch ex As Exception
            'Log any error messages and show a appropriate message to the user
            Logging.LogProvider.GetInstance().WriteToLog("uCP_ExportSharing", "Failure", ex.Message)
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Runs even when the dialog fails, so the grid shows whatever changes reached the
            ' bound table.
            ItemsDataGridView.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the resources
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        Try
            AppCore.NativeMethods.SetThreadExecutionState(IntPtr.Zero)

            Me.Refresh()

            ' Navigator must be an ExportNavigator, or the cast throws; the error is only logged
            ' and the page still loads with an empty grid.
            taskSettings = CType(Navigator, ActivityReports.ExportNavigator).TaskSettings
            sourceWeb = CType(Navigator, ActivityReports.ExportNavigator).Web
            exportDialog.IsDirty = True
            Cursor.Current = Cursors.WaitCursor
            ' Without this, binding would add a column for every field of the content table; only
            ' the four designer columns are wanted, matched by DataPropertyName.
            ItemsDataGridView.AutoGenerateColumns = False
            ' The Destination column is shown only when physical files are exported.
            ItemsDataGridView.Columns(Destination.Name).Visible = taskSettings.FileOptions.ExportPhysicalFile
            ' Widths are filled to the grid while the table is bound, then switched to None so
            ' they stay fixed afterwards.
            ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ItemsDataGridView.DataSource = taskSettings.GetSharePointSettings().ContentTable
            ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog("uCP_ExportSharing", "Warning", ex.Message)
        Finally
            ' Runs on failure too, so the cursor is always reset and the base page always loads.
            Cursor.Current = Cursors.Default
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Validates the resources defined
    ''' </summary>
    ''' <returns>Returns True when validation successful.</returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        ' With user-added rows turned off, RowCount counts only listed items, so an empty list
        ' blocks moving on.
        If ItemsDataGridView.RowCount <= 0 Then
            MessageBox.Show("Export at least one task", "Export Sharing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        ' The navigator is marked dirty only when validation passes.
        Navigator.IsDirty = True
        Return True

    End Function

End Class
End Namespace
