' The names the file options page (App/Export/Forms/FileOptionsPage.vb) reads bare and that no file of the first
' commit holds: the characters a file name can't hold and the macro delimiters (real characters, as their names
' say), and its texts, macro names, sample values and log names, which are missing string-table members and
' return their own names (the program's texts are not in the first commit).
Namespace App.Export.Forms

Partial Friend Class FileOptionsPage

    Private Const m_BackSlashCharacter As String = "\"
    Private Const m_ForwardSlashCharacter As String = "/"
    Private Const m_DoubleQuotesCharacter As String = """"
    Private Const m_AsteriskCharacter As String = "*"
    Private Const m_ColonCharacter As String = ":"
    Private Const m_QuestionMarkCharacter As String = "?"
    Private Const m_LeftAngularBracketCharacter As String = "<"
    Private Const m_RightAngularBracketCharacter As String = ">"
    Private Const m_PipeCharacter As String = "|"
    Private Const m_FullStopCharacter As String = "."
    Private Const m_OpeningCurlyBrace As String = "{"
    Private Const m_ClosingCurlyBrace As String = "}"
    Private Const OpeningCurlyBraceCharacter As String = m_OpeningCurlyBrace
    Private Const ClosingCurlyBraceCharacter As String = m_ClosingCurlyBrace
    ''' <summary>The characters a file name can't hold, which the macro dialog refuses.</summary>
    Private Const m_PresentIllegalFileCharacters As String = "\/:*?""<>|"
    Private Const m_ReservedMacroCharacter As String = NameOf(m_ReservedMacroCharacter)

    Private Const m_DefaultNewFileNameValue As String = m_OpeningCurlyBrace & NameOf(m_DefaultNewFileNameValue) & m_ClosingCurlyBrace
    Private Const m_EmptyMaskMsg As String = NameOf(m_EmptyMaskMsg)
    Private Const m_EmptyMaskErrorMsg As String = NameOf(m_EmptyMaskErrorMsg)
    Private Const m_InformationMsgTitle As String = NameOf(m_InformationMsgTitle)
    Private Const m_InvalidTextInTheFileMaskTextbox As String = NameOf(m_InvalidTextInTheFileMaskTextbox) & " {0}"
    Private Const m_SpecialCharacters As String = m_PresentIllegalFileCharacters
    Private Const m_InvalidInputForFileMaskTextBox As String = NameOf(m_InvalidInputForFileMaskTextBox)
    Private Const m_EmptyMaskWithoutSpecialCharacters As String = NameOf(m_EmptyMaskWithoutSpecialCharacters)
    Private Const m_GivenUserDisplayNameMacroSupport As String = NameOf(m_GivenUserDisplayNameMacroSupport)

    Private Const SharePointListNameMacroConstant As String = NameOf(SharePointListNameMacroConstant)
    Private Const NamedTask As String = NameOf(NamedTask)
    Private Const CurrentDateAndTimeMacroConstant As String = NameOf(CurrentDateAndTimeMacroConstant)
    Private Const UserNameMacroConstant As String = NameOf(UserNameMacroConstant)
    Private Const FirstItemCreatedDateTimeMacroConstant As String = NameOf(FirstItemCreatedDateTimeMacroConstant)
    Private Const CurrentItemCreatedDateTimeMacroConstant As String = NameOf(CurrentItemCreatedDateTimeMacroConstant)
    Private Const ReportIdMacroConstant As String = NameOf(ReportIdMacroConstant)
    Private Const DefaultNewReportIdentificationNumber As String = NameOf(DefaultNewReportIdentificationNumber)
    Private Const FileNumberMacroConstant As String = NameOf(FileNumberMacroConstant)
    Private Const DefaultNewReportFileNumber As String = NameOf(DefaultNewReportFileNumber)
    Private Const CurrentListCreatedDateMacroConstant As String = NameOf(CurrentListCreatedDateMacroConstant)
    ''' <summary>The metadata file format that has no sheets (015's sheet macros are offered for the others).</summary>
    Private Shared ReadOnly WorkbookTypeColumnConstant As String = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV.ToString()
    Private Const SheetNumberMacroConstant As String = NameOf(SheetNumberMacroConstant)
    Private Const SheetNumberDefaultValue As String = NameOf(SheetNumberDefaultValue)
    Private Const SheetName As String = NameOf(SheetName)
    Private Const SheetNameDefaultValue As String = NameOf(SheetNameDefaultValue)
    Private Const CurrentListNameMacroConstant As String = NameOf(CurrentListNameMacroConstant)
    Private Const SimpleDataWorkSheetName As String = NameOf(SimpleDataWorkSheetName)
    Private Const SimpleDataWorkSheetNameDefaultValue As String = NameOf(SimpleDataWorkSheetNameDefaultValue)
    Private Const WorkSheetTitleMacroConstant As String = NameOf(WorkSheetTitleMacroConstant)
    Private Const WorkSheetTitleDefaultValue As String = NameOf(WorkSheetTitleDefaultValue)
    Private Const FileMaskMacroFormTitle As String = NameOf(FileMaskMacroFormTitle)
    Private Const MacroCaption As String = NameOf(MacroCaption)
    ''' <summary>The format of the date samples (the program's date and time format).</summary>
    Private Shared ReadOnly DefaultDateFormat As String = AppEnvironment.AppPaths.DateTimeFormat()

    Private Const ServicesNamespaceName As String = NameOf(ServicesNamespaceName)
    Private Const ValidateMaskTextBoxTextMethodName As String = NameOf(ValidateMaskTextBoxTextMethodName)
    Private Const ViewsNamespaceName As String = NameOf(ViewsNamespaceName)
    Private Const showAlternateFileNameMaskButtonClickMethodName As String = NameOf(showAlternateFileNameMaskButtonClickMethodName)

    ''' <summary>The page's error state as the designer sets it (nothing reads it).</summary>
    Public Property ErrorState As String

End Class

End Namespace
