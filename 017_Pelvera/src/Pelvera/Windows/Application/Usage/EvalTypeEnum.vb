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
    End Enum
End Namespace
