' The dialogs that the export wizard pages in App\Export\Ui open from App.Levels, declared nowhere: the stored
' credential profiles' manager that the credential pages open to add a profile (and then read the profile list
' again) is MetadataViewer's ProfileManagerForm; the preview of the task's export items that the metadata source
' page configures (RowCount, ExportItems) is the data file viewer in its export items mode.
Namespace App.Levels

    Public Class HelpDialog
        Inherits MetadataViewer.ProfileManagerForm
    End Class

    Public Class ConfigureDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.DataFileViewerDialog

        Public Property ExportItems() As Pelvera.XPlica.Exporting.Model.ExportItemsDataFile
            Get
                Return TryCast(DataFilePageReader, Pelvera.XPlica.Exporting.Model.ExportItemsDataFile)
            End Get
            Set(ByVal value As Pelvera.XPlica.Exporting.Model.ExportItemsDataFile)
                DataFilePageReader = value
                ExportItemsMode = True
            End Set
        End Property
    End Class

End Namespace
