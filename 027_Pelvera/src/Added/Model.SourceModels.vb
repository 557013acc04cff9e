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

    End Class

End Namespace
