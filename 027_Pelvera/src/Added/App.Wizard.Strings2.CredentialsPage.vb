' App.Wizard.Strings2 members that App/Credentials/CredentialsPage calls: each returns its own name as a
' placeholder (see App.Wizard.Strings2.vb).
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [cpm]() As String
            Return NameOf([cpm])
        End Function
        Public Shared Function [crz]() As String
            Return NameOf([crz])
        End Function
        Public Shared Function [csa]() As String
            Return NameOf([csa])
        End Function
        Public Shared Function [csc]() As String
            Return NameOf([csc])
        End Function
        Public Shared Function [csd]() As String
            Return NameOf([csd])
        End Function
        Public Shared Function [cst]() As String
            Return NameOf([cst])
        End Function
        Public Shared Function [csu]() As String
            Return NameOf([csu])
        End Function
        Public Shared Function [csx]() As String
            Return NameOf([csx])
        End Function
        Public Shared Function [ctb]() As String
            Return NameOf([ctb])
        End Function
        Public Shared Function [ctc]() As String
            Return NameOf([ctc])
        End Function
        Public Shared Function [dzg]() As String
            Return NameOf([dzg])
        End Function
        Public Shared Function [eav]() As String
            Return NameOf([eav])
        End Function
        Public Shared Function [eax]() As String
            Return NameOf([eax])
        End Function
        Public Shared Function [eay]() As String
            Return NameOf([eay])
        End Function
        Public Shared Function [eba]() As String
            Return NameOf([eba])
        End Function
        Public Shared Function [ebc]() As String
            Return NameOf([ebc])
        End Function
        Public Shared Function [ebe]() As String
            Return NameOf([ebe])
        End Function
        Public Shared Function [ekg]() As String
            Return NameOf([ekg])
        End Function
        Public Shared Function [ekh]() As String
            Return NameOf([ekh])
        End Function
        Public Shared Function [ekk]() As String
            Return NameOf([ekk])
        End Function
        Public Shared Function [ekr]() As String
            Return NameOf([ekr])
        End Function
        Public Shared Function [ese]() As String
            Return NameOf([ese])
        End Function
        Public Shared Function [esf]() As String
            Return NameOf([esf])
        End Function
        Public Shared Function [esg]() As String
            Return NameOf([esg])
        End Function
        Public Shared Function [esh]() As String
            Return NameOf([esh])
        End Function
        Public Shared Function [esi]() As String
            Return NameOf([esi])
        End Function
        Public Shared Function [esj]() As String
            Return NameOf([esj])
        End Function
        Public Shared Function [esk]() As String
            Return NameOf([esk])
        End Function
        Public Shared Function [esl]() As String
            Return NameOf([esl])
        End Function
        Public Shared Function [esm]() As String
            Return NameOf([esm])
        End Function
        Public Shared Function [esn]() As String
            Return NameOf([esn])
        End Function
        Public Shared Function [eso]() As String
            Return NameOf([eso])
        End Function
        Public Shared Function [esp]() As String
            Return NameOf([esp])
        End Function
        Public Shared Function [Ι]() As String
            Return NameOf([Ι])
        End Function
        Public Shared Function [ь]() As String
            Return NameOf([ь])
        End Function
        Public Shared Function [ђ]() As String
            Return NameOf([ђ])
        End Function
    End Class
End Namespace
