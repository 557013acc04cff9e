' Declares one data exchange call taking a Boolean flag that implementers interpret.
Namespace Pelvera.XPlica
    Public Interface IDataExchange
        Sub DoDataExchange(ByVal info As Boolean)
    End Interface
End Namespace
