' SourceModels.WizardContext: the context that the other version's import wizard hands to each
' of its pages (App/Credentials, PageSets/DocumentSourceWizard, Dialogs/FileBrowserForm).
' The pages read it as an ApplicationHost.DocumentWithMacro (CheckOutOptionsPage, ExistingFileSettingsPage,
' DocumentStatusPanel). Members are added as the pages that use them come into the build.
Namespace SourceModels

    Public Class WizardContext
        Inherits ApplicationHost.DocumentWithMacro

        Private ReadOnly _profileData As New CheckOutSettings()

        ''' <summary>The existing-file and checked-out-file settings of the wizard's task.</summary>
        Public ReadOnly Property ProfileData() As CheckOutSettings
            Get
                Return _profileData
            End Get
        End Property

        ''' <summary>The task's settings can't be changed (the pages show them disabled).</summary>
        Public Property IsLocked() As Boolean

        Private ReadOnly _credentials As New ContextCredentials()

        ''' <summary>The account the task works under (CredentialsPage).</summary>
        Public Function GetCredentials() As ContextCredentials
            Return _credentials
        End Function

    End Class

    ''' <summary>
    ''' The account of a wizard's task: the permissions inherited, or a stored profile's user name.
    ''' </summary>
    Public Class ContextCredentials

        Private _inheritCredentials As Boolean = True
        Private _userName As String = String.Empty
        Private _useCredentials As Boolean

        Public Function InheritCredentials() As Boolean
            Return _inheritCredentials
        End Function

        Public Sub SetInheritCredentials(ByVal value As Boolean)
            _inheritCredentials = value
        End Sub

        Public Function UserName() As String
            Return _userName
        End Function

        Public Function GetUserName() As String
            Return _userName
        End Function

        Public Sub SetUserName(ByVal value As String)
            _userName = value
        End Sub

        Public Function UseCredentials() As Boolean
            Return _useCredentials
        End Function

        Public Sub SetUseCredentials(ByVal value As Boolean)
            _useCredentials = value
        End Sub

    End Class

    ''' <summary>The wizard that shows the pages: its context, and the page whose change marks it changed.</summary>
    Public Interface WizardHost
        Function GetContext() As WizardContext
        Sub SetDirty(ByVal page As Object)
    End Interface

End Namespace
