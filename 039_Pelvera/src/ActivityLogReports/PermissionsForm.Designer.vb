Namespace ActivityLogReports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PermissionsForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
