Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataMappingForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
