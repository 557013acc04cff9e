Namespace Pelvera.XPlica.UIManagement.Dialogs

    ''' <summary>The answer of the settings copier confirmation dialog (written from the dialog, which sets each value).</summary>
    Public Enum SettingsCopierConfirmationType
        LeaveAsIs
        CopySettings
        MoveSettings
    End Enum

End Namespace

Namespace Pelvera.XPlica.UIManagement.Dialogs

    ''' <summary>The settings copier confirmation dialog's hidden texts (its designer reads them): placeholders, each its
    ''' own name.</summary>
    Friend NotInheritable Class EncodedStrings
        Public Shared Function [CloseButtonName]() As String
            Return NameOf([CloseButtonName])
        End Function
        Public Shared Function [CloseButtonText]() As String
            Return NameOf([CloseButtonText])
        End Function
        Public Shared Function [CopyButtonName]() As String
            Return NameOf([CopyButtonName])
        End Function
        Public Shared Function [CopyButtonText]() As String
            Return NameOf([CopyButtonText])
        End Function
        Public Shared Function [DialogName]() As String
            Return NameOf([DialogName])
        End Function
        Public Shared Function [DialogText]() As String
            Return NameOf([DialogText])
        End Function
        Public Shared Function [MoveButtonName]() As String
            Return NameOf([MoveButtonName])
        End Function
        Public Shared Function [MoveButtonText]() As String
            Return NameOf([MoveButtonText])
        End Function
        Public Shared Function [QueryLabelName]() As String
            Return NameOf([QueryLabelName])
        End Function
        Public Shared Function [QueryLabelTextKey]() As String
            Return NameOf([QueryLabelTextKey])
        End Function
        Public Shared Function [QueryTypePictureBoxName]() As String
            Return NameOf([QueryTypePictureBoxName])
        End Function
    End Class

End Namespace
