Namespace Pelvera.DocKIT.UIManagement.Dialogs

    ''' <summary>
    ''' Specifies the type of confirmation to be done while copying settings from source to target.
    ''' </summary>
    Public Enum SettingsCopierConfirmationType

        ''' <summary>
        ''' No need of any confirmation.
        ''' </summary>
        LeaveAsIs

        ''' <summary>
        ''' Source settings will be copied to target.
        ''' </summary>
        CopySettings

        ''' <summary>
        ''' Source settings will be moved to target.
        ''' </summary>
        MoveSettings

    End Enum

End Namespace
