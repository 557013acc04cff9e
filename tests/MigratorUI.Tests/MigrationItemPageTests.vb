Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' The migration item page of another version (039's App\Export\Ui\MigrationItemPage) and the reference settings
' dialog its Edit button opens (ReferenceSelection\ReferenceSettingsDialog): the dialog shows the task's common
' reference column and OK saves the new one into the task; the page saves its item and attachment choices under this
' version's option names (018's enums). No navigator of the program creates the page (README), so it is shown with a
' task's settings as a navigator would hand them.
Public Class MigrationItemPageTests

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub EditSavesTheCommonReferenceColumnAndSaveMapsTheItemAndAttachmentChoices()
        Dim settings As New TaskSettings()
        settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.UseCommonReference
        settings.ItemOptions.ReferenceColumn = "Old Column"
        Dim shownColumn As String = Nothing

        Using host As New Form(), page As New App.Export.Ui.MigrationItemPage("MigrationItems", settings)
            host.Controls.Add(page)
            host.Show()
            page.UpdateItemRadio.Checked = True
            page.ReplaceExistingRadio.Checked = True
            page.SkipAttachmentsRadio.Checked = True

            Dim dialogTimer As New Timer With {.Interval = 200}
            AddHandler dialogTimer.Tick, Sub()
                                             Dim dialog As ReferenceSelection.ReferenceSettingsDialog = Application.OpenForms.OfType(Of ReferenceSelection.ReferenceSettingsDialog)().FirstOrDefault()
                                             If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                             dialogTimer.Stop()
                                             shownColumn = dialog.CommonReferenceComboBox.Text
                                             dialog.CommonReferenceComboBox.Text = "Contract No"
                                             dialog.OKButton.PerformClick()
                                         End Sub
            dialogTimer.Start()
            page.EditButton.PerformClick()
            dialogTimer.Dispose()

            page.Save()
        End Using

        Assert.Equal("Old Column", shownColumn)
        Assert.Equal(ReferenceColumnOption.UseCommonReference, settings.ItemOptions.ReferenceColumnOption)
        Assert.Equal("Contract No", settings.ItemOptions.ReferenceColumn)
        Assert.Equal(ItemActionOptions.Update, settings.ItemOptions.ItemAction)
        Assert.Equal(ItemOptions.ExistingItemSettingsOptions.Overwrite, settings.ItemOptions.Option)
        Assert.Equal(MigrateAttachmentOptions.DoNotMigrate, settings.AttachmentSettings.AttachmentOption)
    End Sub

    ' The reference selection form, as the settings dialog's grid button opens it (ReferenceSettingsDialog.EditReferenceColumn:
    ' the task's settings and the row's list address); no chain reaches it (README), so it is opened as that call does.
    <Fact>
    Public Sub SetReferenceJoinsTheSelectedFieldsWithoutATrailingSeparator()
        Dim settings As New TaskSettings()
        settings.ItemOptions.SpecificReferenceOption = SpecificReferenceOptionLevel.ListUrlOption

        Using form As New ReferenceSelection.ReferenceSelectionForm(settings, "http://src/sites/a/Lists/Contracts")
            form.AvailableFieldsListBox.Items.AddRange(New Object() {"Author", "Title", "Modified"})
            form.Show()
            Application.DoEvents()
            form.AvailableFieldsListBox.SetSelected(0, True)
            form.AvailableFieldsListBox.SetSelected(2, True)
            form.SetReferenceButton.PerformClick()

            Assert.Equal("Author;Title", form.ReferenceUrls)
        End Using
    End Sub

    <Fact>
    Public Sub GoKeepsTheTypedListUrlAndTheListOption()
        Dim settings As New TaskSettings()
        ' The level the grid button sets for a person column before it opens the form.
        settings.ItemOptions.SpecificReferenceOption = SpecificReferenceOptionLevel.Single
        ' The load's connection is refused here (request parity); its message is answered by this timer.
        Dim messageTimer As New Timer With {.Interval = 100}
        AddHandler messageTimer.Tick, Sub()
                                          For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                              open.Close()
                                          Next
                                      End Sub

        Using form As New ReferenceSelection.ReferenceSelectionForm(settings, "http://src/sites/a/Lists/Contracts")
            form.Show()
            Application.DoEvents()
            form.ListUrlRadioButton.Checked = True
            form.ListUrlTextBox.Text = "http://src/sites/a/Lists/Invoices"
            messageTimer.Start()
            form.GoButton.PerformClick()
            messageTimer.Dispose()

            Assert.True(form.ListUrlRadioButton.Checked)
            Assert.True(form.ListUrlPanel.Visible)
            Assert.Equal("http://src/sites/a/Lists/Invoices", form.ListUrlTextBox.Text)
        End Using
    End Sub

End Class
