' App.Wizard.Strings2 members that App/Credentials/ExistingFileSettingsPage calls: each returns its own name
' as a placeholder (see App.Wizard.Strings2.vb). VB names ignore case, so ªҰ/ªұ and ªҲ/ªҳ are one member each.
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [ckp]() As String
            Return NameOf([ckp])
        End Function
        Public Shared Function [cks]() As String
            Return NameOf([cks])
        End Function
        Public Shared Function [cwm]() As String
            Return NameOf([cwm])
        End Function
        Public Shared Function [eya]() As String
            Return NameOf([eya])
        End Function
        Public Shared Function [eyb]() As String
            Return NameOf([eyb])
        End Function
        Public Shared Function [eyc]() As String
            Return NameOf([eyc])
        End Function
        Public Shared Function [eyd]() As String
            Return NameOf([eyd])
        End Function
        Public Shared Function [eye]() As String
            Return NameOf([eye])
        End Function
        Public Shared Function [eyf]() As String
            Return NameOf([eyf])
        End Function
        Public Shared Function [eyg]() As String
            Return NameOf([eyg])
        End Function
        Public Shared Function [eyh]() As String
            Return NameOf([eyh])
        End Function
        Public Shared Function [eyp]() As String
            Return NameOf([eyp])
        End Function
        Public Shared Function [eyq]() As String
            Return NameOf([eyq])
        End Function
        Public Shared Function [eyr]() As String
            Return NameOf([eyr])
        End Function
        Public Shared Function [eys]() As String
            Return NameOf([eys])
        End Function
        Public Shared Function [eyt]() As String
            Return NameOf([eyt])
        End Function
        Public Shared Function [eyu]() As String
            Return NameOf([eyu])
        End Function
        Public Shared Function [eyv]() As String
            Return NameOf([eyv])
        End Function
        Public Shared Function [eyw]() As String
            Return NameOf([eyw])
        End Function
        Public Shared Function [eyx]() As String
            Return NameOf([eyx])
        End Function
        Public Shared Function [eyy]() As String
            Return NameOf([eyy])
        End Function
        Public Shared Function [eyz]() As String
            Return NameOf([eyz])
        End Function
        Public Shared Function [eza]() As String
            Return NameOf([eza])
        End Function
        Public Shared Function [ezb]() As String
            Return NameOf([ezb])
        End Function
        Public Shared Function [ezc]() As String
            Return NameOf([ezc])
        End Function
        Public Shared Function [ezd]() As String
            Return NameOf([ezd])
        End Function
        Public Shared Function [eze]() As String
            Return NameOf([eze])
        End Function
        Public Shared Function [ezf]() As String
            Return NameOf([ezf])
        End Function
        Public Shared Function [ezg]() As String
            Return NameOf([ezg])
        End Function
        Public Shared Function [ezh]() As String
            Return NameOf([ezh])
        End Function
        Public Shared Function [ezi]() As String
            Return NameOf([ezi])
        End Function
        Public Shared Function [ezj]() As String
            Return NameOf([ezj])
        End Function
        Public Shared Function [ezk]() As String
            Return NameOf([ezk])
        End Function
        Public Shared Function [ezl]() As String
            Return NameOf([ezl])
        End Function
        Public Shared Function [ezm]() As String
            Return NameOf([ezm])
        End Function
        Public Shared Function [ezn]() As String
            Return NameOf([ezn])
        End Function
        Public Shared Function [ezo]() As String
            Return NameOf([ezo])
        End Function
        Public Shared Function [ezp]() As String
            Return NameOf([ezp])
        End Function
        Public Shared Function [ezq]() As String
            Return NameOf([ezq])
        End Function
        Public Shared Function [ezr]() As String
            Return NameOf([ezr])
        End Function
        Public Shared Function [ªҰ]() As String
            Return NameOf([ªҰ])
        End Function
        Public Shared Function [ªҲ]() As String
            Return NameOf([ªҲ])
        End Function
    End Class
End Namespace
