' Drives the wizard page where the user reviews the source-to-target pairs to export, held as rows
' of the task's ExportItems content table and shown in a hosted ribbon list view. The list view
' calls back through the ISelectActions methods, which open filter, traversal, metadata-file and
' viewer dialogs and write the chosen settings back into the row, or into every live row of the
' same FilterItemId group when apply-all is picked. Long SharePoint work such as connecting to the
' source and target webs, loading templates, and counting items, folders or subsites goes through
' a ProcessStatusUpdater whose ProcessStart event is dispatched by process name. Results come back
' through shared fields such as _inventoryText and the cached webs. Load must run before the
' callbacks, because it binds the list view to the table and takes the task settings and webs from
' the navigator.
Option Explicit On

Imports Pelvera.XPlica.Exporting.Model
Imports PelveraTaskScheduler
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports System.Windows.Forms.Integration
Imports Pelvera.Windows
Imports System.IO
Imports System.Net
Imports Pelvera.Windows.Application.UI.ProcessStatusDialog
Imports System.ComponentModel
Imports Pelvera.SharePoint.Remoting.Caml
Imports Pelvera.DMS.AllList
Imports Pelvera.XPlica.Exporting.Common
Imports Pelvera.XPlica.Exporting

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' Wizard view that serves both the wizard navigation contract and the list view's action
''' callbacks; the list view receives this instance through SetAction in Load.
''' </summary>
Public Class ItemsExportView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition
    Implements RibbonLibrary.ISelectActions

#Region "PrivateMembers"

    ''' <summary>
    ''' Text that Calculate returns and stores in the row. It is reset to the _ItemsAvailable
    ''' resource before an item count and overwritten by the ProcessStart handler when a count
    ''' finishes. Folder and subsite counts do not reset it first, so if one of them produces
    ''' nothing, the previous text is returned.
    ''' </summary>
    Private _inventoryText As String = Resources._ItemsAvailable
    ''' <summary>
    ''' Replaced in Load with the navigator's settings; the constructor's value serves only until
    ''' then.
    ''' </summary>
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' Captured once in the constructor from the constructor's settings and not refreshed by Load,
    ''' so filters are edited on this RuleSettings object.
    ''' </summary>
    Private _ruleSettings As RuleSettings
    ''' <summary>
    ''' Created once and reused on every link click, so its dirty flags are set only when the
    ''' connected webs differ from the ones it last received.
    ''' </summary>
    Private _selectItemsDialog As New Dialogs.SelectItemsDialog
    Dim prevColIndex As Integer = -1
    Dim prevSortDirection As ListSortDirection = ListSortDirection.Ascending
    ''' <summary>
    ''' Folder prefix of the row's traversal option, passed to GetCount during an item count and
    ''' cleared once Calculate has stored the result; empty means no prefix.
    ''' </summary>
    Private _traversalOption As String = String.Empty
    ''' <summary>
    ''' Row count reported by the list view through Count; Validate refuses to leave the page while
    ''' it is zero or less.
    ''' </summary>
    Private _contentTableCount As Integer = 0
#End Region

    ''' <summary>
    ''' Creates an instance of ItemsExportView
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        ' RuleSettings is read here, so a Nothing settings argument throws before
        ' InitializeComponent runs.
        _ruleSettings = _taskSettings.RuleSettings
        InitializeComponent()
    End Sub

#Region "Interface Methods"

#Region "ListEvents"
    ''' <summary>
    ''' Maps a ribbon group id to a view id, runs the matching count on the status updater, stores
    ''' the resulting text on the row and returns it. Groups that map to none of the three count
    ''' branches, for example _Settings or _MetadataFile, return _inventoryText unchanged without
    ''' touching the row.
    ''' </summary>
    Private Function Calculate(ByVal source As String, ByVal target As String, ByVal groupId As String) As String Implements RibbonLibrary.ISelectActions.Calculate

        ' Translates ribbon command ids into the _View ids tested below; ids not listed pass
        ' through unchanged, so a caller may also send a _View id directly.
        Select Case groupId
            Case Resources._RefreshItems
                groupId = Resources._ViewAllItems
            Case Resources._Filters
                groupId = Resources._ViewAllFolders
            Case Resources._Traversal
                groupId = Resources._ViewAllSubsites
            Case Resources._ShowSites
                groupId = Resources._ViewAllSites
            Case Resources._Settings
                groupId = Resources._ViewSettings
            Case Resources._MetadataFile
                groupId = Resources._ApplyAll
        End Select

        If groupId = Resources._ViewAllItems Then
            ' A new updater is built for each count. Because the field is declared WithEvents,
            ' assigning it moves the ProcessStart handler onto the new instance.
            statusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundWorker)
            statusUpdater.MarqueeStyle = True
            statusUpdater.OnProcessStatusUpdate(Resources._CalculatingCount)
            ' The traversal option of this row decides the folder scope of the item count;
            ' ToString turns a DBNull option into empty text, which contains no separator.
            Dim rowEx As DataRow = _taskSettings.ExportItems.Find(source, target)
            Dim traversal As String = String.Empty
            traversal = rowEx.Item(Resources._TraversalOption).ToString
            ' Only the part before the last _BackSlash separator is kept: with separator S, the
            ' option 'a S b S c' gives the prefix 'a S b'. An option without the separator, or
            ' whose only separator is at the start, leaves _traversalOption empty.
            If traversal.Contains(Resources._BackSlash) Then
                Dim strFolderPath As String = traversal.Substring(0, traversal.LastIndexOf(Resources._BackSlash))
                If Not String.IsNullOrEmpty(strFolderPath) Then
                    _traversalOption = strFolderPath
                End If
            End If
            statusUpdater.CanCancel = True
            ' Reset so that a cancelled or unsuccessful count stores the default text rather than
            ' the previous row's result.
            _inventoryText = Resources._ItemsAvailable
            ' The source value travels as start info and is used by the handler as the URL of the
            ' web to count.
            statusUpdater.StartProcess(Me, Resources._CalculateAllItemCount, source)
            ' Stores whatever _inventoryText holds once StartProcess returns. If the handler
            ' failed, was cancelled or set nothing, this is the initial resource text.
            _taskSettings.ExportItems.Update(source, target, _inventoryText)
            ' Cleared because the next item count assigns it only when its row yields a prefix;
            ' without this, a row with no separator would reuse the previous row's prefix.
            _traversalOption = String.Empty
        ElseIf groupId = Resources._ViewAllFolders OrElse groupId = Resources._ViewAllSubsites Then
            statusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundWorker)
            statusUpdater.MarqueeStyle = True
            statusUpdater.OnProcessStatusUpdate(Resources._CalculatingCount)
            statusUpdater.CanCancel = True
            statusUpdater.StartProcess(Me, Resources._CalculateAllSiteCount, source)
            ' Stored even if the handler left _inventoryText unchanged, since this branch does not
            ' reset it before starting.
            _taskSettings.ExportItems.Update(source, target, _inventoryText)
        ElseIf groupId = Resources._ViewAllSites Then
            statusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundWorker)
            statusUpdater.MarqueeStyle = True
            statusUpdater.OnProcessStatusUpdate(Resources._CalculatingCount)
            statusUpdater.CanCancel = True
            statusUpdater.StartProcess(Me, Resources._CalculateAllSubsiteCount, source)
            _taskSettings.ExportItems.Update(source, target, _inventoryText)
        End If
        ' Returned for every group, including unhandled ones, so the caller always receives the
        ' most recent inventory text.
        Return _inventoryText
    End Function
    ''' <summary>
    ''' Shows the filter dialog
    ''' </summary>
    ''' <param name="source">source list</param>
    ''' <param name="target">target list</param>
    ''' <returns> true if show the dialog successfully</returns>
    Private Function ShowFilter(ByVal source As String, ByVal target As String) As Boolean Implements RibbonLibrary.ISelectActions.ShowFilter
        ' Default pair for a source and target without a saved filter; it is replaced below when a
        ' saved one is found.
        Dim currentRulePair As New RulePair
        currentRulePair.source = source
        currentRulePair.target = target
        Dim hasRule As Boolean = False
        Dim migrate As Boolean = False
        ' Source and target match case-insensitively under the current culture, and the first
        ' match wins.
        For Each pair As RulePair In _ruleSettings.Filters
            If String.Equals(pair.source, source, StringComparison.CurrentCultureIgnoreCase) AndAlso String.Equals(pair.target, target, StringComparison.CurrentCultureIgnoreCase) Then
                currentRulePair = pair
                hasRule = True
                Exit For
            End If
        Next
        ' The row for the same pair supplies the apply-all flag and, in the apply-all path, the
        ' group id that selects the other rows.
        Dim rowEx As DataRow = _taskSettings.ExportItems.Find(source, target)
        Dim applyAll As Boolean = False
        ' A missing row or a DBNull column leaves applyAll False, which is the value the dialog
        ' opens with.
        If (Not rowEx Is Nothing) AndAlso Not (DBNull.Value.Equals(rowEx.Item(Resources._ApplyAllFilterOptions))) Then
            applyAll = CBool(rowEx.Item(Resources._ApplyAllFilterOptions))
        End If
        ' The dialog edits currentRulePair, which is either the saved pair or a fresh one for this
        ' source and target.
        Dim filterDialog As New FilterDialog(_taskSettings, currentRulePair, applyAll)
        ' Cancelling returns False and leaves every filter and row untouched.
        If filterDialog.ShowDialog(Me) = DialogResult.OK Then
            ' Apply-all path: the dialog's pair replaces the current one, its rule settings are
            ' pushed to every filter, and then each row of the edited row's group is flagged and
            ' given a pair.
            If filterDialog.ApplyAll Then
                If hasRule Then
                    _ruleSettings.Filters.Remove(currentRulePair)
                End If
                ' The old pair is removed before the dialog's pair is added, so this source and
                ' target keep a single entry.
                _ruleSettings.Filters.Add(filterDialog.RulePair)
                Dim j As Integer = 0
                ' Every pair in Filters receives the dialog's nine rule properties, not only the
                ' pairs whose rows are in the same group.
                For j = 0 To _ruleSettings.Filters.Count - 1
                    _ruleSettings.Filters(j).FieldNameCollection = filterDialog.RulePair.FieldNameCollection
                    _ruleSettings.Filters(j).FolderMetadataRules = filterDialog.RulePair.FolderMetadataRules
                    _ruleSettings.Filters(j).FolderRuleSettings = filterDialog.RulePair.FolderRuleSettings
                    _ruleSettings.Filters(j).ItemMetadataRules = filterDialog.RulePair.ItemMetadataRules
                    _ruleSettings.Filters(j).ItemRuleSettings = filterDialog.RulePair.ItemRuleSettings
                    _ruleSettings.Filters(j).ListMetadataRules = filterDialog.RulePair.ListMetadataRules
                    _ruleSettings.Filters(j).ListRuleSettings = filterDialog.RulePair.ListRuleSettings
                    _ruleSettings.Filters(j).WebMetadataRules = filterDialog.RulePair.WebMetadataRules
                    _ruleSettings.Filters(j).WebRuleSettings = filterDialog.RulePair.WebRuleSettings
                Next

                ' Rows are walked in table order. Deleted rows are skipped, since their current
                ' values cannot be read, as are rows whose _FilterGroupId value differs from the
                ' edited row's _FilterItemId.
                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                    If dr.RowState = DataRowState.Deleted OrElse dr.Item(Resources._FilterGroupId) <> rowEx.Item(Resources._FilterItemId) Then
                        Continue For
                    Else
                        ' Each matching row is flagged through the two-Boolean Update overload
                        ' with True, True.
                        _taskSettings.ExportItems.Update(dr.Item(Resources._Source).ToString, dr.Item(Resources._Target).ToString, True, True)
                        Dim isFilterExists As Boolean = False
                        ' A row gets a new pair only when none matches its source and target, so
                        ' repeating apply-all does not add duplicates.
                        For Each pair As RulePair In _ruleSettings.Filters
                            If String.Equals(pair.source, dr.Item(Resources._Source).ToString, StringComparison.CurrentCultureIgnoreCase) AndAlso String.Equals(pair.target, dr.Item(Resources._Target).ToString, StringComparison.CurrentCultureIgnoreCase) Then
                                isFilterExists = True
                                Exit For
                            End If
                        Next
                        If Not isFilterExists Then
                            Dim rulePairToAdd As New RulePair(dr.Item(Resources._Source).ToString, dr.Item(Resources._Target).ToString)
                            rulePairToAdd.FieldNameCollection = filterDialog.RulePair.FieldNameCollection
                            rulePairToAdd.FolderMetadataRules = filterDialog.RulePair.FolderMetadataRules
                            rulePairToAdd.FolderRuleSettings = filterDialog.RulePair.FolderRuleSettings
                            rulePairToAdd.ItemMetadataRules = filterDialog.RulePair.ItemMetadataRules
                            rulePairToAdd.ItemRuleSettings = filterDialog.RulePair.ItemRuleSettings
                            rulePairToAdd.ListMetadataRules = filterDialog.RulePair.ListMetadataRules
                            rulePairToAdd.ListRuleSettings = filterDialog.RulePair.ListRuleSettings
                            rulePairToAdd.WebMetadataRules = filterDialog.RulePair.WebMetadataRules
                            rulePairToAdd.WebRuleSettings = filterDialog.RulePair.WebRuleSettings
                            _ruleSettings.Filters.Add(rulePairToAdd)
                        End If
                    End If
                Next

                ' Migration counts as enabled when any filter, at any of the web, list, folder or
                ' item levels, has MigrateIfRuleSatisfied set; the first hit ends the scan.
                For Each rule As RulePair In _ruleSettings.Filters
                    If (rule.WebRuleSettings.MigrateIfRuleSatisfied Or rule.ListRuleSettings.MigrateIfRuleSatisfied Or rule.FolderRuleSettings.MigrateIfRuleSatisfied Or rule.ItemRuleSettings.MigrateIfRuleSatisfied) Then
                        migrate = True
                        Exit For
                    End If
                Next
                ' An empty Filters list or no migrating rule returns False and clears the
                ' apply-all mark in the list view for this group.
                If _ruleSettings.Filters.Count > 0 AndAlso migrate Then
                    ' Always true at this point, since the enclosing branch is entered only when
                    ' ApplyAll is set.
                    If filterDialog.ApplyAll Then
                        ' The list view marks the rows whose filter item id equals the edited
                        ' row's.
                        DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).UpdateFilterApplyAll(filterDialog.ApplyAll, CStr(rowEx.Item(Resources._FilterItemId)))
                    End If
                    ShowFilter = True
                Else
                    DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).UpdateFilterApplyAll(False, CStr(rowEx.Item(Resources._FilterItemId)))
                    ShowFilter = False
                End If
            Else
                ' Single-row path: the old pair is dropped, and the dialog's pair is kept only if
                ' it carries at least one metadata rule at some level, so an empty pair removes
                ' the filter for this source and target.
                If hasRule Then
                    _ruleSettings.Filters.Remove(currentRulePair)
                End If
                If filterDialog.RulePair.FolderMetadataRules.Count > 0 OrElse filterDialog.RulePair.WebMetadataRules.Count > 0 OrElse filterDialog.RulePair.ListMetadataRules.Count > 0 OrElse filterDialog.RulePair.ItemMetadataRules.Count > 0 Then
                    _ruleSettings.Filters.Add(filterDialog.RulePair)
                End If
                ' The migrate test scans all filters, so another pair's migrating rule can make
                ' this row report True.
                For Each rule As RulePair In _ruleSettings.Filters
                    If (rule.WebRuleSettings.MigrateIfRuleSatisfied Or rule.ListRuleSettings.MigrateIfRuleSatisfied Or rule.FolderRuleSettings.MigrateIfRuleSatisfied Or rule.ItemRuleSettings.MigrateIfRuleSatisfied) Then
                        migrate = True
                        Exit For
                    End If
                Next
                ' The row's flags are set through the two-Boolean Update with the test's outcome
                ' and False, and the same outcome is returned.
                If _ruleSettings.Filters.Count > 0 AndAlso migrate Then
                    _taskSettings.ExportItems.Update(source, target, True, False)
                    ShowFilter = True
                Else
                    _taskSettings.ExportItems.Update(source, target, False, False)
                    ShowFilter = False
                End If
            End If
        Else
            ShowFilter = False
        End If
    End Function
    ''' <summary>
    ''' Shows the Traversal Settings dialog
    ''' </summary>
    ''' <param name="source">source list</param>
    ''' <param name="target">target list</param>
    ''' <returns>true if show the dialog successfully</returns>
    Private Function ShowSettings(ByVal source As String, ByVal target As String) As Boolean Implements RibbonLibrary.ISelectActions.ShowSettings

        ' Uses the migration-option site dialog or the TraversalOptions list dialog, and returns
        ' True only when the user confirms a traversal option that differs from the stored one.
        Return UpdateTraversalOptions(source, target)
    End Function
    ''' <summary>
    ''' Shows the traversal settings dialog
    ''' </summary>
    ''' <param name="source">source list</param>
    ''' <param name="target">target list</param>
    ''' <returns>true if show the dialog successfully</returns>
    Private Function ShowTraversal(ByVal source As String, ByVal target As String) As Boolean Implements RibbonLibrary.ISelectActions.ShowTraversal

        ' Same contract as ShowSettings, but handled by UpdateNewTraversalOptions and its
        ' filter-option and list traversal dialogs.
        Return UpdateNewTraversalOptions(source, target)
    End Function

    ''' <summary>
    ''' Shows the datafile viewer dialog
    ''' </summary>
    ''' <param name="source">source list</param>
    ''' <param name="target">target list</param>
    ''' <returns> true if show the dialog successfully</returns>
    Private Function ShowMetadataFile(ByVal source As String, ByVal target As String) As Boolean Implements RibbonLibrary.ISelectActions.ShowMetadataFile

        ' The result reflects the row after the dialog, whether it was confirmed or cancelled: any
        ' non-empty file name gives True, while a DBNull file name converts to empty text and
        ' gives False.
        UpdateMetadataFileInfo(source, target)
        If _taskSettings.ExportItems.Find(source, target).Item(Resources._MetadataFileName).ToString <> "" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Removes the item in ExportItems DataTable
    ''' </summary>
    ''' <param name="source">source list</param>
    ''' <param name="target">target list</param>
    Private Sub Remove(ByVal source As String, ByVal target As String) Implements RibbonLibrary.ISelectActions.Remove

        ' Removal goes through ExportItems, which owns the table rows; the view keeps no copy of
        ' them.
        _taskSettings.ExportItems.Remove(source, target)
    End Sub

    ''' <summary>
    ''' Counts the number of rows in ContentTable
    ''' </summary>
    ''' <param name="rowCount">number of rows in ContentTable</param>
    Private Sub Count(ByVal rowCount As Integer) Implements RibbonLibrary.ISelectActions.Count

        ' The list view pushes its current row count here and Validate reads it, so this view
        ' never counts the table itself.
        _contentTableCount = rowCount

    End Sub

    ''' <summary>
    ''' Shows the DataFileViewerdialog
    ''' </summary>
    ''' <param name="source">source web</param>
    ''' <param name="target">target web</param>
    Private Sub MetadataFileHyperLink(ByVal source As String, ByVal target As String) Implements RibbonLibrary.ISelectActions.MetadataFileHyperLink

        Dim metadataView As Dialogs.DataFileViewerDialog
        Dim rowEx As DataRow = _taskSettings.ExportItems.Find(source, target)
        ' The viewer opens only for a present row with a non-DBNull file name; the sheet name
        ' column is then converted without a DBNull check.
        If (Not rowEx Is Nothing) AndAlso Not (DBNull.Value.Equals(rowEx.Item(Resources._MetadataFileName))) Then
            ' The shared Lookup reader is pointed at this row's file and sheet and keeps these
            ' values after the dialog closes.
            _taskSettings.Lookup.FileName = CStr(rowEx.Item(Resources._MetadataFileName))
            _taskSettings.Lookup.SheetName = CStr(rowEx.Item(Resources._MetadataSheetName))
            metadataView = New Dialogs.DataFileViewerDialog()
            ' Paging is switched on for the whole task settings and is not switched off again
            ' here.
            _taskSettings.Paginate = True
            metadataView.DataFilePageReader = _taskSettings.Lookup
            ' The viewer works out the row count itself and runs outside export-items mode.
            metadataView.PrepareRowCountByItself = True
            metadataView.ExportItemsMode = False
            metadataView.ShowDialog(Me)
        Else
            ' The message formats Lookup.MetadataFile, which this branch has not changed, so it
            ' names whatever file the lookup last held.
            MessageBox.Show(String.Format(Resources._TheMetadataFileDoesNotExist, _taskSettings.Lookup.MetadataFile), Resources._XPlica, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' to check if Cancel is available
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            ' Cancel is offered on this page in every state.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' to check if Finish is available
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last view, or on any view when the wizard object is not
            ' new. Or evaluates both sides, so GetWizardObjectIsNewValue runs every time.
            Return (Navigator.NextViewName = String.Empty) Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
        End Get
    End Property
    ''' <summary>
    ''' to check if Back property is available
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' Back is available whenever the navigator names a previous view; Next below uses the
            ' next view name the same way.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property
    ''' <summary>
    ''' To check if Next property is available
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property
    ''' <summary>
    ''' to check if Back-validation is required
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back never runs Validate, so the page can be left backwards even with no rows.
            Return False
        End Get
    End Property

#End Region
#End Region

#Region "Events"
    ''' <summary>
    ''' Shared by every status-driven operation; WithEvents lets the Handles clause bind
    ''' processStatusUpdater_ProcessStart to whichever instance the field holds.
    ''' </summary>
    Private WithEvents statusUpdater As New ProcessStatusUpdater(True)

    ''' <summary>
    ''' Destination web templates, fetched by GetAvailableWebTemplates and handed to the site
    ''' dialogs; an empty list triggers another fetch.
    ''' </summary>
    Private _templateList As New List(Of String)

    ''' <summary>
    ''' load the wizard view
    ''' </summary>
    Public Overloads Overrides Sub Load()
        Try
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()
            ' The navigator serves as the task context; the settings and both webs are taken from
            ' it, replacing the settings given to the constructor.
            Dim taskContext As ITaskContext = Navigator
            _taskSettings = taskContext.TaskSettings
            _sourceWeb = taskContext.SourceWeb
            _destinationWeb = taskContext.DestinationWeb
            ' The wait cursor is shown while binding, and the Finally block puts the default
            ' cursor back.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' SetAction comes before Load so the list view can call back into this view while it
            ' binds the ExportItems table.
            DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).SetAction(Me)
            DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).Load(_taskSettings.ExportItems.ContentTable, Me)
        Catch ex As Exception
            ' A failure is logged, and the view keeps whatever had been loaded before it.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemsExportView", Resources._LoadItemsExportView, ex.Message)
            Exit Sub
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Forward navigation is refused with a warning until the list view has reported at least one
    ''' row through Count.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If _contentTableCount <= 0 Then
            MessageBox.Show(Resources._SelectListWarning, Resources._ValidationError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Connects _sourceWeb to the task's source URL and is run from the ProcessStart handler;
    ''' isLoadTemplates only chooses the status text. On an empty URL, a cancel request or an
    ''' exception, the field is left as it was, so callers still check it afterwards.
    ''' </summary>
    Private Sub ConnectSourceList(ByVal isLoadTemplates As Boolean)
        Try
            If isLoadTemplates Then
                statusUpdater.OnProcessStatusUpdate(Resources._LoadingTemplates)
            Else
                statusUpdater.OnProcessStatusUpdate(Resources._Connecting)
            End If
            ' Default credentials are used unless the provider is not None, a user context name is
            ' set, and a stored profile with that name exists.
            Dim credentials As NetworkCredential = CredentialCache.DefaultCredentials
            Dim webRequestManager As Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager

            ' And evaluates both left operands, but AndAlso skips the profile lookup when either
            ' of them is false.
            If Not _taskSettings.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None And Not String.IsNullOrEmpty(_taskSettings.SourceSite.UserContextName) AndAlso ProfileManagerBase.IsProfileExists(_taskSettings.SourceSite.UserContextName) Then
                credentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.SourceSite.UserContextName)
            End If

            ' An empty URL shows a warning and returns without connecting.
            If String.IsNullOrEmpty(_taskSettings.SourceSite.URL) Then
                MessageBox.Show(Resources._SiteUrlEmpty, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            webRequestManager = New Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager(credentials, RequestParityProvider.GetRequestParity, _taskSettings.SourceSite.AuthenticationMode, _taskSettings.SourceSite.Provider, FindForm())
            ' The temp folder is created first because the request manager is given it as its
            ' application path.
            If Not IO.Directory.Exists(TaskManagerBase.TempFolderPath) Then
                IO.Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
            End If
            webRequestManager.SetApplicationPath(TaskManagerBase.TempFolderPath)
            If Not statusUpdater.IsCancelRequested Then
                ' The source connection receives the status updater, whereas the target connection
                ' in ConnectTargetList passes Nothing.
                _sourceWeb = webRequestManager.GetWeb(_taskSettings.SourceSite.URL, "", statusUpdater)
            Else
                statusUpdater.CancelProcess()
            End If
        Catch ex As Exception
            ' Errors are shown to the user rather than logged, and _sourceWeb keeps its earlier
            ' value.
            MessageBox.Show(ex.Message, Resources._XPlicaTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Connects _destinationWeb like ConnectSourceList does for the source, except that it can
    ''' reuse the source connection, does not check for a cancel request and does not set up the
    ''' temp folder.
    ''' </summary>
    Private Sub ConnectTargetList(ByVal isLoadTemplates As Boolean)
        Try
            If isLoadTemplates Then
                statusUpdater.OnProcessStatusUpdate(Resources._LoadingTemplates)
            Else
                statusUpdater.OnProcessStatusUpdate(Resources._Connecting)
            End If
            Dim credentials As NetworkCredential = CredentialCache.DefaultCredentials
            Dim webRequestManager As Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager

            If Not _taskSettings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None And Not String.IsNullOrEmpty(_taskSettings.DestinationSite.UserContextName) AndAlso ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
                credentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.DestinationSite.UserContextName)
            End If

            If String.IsNullOrEmpty(_taskSettings.DestinationSite.URL) Then
                MessageBox.Show(Resources._SiteUrlEmpty, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' URLs are compared after trimming spaces and trailing slashes, and case matters. A
            ' source URL ending in one slash therefore matches the same target URL without it, and
            ' the source web object and its request manager are then shared.
            If Not _sourceWeb Is Nothing AndAlso String.Equals(_sourceWeb.Url.Trim.TrimEnd("/"c), _taskSettings.DestinationSite.URL.Trim.TrimEnd("/"c)) Then
                _destinationWeb = _sourceWeb
                webRequestManager = _sourceWeb.RequestManager
            Else
                webRequestManager = New Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager(credentials, RequestParityProvider.GetRequestParity, _taskSettings.DestinationSite.AuthenticationMode, _taskSettings.DestinationSite.Provider, FindForm())
                _destinationWeb = webRequestManager.GetWeb(_taskSettings.DestinationSite.URL, "", Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Resources._XPlicaTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Runs each named process started through statusUpdater. The start info carries the URL for
    ''' counts or the isLoadTemplates flag for connects. Count cases write _inventoryText, which
    ''' Calculate reads after StartProcess; connect cases set the web fields.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles statusUpdater.ProcessStart
        Try
            statusUpdater.MarqueeStyle = True
            statusUpdater.CanCancel = True
            ' A process name matching no case falls through without work.
            Select Case (e.ProcessName)
                Case Resources._CalculateAllItemCount
                    ' The start info is the source value that Calculate passed to StartProcess.
                    Dim folderUrl As String = CStr(e.ProcessStartInfo)
                    ' A missing source web is connected by a nested StartProcess before counting,
                    ' and the count then relies on that connection.
                    If _sourceWeb Is Nothing Then
                        statusUpdater.StartProcess(Me, Resources._ConnectSourceList, False)
                    End If
                    ' A separate web object is opened for the counted URL through the source's
                    ' request manager.
                    Dim web As IWeb = _sourceWeb.RequestManager.GetWeb(folderUrl, "", Nothing)
                    ' The two trailing flags are True only when the master page and theme options
                    ' are set to Migrate, and the traversal prefix limits the count's scope.
                    web.GetCount(statusUpdater, _traversalOption, CBool(IIf(_taskSettings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.Migrate, True, False)), CBool(IIf(_taskSettings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.Migrate, True, False)))
                    ' The format receives the folder, item and list totals in that order.
                    _inventoryText = String.Format(Resources._Lists, web.TotalFolders, web.TotalItems, web.TotalLists)
                Case Resources._CalculateAllSiteCount
                    Dim folderUrl As String = CStr(e.ProcessStartInfo)
                    If _sourceWeb Is Nothing Then
                        statusUpdater.StartProcess(Me, Resources._ConnectSourceList, False)
                    End If
                    Dim rowCount As HierarchicalRowCount = _sourceWeb.RequestManager.GetWeb(folderUrl, "", Nothing).GetHierarchicalRowCount(folderUrl)
                    ' The format receives 1 and the total folder count, for example 1 and 12.
                    _inventoryText = String.Format(Resources._Folders, 1, rowCount.GetTotalFolderCount())
                Case Resources._CalculateAllSubsiteCount
                    Dim objFoldersHierarchicalRowCount As Object
                    Dim objectType As RemoteObjectType = RemoteObjectType.None
                    Dim folderUrl As String = CStr(e.ProcessStartInfo)
                    Dim subsiteCount As Integer = 0
                    If _sourceWeb Is Nothing Then
                        statusUpdater.StartProcess(Me, Resources._ConnectSourceList, False)
                    End If
                    ' GetType fills objectType by reference, and only a
                    ' HierarchicalRowCountCollection result is counted.
                    objFoldersHierarchicalRowCount = _sourceWeb.RequestManager.GetWeb(folderUrl, "", Nothing).GetHierarchicalRowCount(folderUrl).GetRowCounts().[GetType](folderUrl, objectType)
                    If objectType = RemoteObjectType.HierarchicalRowCountCollection Then
                        Dim folderscount As FoldersHierarchicalRowCount = CType(objFoldersHierarchicalRowCount, FoldersHierarchicalRowCount)
                        ' GetCount fills subsiteCount by reference and one is added for display,
                        ' so 3 subsites are shown as 4. Any other object type leaves
                        ' _inventoryText unchanged.
                        folderscount.GetCount(folderscount, subsiteCount)
                        _inventoryText = String.Format(Resources._Subsites, subsiteCount + 1)
                    End If
                Case Resources._ConnectSourceList
                    ' The Boolean start info is the isLoadTemplates flag chosen by whoever started
                    ' the connect.
                    ConnectSourceList(CBool(e.ProcessStartInfo))
                Case Resources._ConnectTargetList
                    ConnectTargetList(CBool(e.ProcessStartInfo))
                Case Resources._LoadTemplates
                    GetAvailableWebTemplates()
            End Select

        Catch ex As Exception
            ' Errors are logged together with the process name instead of being shown, and the
            ' marquee is switched off in every case.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources._ItemsExportViewName, Resources._processStatusUpdater__RequestThread, e.ProcessName, ex.Message)
        Finally
            statusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Ensures a destination connection, loads its web templates into the cache if the cache is
    ''' empty, then ensures a source connection. Both connects pass True, so the status text reads
    ''' as template loading.
    ''' </summary>
    Private Sub GetAvailableWebTemplates()
        Try
            If _destinationWeb Is Nothing Then
                statusUpdater.StartProcess(Me, Resources._ConnectTargetList, True)
            End If
            ' Only an empty cache is refilled; a non-empty list is kept even if the destination
            ' web has changed.
            If _templateList.Count = 0 Then
                _templateList = _destinationWeb.GetAvailableWebTemplates()
            End If
            If _sourceWeb Is Nothing Then
                statusUpdater.StartProcess(Me, Resources._ConnectSourceList, True)
            End If
        Catch ex As Exception
            ' A failure at any step is logged, and the steps after it are skipped.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources._ConnectToSpList, Resources._GetAvailableWebTemplates, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the metadata-columns dialog for one row and writes the chosen file, sheet and date and
    ''' time formats back; cancelling changes nothing.
    ''' </summary>
    Private Sub UpdateMetadataFileInfo(ByVal source As String, ByVal target As String)
        Dim rowEx As DataRow = _taskSettings.ExportItems.Find(source, target)
        Dim applyAll As Boolean = False
        If (Not rowEx Is Nothing) AndAlso Not (DBNull.Value.Equals(rowEx.Item(Resources._ApplyAllMetadataOptions))) Then
            applyAll = CBool(rowEx.Item(Resources._ApplyAllMetadataOptions))
        End If
        ' The row's file, sheet and format columns are turned into strings, so DBNull values open
        ' the dialog with empty text.
        Dim dialog As New MetadataColumnsDialog(_taskSettings, rowEx.Item(Resources._MetadataFileName).ToString, rowEx.Item(Resources._MetadataSheetName).ToString, rowEx.Item(Resources._DFMDateFormat).ToString, rowEx.Item(Resources._DFMTimeFormat).ToString, applyAll)
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            Dim filename As String = dialog.MetadataFileName
            Dim sheet As String = dialog.SheetName
            Dim dateFormat As String = dialog.DateFormat
            Dim timeFormat As String = dialog.TimeFormat
            Dim applyAllMetadata As Boolean = dialog.ApplyAll
            ' With apply-all and a file name, every live row sharing the edited row's FilterItemId
            ' gets the same file settings, and the list view marks the group as apply-all.
            If applyAllMetadata AndAlso Not String.IsNullOrEmpty(filename) Then
                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                    ' Deleted rows are skipped because their current values cannot be read; the
                    ' equality test compares the group ids as objects.
                    If dr.RowState <> DataRowState.Deleted AndAlso dr.Item(Resources._FilterItemId) = rowEx.Item(Resources._FilterItemId) Then
                        _taskSettings.ExportItems.Update(dr.Item(Resources._Source).ToString, dr.Item(Resources._Target).ToString, filename, sheet, dateFormat, timeFormat, applyAllMetadata)
                    End If
                Next
                DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).UpdateMetadataApplyAll(applyAllMetadata, CStr(rowEx.Item(Resources._FilterItemId)))
            ElseIf applyAllMetadata = True Then
                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                    If dr.RowState <> DataRowState.Deleted AndAlso dr.Item(Resources._FilterItemId) = rowEx.Item(Resources._FilterItemId) Then
                        _taskSettings.ExportItems.Update(dr.Item(Resources._Source).ToString, dr.Item(Resources._Target).ToString, filename, sheet, dateFormat, timeFormat, applyAllMetadata)
                    End If
                Next
                DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).UpdateMetadataApplyAll(False, CStr(rowEx.Item(Resources._FilterItemId)))

            Else

                ' Without apply-all only this row changes, and the other rows of the group keep
                ' their values.
                _taskSettings.ExportItems.Update(source, target, filename, sheet, dateFormat, timeFormat, applyAllMetadata)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the site or list traversal dialog for one row, chosen by the row's resource image
    ''' index. It writes the result into the row or its whole FilterItemId group and returns True
    ''' only when the traversal option text changed. A missing row, a cancelled dialog or an
    ''' exception returns False.
    ''' </summary>
    Private Function UpdateTraversalOptions(ByVal source As String, ByVal target As String) As Boolean
        Try

            ' Assigned only in the site branch, and only when a destination URL exists.
            Dim webRequestManager As Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager
            Dim row As DataRow = _taskSettings.ExportItems.Find(source, target)
            If Not row Is Nothing Then
                Dim strTraversalOption As String = ""
                Dim strExistingOption As String = ""
                Dim strUniquePropertyName As String = ""
                Dim blnCreateRootFolder As Boolean = False
                Dim blnCreateUnavailableFolder As Boolean = False
                Dim blnApplyAllSettingsOptions As Boolean = False
                Dim blnReplaceList As Boolean = False
                Dim blnUpdateTemplate As Boolean = False
                Dim blnCreateTopSite As Boolean = True
                Dim strSiteTemplate As String = ""
                Dim strSiteOption As String = ""
                Dim strSiteProperty As String = ""

                ' Nullable columns fall back to the defaults declared above; CreateTopLevelSite
                ' defaults to True.
                If Not DBNull.Value.Equals(row.Item(Resources._TraversalOption)) Then
                    strTraversalOption = CStr(row.Item(Resources._TraversalOption))
                End If

                If Not DBNull.Value.Equals(row.Item(Resources._ExistingOption)) Then
                    strExistingOption = CStr(row.Item(Resources._ExistingOption))
                End If

                If Not DBNull.Value.Equals(row.Item(Resources._UniquePropertyName)) Then
                    strUniquePropertyName = CStr(row.Item(Resources._UniquePropertyName))
                End If

                ' These two columns, like SourceURL, ResourceRoot and ResourceRootImageIndex
                ' below, are converted without a DBNull check, so a DBNull value throws and the
                ' Catch returns False.
                blnCreateRootFolder = CBool(row.Item(Resources._CreateRootFolder))
                blnCreateUnavailableFolder = CBool(row.Item(Resources._CreateUnavailableFolder))
                If Not DBNull.Value.Equals(row.Item(Resources._CreateTopLevelSite)) Then
                    blnCreateTopSite = CBool(row.Item(Resources._CreateTopLevelSite))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._SiteTemplateName)) Then
                    strSiteTemplate = CStr(row.Item(Resources._SiteTemplateName))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._ApplyAllOption)) Then
                    blnApplyAllSettingsOptions = CBool(row.Item(Resources._ApplyAllOption))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._Replace)) Then
                    blnReplaceList = CBool(row.Item(Resources._Replace))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._UpdateTemplate)) Then
                    blnUpdateTemplate = CBool(row.Item(Resources._UpdateTemplate))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._SiteOption)) Then
                    strSiteOption = CStr(row.Item(Resources._SiteOption))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._SiteProperty)) Then
                    strSiteProperty = CStr(row.Item(Resources._SiteProperty))
                End If
                Dim rowSourceURL As String = CStr(row.Item(Resources._SourceURL))
                Dim rowRootResource As Integer = CInt(row.Item(Resources._ResourceRoot))
                ' The image index column doubles as the node type and decides which dialog opens.
                Dim spResourceRootResourceImageIndex As SPTreeNodeType = CType(CInt(row.Item(Resources._ResourceRootImageIndex)), SPTreeNodeType)
                Dim blnIsSite As Boolean = False
                Dim blnIsDestinationProduct As Boolean = True
                Dim blnIsSharePointList As Boolean = False
                ' Applications, site collections and sites use the site dialog, while lists, a
                ' single list and folders use the list dialog. Other node types keep the defaults,
                ' so they also get the list dialog, with IsSharePointList False and
                ' IsDestinationProduct True.
                Select Case spResourceRootResourceImageIndex
                    Case SPTreeNodeType.SharePointApplications, SPTreeNodeType.SharePointSiteS, SPTreeNodeType.SharePointSite
                        blnIsSite = True
                    Case SPTreeNodeType.SharePointLists
                        blnIsSite = False
                        blnIsSharePointList = False
                    Case SPTreeNodeType.SharePointList
                        blnIsSite = False
                        blnIsSharePointList = True
                    Case SPTreeNodeType.SharePointFolder
                        blnIsSite = False
                        blnIsDestinationProduct = False
                End Select
                Dim strCreatetopLevelSite As String = String.Empty
                ' The list dialog shows the segment after the last _BackSlash separator: with
                ' separator S, 'a S b S c' yields 'c', and an option with no separator is used
                ' whole.
                If strTraversalOption.Contains(Resources._BackSlash) Then
                    Dim strFolderPath As String = strTraversalOption.Substring(0, strTraversalOption.LastIndexOf(Resources._BackSlash))
                    strCreatetopLevelSite = strTraversalOption.Substring(strTraversalOption.LastIndexOf(Resources._BackSlash) + 1)
                Else
                    strCreatetopLevelSite = strTraversalOption
                End If


                If blnIsSite Then
                    ' Credentials follow the same profile rule as in ConnectTargetList.
                    Dim credentials As NetworkCredential = CredentialCache.DefaultCredentials
                    If Not _taskSettings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None And Not String.IsNullOrEmpty(_taskSettings.DestinationSite.UserContextName) AndAlso ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
                        credentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.DestinationSite.UserContextName)
                    End If
                    ' An empty destination URL only warns; the dialog still opens, with a Nothing
                    ' request manager.
                    If String.IsNullOrEmpty(_taskSettings.DestinationSite.URL) Then
                        MessageBox.Show(Resources._SiteUrlEmpty, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        webRequestManager = New Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager(credentials, RequestParityProvider.GetRequestParity, _taskSettings.DestinationSite.AuthenticationMode, _taskSettings.DestinationSite.Provider, FindForm())
                        webRequestManager.SetApplicationPath(TaskManagerBase.TempFolderPath)
                    End If
                    ' Create-top-site comes from the row only when the row has no source URL and
                    ' is False otherwise; the last argument is 0 for an empty source URL and 1
                    ' otherwise.
                    Dim traversalSetting As New SiteMigrationOptionDialog(True, If(String.IsNullOrEmpty(rowSourceURL), blnCreateTopSite, False), _
                                               strSiteOption, strSiteProperty, If(String.IsNullOrEmpty(rowSourceURL), 0, 1))
                    traversalSetting.SiteTraversalOption = strTraversalOption
                    traversalSetting.ExistingOption = strExistingOption
                    traversalSetting.SiteTemplateName = strSiteTemplate
                    traversalSetting.AvailableTemplates = _templateList
                    ' The source's template family is passed only when the source web is
                    ' connected.
                    If _sourceWeb IsNot Nothing Then
                        traversalSetting.SourceFamily = _sourceWeb.GetServerInfo.TemplateFamily
                    End If
                    ' The dialog receives the cached destination web, which is still Nothing if no
                    ' connection was made.
                    traversalSetting.Web = _destinationWeb
                    traversalSetting.RequestManager = webRequestManager
                    traversalSetting.TargetURL = _taskSettings.DestinationSite.URL
                    ' Feature activation starts switched on in every case.
                    traversalSetting.ActivateFeatures = True
                    traversalSetting.ApplyAll = blnApplyAllSettingsOptions
                    traversalSetting.Replace = blnReplaceList
                    traversalSetting.UpdateTemplate = blnUpdateTemplate
                    traversalSetting.SourceURL = source
                    If traversalSetting.ShowDialog() = DialogResult.OK Then
                        ' The row is written only for node types ordered before SharePointLists in
                        ' the enum, which are the site kinds.
                        If (Not row Is Nothing) AndAlso (row.Item(Resources._ResourceRootImageIndex) < SPTreeNodeType.SharePointLists) Then
                            row.Item(Resources._TraversalOption) = traversalSetting.SiteTraversalOption
                            row.Item(Resources._ExistingOption) = traversalSetting.ExistingOption
                            row.Item(Resources._CreateRootFolder) = False
                            row.Item(Resources._CreateUnavailableFolder) = False
                            row.Item(Resources._CreateTopLevelSite) = traversalSetting.CreateTopSite
                            row.Item(Resources._SiteTemplateName) = traversalSetting.SiteTemplateName
                            row.Item(Resources._ApplyAllOption) = traversalSetting.ApplyAll
                            row.Item(Resources._Replace) = traversalSetting.Replace
                            row.Item(Resources._UpdateTemplate) = traversalSetting.UpdateTemplate
                            ' The dialog's choices also change task-wide options. Not importing
                            ' lists clears IsImportList, and an existing option of _Replace or
                            ' _Migrate sets IsImportList again and chooses whether available lists
                            ' are replaced. That test runs second, so it wins over the
                            ' don't-import choice.
                            If traversalSetting.IsDontImportList Then
                                _taskSettings.IsImportList = False
                            End If
                            If traversalSetting.ExistingOption = Resources._Replace Then
                                _taskSettings.SiteOptions.ReplaceAvailableList = True
                                _taskSettings.IsImportList = True
                            ElseIf traversalSetting.ExistingOption = Resources._Migrate Then
                                _taskSettings.SiteOptions.ReplaceAvailableList = False
                                _taskSettings.IsImportList = True
                            End If
                            ' Apply-all copies the choices to every live row sharing the edited
                            ' row's FilterItemId, the edited row included. Clearing apply-all only
                            ' resets that flag on those rows and leaves their other settings
                            ' alone.
                            If traversalSetting.ApplyAll = True Then
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    ' Deleted rows are recognised by the name of their state, and
                                    ' the double negation amounts to an equality test on the group
                                    ' ids.
                                    If rowState.ToString <> Resources._Deleted AndAlso (Not dr.Item(Resources._FilterItemId) <> row.Item(Resources._FilterItemId)) Then
                                        dr.Item(Resources._TraversalOption) = traversalSetting.SiteTraversalOption
                                        dr.Item(Resources._ExistingOption) = traversalSetting.ExistingOption
                                        dr.Item(Resources._CreateRootFolder) = False
                                        dr.Item(Resources._CreateUnavailableFolder) = False
                                        dr.Item(Resources._CreateTopLevelSite) = traversalSetting.CreateTopSite
                                        dr.Item(Resources._SiteTemplateName) = traversalSetting.SiteTemplateName
                                        dr.Item(Resources._ApplyAllOption) = True
                                        dr.Item(Resources._Replace) = traversalSetting.Replace
                                        dr.Item(Resources._UpdateTemplate) = traversalSetting.UpdateTemplate
                                    End If
                                Next
                            Else
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso (Not dr.Item(Resources._FilterItemId) <> row.Item(Resources._FilterItemId)) Then
                                        dr.Item(Resources._ApplyAllOption) = False
                                    End If
                                Next
                            End If
                        End If
                        ' The return value reports only a changed traversal option, compared
                        ' case-insensitively, so edits to the template, replace or other settings
                        ' alone still return False.
                        If String.Equals(traversalSetting.SiteTraversalOption, strTraversalOption, StringComparison.InvariantCultureIgnoreCase) Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                Else
                    ' List branch; the column list stays empty and no columns are loaded into it
                    ' before the dialog opens.
                    Dim columnList As New List(Of String)
                    Dim blnIsMetadataPresent As Boolean = False
                    Dim blnIsMetadataTemplate As Boolean = False
                    ' A ResourceRoot value of 1 tells the dialog that metadata is present, and the
                    ' metadata-template flag is always False here.
                    If rowRootResource = 1 Then
                        blnIsMetadataPresent = True
                    End If
                    ' The TraversalOptions dialog receives the list, destination and metadata
                    ' flags chosen above.
                    Dim dlg As New Dialogs.TraversalOptions(blnIsSharePointList, blnIsDestinationProduct, blnIsMetadataPresent, blnIsMetadataTemplate)
                    dlg.CreateUnavailableFolder = blnCreateUnavailableFolder
                    dlg.CreateRootFolder = blnCreateRootFolder
                    ' Only the last traversal segment is shown in the folder field.
                    dlg.FolderTraversalOption = strCreatetopLevelSite.Trim()
                    dlg.UniqueColumn = strUniquePropertyName
                    dlg.AvailableColumns = columnList
                    dlg.ApplyAll = blnApplyAllSettingsOptions
                    dlg.Replace = blnReplaceList
                    dlg.ExistingOption = strExistingOption

                    If dlg.ShowDialog() = DialogResult.OK Then
                        ' Only node types ordered after SharePointSite are written, which excludes
                        ' the site kinds.
                        If (Not row Is Nothing) AndAlso (row.Item(Resources._ResourceRootImageIndex) > SPTreeNodeType.SharePointSite) Then
                            row.Item(Resources._TraversalOption) = dlg.SelectedTraversalOption
                            ' Create-root-folder is kept only for a single list, and
                            ' create-unavailable-folder only for types ordered before
                            ' SharePointItem; otherwise both are stored as False.
                            If row.Item(Resources._ResourceRootImageIndex) = SPTreeNodeType.SharePointList Then
                                row.Item(Resources._CreateRootFolder) = dlg.CreateRootFolder
                            Else
                                row.Item(Resources._CreateRootFolder) = False
                            End If
                            If (row.Item(Resources._ResourceRootImageIndex) < SPTreeNodeType.SharePointItem) Then
                                row.Item(Resources._CreateUnavailableFolder) = dlg.CreateUnavailableFolder
                            Else
                                row.Item(Resources._CreateUnavailableFolder) = False
                            End If
                            ' List-level settings clear the site-only create-top-level-site and
                            ' template fields.
                            row.Item(Resources._CreateTopLevelSite) = False
                            row.Item(Resources._SiteTemplateName) = ""
                            row.Item(Resources._UniquePropertyName) = dlg.UniqueColumn
                            row.Item(Resources._ExistingOption) = dlg.ExistingOption

                            row.Item(Resources._ApplyAllOption) = dlg.ApplyAll
                            row.Item(Resources._Replace) = dlg.Replace

                            ' Replace switches list-level replacement on. Otherwise the item and
                            ' file options become CreateVersion when the dialog asks for it, and
                            ' an existing option of _Replace or _Ignore then overrides both
                            ' because it is applied last.
                            If dlg.Replace Then
                                _taskSettings.IsListLevelMigrationReplaceList = True
                            Else
                                _taskSettings.IsListLevelMigrationReplaceList = False
                                If dlg.CreateNewVersion Then
                                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateVersion
                                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateVersion
                                End If
                                If dlg.ExistingOption = Resources._Replace Then
                                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Replace
                                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Replace
                                ElseIf dlg.ExistingOption = Resources._Ignore Then
                                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Ignore
                                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Ignore
                                End If
                            End If


                            ' For apply-all, the folder flags are decided by the edited row's node
                            ' type, not by each group row's own type.
                            If dlg.ApplyAll = True Then
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso row.Item(Resources._FilterItemId) = dr.Item(Resources._FilterItemId) Then
                                        dr.Item(Resources._TraversalOption) = dlg.SelectedTraversalOption
                                        dr.Item(Resources._ExistingOption) = dlg.ExistingOption
                                        If row.Item(Resources._ResourceRootImageIndex) = SPTreeNodeType.SharePointList Then
                                            dr.Item(Resources._CreateRootFolder) = dlg.CreateRootFolder
                                        End If
                                        If (row.Item(Resources._ResourceRootImageIndex) < SPTreeNodeType.SharePointItem) Then
                                            dr.Item(Resources._CreateUnavailableFolder) = dlg.CreateUnavailableFolder
                                        End If
                                        dr.Item(Resources._ApplyAllOption) = True
                                        dr.Item(Resources._Replace) = dlg.Replace
                                    End If
                                Next
                            Else
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso (Not dr.Item(Resources._FilterItemId) <> row.Item(Resources._FilterItemId)) Then
                                        dr.Item(Resources._ApplyAllOption) = False
                                    End If
                                Next
                            End If
                        End If


                        If String.Equals(dlg.SelectedTraversalOption, strTraversalOption, StringComparison.InvariantCultureIgnoreCase) Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            End If

            ' Reached when the row is missing or the user cancelled the dialog.
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources._ConnectToSpList, Resources._UpdateTraversalSettings, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the row, picks the dialog by node type, copies settings across the FilterItemId group
    ''' and decides the return value the same way as UpdateTraversalOptions. It uses the
    ''' filter-option site dialog and the list traversal options dialog instead, and changes
    ''' different task-wide options.
    ''' </summary>
    Private Function UpdateNewTraversalOptions(ByVal source As String, ByVal target As String) As Boolean
        Try

            Dim webRequestManager As Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager
            Dim row As DataRow = _taskSettings.ExportItems.Find(source, target)
            If Not row Is Nothing Then
                Dim strTraversalOption As String = ""
                Dim strExistingOption As String = ""
                Dim strUniquePropertyName As String = ""
                Dim blnCreateRootFolder As Boolean = False
                Dim blnCreateUnavailableFolder As Boolean = False
                Dim blnApplyAllSettingsOptions As Boolean = False
                Dim blnReplaceList As Boolean = False
                Dim blnUpdateTemplate As Boolean = False
                Dim blnCreateTopSite As Boolean = True
                Dim strSiteTemplate As String = ""
                Dim strSiteOption As String = ""
                Dim strSiteProperty As String = ""

                If Not DBNull.Value.Equals(row.Item(Resources._TraversalOption)) Then
                    strTraversalOption = CStr(row.Item(Resources._TraversalOption))
                End If

                If Not DBNull.Value.Equals(row.Item(Resources._ExistingOption)) Then
                    strExistingOption = CStr(row.Item(Resources._ExistingOption))
                End If

                If Not DBNull.Value.Equals(row.Item(Resources._UniquePropertyName)) Then
                    strUniquePropertyName = CStr(row.Item(Resources._UniquePropertyName))
                End If

                blnCreateRootFolder = CBool(row.Item(Resources._CreateRootFolder))
                blnCreateUnavailableFolder = CBool(row.Item(Resources._CreateUnavailableFolder))
                If Not DBNull.Value.Equals(row.Item(Resources._CreateTopLevelSite)) Then
                    blnCreateTopSite = CBool(row.Item(Resources._CreateTopLevelSite))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._SiteTemplateName)) Then
                    strSiteTemplate = CStr(row.Item(Resources._SiteTemplateName))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._ApplyAllOption)) Then
                    blnApplyAllSettingsOptions = CBool(row.Item(Resources._ApplyAllOption))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._Replace)) Then
                    blnReplaceList = CBool(row.Item(Resources._Replace))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._UpdateTemplate)) Then
                    blnUpdateTemplate = CBool(row.Item(Resources._UpdateTemplate))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._SiteOption)) Then
                    strSiteOption = CStr(row.Item(Resources._SiteOption))
                End If
                If Not DBNull.Value.Equals(row.Item(Resources._SiteProperty)) Then
                    strSiteProperty = CStr(row.Item(Resources._SiteProperty))
                End If
                Dim rowSourceURL As String = CStr(row.Item(Resources._SourceURL))
                Dim rowRootResource As Integer = CInt(row.Item(Resources._ResourceRoot))
                Dim spResourceRootResourceImageIndex As SPTreeNodeType = CType(CInt(row.Item(Resources._ResourceRootImageIndex)), SPTreeNodeType)
                Dim blnIsSite As Boolean = False
                Dim blnIsDestinationProduct As Boolean = True
                Dim blnIsSharePointList As Boolean = False
                Select Case spResourceRootResourceImageIndex
                    Case SPTreeNodeType.SharePointApplications, SPTreeNodeType.SharePointSiteS, SPTreeNodeType.SharePointSite
                        blnIsSite = True
                    Case SPTreeNodeType.SharePointLists
                        blnIsSite = False
                        blnIsSharePointList = False
                    Case SPTreeNodeType.SharePointList
                        blnIsSite = False
                        blnIsSharePointList = True
                    Case SPTreeNodeType.SharePointFolder
                        blnIsSite = False
                        blnIsDestinationProduct = False
                End Select
                Dim strCreatetopLevelSite As String = String.Empty
                If strTraversalOption.Contains(Resources._BackSlash) Then
                    Dim strFolderPath As String = strTraversalOption.Substring(0, strTraversalOption.LastIndexOf(Resources._BackSlash))
                    strCreatetopLevelSite = strTraversalOption.Substring(strTraversalOption.LastIndexOf(Resources._BackSlash) + 1)
                Else
                    strCreatetopLevelSite = strTraversalOption
                End If


                If blnIsSite Then
                    Dim credentials As NetworkCredential = CredentialCache.DefaultCredentials
                    If Not _taskSettings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None And Not String.IsNullOrEmpty(_taskSettings.DestinationSite.UserContextName) AndAlso ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
                        credentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.DestinationSite.UserContextName)
                    End If
                    If String.IsNullOrEmpty(_taskSettings.DestinationSite.URL) Then
                        MessageBox.Show(Resources._SiteUrlEmpty, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        webRequestManager = New Pelvera.SharePoint.Remoting.RequestManagement.Client.ClientWebRequestManager(credentials, RequestParityProvider.GetRequestParity, _taskSettings.DestinationSite.AuthenticationMode, _taskSettings.DestinationSite.Provider, FindForm())
                        webRequestManager.SetApplicationPath(TaskManagerBase.TempFolderPath)
                    End If
                    ' Takes the same constructor arguments as the migration dialog in
                    ' UpdateTraversalOptions.
                    Dim traversalSetting As New SiteFilterOptionDialog(True, If(String.IsNullOrEmpty(rowSourceURL), blnCreateTopSite, False), _
                                               strSiteOption, strSiteProperty, If(String.IsNullOrEmpty(rowSourceURL), 0, 1))
                    traversalSetting.SiteTraversalOption = strTraversalOption
                    traversalSetting.ExistingOption = strExistingOption
                    traversalSetting.SiteTemplateName = strSiteTemplate
                    traversalSetting.AvailableTemplates = _templateList
                    If _sourceWeb IsNot Nothing Then
                        traversalSetting.SourceFamily = _sourceWeb.GetServerInfo.TemplateFamily
                    End If
                    traversalSetting.Web = _destinationWeb
                    traversalSetting.RequestManager = webRequestManager
                    traversalSetting.TargetURL = _taskSettings.DestinationSite.URL
                    traversalSetting.ActivateFeatures = True
                    traversalSetting.ApplyAll = blnApplyAllSettingsOptions
                    traversalSetting.Replace = blnReplaceList
                    traversalSetting.UpdateTemplate = blnUpdateTemplate
                    traversalSetting.SourceURL = source
                    If traversalSetting.ShowDialog() = DialogResult.OK Then
                        If (Not row Is Nothing) AndAlso (row.Item(Resources._ResourceRootImageIndex) < SPTreeNodeType.SharePointLists) Then
                            row.Item(Resources._TraversalOption) = traversalSetting.SiteTraversalOption
                            row.Item(Resources._ExistingOption) = traversalSetting.ExistingOption
                            row.Item(Resources._CreateRootFolder) = False
                            row.Item(Resources._CreateUnavailableFolder) = False
                            row.Item(Resources._CreateTopLevelSite) = traversalSetting.CreateTopSite
                            row.Item(Resources._SiteTemplateName) = traversalSetting.SiteTemplateName
                            row.Item(Resources._ApplyAllOption) = traversalSetting.ApplyAll
                            row.Item(Resources._Replace) = traversalSetting.Replace
                            row.Item(Resources._UpdateTemplate) = traversalSetting.UpdateTemplate
                            ' Here the site dialog sets the task's create-top-level-site and
                            ' activate-feature options rather than the import-list and
                            ' replace-available-list options.
                            _taskSettings.SiteOptions.CreateTopLevelSite = traversalSetting.CreateTopSite
                            _taskSettings.SiteOptions.ActivateFeature = traversalSetting.ActivateFeatures
                            If traversalSetting.ApplyAll = True Then
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso (Not dr.Item(Resources._FilterItemId) <> row.Item(Resources._FilterItemId)) Then
                                        dr.Item(Resources._TraversalOption) = traversalSetting.SiteTraversalOption
                                        dr.Item(Resources._ExistingOption) = traversalSetting.ExistingOption
                                        dr.Item(Resources._CreateRootFolder) = False
                                        dr.Item(Resources._CreateUnavailableFolder) = False
                                        dr.Item(Resources._CreateTopLevelSite) = traversalSetting.CreateTopSite
                                        dr.Item(Resources._SiteTemplateName) = traversalSetting.SiteTemplateName
                                        dr.Item(Resources._ApplyAllOption) = True
                                        dr.Item(Resources._Replace) = traversalSetting.Replace
                                        dr.Item(Resources._UpdateTemplate) = traversalSetting.UpdateTemplate
                                    End If
                                Next
                            Else
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso (Not dr.Item(Resources._FilterItemId) <> row.Item(Resources._FilterItemId)) Then
                                        dr.Item(Resources._ApplyAllOption) = False
                                    End If
                                Next
                            End If
                        End If
                        If String.Equals(traversalSetting.SiteTraversalOption, strTraversalOption, StringComparison.InvariantCultureIgnoreCase) Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                Else
                    Dim columnList As New List(Of String)
                    Dim blnIsMetadataPresent As Boolean = False
                    Dim blnIsMetadataTemplate As Boolean = False
                    If rowRootResource = 1 Then
                        blnIsMetadataPresent = True
                    End If
                    ' The list dialog takes the same four flags as the TraversalOptions dialog.
                    Dim dlg As New Dialogs.ListTraversalOptionsDialog(blnIsSharePointList, blnIsDestinationProduct, blnIsMetadataPresent, blnIsMetadataTemplate)
                    dlg.CreateUnavailableFolder = blnCreateUnavailableFolder
                    dlg.CreateRootFolder = blnCreateRootFolder
                    dlg.FolderTraversalOption = strCreatetopLevelSite.Trim()
                    dlg.UniqueColumn = strUniquePropertyName
                    dlg.ExistingOption = strExistingOption
                    dlg.AvailableColumns = columnList
                    dlg.ApplyAll = blnApplyAllSettingsOptions
                    dlg.Replace = blnReplaceList

                    If dlg.ShowDialog() = DialogResult.OK Then
                        If (Not row Is Nothing) AndAlso (row.Item(Resources._ResourceRootImageIndex) > SPTreeNodeType.SharePointSite) Then
                            ' The value comes from TraversalOptions; unlike
                            ' UpdateTraversalOptions, this branch leaves the item, file and
                            ' list-replace task options unchanged.
                            row.Item(Resources._TraversalOption) = dlg.TraversalOptions
                            If row.Item(Resources._ResourceRootImageIndex) = SPTreeNodeType.SharePointList Then
                                row.Item(Resources._CreateRootFolder) = dlg.CreateRootFolder
                            Else
                                row.Item(Resources._CreateRootFolder) = False
                            End If
                            If (row.Item(Resources._ResourceRootImageIndex) < SPTreeNodeType.SharePointItem) Then
                                row.Item(Resources._CreateUnavailableFolder) = dlg.CreateUnavailableFolder
                            Else
                                row.Item(Resources._CreateUnavailableFolder) = False
                            End If
                            row.Item(Resources._CreateTopLevelSite) = False
                            row.Item(Resources._SiteTemplateName) = ""
                            row.Item(Resources._UniquePropertyName) = dlg.UniqueColumn
                            row.Item(Resources._ExistingOption) = dlg.ExistingOption

                            row.Item(Resources._ApplyAllOption) = dlg.ApplyAll
                            row.Item(Resources._Replace) = dlg.Replace

                            If dlg.ApplyAll = True Then
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso row.Item(Resources._FilterItemId) = dr.Item(Resources._FilterItemId) Then
                                        dr.Item(Resources._TraversalOption) = dlg.TraversalOptions
                                        dr.Item(Resources._ExistingOption) = dlg.ExistingOption
                                        If row.Item(Resources._ResourceRootImageIndex) = SPTreeNodeType.SharePointList Then
                                            dr.Item(Resources._CreateRootFolder) = dlg.CreateRootFolder
                                        End If
                                        If (row.Item(Resources._ResourceRootImageIndex) < SPTreeNodeType.SharePointItem) Then
                                            dr.Item(Resources._CreateUnavailableFolder) = dlg.CreateUnavailableFolder
                                        End If
                                        dr.Item(Resources._ApplyAllOption) = True
                                        dr.Item(Resources._Replace) = dlg.Replace
                                    End If
                                Next
                            Else
                                For Each dr As DataRow In _taskSettings.ExportItems.ContentTable.Rows
                                    Dim rowState As DataRowState = dr.RowState
                                    If rowState.ToString <> Resources._Deleted AndAlso (Not dr.Item(Resources._FilterItemId) <> row.Item(Resources._FilterItemId)) Then
                                        dr.Item(Resources._ApplyAllOption) = False
                                    End If
                                Next
                            End If
                        End If


                        ' Compared against the option stored before the dialog opened, so
                        ' confirming the same text again returns False.
                        If String.Equals(dlg.TraversalOptions, strTraversalOption, StringComparison.InvariantCultureIgnoreCase) Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources._ConnectToSpList, Resources._UpdateTraversalSettings, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the SelectItemsDialog
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' Missing connections are made first through the status updater, source before target, so
        ' the target can reuse the source connection when the URLs match.
        If _sourceWeb Is Nothing Then
            statusUpdater.StartProcess(Me, Resources._ConnectSourceList, False)
        End If

        If _destinationWeb Is Nothing Then
            statusUpdater.StartProcess(Me, Resources._ConnectTargetList, False)
        End If
        ' If either connection could not be made, the dialog does not open.
        If Not _sourceWeb Is Nothing AndAlso Not _destinationWeb Is Nothing Then
            ' A web counts as changed when the dialog has none yet or its URL differs ignoring
            ' case; only then is the dirty flag set, so the reused dialog otherwise keeps its
            ' state.
            If _selectItemsDialog.SourceWeb Is Nothing OrElse Not String.Equals(_sourceWeb.Url, _selectItemsDialog.SourceWeb.Url, StringComparison.InvariantCultureIgnoreCase) Then
                _selectItemsDialog.IsSourceDirty = True
            End If
            If _selectItemsDialog.DestinationWeb Is Nothing OrElse Not String.Equals(_destinationWeb.Url, _selectItemsDialog.DestinationWeb.Url, StringComparison.InvariantCultureIgnoreCase) Then
                _selectItemsDialog.IsTargetDirty = True
            End If

            ' Settings and webs are assigned after the dirty checks, since those checks compare
            ' against the webs the dialog held before.
            _selectItemsDialog.Tasksettings = _taskSettings
            _selectItemsDialog.SourceWeb = _sourceWeb
            _selectItemsDialog.DestinationWeb = _destinationWeb
            ' On OK the list view is bound to the ContentTable again so it shows the table's
            ' current rows; cancelling leaves the list as shown.
            If _selectItemsDialog.ShowDialog(FindForm()) = DialogResult.OK Then
                DirectCast(ElementHost1.Child, RibbonLibrary.ExtListView).Load(_taskSettings.ExportItems.ContentTable, Me)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
