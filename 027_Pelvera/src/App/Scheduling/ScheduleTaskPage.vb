' Designer-managed half of a wizard page form: it declares the page's controls and private fields
' and releases the designer component container on disposal.
Namespace App.Scheduling
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class ScheduleTaskPage
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit dispose with components created; finalizer
        ' calls skip it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblCategories As System.Windows.Forms.Label
    Friend WithEvents cbColor As System.Windows.Forms.ComboBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label

#Region "Fields"

    ''' <summary>
    ''' Unlike the WithEvents controls, this group box cannot have Handles clauses bound to it.
    ''' </summary>
    Private _noteGroup As System.Windows.Forms.GroupBox

    Private _selectName As String

    Private _connectAsUser As String

#End Region

End Class
End Namespace
