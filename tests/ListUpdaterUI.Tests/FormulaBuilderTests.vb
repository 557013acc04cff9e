Imports ActivityLogExport
Imports App.FieldMapping
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5, the formula/function builder with its preview, from the third version's column mapping page
''' (App/FieldMapping/ColumnMappingView, in the other version's task wizard chain; no navigator creates it, so the test
''' puts it in that chain's host TaskWizard.TaskWizardForm with the chain's navigator, as a navigator would).
''' </summary>
Public Class FormulaBuilderTests

    ''' <summary>
    ''' A task's saved function row lists its formula under the function group of every row's source list; choosing it on
    ''' the empty row opens the formula builder (ActivityLogExport.FormulaDialog) with that formula in its editor (after the
    ''' leading equal sign, a string-table placeholder here), and
    ''' Cancel leaves the function chosen.
    ''' </summary>
    <Fact>
    Public Sub ChoosingASavedFunctionOpensTheFormulaBuilderWithItsFormula()
        Dim root As String = Path.Combine(Path.GetTempPath(), "formulaBuilder_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingBatchMode")
            task.Metadata.Columns.Add("Dept")
            task.Metadata.columnMapping.Add(New ColumnMapping("Use Function", "LEFT([Dept],3)", "Title", ""))

            Using host As New TaskWizard.TaskWizardForm()
                host.WizardBaseObject = New TaskWizard.WizardBase() With {.IsNewTask = False}
                Dim container As Panel = DirectCast(host.Controls.Find(AllListUpdatingWizard.ResourceStrings.caj(), True).Single(), Panel)
                Dim page As New ColumnMappingView("columnMapping", task)
                page.Navigator = New DocKitTaskNavigation.SetupTaskNavigator(container, task)
                container.Controls.Add(page)
                Dim handle As IntPtr = page.Handle
                page.Load()

                Dim rows As Control.ControlCollection = page.ControlPanel.Controls
                Dim emptyRow As ComboBox = DirectCast(rows(rows.Count - 4), ComboBox)
                ' Under Mono a bound list fills only once a binding context is set on it (on Windows the row takes the page's).
                emptyRow.BindingContext = page.BindingContext
                Dim saved As ChoiceItem = emptyRow.Items.OfType(Of ChoiceItem)().Single(Function(item) item.Display = "LEFT([Dept],3)")
                Assert.Equal("Use Function", saved.Group)

                Dim preview As String = Nothing
                Using timer As New Timer()
                    timer.Interval = 100
                    AddHandler timer.Tick, Sub()
                                               Dim builder As FormulaDialog = Application.OpenForms.OfType(Of FormulaDialog)().FirstOrDefault()
                                               If builder IsNot Nothing AndAlso builder.Visible Then
                                                   timer.Stop()
                                                   preview = builder.textEditor.Text
                                                   builder.CancelButton.PerformClick()
                                               End If
                                           End Sub
                    timer.Start()
                    emptyRow.SelectedItem = saved
                End Using

                Assert.Equal(AdvGridStringResources_Responder.Equal & "LEFT([Dept],3)", preview)
                Assert.Same(saved, emptyRow.SelectedItem)
            End Using
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The same from the program's start: the library wizard for a saved task with a function row, on its column mapping
    ''' page (Wizards/UpdateViews/ColumnMapping), lists the function under the function group; choosing it on the empty
    ''' row opens that page's formula builder (027's FunctionBuilder, FormulaDialog's twin) with the formula in its editor
    ''' (after the leading equal sign and under the editor's name, string-table placeholders here).
    ''' </summary>
    <Fact>
    Public Sub ColumnMappingPageFromTheStartOpensTheBuilderWithTheRowsFormula()
        Dim root As String = Path.Combine(Path.GetTempPath(), "formulaBuilderStart_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Dim preview As String = Nothing
        Dim listed As Boolean = False
        Dim ticks As Integer = 0
        Try
            Dim task As TaskSettings = TaskSettings.CreateInstance("", "LibraryTaskTypeName")
            task.TaskName = "Contacts"
            task.ActionType = Pelvera.DocKIT.AllList.BaseActionType.Update
            task.Metadata.Columns.Add("Status")
            task.Metadata.columnMapping.Add(New ColumnMapping("Function Builder", "LEFT([Status],3)", "Title", ""))
            Assert.True(task.Save(True))

            Using timer As New Timer()
                timer.Interval = 300
                AddHandler timer.Tick, Sub()
                                           Dim builder As Pelvera.Dockit.UIManagement.FunctionBuilder = Application.OpenForms.OfType(Of Pelvera.Dockit.UIManagement.FunctionBuilder)().FirstOrDefault()
                                           If builder IsNot Nothing Then
                                               preview = builder.Controls.Find(Pelvera.Dockit.UIManagement.Dialogs.bo.dxi(), True).Single().Text
                                               builder.DialogResult = DialogResult.Cancel
                                               Return
                                           End If
                                           Dim wizard As Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardForm = Application.OpenForms.OfType(Of Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardForm)().FirstOrDefault()
                                           If wizard Is Nothing Then Return
                                           ticks += 1
                                           Select Case ticks
                                               Case 1
                                                   DirectCast(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView("UpdateColumnMapping")
                                               Case 2
                                                   Dim page As Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.ColumnMapping = wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.ColumnMapping)().Single()
                                                   Dim emptyRow As ComboBox = page.ControlPanel.Controls.OfType(Of ComboBox)().Last(Function(combo) combo.Name.StartsWith("cbosource"))
                                                   Dim saved As Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.GroupingColumns = emptyRow.Items.OfType(Of Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.GroupingColumns)().FirstOrDefault(Function(item) item.Display = "LEFT([Status],3)")
                                                   listed = saved IsNot Nothing AndAlso saved.Group = "Use Function"
                                                   If listed Then wizard.BeginInvoke(New Action(Sub() emptyRow.SelectedItem = saved))
                                               Case 6
                                                   wizard.DialogResult = DialogResult.Cancel
                                           End Select
                                       End Sub
                timer.Start()
                ListUpdater.Startup.Run({"Contacts", "LibraryTaskTypeName"})
                timer.Stop()
            End Using
            Assert.True(listed)
            Assert.Equal(Pelvera.Dockit.UIManagement.Dialogs.bo.bhj() & "LEFT([Status],3)", preview)
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The list updater's function help (Pelvera.Dockit.AllList.UIManagement.FunctionMessager): a function chosen from its
    ''' list and shown with the details button has a value text beside its first parameter's name.
    ''' </summary>
    <Fact>
    Public Sub FunctionHelpShowsAValueForTheChosenFunctionsFirstParameter()
        Using help As New Pelvera.Dockit.AllList.UIManagement.FunctionMessager()
            help.Show()
            help.FunctionShower.SelectedItem = "AddDate"
            help.DetailsButton.PerformClick()
            Assert.True(help.lblOneValue.Visible)
            Assert.NotEqual(String.Empty, help.lblOneValue.Text)
        End Using
    End Sub

End Class
