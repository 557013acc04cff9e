Imports System.IO
Imports Pelvera.Windows.Application.Logging

Public Class MappingWizardFormTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "t27y-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "data"))
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ' A dialog's control by its field name (the designers name their controls by hidden strings).
    Private Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
        Dim type As Type = owner.GetType()
        While type IsNot Nothing
            Dim member As Reflection.PropertyInfo = type.GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
            If member IsNot Nothing Then Return CType(member.GetValue(owner), T)
            type = type.BaseType
        End While
        Throw New ArgumentException(name)
    End Function

    ''' <summary>Runs the steps in turn on the UI loop, each until it returns True; a step that opens a modal dialog lets
    ''' the next steps run inside the dialog's loop.</summary>
    Private Shared Function Drive(ByVal owner As Control, ByVal steps As List(Of Func(Of Boolean))) As Func(Of Exception)
        Dim timer As New Timer With {.Interval = 300}
        Dim index As Integer = 0
        Dim caught As Exception = Nothing
        Dim running As Boolean = False
        Dim run As Action =
            Sub()
                Dim current As Integer = index
                index += 1
                running = False
                Try
                    If Not steps(current)() Then index = current
                Catch ex As Exception
                    caught = ex
                    index = steps.Count
                    For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                        open.Close()
                    Next
                End Try
            End Sub
        ' A step runs outside the timer's tick (Mono raises no tick while one is running), so one that opens a modal
        ' dialog lets the following ticks run the next steps.
        AddHandler timer.Tick,
            Sub()
                If index >= steps.Count Then timer.Stop() : Return
                If running OrElse Not owner.IsHandleCreated Then Return
                running = True
                owner.BeginInvoke(run)
            End Sub
        timer.Start()
        Return Function() caught
    End Function

    Private Shared Function OpenDialog(Of T As Form)() As T
        For Each open As Form In Application.OpenForms
            If TypeOf open Is T AndAlso open.Visible Then Return CType(open, T)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Job 6 of the importer UI: mapping templates in the mapping window (MappingWizard.MappingWizardForm, opened with
    ''' True as App/Scheduling/MappingWizardView.vb:284 opens it). A new column mapping template is named in the group
    ''' dialog and saved with the mapping list's rows; selecting it loads them back; Edit opens a row's value dialog; Copy
    ''' saves it under a new name.
    ''' </summary>
    <Fact>
    Public Sub AColumnMappingTemplateIsSavedLoadedAndCopied()
        Dim saved As Pelvera.DocKIT.Controls.MappingSettings = Nothing
        Dim loadedRows As New List(Of String)
        Dim editedShown As Boolean = False
        Dim editWaits As Integer = 0
        Using window As New MappingWizard.MappingWizardForm(True)
            Dim steps As New List(Of Func(Of Boolean))
            steps.Add(Function()
                          If Not window.Visible Then Return False
                          window.TemplateTreeView.SelectedNode = window.TemplateTreeView.Nodes(0)
                          window.NewToolStripButton.PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          Dim d = OpenDialog(Of SharePointConnection.DestinationNameForm)()
                          If d Is Nothing Then Return False
                          Find(Of TextBox)(d, "txtDestinationName").Text = "Contracts"
                          Find(Of ComboBox)(d, "cboGroup").SelectedIndex = 0
                          Find(Of Button)(d, "cmdOK").PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          If OpenDialog(Of SharePointConnection.DestinationNameForm)() IsNot Nothing Then Return False
                          window.SaveToolStripButton.PerformClick()
                          saved = Pelvera.DocKIT.Controls.MappingSettings.GetItem("Contracts")
                          window.TemplateTreeView.SelectedNode = window.TemplateTreeView.Nodes(0)
                          window.TemplateTreeView.SelectedNode = window.TemplateTreeView.Nodes(0).Nodes(0)
                          loadedRows.AddRange(window.ItemsToMapListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                          window.ItemsToMapListView.Items(0).Selected = True
                          window.EditButton.PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          ' Edit opens the selected row's value dialog.
                          Dim d = OpenDialog(Of MappingWizard.SetValueForm)()
                          editWaits += 1
                          If d Is Nothing AndAlso editWaits > 30 Then Throw New TimeoutException("Edit opened no value dialog")
                          If d Is Nothing Then Return False
                          editedShown = True
                          d.DialogResult = DialogResult.Cancel
                          Return True
                      End Function)
            steps.Add(Function()
                          If OpenDialog(Of MappingWizard.SetValueForm)() IsNot Nothing Then Return False
                          window.CopyToolStripButton.PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          Dim d = OpenDialog(Of Pelvera.Dockit.UIManagement.Dialogs.CopyTemplateDialog)()
                          If d Is Nothing Then Return False
                          Find(Of TextBox)(d, "txtDestinationName").Text = "Invoices"
                          Find(Of Button)(d, "cmdOK").PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          If OpenDialog(Of Pelvera.Dockit.UIManagement.Dialogs.CopyTemplateDialog)() IsNot Nothing Then Return False
                          window.Close()
                          Return True
                      End Function)
            Dim failure As Func(Of Exception) = Drive(window, steps)
            window.ShowDialog()
            Assert.Null(failure())
            Assert.True(editedShown)
            Assert.Equal({"Contracts", "Invoices"}, window.TemplateTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        End Using

        ' Saved with the list's rows (the file name row the new template starts with), and shown again when selected.
        Assert.NotEmpty(saved.ColumnMapping.Columns)
        Dim savedNames As String() = saved.ColumnMapping.Columns.Select(Function(c) c.Destination).ToArray()
        Assert.Subset(New HashSet(Of String)(loadedRows), New HashSet(Of String)(savedNames))
        ' The copy holds the same columns under its own name.
        Assert.True(Pelvera.DocKIT.Controls.MappingSettings.TemplateExists("Invoices"))
        Dim copy As Pelvera.DocKIT.Controls.MappingSettings = Pelvera.DocKIT.Controls.MappingSettings.GetItem("Invoices")
        Assert.Equal("Invoices", copy.TemplateName)
        Assert.Equal(savedNames, copy.ColumnMapping.Columns.Select(Function(c) c.Destination).ToArray())
    End Sub

    ''' <summary>
    ''' A row's value dialog (MappingWizard.SetValueForm) whose source is a function column the settings already hold: set
    ''' leaves the stored file property columns as they are, and the function stays selected.
    ''' </summary>
    <Fact>
    Public Sub SettingAnExistingFunctionAsTheSourceKeepsItOutOfTheFilePropertyColumns()
        Const formula As String = "Left([Title],3)"
        Dim stored As New Pelvera.DocKIT.Controls.ColumnManagerSettings()
        stored.ColumnManager.FunctionColumns.Add(formula)
        stored.Save()
        Dim selectedAfterSet As String = Nothing
        Dim chosen As Boolean = False
        Using window As New MappingWizard.MappingWizardForm(True)
            Dim steps As New List(Of Func(Of Boolean))
            steps.Add(Function()
                          If Not window.Visible Then Return False
                          window.TemplateTreeView.SelectedNode = window.TemplateTreeView.Nodes(0)
                          window.NewToolStripButton.PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          Dim d = OpenDialog(Of SharePointConnection.DestinationNameForm)()
                          If d Is Nothing Then Return False
                          Find(Of TextBox)(d, "txtDestinationName").Text = "Agreements"
                          Find(Of ComboBox)(d, "cboGroup").SelectedIndex = 0
                          Find(Of Button)(d, "cmdOK").PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          If OpenDialog(Of SharePointConnection.DestinationNameForm)() IsNot Nothing Then Return False
                          window.ItemsToMapListView.Items(0).Selected = True
                          window.EditButton.PerformClick()
                          Return True
                      End Function)
            steps.Add(Function()
                          Dim d = OpenDialog(Of MappingWizard.SetValueForm)()
                          If d Is Nothing Then Return False
                          ' Choosing the function opens its formula dialog.
                          d.GCBSource.SelectedItem = d.GCBSource.Items.Cast(Of MappingWizard.ItemDescriptor)().First(Function(i) i.Display = formula)
                          chosen = True
                          Return True
                      End Function)
            steps.Add(Function()
                          Dim d = OpenDialog(Of Pelvera.Dockit.UIManagement.FunctionBuilder)()
                          If d Is Nothing Then Return False
                          d.DialogResult = DialogResult.Cancel
                          Return True
                      End Function)
            steps.Add(Function()
                          If Not chosen OrElse OpenDialog(Of Pelvera.Dockit.UIManagement.FunctionBuilder)() IsNot Nothing Then Return False
                          Dim d = OpenDialog(Of MappingWizard.SetValueForm)()
                          d.SetValueButton.PerformClick()
                          Dim selected As MappingWizard.ItemDescriptor = TryCast(d.GCBSource.SelectedItem, MappingWizard.ItemDescriptor)
                          If selected IsNot Nothing Then selectedAfterSet = selected.Display
                          d.DialogResult = DialogResult.Cancel
                          Return True
                      End Function)
            steps.Add(Function()
                          If OpenDialog(Of MappingWizard.SetValueForm)() IsNot Nothing Then Return False
                          window.Close()
                          Return True
                      End Function)
            Dim failure As Func(Of Exception) = Drive(window, steps)
            window.ShowDialog()
            Assert.Null(failure())
        End Using

        Dim saved As Pelvera.DocKIT.Controls.ColumnManagerSettings = Pelvera.DocKIT.Controls.ColumnManagerSettings.LoadOrCreate()
        Assert.DoesNotContain(formula, saved.ColumnManager.FilePropertyColumns)
        Assert.Equal({formula}, saved.ColumnManager.FunctionColumns.ToArray())
        Assert.Equal(formula, selectedAfterSet)
    End Sub

    ''' <summary>
    ''' Applying the list's rows to the template (as Save does, MappingWizardForm.UI.vb): an approval status row that takes
    ''' its value from a CAML field sets the file approval status to that option.
    ''' </summary>
    <Fact>
    Public Sub TheCamlFieldOptionOfTheApprovalStatusRowIsAppliedAsTheStatus()
        Using window As New MappingWizard.MappingWizardForm(True)
            Dim row As ListViewItem = window.ItemsToMapListView.Items.Add(TaskWizard.ResourceStrings.ContentApprovalStatusKey(), "Approval status", 1)
            row.SubItems.AddRange({TaskWizard.ResourceStrings.CamlFieldValueOption(), "_ModerationStatus", ""})
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            GetType(MappingWizard.MappingWizardForm).GetMethod("ApplyContentApprovalStatus", flags).Invoke(window, Nothing)
            Dim applied = CType(GetType(MappingWizard.MappingWizardForm).GetField("DocumentMetadata", flags).GetValue(window), Pelvera.DocKIT.Controls.MappingSettings).MetadataSettings
            Assert.Equal(CInt(MappingWizard.MetadataContentApprovalStatusOptions.ContentApprovalsStatus_ValueInCamlField), CInt(applied.FileContentApprovalStatus))
            Assert.Equal("_ModerationStatus", applied.FileContentApprovalStatusColumnName)
        End Using
    End Sub

End Class
