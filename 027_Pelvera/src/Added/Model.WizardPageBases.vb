' The wizard page base under the further names the other version's pages inherit
' (ReportData, Controls2, SharedControls): each is 017's WizardFramework.WizardPageBase, with the page
' lifecycle (UpdateView, DoesPageContainValidData, Update) those pages override.
Namespace ReportData

    Public Class WizardPageBase
        Inherits WizardFramework.WizardPageBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub

        ''' <summary>The wizard context the page reads and writes (given to the page's constructor).</summary>
        Protected Property Context() As SourceModels.WizardContext

        ''' <summary>Marks the page changed or unchanged (IsDirty).</summary>
        Protected Sub SetDirty(ByVal value As Boolean)
            IsDirty = value
        End Sub

        ''' <summary>Shows a validation message at a control (ShowMessage).</summary>
        Protected Sub ShowValidationError(ByVal targetControl As System.Windows.Forms.Control, ByVal message As String)
            ShowMessage(targetControl, message)
        End Sub

        ''' <summary>Clears the shown validation mark (ClearError).</summary>
        Protected Sub ClearValidationError()
            ClearError()
        End Sub

        ''' <summary>Clears the validation mark shown at a control.</summary>
        Protected Sub ClearValidationError(ByVal targetControl As System.Windows.Forms.Control)
            ClearError()
        End Sub

        ''' <summary>Marks the page changed or unchanged (SetDirty).</summary>
        Protected Sub SetModified(ByVal value As Boolean)
            SetDirty(value)
        End Sub

        ''' <summary>The page's banner title (ViewTitle).</summary>
        Protected Sub SetPageTitle(ByVal title As String)
            ViewTitle = title
        End Sub

        ''' <summary>The page's banner description (PageDescription).</summary>
        Protected Sub SetPageDescription(ByVal description As String)
            PageDescription = description
        End Sub

        ''' <summary>The wizard that shows the page (the navigator that shows it: its Wizard, a page set; else its Navigator).</summary>
        Protected Function GetWizard() As SourceModels.WizardHost
            If TypeOf Wizard Is SourceModels.WizardHost Then Return DirectCast(Wizard, SourceModels.WizardHost)
            Return CType(Navigator, SourceModels.WizardHost)
        End Function

    End Class

End Namespace

Namespace Controls2

    Public Class WizardPageBase
        Inherits WizardFramework.WizardPageBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub

    End Class

End Namespace

Namespace SharedControls

    Public Class WizardPageBase
        Inherits WizardFramework.WizardPageBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub

    End Class

End Namespace
