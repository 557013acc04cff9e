' The exclusion list dialog's class constants and the exporting engine's texts it reads (string-table texts; placeholders,
' each its own name).

Namespace Pelvera.XPlica.UIManagement

    Partial Class ExclusionList
        Private Const [ErrorLogType] As String = NameOf([ErrorLogType])
        Private Const [Save_err] As String = NameOf([Save_err])
        Private Const [Title] As String = NameOf([Title])
    End Class

End Namespace

Namespace Pelvera.XPlica.Exporting.My

    ''' <summary>The exporting engine's texts that the exclusion list dialog reads (placeholders, each its own name).</summary>
    Friend Module Resources
        Friend ReadOnly Property ExclusionList_ColumnExclusionList_Text() As String
            Get
                Return NameOf(ExclusionList_ColumnExclusionList_Text)
            End Get
        End Property
        Friend ReadOnly Property ExclusionList_ColumnExclusionListTip() As String
            Get
                Return NameOf(ExclusionList_ColumnExclusionListTip)
            End Get
        End Property
        Friend ReadOnly Property ExclusionList_ColumnExclusionIdentifier() As String
            Get
                Return NameOf(ExclusionList_ColumnExclusionIdentifier)
            End Get
        End Property
        Friend ReadOnly Property ExclusionList_ViewExclusionList_Text() As String
            Get
                Return NameOf(ExclusionList_ViewExclusionList_Text)
            End Get
        End Property
        Friend ReadOnly Property ExclusionList_ViewExclusionListTip() As String
            Get
                Return NameOf(ExclusionList_ViewExclusionListTip)
            End Get
        End Property
        Friend ReadOnly Property ExclusionList_ViewExclusionIdentifier() As String
            Get
                Return NameOf(ExclusionList_ViewExclusionIdentifier)
            End Get
        End Property
    End Module

End Namespace
