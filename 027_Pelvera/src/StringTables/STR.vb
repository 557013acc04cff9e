' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public NotInheritable Class STR
        Public Shared Function [ace](ParamArray args As Object()) As String
            Return NameOf([ace])
        End Function
        Public Shared Function [ach](ParamArray args As Object()) As String
            Return NameOf([ach])
        End Function
        Public Shared Function [acq](ParamArray args As Object()) As String
            Return NameOf([acq])
        End Function
        Public Shared Function [agw](ParamArray args As Object()) As String
            Return NameOf([agw])
        End Function
        Public Shared Function [ajs](ParamArray args As Object()) As String
            Return NameOf([ajs])
        End Function
        Public Shared Function [ajw](ParamArray args As Object()) As String
            Return NameOf([ajw])
        End Function
        Public Shared Function [ajx](ParamArray args As Object()) As String
            Return NameOf([ajx])
        End Function
        Public Shared Function [ajy](ParamArray args As Object()) As String
            Return NameOf([ajy])
        End Function
        Public Shared Function [ajz](ParamArray args As Object()) As String
            Return NameOf([ajz])
        End Function
        Public Shared Function [aka](ParamArray args As Object()) As String
            Return NameOf([aka])
        End Function
        Public Shared Function [akb](ParamArray args As Object()) As String
            Return NameOf([akb])
        End Function
        Public Shared Function [akc](ParamArray args As Object()) As String
            Return NameOf([akc])
        End Function
        Public Shared Function [akd](ParamArray args As Object()) As String
            Return NameOf([akd])
        End Function
        Public Shared Function [ake](ParamArray args As Object()) As String
            Return NameOf([ake])
        End Function
        Public Shared Function [akf](ParamArray args As Object()) As String
            Return NameOf([akf])
        End Function
        Public Shared Function [akg](ParamArray args As Object()) As String
            Return NameOf([akg])
        End Function
        Public Shared Function [akh](ParamArray args As Object()) As String
            Return NameOf([akh])
        End Function
        Public Shared Function [aki](ParamArray args As Object()) As String
            Return NameOf([aki])
        End Function
        Public Shared Function [akj](ParamArray args As Object()) As String
            Return NameOf([akj])
        End Function
        Public Shared Function [akk](ParamArray args As Object()) As String
            Return NameOf([akk])
        End Function
        Public Shared Function [akl](ParamArray args As Object()) As String
            Return NameOf([akl])
        End Function
        Public Shared Function [akm](ParamArray args As Object()) As String
            Return NameOf([akm])
        End Function
        Public Shared Function [akn](ParamArray args As Object()) As String
            Return NameOf([akn])
        End Function
        Public Shared Function [ako](ParamArray args As Object()) As String
            Return NameOf([ako])
        End Function
        Public Shared Function [akp](ParamArray args As Object()) As String
            Return NameOf([akp])
        End Function
        Public Shared Function [akq](ParamArray args As Object()) As String
            Return NameOf([akq])
        End Function
        Public Shared Function [akr](ParamArray args As Object()) As String
            Return NameOf([akr])
        End Function
        Public Shared Function [aks](ParamArray args As Object()) As String
            Return NameOf([aks])
        End Function
        Public Shared Function [akt](ParamArray args As Object()) As String
            Return NameOf([akt])
        End Function
        Public Shared Function [aku](ParamArray args As Object()) As String
            Return NameOf([aku])
        End Function
        Public Shared Function [akv](ParamArray args As Object()) As String
            Return NameOf([akv])
        End Function
        Public Shared Function [akw](ParamArray args As Object()) As String
            Return NameOf([akw])
        End Function
        Public Shared Function [akx](ParamArray args As Object()) As String
            Return NameOf([akx])
        End Function
        Public Shared Function [aky](ParamArray args As Object()) As String
            Return NameOf([aky])
        End Function
        Public Shared Function [akz](ParamArray args As Object()) As String
            Return NameOf([akz])
        End Function
        Public Shared Function [ala](ParamArray args As Object()) As String
            Return NameOf([ala])
        End Function
        Public Shared Function [alb](ParamArray args As Object()) As String
            Return NameOf([alb])
        End Function
        Public Shared Function [alc](ParamArray args As Object()) As String
            Return NameOf([alc])
        End Function
        Public Shared Function [ald](ParamArray args As Object()) As String
            Return NameOf([ald])
        End Function
        Public Shared Function [ale](ParamArray args As Object()) As String
            Return NameOf([ale])
        End Function
        Public Shared Function [alf](ParamArray args As Object()) As String
            Return NameOf([alf])
        End Function
        Public Shared Function [alg](ParamArray args As Object()) As String
            Return NameOf([alg])
        End Function
        Public Shared Function [alh](ParamArray args As Object()) As String
            Return NameOf([alh])
        End Function
        Public Shared Function [ali](ParamArray args As Object()) As String
            Return NameOf([ali])
        End Function
        Public Shared Function [alj](ParamArray args As Object()) As String
            Return NameOf([alj])
        End Function
        Public Shared Function [alk](ParamArray args As Object()) As String
            Return NameOf([alk])
        End Function
        Public Shared Function [all](ParamArray args As Object()) As String
            Return NameOf([all])
        End Function
        Public Shared Function [dzo](ParamArray args As Object()) As String
            Return NameOf([dzo])
        End Function
        Public Shared Function [mx](ParamArray args As Object()) As String
            Return NameOf([mx])
        End Function
        Public Shared Function [nq](ParamArray args As Object()) As String
            Return NameOf([nq])
        End Function
        Public Shared Function [te](ParamArray args As Object()) As String
            Return NameOf([te])
        End Function
        Public Shared Function [Έ](ParamArray args As Object()) As String
            Return NameOf([Έ])
        End Function
        Public Shared Function [Ψ](ParamArray args As Object()) As String
            Return NameOf([Ψ])
        End Function
        Public Shared Function [κ](ParamArray args As Object()) As String
            Return NameOf([κ])
        End Function
        Public Shared Function [π](ParamArray args As Object()) As String
            Return NameOf([π])
        End Function
        Public Shared Function [Ё](ParamArray args As Object()) As String
            Return NameOf([Ё])
        End Function
        Public Shared Function [п](ParamArray args As Object()) As String
            Return NameOf([п])
        End Function
        Public Shared Function [ч](ParamArray args As Object()) As String
            Return NameOf([ч])
        End Function
        Public Shared Function [ћ](ParamArray args As Object()) As String
            Return NameOf([ћ])
        End Function
        Public Shared Function [ќ](ParamArray args As Object()) As String
            Return NameOf([ќ])
        End Function
        Public Shared Function [ў](ParamArray args As Object()) As String
            Return NameOf([ў])
        End Function
    End Class
End Namespace
