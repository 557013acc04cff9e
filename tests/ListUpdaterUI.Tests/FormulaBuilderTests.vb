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

End Class
