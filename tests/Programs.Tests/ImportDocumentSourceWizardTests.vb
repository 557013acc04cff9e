Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The other version's navigator set (PageSets/DocumentSourceWizard) on a saved task's wizard context: no start of the
''' program creates it, so its page set is shown in a panel as the task wizard form shows its twin navigators, and
''' walked page by page (Next, Finish on the last); what the pages wrote is read back from the context and its task.
''' </summary>
Public Class ImportDocumentSourceWizardTests
    Implements IDisposable

    Private Const TaskType As String = "SourceSharePointWorkspace"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "page-sets-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _metadataFile As String

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        _metadataFile = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(_metadataFile, "Name,Title" & vbCrLf & "report.txt,Report" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Find(ByVal parent As Control, ByVal name As String) As Control
        Dim found As Control() = parent.Controls.Find(name, True)
        Return If(found.Length = 0, Nothing, found(0))
    End Function

    ''' <summary>
    ''' SummaryPageSet: the mapping page (ImportMappingPage, from a drop) writes the chosen mapping template – a named one
    ''' by position – into the task; the settings page (ContextPage) the task's name.
    ''' </summary>
    <Fact>
    Public Sub SummaryPageSetWritesTheChosenMappingAndNameIntoTheTask()
        Dim task As New ImportModel.ContentSource(String.Empty, TaskType)
        task.TaskName = "Invoices"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        task = New ImportModel.ContentSource("Invoices", TaskType)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "Invoices", .TaskType = TaskType, .ApplicationPath = _root}
        Dim pageSet As New PageSets.SummaryPageSet(task.WizardContext)
        Dim pages As New List(Of String)

        Using host As New Form()
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            host.Controls.Add(panel)
            host.Show()
            ' As the task wizard form hands its twin navigators their task after Initialize.
            pageSet.Initialize()
            pageSet.Owner = task.WizardContext
            pageSet.SetWizardBaseObject(session)
            pageSet.PopulatePageContainerPanelControls(panel)
            Do
                Dim page As Control = pageSet.CurrentPage
                pages.Add(page.GetType().Name)
                Application.DoEvents()
                Select Case page.GetType().Name
                    Case "ImportMappingPage"
                        Dim mappings As ComboBox = CType(page, App.Credentials.ImportMappingPage).MappingComboBox
                        mappings.SelectedIndex = mappings.FindStringExact(App.Wizard.Strings2.DateMappingName())
                    Case "ContextPage"
                        Find(page, "TaskNameBox").Text = "Contoso invoices"
                End Select
                If pages.Count = pageSet.PageCount Then Exit Do
                Assert.True(pageSet.Navigate(Pelvera.DocKIT.PageNavigation.Next), page.GetType().Name & " did not let the wizard on")
            Loop
            Assert.True(pageSet.Navigate(Pelvera.DocKIT.PageNavigation.Finish))
        End Using

        Assert.Equal(New String() {"DescriptionDialog", "CredentialsPage", "FillInFieldPage", "ImportMappingPage", "CheckOutOptionsPage",
                                   "MappingPage", "ContextPage", "EndPage"}, pages)
        Assert.Equal(App.Wizard.Strings2.DateMappingName(), task.Metadata.TemplateName)
        Assert.Equal(ColumnMappingOptions.ByPosition, task.WizardContext.GetMappingOptions().GetColumnMapping())
        Assert.Equal("Contoso invoices", task.TaskName)
    End Sub

    ''' <summary>
    ''' SummaryPageSet's account page (CredentialsPage) with an own account chosen and a user name of spaces only: Next
    ''' stays on the page, as for an empty name, and the task keeps no account.
    ''' </summary>
    <Fact>
    Public Sub AccountPageRefusesAUserNameOfSpaces()
        Dim task As New ImportModel.ContentSource(String.Empty, TaskType)
        task.TaskName = "Invoices"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        task = New ImportModel.ContentSource("Invoices", TaskType)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "Invoices", .TaskType = TaskType, .ApplicationPath = _root}
        Dim pageSet As New PageSets.SummaryPageSet(task.WizardContext)

        Using host As New Form()
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            host.Controls.Add(panel)
            host.Show()
            pageSet.Initialize()
            pageSet.Owner = task.WizardContext
            pageSet.SetWizardBaseObject(session)
            pageSet.PopulatePageContainerPanelControls(panel)
            While pageSet.CurrentPage.GetType().Name <> "CredentialsPage"
                Application.DoEvents()
                Assert.True(pageSet.Navigate(Pelvera.DocKIT.PageNavigation.Next), pageSet.CurrentPage.GetType().Name & " did not let the wizard on")
            End While
            Dim page As App.Credentials.CredentialsPage = CType(pageSet.CurrentPage, App.Credentials.CredentialsPage)
            Application.DoEvents()
            Dim assign As RadioButton = CType(page.GetType().GetProperty("rdAssignPermLevel", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(page), RadioButton)
            assign.Checked = True
            page.ProfileComboBox.Text = "   "

            ' The page tells of the missing name in a message box, which is closed here.
            Dim messages As Integer = 0
            Using closer As New Timer With {.Interval = 100}
                AddHandler closer.Tick,
                    Sub()
                        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If open.GetType().Name = "MessageBoxForm" Then
                                messages += 1
                                open.Close()
                            End If
                        Next
                    End Sub
                closer.Start()
                Assert.False(pageSet.Navigate(Pelvera.DocKIT.PageNavigation.Next))
            End Using
            Assert.Equal(1, messages)
            Assert.Same(page, pageSet.CurrentPage)
        End Using

        Assert.True(task.WizardContext.GetCredentials().InheritCredentials())
        Assert.False(task.WizardContext.GetCredentials().UseCredentials())
    End Sub

    ''' <summary>
    ''' SummaryPageSet's mapping page left with no mapping selected (as after the selected mapping was removed in the
    ''' settings dialog): Next tells of it and stays on the page.
    ''' </summary>
    <Fact>
    Public Sub MappingPageRefusesNextWithNoMappingSelected()
        Dim task As New ImportModel.ContentSource(String.Empty, TaskType)
        task.TaskName = "Invoices"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        task = New ImportModel.ContentSource("Invoices", TaskType)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "Invoices", .TaskType = TaskType, .ApplicationPath = _root}
        Dim pageSet As New PageSets.SummaryPageSet(task.WizardContext)

        Using host As New Form()
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            host.Controls.Add(panel)
            host.Show()
            pageSet.Initialize()
            pageSet.Owner = task.WizardContext
            pageSet.SetWizardBaseObject(session)
            pageSet.PopulatePageContainerPanelControls(panel)
            While pageSet.CurrentPage.GetType().Name <> "ImportMappingPage"
                Application.DoEvents()
                Assert.True(pageSet.Navigate(Pelvera.DocKIT.PageNavigation.Next), pageSet.CurrentPage.GetType().Name & " did not let the wizard on")
            End While
            Dim page As App.Credentials.ImportMappingPage = CType(pageSet.CurrentPage, App.Credentials.ImportMappingPage)
            Application.DoEvents()
            page.MappingComboBox.SelectedIndex = -1

            Dim messages As Integer = 0
            Using closer As New Timer With {.Interval = 100}
                AddHandler closer.Tick,
                    Sub()
                        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If open.GetType().Name = "MessageBoxForm" Then
                                messages += 1
                                open.Close()
                            End If
                        Next
                    End Sub
                closer.Start()
                Assert.False(pageSet.Navigate(Pelvera.DocKIT.PageNavigation.Next))
            End Using
            Assert.Equal(1, messages)
            Assert.Same(page, pageSet.CurrentPage)
        End Using
    End Sub

End Class
