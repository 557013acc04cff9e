' Bridge until 017's Pelvera.Windows.Application.Usage.EvalTypeEnum holds the members that this part
' compares with (Invalid, Blocked, Trial, Free, Evaluation, None): the shared members keep 017's values,
' the others get values that 017's Product never sets. Remove this file when 017 adds them.
Namespace Tasks
    Public Enum EvalTypeEnum
        Expired = 0
        Eval = 1
        Full = 2
        NFRLicense = 3
        MultiServer = 4
        Consulting = 5
        Invalid = 100
        Blocked = 101
        Trial = 102
        Free = 103
        Evaluation = 104
        None = 105
    End Enum
End Namespace
