Imports System.ComponentModel
Imports System.Windows.Forms

Namespace WizardViews

''' <summary>
''' The page base's title, description, message and button-refresh members under the names other
''' versions of the pages use: each hands on to the FormView member it stands for.
''' </summary>
Partial Public Class WizardPageBase

    ''' <summary>
    ''' The page's banner title (FormView.Title).
    ''' </summary>
    <Browsable(False)>
    Public Property HeaderText() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner title (FormView.Title).
    ''' </summary>
    <Browsable(False)>
    Public Property PageTitle() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner description (FormView.Description).
    ''' </summary>
    <Browsable(False)>
    Public Property ViewDesc() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner description (FormView.Description).
    ''' </summary>
    <Browsable(False)>
    Public Property Subtitle() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner title, as SetHeading.
    ''' </summary>
    Public Sub SetHeaderText(ByVal headerText As String)
        SetHeading(headerText)
    End Sub

    ''' <summary>
    ''' Whether ShowMessage marks the control with the page's error icon besides showing the message.
    ''' </summary>
    <Browsable(False)>
    Public Property ErrorProviderAvailable() As Boolean = True

    ''' <summary>
    ''' Shows a validation message for a control (FormView.ShowErrorMessage); without the error
    ''' provider only the message box is shown; nothing during a quiet recheck (ValidateView(False)).
    ''' </summary>
    Protected Sub ShowMessage(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        If QuietCheck Then Return
        If ErrorProviderAvailable Then
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        Else
            If caption = String.Empty Then caption = targetControl.FindForm.Text
            MessageBox.Show(message, caption, buttons, icon)
        End If
    End Sub

    ''' <summary>
    ''' Asks the navigator to read this page's button flags again.
    ''' </summary>
    Protected Sub RefreshButtons()
        If Navigator IsNot Nothing Then
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    ''' <summary>
    ''' The page's state changed: its buttons are read again (RefreshButtons).
    ''' </summary>
    Protected Sub NotifyStateChanged()
        RefreshButtons()
    End Sub

    ''' <summary>
    ''' Rechecks the page's input without leaving error marks (ValidateView) and refreshes its buttons.
    ''' </summary>
    Protected Function IsValid() As Boolean
        Dim valid As Boolean = ValidateView(False)
        RefreshButtons()
        Return valid
    End Function

    ''' <summary>
    ''' The page's banner title (FormView.Title).
    ''' </summary>
    <Browsable(False)>
    Public Property ViewTitle() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner title (FormView.Title).
    ''' </summary>
    <Browsable(False)>
    Public Property TitleBar() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner description (FormView.Description).
    ''' </summary>
    <Browsable(False)>
    Public Property PageDescription() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

    ''' <summary>
    ''' The page's banner title, as SetHeading.
    ''' </summary>
    Public Sub SetViewText(ByVal viewText As String)
        SetHeading(viewText)
    End Sub

    ''' <summary>
    ''' ShowMessage under the other pages' names.
    ''' </summary>
    Protected Sub ShowMessageBox(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ShowMessage(targetControl, message, caption, buttons, icon)
    End Sub

    Protected Sub ShowValidationMessage(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ShowMessage(targetControl, message, caption, buttons, icon)
    End Sub

    Protected Sub ShowBalloonMessage(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ShowMessage(targetControl, message, caption, buttons, icon)
    End Sub

    ''' <summary>
    ''' ShowMessage with the caption before the message, as its callers pass them.
    ''' </summary>
    Protected Sub ShowVisualAssistance(ByVal targetControl As Control, ByVal caption As String, ByVal message As String, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ShowMessage(targetControl, message, caption, buttons, icon)
    End Sub

    ''' <summary>
    ''' RefreshButtons under the other pages' names.
    ''' </summary>
    Protected Sub UpdateNavigation()
        RefreshButtons()
    End Sub

    Protected Sub RenderNavigationButtonState()
        RefreshButtons()
    End Sub

    ''' <summary>
    ''' The resource key of the page's banner image, as the page designers set it.
    ''' </summary>
    <Browsable(False)>
    Public Property ImageKey() As String

End Class

End Namespace
