' What the list exporter's folder page (App.Export.Forms.ExportFolderSettingsPage) calls under names no file holds:
' its string resources and macro names (missing string-table members: each returns its own name), the window-redraw
' lock (AppEnvironment.NativeHandles) and the task's kind.
Namespace Pelvera.SPListX.Resources

    ''' <summary>The folder macros and their sample values.</summary>
    Friend NotInheritable Class MacroFormat
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property ExampleYear As String = NameOf(ExampleYear)
        Public Shared ReadOnly Property ExampleMonth As String = NameOf(ExampleMonth)
        Public Shared ReadOnly Property ExampleTaskName As String = NameOf(ExampleTaskName)
        Public Shared ReadOnly Property ExampleDate As String = NameOf(ExampleDate)
        Public Shared ReadOnly Property ExampleDateTime As String = NameOf(ExampleDateTime)
        Public Shared ReadOnly Property ExampleSourceLocation As String = NameOf(ExampleSourceLocation)
        Public Shared ReadOnly Property SubscriberID As String = NameOf(SubscriberID)
        Public Shared ReadOnly Property CreatedDate As String = NameOf(CreatedDate)
        Public Shared ReadOnly Property CreatedDateTime As String = NameOf(CreatedDateTime)
        Public Shared ReadOnly Property CurrentTime As String = NameOf(CurrentTime)
        Public Shared ReadOnly Property TaskName As String = NameOf(TaskName)
        Public Shared ReadOnly Property CreatedYear As String = NameOf(CreatedYear)
        Public Shared ReadOnly Property CreatedMonth As String = NameOf(CreatedMonth)
        Public Shared ReadOnly Property SecurityRoleDisplayMacro As String = NameOf(SecurityRoleDisplayMacro)
        Public Shared ReadOnly Property SecurityRoleNameMacro As String = NameOf(SecurityRoleNameMacro)
    End Class

    ''' <summary>The macro names the folder page offers (List.ConstFields).</summary>
    Friend NotInheritable Class List
        Private Sub New()
        End Sub
        Friend NotInheritable Class ConstFields
            Private Sub New()
            End Sub
            Public Const CREATED_YEAR As String = NameOf(CREATED_YEAR)
            Public Const CREATED_MONTH As String = NameOf(CREATED_MONTH)
            Public Const TASK_NAME As String = NameOf(TASK_NAME)
            Public Const CURRENT_TIME As String = NameOf(CURRENT_TIME)
            Public Const CREATION_DATE As String = NameOf(CREATION_DATE)
            Public Const CREATION_DATE_TIME As String = NameOf(CREATION_DATE_TIME)
            Public Const DLGM_SRC_LOC As String = NameOf(DLGM_SRC_LOC)
            Public Const SECURITYROLE_NAME As String = NameOf(SECURITYROLE_NAME)
            Public Const SECURITYROLE_DISPLAY As String = NameOf(SECURITYROLE_DISPLAY)
        End Class
    End Class

    Friend NotInheritable Class MessageBoxFormatStrings
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property InvalidFolderFormat As String = NameOf(InvalidFolderFormat)
    End Class

    Friend NotInheritable Class CaptionText
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property SearchFolderName As String = NameOf(SearchFolderName)
    End Class

End Namespace

Namespace Pelvera.SPListX.Exporting

    Friend NotInheritable Class Resources
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property FolderOptions As String = NameOf(FolderOptions)
        Public Shared ReadOnly Property AttachmentFolderNamePatternGenerationFailure As String = NameOf(AttachmentFolderNamePatternGenerationFailure)
        Public Shared ReadOnly Property ErrorMessage_InvalidSearchFolderName As String = NameOf(ErrorMessage_InvalidSearchFolderName)
        Public Shared ReadOnly Property AttachmentFolderNamePatternInvalidChars As String = NameOf(AttachmentFolderNamePatternInvalidChars)
        Public Shared ReadOnly Property MessageBox_Title As String = NameOf(MessageBox_Title)
    End Class

End Namespace

Namespace App.Resources

    ''' <summary>The folder page's texts (App.Resources.*).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module FolderOptionsText
        Public ReadOnly Property DefineAttachmentFolderNaming As String = NameOf(DefineAttachmentFolderNaming)
        Public ReadOnly Property DefineSearchFolderNaming As String = NameOf(DefineSearchFolderNaming)
        Public ReadOnly Property AttachmentFolderTagTitleDefineToolText As String = NameOf(AttachmentFolderTagTitleDefineToolText)
        Public ReadOnly Property SearchFolderTagTitleDefineToolText As String = NameOf(SearchFolderTagTitleDefineToolText)
        Public ReadOnly Property ErrorLogCategory_View As String = NameOf(ErrorLogCategory_View)
        Public ReadOnly Property PropName_ExportTask As String = NameOf(PropName_ExportTask)
        Public ReadOnly Property PropName_FolderView As String = NameOf(PropName_FolderView)
        Public ReadOnly Property Log_ExportTaskSavingError As String = NameOf(Log_ExportTaskSavingError)
        Public ReadOnly Property DefaultAttachmentFolderNaming As String = NameOf(DefaultAttachmentFolderNaming)
        Public ReadOnly Property DefaultSearchFolderNaming As String = NameOf(DefaultSearchFolderNaming)
    End Module

End Namespace

Namespace AppEnvironment

    ''' <summary>The window-redraw lock under the name the folder page calls (AppCore.NativeMethods).</summary>
    Friend NotInheritable Class NativeHandles
        Private Sub New()
        End Sub
        ''' <summary>Locks the window's redrawing while the page loads; IntPtr.Zero releases it.</summary>
        Public Shared Sub SetActiveHandle(ByVal windowHandle As IntPtr)
            AppCore.NativeMethods.SetThreadExecutionState(windowHandle)
        End Sub
        ''' <summary>The same lock under the name the file options page calls (ExportOptionsPage).</summary>
        Public Shared Sub InhibitRedraw(ByVal windowHandle As IntPtr)
            SetActiveHandle(windowHandle)
        End Sub
        ''' <summary>The same lock under the name the search export page calls.</summary>
        Public Shared Sub LockWindowUpdate(ByVal windowHandle As IntPtr)
            SetActiveHandle(windowHandle)
        End Sub
        ''' <summary>The same lock under the name the export-items page calls.</summary>
        Public Shared Sub SetOwnerHandle(ByVal windowHandle As IntPtr)
            SetActiveHandle(windowHandle)
        End Sub
    End Class

End Namespace

Namespace App.Export.Forms

    Partial Friend Class ExportFolderSettingsPage

        ''' <summary>After the attachment mask changes, its folder controls are prepared again (PrepareFolderSearchCriteria).</summary>
        Private Sub ParseAndPrepareFolderMacroValues()
            PrepareFolderSearchCriteria()
        End Sub

    End Class

End Namespace
