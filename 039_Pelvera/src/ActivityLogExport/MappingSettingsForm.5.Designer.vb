Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingSettingsForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
