' App.Wizard.Strings2 members that App/Credentials/CheckOutOptionsPage and its designer call: each returns its own name
' as a placeholder (see App.Wizard.Strings2.vb).
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [CheckOutOptionsPageName]() As String
            Return NameOf([CheckOutOptionsPageName])
        End Function
        Public Shared Function [CheckOutPageDescription]() As String
            Return NameOf([CheckOutPageDescription])
        End Function
        Public Shared Function [CheckOutPageTitle]() As String
            Return NameOf([CheckOutPageTitle])
        End Function
        Public Shared Function [CheckedOutFirstRadioName]() As String
            Return NameOf([CheckedOutFirstRadioName])
        End Function
        Public Shared Function [CheckedOutFirstRadioText]() As String
            Return NameOf([CheckedOutFirstRadioText])
        End Function
        Public Shared Function [CheckedOutGroupName]() As String
            Return NameOf([CheckedOutGroupName])
        End Function
        Public Shared Function [CheckedOutGroupText]() As String
            Return NameOf([CheckedOutGroupText])
        End Function
        Public Shared Function [CheckedOutSecondRadioName]() As String
            Return NameOf([CheckedOutSecondRadioName])
        End Function
        Public Shared Function [CheckedOutSecondRadioText]() As String
            Return NameOf([CheckedOutSecondRadioText])
        End Function
        Public Shared Function [CheckedOutThirdRadioName]() As String
            Return NameOf([CheckedOutThirdRadioName])
        End Function
        Public Shared Function [CheckedOutThirdRadioText]() As String
            Return NameOf([CheckedOutThirdRadioText])
        End Function
        Public Shared Function [DateTimeKey]() As String
            Return NameOf([DateTimeKey])
        End Function
        Public Shared Function [DefaultFontName]() As String
            Return NameOf([DefaultFontName])
        End Function
        Public Shared Function [EditButtonName]() As String
            Return NameOf([EditButtonName])
        End Function
        Public Shared Function [EditButtonText]() As String
            Return NameOf([EditButtonText])
        End Function
        Public Shared Function [EditorDialogTitle]() As String
            Return NameOf([EditorDialogTitle])
        End Function
        Public Shared Function [EmptyFileNameText]() As String
            Return NameOf([EmptyFileNameText])
        End Function
        Public Shared Function [ExistingFileGroupName]() As String
            Return NameOf([ExistingFileGroupName])
        End Function
        Public Shared Function [ExistingFileGroupText]() As String
            Return NameOf([ExistingFileGroupText])
        End Function
        Public Shared Function [ExistingFileKeepRadioName]() As String
            Return NameOf([ExistingFileKeepRadioName])
        End Function
        Public Shared Function [ExistingFileKeepRadioText]() As String
            Return NameOf([ExistingFileKeepRadioText])
        End Function
        Public Shared Function [ExistingFileReplaceRadioName]() As String
            Return NameOf([ExistingFileReplaceRadioName])
        End Function
        Public Shared Function [ExistingFileReplaceRadioText]() As String
            Return NameOf([ExistingFileReplaceRadioText])
        End Function
        Public Shared Function [FileNameKey]() As String
            Return NameOf([FileNameKey])
        End Function
        Public Shared Function [HeadingLabelName]() As String
            Return NameOf([HeadingLabelName])
        End Function
        Public Shared Function [HeadingLabelText]() As String
            Return NameOf([HeadingLabelText])
        End Function
        Public Shared Function [InvalidReasonMessage]() As String
            Return NameOf([InvalidReasonMessage])
        End Function
        Public Shared Function [InvalidReasonTitle]() As String
            Return NameOf([InvalidReasonTitle])
        End Function
        Public Shared Function [MatchedSourceType]() As String
            Return NameOf([MatchedSourceType])
        End Function
        Public Shared Function [PromptOnCheckOutCheckBoxName]() As String
            Return NameOf([PromptOnCheckOutCheckBoxName])
        End Function
        Public Shared Function [PromptOnCheckOutCheckBoxTextKey]() As String
            Return NameOf([PromptOnCheckOutCheckBoxTextKey])
        End Function
        Public Shared Function [ReasonLabelName]() As String
            Return NameOf([ReasonLabelName])
        End Function
        Public Shared Function [ReasonLabelText]() As String
            Return NameOf([ReasonLabelText])
        End Function
        Public Shared Function [ReasonTextBoxName]() As String
            Return NameOf([ReasonTextBoxName])
        End Function
        Public Shared Function [ReasonTextBoxText]() As String
            Return NameOf([ReasonTextBoxText])
        End Function
        Public Shared Function [UserNameKey]() As String
            Return NameOf([UserNameKey])
        End Function

        Public Shared Function [MacroFieldTitle]() As String
            Return NameOf([MacroFieldTitle])
        End Function

    End Class
End Namespace
