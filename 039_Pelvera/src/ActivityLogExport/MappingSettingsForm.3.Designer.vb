Namespace ActivityLogExport
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class MappingSettingsForm
        Inherits System.Windows.Forms.Form

    End Class
End Namespace
