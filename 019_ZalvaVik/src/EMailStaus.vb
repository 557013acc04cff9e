''' <summary>
''' Five named status codes, with Success as zero and None as minus one.
''' </summary>
Public Enum EMailStaus
    Failure = 1
    Success = 0
    None = -1
    [OK] = 2
    Cancel = 3
End Enum
