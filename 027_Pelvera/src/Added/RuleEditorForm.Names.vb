' What RuleEditorForm (SharePointConnection; the other version's rule editor, twin of the built ImportConditionDialog)
' reads and no file holds. Its operator and range texts and filter tokens (FilterConstants, UserInterfaceConstants) are
' placeholders, their own names (the bracket check counts the same tokens the bracket buttons insert, so it holds for
' any values); the file-system fields it tells apart (FileSystemFields.X.ToString, compared with the chosen field's
' name, SelectedFieldName) are the names of the fields it offers (Initialize); the task mode it tells apart
' (DocKITMode.MigrateUsers) is the task type its twin compares with (NODEFILTERTASK).
Namespace SharePointConnection

    Friend NotInheritable Class FilterConstants
        Private Sub New()
        End Sub
        Friend Const AND_ToFilter As String = NameOf(AND_ToFilter)
        Friend Const Add As String = NameOf(Add)
        Friend Const BeginWith As String = NameOf(BeginWith)
        Friend Const Between As String = NameOf(Between)
        Friend Const CloseBracket As String = NameOf(CloseBracket)
        Friend Const Contains As String = NameOf(Contains)
        Friend Const EndsWith As String = NameOf(EndsWith)
        Friend Const Equal As String = NameOf(Equal)
        Friend Const Greater As String = NameOf(Greater)
        Friend Const GreaterOrEqual As String = NameOf(GreaterOrEqual)
        Friend Const IsNotNull As String = NameOf(IsNotNull)
        Friend Const IsNull As String = NameOf(IsNull)
        Friend Const Lesser As String = NameOf(Lesser)
        Friend Const LesserOrEqual As String = NameOf(LesserOrEqual)
        Friend Const NotEqual As String = NameOf(NotEqual)
        Friend Const OR_ToFilter As String = NameOf(OR_ToFilter)
        Friend Const OpenBracket As String = NameOf(OpenBracket)
        Friend Const SingleQoutes As String = NameOf(SingleQoutes)
        Friend Const Space As String = NameOf(Space)
        Friend Const UnqoutedValue As String = NameOf(UnqoutedValue)
        Friend Const Wildcard As String = NameOf(Wildcard)
    End Class

    Friend NotInheritable Class UserInterfaceConstants
        Private Sub New()
        End Sub
        Friend Const CustomRange As String = NameOf(CustomRange)
        Friend Const DateFormat As String = NameOf(DateFormat)
        Friend Const DateFormat_IsBetween As String = NameOf(DateFormat_IsBetween)
        Friend Const DateFormat_IsBetweenNexMonth As String = NameOf(DateFormat_IsBetweenNexMonth)
        Friend Const LastWeek As String = NameOf(LastWeek)
        Friend Const NextMonth As String = NameOf(NextMonth)
        Friend Const NextWeek As String = NameOf(NextWeek)
        Friend Const Range As String = NameOf(Range)
        Friend Const ThisMonth As String = NameOf(ThisMonth)
        Friend Const ThisWeek As String = NameOf(ThisWeek)
        Friend Const Today As String = NameOf(Today)
        Friend Const Tomorrow As String = NameOf(Tomorrow)
        Friend Const Yesterday As String = NameOf(Yesterday)
    End Class

    Friend NotInheritable Class FileSystemFields
        Private Sub New()
        End Sub
        Friend Const ApprovalStatus As String = "Approval Status"
        Friend Const Author As String = "Author"
        Friend Const CheckoutToUsername As String = "Checked Out To"
        Friend Const Comments As String = "Comments"
        Friend Const ContentType As String = "Content Type"
        Friend Const DateCreated As String = "Date Created"
        Friend Const DocType As String = "DocType"
        Friend Const DocumentSize As String = "Document Size"
        Friend Const EffectiveDate As String = "Effective Date"
        Friend Const ExpirationDate As String = "Expiration Date"
        Friend Const HasIncomingLinks As String = "Has Incoming Links"
        Friend Const HasOutgoingLinks As String = "Has Outgoing Links"
        Friend Const IsArchiveVersion As String = "Is Archive Version"
        Friend Const LastModified As String = "Date Last Modified"
        Friend Const ListItemAttachments As String = "List Item Attachments"
        Friend Const Size As String = "File Size"
        Friend Const Version As String = "Version"
    End Class

    Friend NotInheritable Class DocKITMode
        Private Sub New()
        End Sub
        Friend Const MigrateUsers As String = Pelvera.DMS.Constants.NODEFILTERTASK
    End Class

End Namespace

Namespace AppEnvironmentHost

    ''' <summary>Counts a token in a rule's text (the rule editor's bracket check).</summary>
    Public NotInheritable Class ParenthesisCounter
        Private Sub New()
        End Sub

        Public Shared Function CountOf(ByVal text As String, ByVal token As String) As Integer
            If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(token) Then Return 0
            Return (text.Length - text.Replace(token, String.Empty).Length) \ token.Length
        End Function
    End Class

    Partial Public Class ConfigurationSource
        ''' <summary>The task's type (the rule editor's task mode).</summary>
        Public ReadOnly Property Type As String
            Get
                Return TaskType
            End Get
        End Property
    End Class

End Namespace

Namespace ImportModel

    Partial Public Class ContentSource
        ''' <summary>The task's mapping template and metadata file, as the rule editor reads them (its twin: MappingMetadata).</summary>
        Public ReadOnly Property Configuration As SourceConfiguration
            Get
                Return New SourceConfiguration(Me)
            End Get
        End Property
    End Class

    Public Class SourceConfiguration
        Private ReadOnly _source As ContentSource

        Public Sub New(ByVal source As ContentSource)
            _source = source
        End Sub

        ''' <summary>The task's mapping template (MappingSettings.Manage loads it, as 010's TaskSettings loads its column mapping).</summary>
        Public ReadOnly Property SolutionPath As String
            Get
                Return _source.MappingMetadata.TemplateName
            End Get
        End Property

        ''' <summary>The task's metadata file.</summary>
        Public ReadOnly Property MetadataPath As String
            Get
                Return _source.MappingMetadata.MetadataFile
            End Get
        End Property
    End Class

End Namespace
