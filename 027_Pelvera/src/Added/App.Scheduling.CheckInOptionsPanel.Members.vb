' What the other-version check-in options panel (App/Scheduling/CheckInOptionsPanel; the same panel as App/Credentials/
' DocumentStatusPanel on another model) calls under hashed names and no file holds, joined to 010's task model member for
' member as its built twin (Wizard/Pages/DocumentStatusPage) reads the same options:
' - GetFileOptions = the task's file options (010's FileOptions; FileOptionsAccessor: GetDocumentStatus / SetDocumentStatus = DocumentStatus read /
'   written); App2.FileSettingsTypes = FileOptions (its nested option enums, which MappingWizard/ReportBuilder reads too);
' - the lock of the status choice (IsReImport) = IsTaskReimport; ITaskSettings.GetTaskName = the task's name
'   and GetSite().GetDomainUserName = the site account's user (the two macro fields the twin offers);
' - the panel's own MarkChanged = IsDirty.
Namespace App.Scheduling

    Partial Class CheckInOptionsPanel
        Private Sub MarkChanged(ByVal value As Boolean)
            IsDirty = value
        End Sub
    End Class

    ''' <summary>The task's file options as the panel reads and writes its document status.</summary>
    Public Class FileOptionsAccessor
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.FileOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.FileOptions)
            _options = options
        End Sub

        Public Function GetDocumentStatus() As Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions
            Return _options.DocumentStatus
        End Function

        Public Sub SetDocumentStatus(ByVal value As Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions)
            _options.DocumentStatus = value
        End Sub
    End Class

End Namespace

Namespace App2

    ''' <summary>010's file options under the other version's name (its nested option enums).</summary>
    Public Class FileSettingsTypes
        Inherits Pelvera.Dockit.Importing.Model.FileOptions
    End Class

    Partial Public Class TaskSettings2
        Implements Contracts.ITaskNameSource

        Public Function GetFileOptions() As App.Scheduling.FileOptionsAccessor
            Return New App.Scheduling.FileOptionsAccessor(FileOptions)
        End Function

        Public Function GetTaskName() As String Implements Contracts.ITaskNameSource.GetTaskName
            Return TaskName
        End Function

        Public Function GetSite() As SiteAccount
            Return New SiteAccount(Me)
        End Function
    End Class

    Partial Public Class SiteAccount
        Public Function GetDomainUserName() As String
            Return _site.DomainUserName
        End Function
    End Class

End Namespace

Namespace Contracts

    Public Interface ITaskNameSource
        Function GetTaskName() As String
    End Interface

    Partial Public Interface ITaskSettings
        Inherits ITaskNameSource
    End Interface

End Namespace
