Namespace ActivityLogExport
    Partial Class MappingSettingsForm
        Inherits System.Windows.Forms.Form

    End Class
End Namespace
