' Stand-in for the VSFlex7U type library of ComponentOne's VSFlexGrid (an ActiveX grid, not to be had
' here): the enumerations that the callers name.
Namespace VSFlex7U

    Public Enum AlignmentSettings
        flexAlignLeftTop = 0
        flexAlignLeftCenter = 1
        flexAlignLeftBottom = 2
    End Enum

    Public Enum CellPropertySettings
        flexcpText = 0
        flexcpFontBold = 13
        flexcpFontUnderline = 15
    End Enum

    Public Enum RedrawSettings
        flexRDNone = 0
        flexRDDirect = 1
        flexRDBuffered = 2
    End Enum

    Public Enum CollapsedSettings
        flexOutlineExpanded = 0
        flexOutlineSubtotals = 1
        flexOutlineCollapsed = 2
    End Enum

End Namespace
