' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class Localization
        Public Shared Function [AttemptsKey](ParamArray args As Object()) As String
            Return NameOf([AttemptsKey])
        End Function
        Public Shared Function [ButtonOk](ParamArray args As Object()) As String
            Return NameOf([ButtonOk])
        End Function
        Public Shared Function [CancelButtonKey](ParamArray args As Object()) As String
            Return NameOf([CancelButtonKey])
        End Function
        Public Shared Function [ColumnActivityDuration](ParamArray args As Object()) As String
            Return NameOf([ColumnActivityDuration])
        End Function
        Public Shared Function [ColumnActivityStatus](ParamArray args As Object()) As String
            Return NameOf([ColumnActivityStatus])
        End Function
        Public Shared Function [ColumnActivityType](ParamArray args As Object()) As String
            Return NameOf([ColumnActivityType])
        End Function
        Public Shared Function [ColumnAttempts](ParamArray args As Object()) As String
            Return NameOf([ColumnAttempts])
        End Function
        Public Shared Function [ColumnItemSource](ParamArray args As Object()) As String
            Return NameOf([ColumnItemSource])
        End Function
        Public Shared Function [ColumnTypeItemSource](ParamArray args As Object()) As String
            Return NameOf([ColumnTypeItemSource])
        End Function
        Public Shared Function [DateHeadingKey](ParamArray args As Object()) As String
            Return NameOf([DateHeadingKey])
        End Function
        Public Shared Function [DateKey](ParamArray args As Object()) As String
            Return NameOf([DateKey])
        End Function
        Public Shared Function [DescriptionKey](ParamArray args As Object()) As String
            Return NameOf([DescriptionKey])
        End Function
        Public Shared Function [DurationKey](ParamArray args As Object()) As String
            Return NameOf([DurationKey])
        End Function
        Public Shared Function [ErrorOccurred](ParamArray args As Object()) As String
            Return NameOf([ErrorOccurred])
        End Function
        Public Shared Function [FontNameArial](ParamArray args As Object()) As String
            Return NameOf([FontNameArial])
        End Function
        Public Shared Function [ImportActivitySender](ParamArray args As Object()) As String
            Return NameOf([ImportActivitySender])
        End Function
        Public Shared Function [ImportErrors](ParamArray args As Object()) As String
            Return NameOf([ImportErrors])
        End Function
        Public Shared Function [LocationMessage](ParamArray args As Object()) As String
            Return NameOf([LocationMessage])
        End Function
        Public Shared Function [MoveOptionsKey](ParamArray args As Object()) As String
            Return NameOf([MoveOptionsKey])
        End Function
        Public Shared Function [SelectItemsToReimportDialogKey](ParamArray args As Object()) As String
            Return NameOf([SelectItemsToReimportDialogKey])
        End Function
        Public Shared Function [SerialNumberHeadingKey](ParamArray args As Object()) As String
            Return NameOf([SerialNumberHeadingKey])
        End Function
        Public Shared Function [SrNoKey](ParamArray args As Object()) As String
            Return NameOf([SrNoKey])
        End Function
        Public Shared Function [Status](ParamArray args As Object()) As String
            Return NameOf([Status])
        End Function
        Public Shared Function [TitleLabelToReimportItemsKey](ParamArray args As Object()) As String
            Return NameOf([TitleLabelToReimportItemsKey])
        End Function
        Public Shared Function [ToReimportDescription](ParamArray args As Object()) As String
            Return NameOf([ToReimportDescription])
        End Function
        Public Shared Function [ToReimportItemsKey](ParamArray args As Object()) As String
            Return NameOf([ToReimportItemsKey])
        End Function
        Public Shared Function [TypeHeadingKey](ParamArray args As Object()) As String
            Return NameOf([TypeHeadingKey])
        End Function
        Public Shared Function [selectallkey](ParamArray args As Object()) As String
            Return NameOf([selectallkey])
        End Function
    End Class
End Namespace
