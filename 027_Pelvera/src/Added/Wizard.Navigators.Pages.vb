' Written from their callers: the pages of the Wizard/Navigators wizards that no file of the first commit holds under
' any name in this version (BlankTaskNavigator: URLSelectionPage, ItemsSelectionPage; MetadataFileNavigator and
' OneDriveMetadataFileNavigator: BatchFilePage; OneDriveBlankTaskNavigator: OneDriveURLSelectionPage). Plain pages on the wizard's FormView with the transitions the built Wizard/Pages have, each editing
' the task's part the navigators and the later pages read: the destination site (Site.URL; for OneDrive the admin
' center, Site.AdminCenterURL), the items to import (ItemsToImport, which SelectItemsDialog fills), the incremental choice the
' navigators read after the items page changed (IncrementalMigrationDetails), the batch file (BatchFile) that the
' mapping load page offers as metadata. Their texts are the wizard's resource keys (placeholders: their own names).
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.UIManagement.Dialogs

    ''' <summary>The steps of the Wizard/Navigators wizards (view names, titles and descriptions: placeholders).</summary>
    Public NotInheritable Class WizardConstants
        Public Const UrlSelectionStep As String = NameOf(UrlSelectionStep)
        Public Const ItemsSelectionStep As String = NameOf(ItemsSelectionStep)
        Public Const MetadataFileStep As String = NameOf(MetadataFileStep)
        Public Const MappingLoadStep As String = NameOf(MappingLoadStep)
        Public Const ColumnMappingStep As String = NameOf(ColumnMappingStep)
        Public Const FilterConditionsStep As String = NameOf(FilterConditionsStep)
        Public Const MappingStep As String = NameOf(MappingStep)
        Public Const FileOptionsStep As String = NameOf(FileOptionsStep)
        Public Const FileVersionStatusStep As String = NameOf(FileVersionStatusStep)
        Public Const PostMigrationSettingsStep As String = NameOf(PostMigrationSettingsStep)
        Public Const TaskSettingsStep As String = NameOf(TaskSettingsStep)
        Public Const ColumnMappingDescription As String = NameOf(ColumnMappingDescription)
        Public Const PostMigrationSettingsTitle As String = NameOf(PostMigrationSettingsTitle)
        Public Const PostMigrationSettingsDescription As String = NameOf(PostMigrationSettingsDescription)
        Public Const MetadataFileCaption As String = NameOf(MetadataFileCaption)
        Public Const MetadataFileTitle As String = NameOf(MetadataFileTitle)
        Public Const MetadataFileDescription As String = NameOf(MetadataFileDescription)
        Public Const InvalidSiteUrl As String = NameOf(InvalidSiteUrl)
        Public Const MetadataFileNotFound As String = NameOf(MetadataFileNotFound)

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' The steps of the OneDrive wizards (OneDriveBlankTaskNavigator, OneDriveMetadataFileNavigator), which name them
    ''' dialogs.Step... (view names, titles and descriptions: placeholders).
    ''' </summary>
    Public Module OneDriveWizardSteps
        Public Const Steponedrivewebtargetselection As String = NameOf(Steponedrivewebtargetselection)
        Public Const StepSharePointOnlineMetaDdataWebFileOrFolderSelection As String = NameOf(StepSharePointOnlineMetaDdataWebFileOrFolderSelection)
        Public Const StepSelectItems As String = NameOf(StepSelectItems)
        Public Const StepSelectedSource As String = NameOf(StepSelectedSource)
        Public Const StepLoadingMapping As String = NameOf(StepLoadingMapping)
        Public Const StepColumnMapping As String = NameOf(StepColumnMapping)
        Public Const StepRules As String = NameOf(StepRules)
        Public Const StepOneDrive As String = NameOf(StepOneDrive)
        Public Const StepCustomizeListDescriptor As String = NameOf(StepCustomizeListDescriptor)
        Public Const StepSettings As String = NameOf(StepSettings)
        Public Const descripcolumnmapp As String = NameOf(descripcolumnmapp)
        Public Const StepBatchFileTitle_SharePoint As String = NameOf(StepBatchFileTitle_SharePoint)
        Public Const StepBatchFiledescription_SharePoint As String = NameOf(StepBatchFiledescription_SharePoint)
    End Module

End Namespace

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    ''' <summary>A Wizard/Navigators page: the transitions every built page of the wizard has.</summary>
    Public MustInherit Class NavigatorPage
        Inherits FormView
        Implements IWizardViewTransition

        Protected TaskSettings As TaskSettings

        Protected Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            TaskSettings = settings
        End Sub

        Public ReadOnly Property SupportsBack As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsCancel As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                Return (Navigator.NextViewName = String.Empty) Or Not WizardContainer.GetWizardObjectIsNewValue(ParentForm)
            End Get
        End Property

        Public ReadOnly Property SupportsNext As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>The pages work on the navigator's task, as the built pages do.</summary>
        Public Overrides Sub Load()
            MyBase.Load()
            TaskSettings = CType(Navigator, IFilesystemImporttoLibrary).Tasksettings
        End Sub

        ''' <summary>A labelled text box at the given row.</summary>
        Protected Function AddTextBox(ByVal name As String, ByVal row As Integer) As TextBox
            Dim label As New Label With {.Text = name, .AutoSize = True, .Location = New Point(12, 15 + row * 50)}
            Dim box As New TextBox With {.Name = name, .Location = New Point(12, 35 + row * 50), .Width = 420}
            AddHandler box.TextChanged, Sub() IsDirty = True
            Controls.Add(label)
            Controls.Add(box)
            Return box
        End Function
    End Class

    ''' <summary>The destination site of a blank task.</summary>
    Friend Class URLSelectionPage
        Inherits NavigatorPage

        Private ReadOnly SiteUrlTextBox As TextBox

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            SiteUrlTextBox = AddTextBox(NameOf(SiteUrlTextBox), 0)
        End Sub

        Public Overrides Sub Load()
            MyBase.Load()
            SiteUrlTextBox.Text = TaskSettings.Site.URL
            IsDirty = False
        End Sub

        ''' <summary>An absolute http(s) address.</summary>
        Public Overrides Function Validate() As Boolean
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(SiteUrlTextBox.Text.Trim(), UriKind.Absolute, address) OrElse
                    (address.Scheme <> Uri.UriSchemeHttp And address.Scheme <> Uri.UriSchemeHttps) Then
                ShowErrorMessage(SiteUrlTextBox, Dialogs.WizardConstants.InvalidSiteUrl)
                Return False
            End If
            Return True
        End Function

        Public Overrides Sub Save()
            If IsDirty Then Navigator.IsDirty = True
            TaskSettings.Site.URL = SiteUrlTextBox.Text.Trim().TrimEnd("/"c)
            MyBase.Save()
        End Sub
    End Class

    ''' <summary>
    ''' The OneDrive destination of a OneDrive task: the tenant's admin center, whose users' OneDrive sites the task
    ''' imports into (App/Scheduling/CredentialsWizardView is this page in another version, on another wizard frame).
    ''' </summary>
    Friend Class OneDriveURLSelectionPage
        Inherits NavigatorPage

        Private ReadOnly AdminCenterUrlTextBox As TextBox

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            AdminCenterUrlTextBox = AddTextBox(NameOf(AdminCenterUrlTextBox), 0)
        End Sub

        Public Overrides Sub Load()
            MyBase.Load()
            AdminCenterUrlTextBox.Text = TaskSettings.Site.AdminCenterURL
            IsDirty = False
        End Sub

        ''' <summary>An absolute https address.</summary>
        Public Overrides Function Validate() As Boolean
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(AdminCenterUrlTextBox.Text.Trim(), UriKind.Absolute, address) OrElse address.Scheme <> Uri.UriSchemeHttps Then
                ShowErrorMessage(AdminCenterUrlTextBox, Dialogs.WizardConstants.InvalidSiteUrl)
                Return False
            End If
            Return True
        End Function

        Public Overrides Sub Save()
            If IsDirty Then Navigator.IsDirty = True
            TaskSettings.Site.AdminCenterURL = AdminCenterUrlTextBox.Text.Trim().TrimEnd("/"c)
            MyBase.Save()
        End Sub
    End Class

    ''' <summary>
    ''' The items of a blank task: the items to import and their destinations, picked in SelectItemsDialog (as the other
    ''' version's items page, App/Filters/MoveFilesPage, opens its twin ImportForm) and shown from the task, and whether
    ''' the run imports only what changed since the last import.
    ''' </summary>
    Friend Class ItemsSelectionPage
        Inherits NavigatorPage

        Private ReadOnly IncrementalCheckBox As New CheckBox With {.Name = NameOf(IncrementalCheckBox), .Text = NameOf(IncrementalCheckBox), .AutoSize = True, .Location = New Point(12, 15)}
        Private ReadOnly SelectItemsButton As New Button With {.Name = NameOf(SelectItemsButton), .Text = NameOf(SelectItemsButton), .AutoSize = True, .Location = New Point(12, 45)}
        Private ReadOnly ItemsDataGridView As New DataGridView With {.Name = NameOf(ItemsDataGridView), .ReadOnly = True, .AllowUserToAddRows = False, .Location = New Point(12, 80), .Size = New Size(520, 220)}

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            AddHandler IncrementalCheckBox.CheckedChanged, Sub() IsDirty = True
            AddHandler SelectItemsButton.Click, AddressOf SelectItemsButton_Click
            Controls.AddRange(New Control() {IncrementalCheckBox, SelectItemsButton, ItemsDataGridView})
        End Sub

        Public Overrides Sub Load()
            MyBase.Load()
            IncrementalCheckBox.Checked = TaskSettings.IncrementalMigrationDetails.PerformIncrementalMigration
            IsDirty = False
        End Sub

        ''' <summary>
        ''' The dialog adds the picked items to the task's items under the destination chosen on the web the navigator
        ''' connected (ISPSite; the OneDrive navigator holds none: the dialog's tree is then the admin center's); the grid
        ''' then shows the task's items.
        ''' </summary>
        Private Sub SelectItemsButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim site As ISPSite = TryCast(Navigator, ISPSite)
            Using dialog As New Dialogs.SelectItemsDialog With {.Tasksettings = TaskSettings, .Web = If(site Is Nothing, Nothing, site.Web)}
                dialog.ShowDialog(FindForm())
            End Using
            ItemsDataGridView.DataSource = TaskSettings.ItemsToImport.ContentTable
        End Sub

        ''' <summary>A changed choice marks the navigator dirty: it adds or removes the file options step.</summary>
        Public Overrides Sub Save()
            If IsDirty Then Navigator.IsDirty = True
            TaskSettings.IncrementalMigrationDetails.PerformIncrementalMigration = IncrementalCheckBox.Checked
            MyBase.Save()
        End Sub
    End Class

    ''' <summary>The batch (metadata) file of a metadata-file task: the file whose rows are the items to import.</summary>
    Friend Class BatchFilePage
        Inherits NavigatorPage

        Private ReadOnly _isOptional As Boolean
        Private ReadOnly BatchFileTextBox As TextBox
        Private ReadOnly SheetNameTextBox As TextBox

        ''' <param name="isOptional">True when the page may be left without a file (both callers pass False).</param>
        ''' <param name="caption">The caption of the page's messages.</param>
        Public Sub New(ByVal isOptional As Boolean, ByVal caption As String, ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            _isOptional = isOptional
            Text = caption
            BatchFileTextBox = AddTextBox(NameOf(BatchFileTextBox), 0)
            SheetNameTextBox = AddTextBox(NameOf(SheetNameTextBox), 1)
        End Sub

        Public Overrides Sub Load()
            MyBase.Load()
            BatchFileTextBox.Text = TaskSettings.BatchFile.BatchFileName
            SheetNameTextBox.Text = TaskSettings.BatchFile.BatchSheetName
            IsDirty = False
        End Sub

        Public Overrides Function Validate() As Boolean
            Dim fileName As String = BatchFileTextBox.Text.Trim()
            If (fileName.Length > 0 OrElse Not _isOptional) AndAlso Not System.IO.File.Exists(fileName) Then
                ShowErrorMessage(BatchFileTextBox, Dialogs.WizardConstants.MetadataFileNotFound, Text)
                Return False
            End If
            Return True
        End Function

        ''' <summary>A changed file marks the navigator dirty: the mapping load page reads it again.</summary>
        Public Overrides Sub Save()
            If IsDirty Then Navigator.IsDirty = True
            TaskSettings.BatchFile.BatchFileName = BatchFileTextBox.Text.Trim()
            TaskSettings.BatchFile.BatchSheetName = SheetNameTextBox.Text.Trim()
            MyBase.Save()
        End Sub
    End Class

End Namespace
