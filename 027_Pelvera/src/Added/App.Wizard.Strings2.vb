' The other version's string table App.Wizard.Strings2 (its class is missing from the first commit): each member the
' compiled files call returns its own name as a placeholder. Partial, so the other folders' files add theirs beside.
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2
        Private Sub New()
        End Sub

        Public Shared Function [cqn]() As String
            Return NameOf([cqn])
        End Function
        Public Shared Function [csv]() As String
            Return NameOf([csv])
        End Function
        Public Shared Function [cyc]() As String
            Return NameOf([cyc])
        End Function
        Public Shared Function [cyd]() As String
            Return NameOf([cyd])
        End Function
        Public Shared Function [cye]() As String
            Return NameOf([cye])
        End Function
        Public Shared Function [cyf]() As String
            Return NameOf([cyf])
        End Function
        Public Shared Function [cyg]() As String
            Return NameOf([cyg])
        End Function
        Public Shared Function [cyh]() As String
            Return NameOf([cyh])
        End Function
        Public Shared Function [cyk]() As String
            Return NameOf([cyk])
        End Function
        Public Shared Function [cyy]() As String
            Return NameOf([cyy])
        End Function
        Public Shared Function [cyz]() As String
            Return NameOf([cyz])
        End Function
        Public Shared Function [cza]() As String
            Return NameOf([cza])
        End Function
        Public Shared Function [czb]() As String
            Return NameOf([czb])
        End Function
        Public Shared Function [czc]() As String
            Return NameOf([czc])
        End Function
        Public Shared Function [czd]() As String
            Return NameOf([czd])
        End Function
        Public Shared Function [czq]() As String
            Return NameOf([czq])
        End Function
        Public Shared Function [czr]() As String
            Return NameOf([czr])
        End Function
        Public Shared Function [czt]() As String
            Return NameOf([czt])
        End Function
        Public Shared Function [czu]() As String
            Return NameOf([czu])
        End Function
        Public Shared Function [czv]() As String
            Return NameOf([czv])
        End Function
        Public Shared Function [czw]() As String
            Return NameOf([czw])
        End Function
        Public Shared Function [czx]() As String
            Return NameOf([czx])
        End Function
        Public Shared Function [dak]() As String
            Return NameOf([dak])
        End Function
        Public Shared Function [dal]() As String
            Return NameOf([dal])
        End Function
        Public Shared Function [dam]() As String
            Return NameOf([dam])
        End Function
        Public Shared Function [daw]() As String
            Return NameOf([daw])
        End Function
        Public Shared Function [dax]() As String
            Return NameOf([dax])
        End Function
        Public Shared Function [day]() As String
            Return NameOf([day])
        End Function
        Public Shared Function [dbc]() As String
            Return NameOf([dbc])
        End Function
        Public Shared Function [dbd]() As String
            Return NameOf([dbd])
        End Function
        Public Shared Function [dbe]() As String
            Return NameOf([dbe])
        End Function
        Public Shared Function [dbf]() As String
            Return NameOf([dbf])
        End Function
        Public Shared Function [dbg]() As String
            Return NameOf([dbg])
        End Function
        Public Shared Function [dbh]() As String
            Return NameOf([dbh])
        End Function
        Public Shared Function [dbi]() As String
            Return NameOf([dbi])
        End Function
        Public Shared Function [dbj]() As String
            Return NameOf([dbj])
        End Function
        Public Shared Function [dbk]() As String
            Return NameOf([dbk])
        End Function
        Public Shared Function [dbl]() As String
            Return NameOf([dbl])
        End Function
        Public Shared Function [dbm]() As String
            Return NameOf([dbm])
        End Function
        Public Shared Function [dbn]() As String
            Return NameOf([dbn])
        End Function
        Public Shared Function [dbo]() As String
            Return NameOf([dbo])
        End Function
        Public Shared Function [dbp]() As String
            Return NameOf([dbp])
        End Function
        Public Shared Function [dbq]() As String
            Return NameOf([dbq])
        End Function
        Public Shared Function [dbr]() As String
            Return NameOf([dbr])
        End Function
        Public Shared Function [dbs]() As String
            Return NameOf([dbs])
        End Function
        Public Shared Function [dbt]() As String
            Return NameOf([dbt])
        End Function
        Public Shared Function [dbu]() As String
            Return NameOf([dbu])
        End Function
        Public Shared Function [dbv]() As String
            Return NameOf([dbv])
        End Function
        Public Shared Function [dbw]() As String
            Return NameOf([dbw])
        End Function
        Public Shared Function [dca]() As String
            Return NameOf([dca])
        End Function
        Public Shared Function [dcb]() As String
            Return NameOf([dcb])
        End Function
        Public Shared Function [dcc]() As String
            Return NameOf([dcc])
        End Function
        Public Shared Function [dcd]() As String
            Return NameOf([dcd])
        End Function
        Public Shared Function [dce]() As String
            Return NameOf([dce])
        End Function
        Public Shared Function [dcf]() As String
            Return NameOf([dcf])
        End Function
        Public Shared Function [dcg]() As String
            Return NameOf([dcg])
        End Function
        Public Shared Function [dch]() As String
            Return NameOf([dch])
        End Function
        Public Shared Function [dci]() As String
            Return NameOf([dci])
        End Function
        Public Shared Function [dcj]() As String
            Return NameOf([dcj])
        End Function
        Public Shared Function [dmv]() As String
            Return NameOf([dmv])
        End Function
        Public Shared Function [dmw]() As String
            Return NameOf([dmw])
        End Function
        Public Shared Function [dne]() As String
            Return NameOf([dne])
        End Function
        Public Shared Function [dnf]() As String
            Return NameOf([dnf])
        End Function
        Public Shared Function [dpe]() As String
            Return NameOf([dpe])
        End Function
        Public Shared Function [dpf]() As String
            Return NameOf([dpf])
        End Function
        Public Shared Function [dpg]() As String
            Return NameOf([dpg])
        End Function
        Public Shared Function [dph]() As String
            Return NameOf([dph])
        End Function
        Public Shared Function [dpi]() As String
            Return NameOf([dpi])
        End Function
        Public Shared Function [dpj]() As String
            Return NameOf([dpj])
        End Function
        Public Shared Function [Ф]() As String
            Return NameOf([Ф])
        End Function
    End Class
End Namespace
