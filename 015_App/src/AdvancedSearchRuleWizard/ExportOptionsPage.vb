' Chooses which of two outputs an export task produces, the physical file and a metadata file,
' through three mutually exclusive options on a wizard page. The constructor keeps the Metadata
' and FileOptions objects of the given TaskSettings. Load turns their two flags into one checked
' option, and Save turns the checked option back into the flags. Each runs its base step in
' Finally, so the base step still runs when the mapping throws, and the error is only logged.
Imports Pelvera.SPListX.Exporting.Model

Namespace AdvancedSearchRuleWizard
Partial Friend Class ExportOptionsPage
	Implements WizardViews.IWizardPage

	Private _taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings
	Private _metadataOptions As Pelvera.SPListX.Exporting.Model.MetadataOptions
	Private _fileOptions As Pelvera.SPListX.Exporting.Model.FileOptions

	Friend Sub New(ByVal viewName As String, ByVal settings As Pelvera.SPListX.Exporting.Model.TaskSettings)
		MyBase.New(viewName)
		_taskSettings = settings
		' Load and Save read and write these kept objects rather than going back through
		' _taskSettings.
		_metadataOptions = _taskSettings.Metadata
		_fileOptions = _taskSettings.FileOptions
		Me.InitializeComponent()
	End Sub

	Public ReadOnly Property SupportsCancel () As Boolean Implements WizardViews.IWizardPage.SupportsCancel
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property SupportsFinish () As Boolean Implements WizardViews.IWizardPage.SupportsFinish
		Get
			' Finish is offered only on the last page, when the navigator names no next view.
			Return (Navigator.NextViewName = String.Empty)
		End Get
	End Property

	Public ReadOnly Property SupportsBack () As Boolean Implements WizardViews.IWizardPage.SupportsBack
		Get
			Return (Navigator.PreviousViewName <> String.Empty)
		End Get
	End Property

	Public ReadOnly Property SupportsNext () As Boolean Implements WizardViews.IWizardPage.SupportsNext
		Get
			Return (Navigator.NextViewName <> String.Empty)
		End Get
	End Property

	Public ReadOnly Property ValidateOnBack () As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
		Get
			Return False
		End Get
	End Property

	Public Overrides Sub Load ()
		Try
			' Both flags true selects the combined option; with both flags false this code checks
			' no option.
			If (_fileOptions.ExportPhysicalFile = True And _metadataOptions.CreateMetadataFile = True) Then
				Me.ExportPhysicalAndMetadataOption.Checked = True
			ElseIf (_fileOptions.ExportPhysicalFile = True) Then
				Me.ExportPhysicalOnlyOption.Checked = True
			ElseIf (_metadataOptions.CreateMetadataFile = True) Then
				Me.ExportMetadataOnlyOption.Checked = True
			End If
		Catch ex As Exception
			Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.bsp(), StringResources.Ћ(), ex.Message)
		Finally
			MyBase.Load ()

			' Set after the base load, so the page counts as changed after every load even without
			' user input.
			Me.IsDirty = True
		End Try
	End Sub

	Public Overrides Function Validate () As Boolean
		' The navigator is flagged as changed before base validation runs, whatever its result.
		Me.Navigator.IsDirty = True
		Return MyBase.Validate ()
	End Function

	Public Overrides Sub Save ()
		Try
			' Example: with ExportMetadataOnlyOption checked, ExportPhysicalFile becomes False and
			' CreateMetadataFile True; with nothing checked, both become False.
			_fileOptions.ExportPhysicalFile = (Me.ExportPhysicalAndMetadataOption.Checked = True Or Me.ExportPhysicalOnlyOption.Checked = True)
			_metadataOptions.CreateMetadataFile = (Me.ExportPhysicalAndMetadataOption.Checked = True Or Me.ExportMetadataOnlyOption.Checked = True)
			' When no metadata file is wanted, the column choice goes back to All and the path and
			' column list are emptied, so no earlier metadata settings remain.
			If (_metadataOptions.CreateMetadataFile = False) Then
				_metadataOptions.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.All
				_metadataOptions.MetadataFileExportPath = String.Empty
				_metadataOptions.MetadataColumns.Clear()
			End If
		Catch ex As Exception
			Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.bsp(), StringResources.Μ(), ex.Message)
		Finally
			MyBase.Save ()

			Me.Navigator.IsDirty = True
		End Try
	End Sub

	Private Sub Control_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportPhysicalAndMetadataOption.CheckedChanged, ExportPhysicalOnlyOption.CheckedChanged, ExportMetadataOnlyOption.CheckedChanged
		' A change to any of the three options marks the page as changed.
		Me.IsDirty = True
	End Sub

End Class
End Namespace
