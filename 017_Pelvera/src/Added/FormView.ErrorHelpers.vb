' The wizard view's error helpers under the names that the list updater's views call (missing from the first
' commit): each shows the message beside the control as FormView.ShowErrorMessage does, or clears the marks
' as ClearError does; SetFocus gives the view the focus back after a message.
Namespace Pelvera.Windows.Application.UI

    Partial Public Class FormView

        Protected Sub ShowControlError(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        End Sub

        Protected Sub SetErrorMessage(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        End Sub

        Protected Sub ShowFieldError(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        End Sub

        Protected Sub ClearFieldErrors()
            ClearError()
        End Sub

        Protected Sub SetFocus()
            Me.Focus()
        End Sub

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class WizardPageBase

        ''' <summary>
        ''' The page's banner description (FormView.Description) under the name that the list updater's
        ''' schedule pages set.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public Property HeaderDescription() As String
            Get
                Return Description
            End Get
            Set(ByVal value As String)
                Description = value
            End Set
        End Property

    End Class

End Namespace

' The error-log source under the name that 022's AllListUpdatingWizard/ExportTaskSettingsView writes with (declared in no
' file): the product's short name, the source the other pages log under.
Namespace Pelvera.Windows.Application.Usage

    Partial Public Class Product

        Public Shared ReadOnly Property DefaultErrorSource() As String
            Get
                Return ShortName
            End Get
        End Property

    End Class

End Namespace

' The navigator base members under the names that 022's other-version navigators (DocKitTaskNavigation) read:
' ListItems is the step order (ViewNames), FormViewsHash the created views (ViewContainer).
Namespace Pelvera.Windows.Application.UI

    Partial Public Class NavigatorBase

        Protected ReadOnly Property ListItems() As LinkedList(Of String)
            Get
                Return ViewNames
            End Get
        End Property

        Protected ReadOnly Property FormViewsHash() As Dictionary(Of String, IView)
            Get
                Return ViewContainer
            End Get
        End Property

    End Class

End Namespace
