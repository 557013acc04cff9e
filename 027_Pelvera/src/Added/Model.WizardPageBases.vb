' The wizard page base under the further names the other version's pages inherit
' (ReportData, Controls2, NroIQZ): each is 017's WizardFramework.WizardPageBase, with the page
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

Namespace NroIQZ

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
