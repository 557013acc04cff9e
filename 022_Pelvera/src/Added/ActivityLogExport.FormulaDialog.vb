' What the formula dialog (ActivityLogExport/FormulaDialog) names and no file of the first commit holds: its editor
' SharedControls.FormulaTextEditor, 020's formula editor (ActivityViews.FormulaEditor) under that name, and its string table
' AdvGridStringResources_Responder (each member returns its own name, a placeholder).
Namespace SharedControls

    Public Class FormulaTextEditor
        Inherits ActivityViews.FormulaEditor
    End Class

End Namespace

Namespace ActivityLogExport

    Friend NotInheritable Class AdvGridStringResources_Responder
        Friend Shared ReadOnly Property [BracketCountMismatch] As String
            Get
                Return NameOf([BracketCountMismatch])
            End Get
        End Property
        Friend Shared ReadOnly Property [CloseParan] As String
            Get
                Return NameOf([CloseParan])
            End Get
        End Property
        Friend Shared ReadOnly Property [ColumnNameBeginChar] As String
            Get
                Return NameOf([ColumnNameBeginChar])
            End Get
        End Property
        Friend Shared ReadOnly Property [ColumnNameEndChar] As String
            Get
                Return NameOf([ColumnNameEndChar])
            End Get
        End Property
        Friend Shared ReadOnly Property [CommaNewLine] As String
            Get
                Return NameOf([CommaNewLine])
            End Get
        End Property
        Friend Shared ReadOnly Property [Comparison_RequiredPart1] As String
            Get
                Return NameOf([Comparison_RequiredPart1])
            End Get
        End Property
        Friend Shared ReadOnly Property [Comparison_RequiredPart2] As String
            Get
                Return NameOf([Comparison_RequiredPart2])
            End Get
        End Property
        Friend Shared ReadOnly Property [Comparison_SameThreeOption1] As String
            Get
                Return NameOf([Comparison_SameThreeOption1])
            End Get
        End Property
        Friend Shared ReadOnly Property [Comparison_SameThreeOption2] As String
            Get
                Return NameOf([Comparison_SameThreeOption2])
            End Get
        End Property
        Friend Shared ReadOnly Property [Comparison_SameThreeOption3] As String
            Get
                Return NameOf([Comparison_SameThreeOption3])
            End Get
        End Property
        Friend Shared ReadOnly Property [ConcatenateMethod] As String
            Get
                Return NameOf([ConcatenateMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [DBracketBeginChar] As String
            Get
                Return NameOf([DBracketBeginChar])
            End Get
        End Property
        Friend Shared ReadOnly Property [DBracketBeginReplaceChar] As String
            Get
                Return NameOf([DBracketBeginReplaceChar])
            End Get
        End Property
        Friend Shared ReadOnly Property [DBracketEndChar] As String
            Get
                Return NameOf([DBracketEndChar])
            End Get
        End Property
        Friend Shared ReadOnly Property [DBracketEndReplaceChar] As String
            Get
                Return NameOf([DBracketEndReplaceChar])
            End Get
        End Property
        Friend Shared ReadOnly Property [EmptyFormulaLine] As String
            Get
                Return NameOf([EmptyFormulaLine])
            End Get
        End Property
        Friend Shared ReadOnly Property [Equal] As String
            Get
                Return NameOf([Equal])
            End Get
        End Property
        Friend Shared ReadOnly Property [ErrorWord] As String
            Get
                Return NameOf([ErrorWord])
            End Get
        End Property
        Friend Shared ReadOnly Property [ErrorWordnoQuotes] As String
            Get
                Return NameOf([ErrorWordnoQuotes])
            End Get
        End Property
        Friend Shared ReadOnly Property [FormulaExamples] As String
            Get
                Return NameOf([FormulaExamples])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetDateDiffMethod] As String
            Get
                Return NameOf([GetDateDiffMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetDayMethod] As String
            Get
                Return NameOf([GetDayMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetFolderNameMethod] As String
            Get
                Return NameOf([GetFolderNameMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetMonthMethod] As String
            Get
                Return NameOf([GetMonthMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetStringMethod] As String
            Get
                Return NameOf([GetStringMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetTimeMethod] As String
            Get
                Return NameOf([GetTimeMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [GetYearMethod] As String
            Get
                Return NameOf([GetYearMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [IfMethod] As String
            Get
                Return NameOf([IfMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [IntegerParamExpected] As String
            Get
                Return NameOf([IntegerParamExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [InvalidFormulaTitle] As String
            Get
                Return NameOf([InvalidFormulaTitle])
            End Get
        End Property
        Friend Shared ReadOnly Property [InvalidOnlyLimitedParamValue] As String
            Get
                Return NameOf([InvalidOnlyLimitedParamValue])
            End Get
        End Property
        Friend Shared ReadOnly Property [InvalidOperatorType] As String
            Get
                Return NameOf([InvalidOperatorType])
            End Get
        End Property
        Friend Shared ReadOnly Property [LTrimMethod] As String
            Get
                Return NameOf([LTrimMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [LTrimMethodText] As String
            Get
                Return NameOf([LTrimMethodText])
            End Get
        End Property
        Friend Shared ReadOnly Property [LeftMethod] As String
            Get
                Return NameOf([LeftMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [MethodParamMis] As String
            Get
                Return NameOf([MethodParamMis])
            End Get
        End Property
        Friend Shared ReadOnly Property [MissingBracketsOrParantheses] As String
            Get
                Return NameOf([MissingBracketsOrParantheses])
            End Get
        End Property
        Friend Shared ReadOnly Property [MissingReplaceValue] As String
            Get
                Return NameOf([MissingReplaceValue])
            End Get
        End Property
        Friend Shared ReadOnly Property [MissingSpaceAfterTextItem] As String
            Get
                Return NameOf([MissingSpaceAfterTextItem])
            End Get
        End Property
        Friend Shared ReadOnly Property [MissingSpaceBetweenMethodAndColumn] As String
            Get
                Return NameOf([MissingSpaceBetweenMethodAndColumn])
            End Get
        End Property
        Friend Shared ReadOnly Property [MissinngFormulaBeginMark] As String
            Get
                Return NameOf([MissinngFormulaBeginMark])
            End Get
        End Property
        Friend Shared ReadOnly Property [MonthFormatExpected] As String
            Get
                Return NameOf([MonthFormatExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [MonthFormatMessage] As String
            Get
                Return NameOf([MonthFormatMessage])
            End Get
        End Property
        Friend Shared ReadOnly Property [MonthFormatOption1] As String
            Get
                Return NameOf([MonthFormatOption1])
            End Get
        End Property
        Friend Shared ReadOnly Property [MonthFormatOption2] As String
            Get
                Return NameOf([MonthFormatOption2])
            End Get
        End Property
        Friend Shared ReadOnly Property [MonthFormatOption3] As String
            Get
                Return NameOf([MonthFormatOption3])
            End Get
        End Property
        Friend Shared ReadOnly Property [OperatorTypeExpected] As String
            Get
                Return NameOf([OperatorTypeExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [ParamsInvalid] As String
            Get
                Return NameOf([ParamsInvalid])
            End Get
        End Property
        Friend Shared ReadOnly Property [ParamsMissing] As String
            Get
                Return NameOf([ParamsMissing])
            End Get
        End Property
        Friend Shared ReadOnly Property [ParantheseEnd] As String
            Get
                Return NameOf([ParantheseEnd])
            End Get
        End Property
        Friend Shared ReadOnly Property [ParantheseStart] As String
            Get
                Return NameOf([ParantheseStart])
            End Get
        End Property
        Friend Shared ReadOnly Property [RTrimMethod] As String
            Get
                Return NameOf([RTrimMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [RTrimMethodText] As String
            Get
                Return NameOf([RTrimMethodText])
            End Get
        End Property
        Friend Shared ReadOnly Property [RegexPatternExpected] As String
            Get
                Return NameOf([RegexPatternExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [RegexPatternMessage] As String
            Get
                Return NameOf([RegexPatternMessage])
            End Get
        End Property
        Friend Shared ReadOnly Property [ReplaceValueExpected] As String
            Get
                Return NameOf([ReplaceValueExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [RightMethod] As String
            Get
                Return NameOf([RightMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [SplitMethod] As String
            Get
                Return NameOf([SplitMethod])
            End Get
        End Property
        Friend Shared ReadOnly Property [TextItem] As String
            Get
                Return NameOf([TextItem])
            End Get
        End Property
        Friend Shared ReadOnly Property [TextItemNotEnclosed] As String
            Get
                Return NameOf([TextItemNotEnclosed])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatExpected] As String
            Get
                Return NameOf([TimeFormatExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatMessage] As String
            Get
                Return NameOf([TimeFormatMessage])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption1] As String
            Get
                Return NameOf([TimeFormatOption1])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption10] As String
            Get
                Return NameOf([TimeFormatOption10])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption11] As String
            Get
                Return NameOf([TimeFormatOption11])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption2] As String
            Get
                Return NameOf([TimeFormatOption2])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption3] As String
            Get
                Return NameOf([TimeFormatOption3])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption4] As String
            Get
                Return NameOf([TimeFormatOption4])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption5] As String
            Get
                Return NameOf([TimeFormatOption5])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption6] As String
            Get
                Return NameOf([TimeFormatOption6])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption7] As String
            Get
                Return NameOf([TimeFormatOption7])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption8] As String
            Get
                Return NameOf([TimeFormatOption8])
            End Get
        End Property
        Friend Shared ReadOnly Property [TimeFormatOption9] As String
            Get
                Return NameOf([TimeFormatOption9])
            End Get
        End Property
        Friend Shared ReadOnly Property [WrongMethodName] As String
            Get
                Return NameOf([WrongMethodName])
            End Get
        End Property
        Friend Shared ReadOnly Property [YearFormatExpected] As String
            Get
                Return NameOf([YearFormatExpected])
            End Get
        End Property
        Friend Shared ReadOnly Property [YearFormatMessage] As String
            Get
                Return NameOf([YearFormatMessage])
            End Get
        End Property
        Friend Shared ReadOnly Property [YearFormatOption1] As String
            Get
                Return NameOf([YearFormatOption1])
            End Get
        End Property
        Friend Shared ReadOnly Property [YearFormatOption2] As String
            Get
                Return NameOf([YearFormatOption2])
            End Get
        End Property
        Friend Shared ReadOnly Property [invalTextItemParam] As String
            Get
                Return NameOf([invalTextItemParam])
            End Get
        End Property
    End Class

End Namespace
