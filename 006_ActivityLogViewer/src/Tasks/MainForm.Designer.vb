Namespace Tasks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form
    Implements Global.Core.IActivityLogView, Global.Core.IActivityLogFilter, Global.Core.IActionHost, Global.Core.IActivityLogDialog, Global.Pelvera.Windows.Application.UI.IProcessStatusUpdatable, RibbonLibrary.IActions

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
