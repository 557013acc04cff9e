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

End Class
