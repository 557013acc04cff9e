' String table that the code reads and that no file holds: each member returns its own name (placeholder).
' The AdminCenterURL dialog reads it as Localization.<name> (the Localization namespace of the foundation).
Namespace Localization
    Friend Module AdminCenterStrings
        Public Function [AdminCenterURL]() As String
            Return NameOf([AdminCenterURL])
        End Function
        Public Function [AdminCenterURL5]() As String
            Return NameOf([AdminCenterURL5])
        End Function
        Public Function [Appropriate]() As String
            Return NameOf([Appropriate])
        End Function
        Public Function [Caption]() As String
            Return NameOf([Caption])
        End Function
        Public Function [Color]() As String
            Return NameOf([Color])
        End Function
        Public Function [Container]() As String
            Return NameOf([Container])
        End Function
        Public Function [Path]() As String
            Return NameOf([Path])
        End Function
        Public Function [Title]() As String
            Return NameOf([Title])
        End Function
        Public Function [Wizard]() As String
            Return NameOf([Wizard])
        End Function
    End Module
End Namespace
