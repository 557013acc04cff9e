Namespace Pelvera.Windows.Application.Usage
    Public Enum EvalTypeEnum
        ''' <summary>
        ''' Expired is 0, so an unset EvalTypeEnum reads as Expired.
        ''' </summary>
        Expired = 0
        Eval = 1
        Full = 2
        NFRLicense = 3
        MultiServer = 4
        Consulting = 5
        ''' <summary>
        ''' The states below are the ones the task-manager windows compare with. Their values lie
        ''' apart from the types the licensing component reports, so none of them is ever taken
        ''' for a licence: Product.EvalType holds one only when code sets it so.
        ''' </summary>
        Invalid = 100
        Evaluation = 101
        None = 102
        Blocked = 103
        Trial = 104
        Free = 105
        DaysTrial = 106
        General = 107
        GracePeriod = 108
        Unregistered = 109
        CorporateEval = 110
        NoEval = 111
        Licensed = 112
        TrialEvaluation = 113
    End Enum
End Namespace
