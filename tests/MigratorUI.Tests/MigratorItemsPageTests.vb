Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.XPlica.UIManagement

' Job 1 of the migrator UI (039): the task wizard's items page (Wizards/Views/ItemsExportView) for a "Default"
' task, from the start (starts/ListUpdater, "migrate <task> Default", behind its licence check). The task's items are
' 018's export item table (the task type the wizard saves is the one ExportItemsDataFile builds its table for), and the
' page reads and writes its rows under that table's column names. The program data root is a folder of this test's own.
Public Class MigratorItemsPageTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", "items-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _root)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _root)
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = _root
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' A library row, added to the task's items as the item selection dialog adds one, is listed on the items page; its
    ' metadata action opens the metadata dialog, and its apply-all choice is stored on the row.
    <Fact>
    Public Sub ItemsPageListsTheTaskItemsAndStoresTheMetadataChoice()
        Const source As String = "http://127.0.0.1/sites/source/Contracts"
        Const target As String = "http://127.0.0.1/sites/target/Archive"
        Dim listed As New List(Of String)
        Dim dialogShown As Boolean = False
        Dim applyAllStored As Object = Nothing
        Dim failure As Exception = Nothing

        Dim dialogTimer As New Timer With {.Interval = 200}
        AddHandler dialogTimer.Tick, Sub()
                                         Dim dialog As MetadataColumnsDialog = Application.OpenForms.OfType(Of MetadataColumnsDialog)().FirstOrDefault()
                                         If dialog Is Nothing Then Return
                                         dialogTimer.Stop()
                                         dialogShown = True
                                         CType(dialog.Controls.Find("chkApplyAll", True)(0), CheckBox).Checked = True
                                         CType(dialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                     End Sub
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick, Sub()
                                         wizardTimer.Stop()
                                         Dim wizard As Wizards.LibraryTaskWizard = Application.OpenForms.OfType(Of Wizards.LibraryTaskWizard)().Single()
                                         Try
                                             Dim context As ITaskContext = CType(wizard.Navigator, Wizards.Navigators.DefaultTaskNavigator)
                                             Dim items As Pelvera.XPlica.Exporting.Model.ExportItemsDataFile = context.TaskSettings.ExportItems
                                             items.Add(source, target, "Contracts", source, "File", """""", SPTreeNodeType.DocumentLibrary, False, False, False, "SelectedItems", 1, "", False, "", "", "", "", False, False, "", "", "")
                                             context.ActivateView("ItemsExportViewName")
                                             Dim list As ListView = Find(Of ListView)(Find(Of RibbonLibrary.ExtListView)(wizard))
                                             For Each item As ListViewItem In list.Items
                                                 listed.Add(item.SubItems(0).Text & " > " & item.SubItems(1).Text)
                                             Next
                                             list.Items(0).Selected = True
                                             dialogTimer.Start()
                                             list.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(menuItem) menuItem.Text = "Metadata file").PerformClick()
                                             applyAllStored = items.Find(source, target)(Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate)
                                         Catch ex As Exception
                                             failure = ex
                                         Finally
                                             wizard.DialogResult = DialogResult.Abort
                                         End Try
                                     End Sub
        wizardTimer.Start()
        ListUpdater.Startup.Run({"migrate", "ItemsJob1", "Default"})
        wizardTimer.Dispose()
        dialogTimer.Dispose()

        Assert.Null(failure)
        Assert.Equal({source & " > " & target}, listed)
        Assert.True(dialogShown)
        Assert.Equal(True, applyAllStored)
    End Sub

    ' Two library rows accepted (as the item selection dialog's OK accepts them); the second is removed on the items
    ' page, which leaves it in the table marked Deleted. The first row's metadata choice with apply-all is then stored.
    <Fact>
    Public Sub MetadataApplyAllIsStoredAfterARowWasRemoved()
        Const source As String = "http://127.0.0.1/sites/source/Contracts"
        Const target As String = "http://127.0.0.1/sites/target/Archive"
        Const removedSource As String = "http://127.0.0.1/sites/source/Invoices"
        Dim applyAllStored As Object = Nothing
        Dim failure As Exception = Nothing

        Dim dialogTimer As New Timer With {.Interval = 200}
        AddHandler dialogTimer.Tick, Sub()
                                         Dim dialog As MetadataColumnsDialog = Application.OpenForms.OfType(Of MetadataColumnsDialog)().FirstOrDefault()
                                         If dialog Is Nothing Then Return
                                         dialogTimer.Stop()
                                         CType(dialog.Controls.Find("chkApplyAll", True)(0), CheckBox).Checked = True
                                         CType(dialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                     End Sub
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick, Sub()
                                         wizardTimer.Stop()
                                         Dim wizard As Wizards.LibraryTaskWizard = Application.OpenForms.OfType(Of Wizards.LibraryTaskWizard)().Single()
                                         Try
                                             Dim context As ITaskContext = CType(wizard.Navigator, Wizards.Navigators.DefaultTaskNavigator)
                                             Dim items As Pelvera.XPlica.Exporting.Model.ExportItemsDataFile = context.TaskSettings.ExportItems
                                             items.Add(source, target, "Contracts", source, "File", """""", SPTreeNodeType.DocumentLibrary, False, False, False, "SelectedItems", 1, "", False, "", "", "", "", False, False, "", "", "")
                                             items.Add(removedSource, target, "Invoices", removedSource, "File", """""", SPTreeNodeType.DocumentLibrary, False, False, False, "SelectedItems", 1, "", False, "", "", "", "", False, False, "", "", "")
                                             items.ContentTable.AcceptChanges()
                                             context.ActivateView("ItemsExportViewName")
                                             Dim list As ListView = Find(Of ListView)(Find(Of RibbonLibrary.ExtListView)(wizard))
                                             list.Items(1).Selected = True
                                             list.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(menuItem) menuItem.Text = "Remove").PerformClick()
                                             list.Items(0).Selected = True
                                             dialogTimer.Start()
                                             list.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(menuItem) menuItem.Text = "Metadata file").PerformClick()
                                             applyAllStored = items.Find(source, target)(Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate)
                                         Catch ex As Exception
                                             failure = ex
                                         Finally
                                             wizard.DialogResult = DialogResult.Abort
                                         End Try
                                     End Sub
        wizardTimer.Start()
        ListUpdater.Startup.Run({"migrate", "ItemsJob2", "Default"})
        wizardTimer.Dispose()
        dialogTimer.Dispose()

        Assert.Null(failure)
        Assert.Equal(True, applyAllStored)
    End Sub

    ' The filter dialog's list rule, in basic mode, on a row whose list rules the advanced filters saved: the list filter
    ' dialog offers one empty row, and OK closes it.
    <Fact>
    Public Sub ListFilterDialogTakesOkOnRulesSavedByTheAdvancedFilters()
        Dim rules As New Pelvera.TorbeNo.Exporting.Model.RulePair() With {.IsBasicFilter = False}
        rules.ListMetadataRules.Add(New Pelvera.XPlica.Exporting.Model.MigrationRules("Title = 'Contracts'", "<Eq />"))
        Using dialog As New Pelvera.XPlica.UIManagement.Dialogs.ListFilterConditionDialog(rules)
            dialog.Show()
            CType(dialog.Controls.Find("OK_Button", True)(0), Button).PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
    End Sub

    ' A row's Filter (FilterDialog, basic filters) opens the item condition dialog on the row's rules: a rule stored by
    ' its OK is still stored when a later OK is refused for an unfinished row and the dialog is then cancelled.
    <Fact>
    Public Sub FilterConditionDialogKeepsTheStoredRuleWhenARefusedOkIsCancelled()
        Dim rules As New Pelvera.TorbeNo.Exporting.Model.RulePair()
        Using first As New Pelvera.XPlica.UIManagement.Dialogs.BuildFilterConditionDialog(False, rules)
            first.Show()
            DirectCast(first.Controls.Find(XPString.PropertyValue & "0", True)(0), ComboBox).SelectedIndex = 6
            DirectCast(first.Controls.Find(XPString.OperatorValue & "0", True)(0), ComboBox).SelectedItem = XPString.Equals
            first.Controls.Find(XPString.ValueElement & "0", True)(0).Text = "2"
            DirectCast(first.Controls.Find("OK_Button", True)(0), Button).PerformClick()
        End Using
        Assert.Single(rules.ItemMetadataRules)

        Dim messageTimer As New Timer With {.Interval = 200}
        AddHandler messageTimer.Tick, Sub()
                                          Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                          If box IsNot Nothing Then box.Controls.OfType(Of Button)().First().PerformClick()
                                      End Sub
        Using second As New Pelvera.XPlica.UIManagement.Dialogs.BuildFilterConditionDialog(False, rules)
            second.Show()
            ' The unfinished row: a property and no operator.
            Dim panel As Control = second.Controls.Find("ControlPanel", True)(0)
            DirectCast(panel.Controls(panel.Controls.Count - 9), ComboBox).SelectedIndex = 6
            messageTimer.Start()
            DirectCast(second.Controls.Find("OK_Button", True)(0), Button).PerformClick()
            messageTimer.Stop()
            DirectCast(second.Controls.Find("Cancel_Button", True)(0), Button).PerformClick()
        End Using
        messageTimer.Dispose()

        Assert.Single(rules.ItemMetadataRules)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Pelvera.Windows.Application.Logging.ErrorLog.CloseErrorLogWriter(Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter)
        For Each variable As String In New String() {"PELVERA_DATA_ROOT", "PELVERA_SCHEDULER_STORE"}
            Environment.SetEnvironmentVariable(variable, Nothing)
        Next
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
