' What the export template wizard's content page (ExportTemplateWizard\ContentSelectionPage) calls and no file holds.
Namespace CollectRequests

    ''' <summary>
    ''' The content page's "Add Task" dialog: the item selection dialog (Dialogs.SelectItemsDialog), handed the task and the
    ''' two connected webs and shown with ShowDialog(FindForm()) as ItemsExportView and ExportWizard\SiteSelectionPage show
    ''' it; the page then shows the task's item table, which the dialog fills on OK.
    ''' </summary>
    Public Class MappingDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.SelectItemsDialog

        Public Property MappingTask() As Pelvera.XPlica.Exporting.Model.TaskSettings
            Get
                Return Tasksettings
            End Get
            Set(ByVal value As Pelvera.XPlica.Exporting.Model.TaskSettings)
                Tasksettings = value
            End Set
        End Property

        ''' <summary>Set by the page on Load; the item selection dialog of this version has no mode that reads it.</summary>
        Public Property SingleColumnMapping() As Boolean

    End Class

End Namespace

Namespace Contracts

    ''' <summary>The content page's window handle on entering Load (the window update lock, as the other pages take it).</summary>
    Partial Public NotInheritable Class ComInterop

        Public Shared Function SetOwnerHandle(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

End Namespace

Namespace Logging

    Partial Public NotInheritable Class LogService

        Public Shared Function GetWriter() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Instance
        End Function

    End Class

End Namespace

Namespace ActivityLogReports

    Partial Public NotInheritable Class RequestContextFactory

        ''' <summary>The request parity the content page connects the task's sites with.</summary>
        Public Shared Function Create() As String
            Return GetContext()
        End Function

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class StatusEventArgs

        ''' <summary>The key the content page's run was started with (which site it connects).</summary>
        Public Function GetMessage() As String
            Return Key
        End Function

    End Class

End Namespace

Namespace Branding

    ''' <summary>The content page's message caption: the template wizard's product title (its string table).</summary>
    Friend NotInheritable Class ProductInfo

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Caption() As String
            Get
                Return ExportTemplateWizard.LicenseStrings.ProductTitle
            End Get
        End Property

    End Class

End Namespace
