' Members of the string table ad (read as ad and as ADGlobal) that its two files do not hold: each is a
' placeholder that returns its own name, written as the callers call it.
Namespace Pelvera.Dockit.AllList.UIManagement
Partial Friend NotInheritable Class ad
    Friend Shared Function [aer]() As String
        Return NameOf([aer])
    End Function
    Friend Shared Function [aes]() As String
        Return NameOf([aes])
    End Function
    Friend Shared Function [aet]() As String
        Return NameOf([aet])
    End Function
    Friend Shared Function [aeu]() As String
        Return NameOf([aeu])
    End Function
    Friend Shared Function [aev]() As String
        Return NameOf([aev])
    End Function
    Friend Shared Function [aew]() As String
        Return NameOf([aew])
    End Function
    Friend Shared Function [aex]() As String
        Return NameOf([aex])
    End Function
    Friend Shared Function [aey]() As String
        Return NameOf([aey])
    End Function
    Friend Shared Function [aez]() As String
        Return NameOf([aez])
    End Function
    Friend Shared Function [afa]() As String
        Return NameOf([afa])
    End Function
    Friend Shared Function [afb]() As String
        Return NameOf([afb])
    End Function
    Friend Shared Function [afc]() As String
        Return NameOf([afc])
    End Function
    Friend Shared Function [afd]() As String
        Return NameOf([afd])
    End Function
    Friend Shared Function [afe]() As String
        Return NameOf([afe])
    End Function
    Friend Shared Function [aff]() As String
        Return NameOf([aff])
    End Function
    Friend Shared Function [afg]() As String
        Return NameOf([afg])
    End Function
    Friend Shared Function [afh]() As String
        Return NameOf([afh])
    End Function
    Friend Shared Function [afi]() As String
        Return NameOf([afi])
    End Function
    Friend Shared Function [afj]() As String
        Return NameOf([afj])
    End Function
    Friend Shared Function [afk]() As String
        Return NameOf([afk])
    End Function
    Friend Shared Function [afl]() As String
        Return NameOf([afl])
    End Function
    Friend Shared Function [afm]() As String
        Return NameOf([afm])
    End Function
    Friend Shared Function [afn]() As String
        Return NameOf([afn])
    End Function
    Friend Shared Function [afo]() As String
        Return NameOf([afo])
    End Function
    Friend Shared Function [afp]() As String
        Return NameOf([afp])
    End Function
    Friend Shared Function [afq]() As String
        Return NameOf([afq])
    End Function
    Friend Shared Function [afr]() As String
        Return NameOf([afr])
    End Function
    Friend Shared Function [afs]() As String
        Return NameOf([afs])
    End Function
    Friend Shared Function [aft]() As String
        Return NameOf([aft])
    End Function
    Friend Shared Function [afu]() As String
        Return NameOf([afu])
    End Function
    Friend Shared Function [ahc]() As String
        Return NameOf([ahc])
    End Function
    Friend Shared Function [axh]() As String
        Return NameOf([axh])
    End Function
    Friend Shared Function [axi]() As String
        Return NameOf([axi])
    End Function
    Friend Shared Function [ayg]() As String
        Return NameOf([ayg])
    End Function
    Friend Shared Function [ayp]() As String
        Return NameOf([ayp])
    End Function
    Friend Shared Function [bgo]() As String
        Return NameOf([bgo])
    End Function
    Friend Shared Function [bgq]() As String
        Return NameOf([bgq])
    End Function
    Friend Shared Function [bgr]() As String
        Return NameOf([bgr])
    End Function
    Friend Shared Function [bgs]() As String
        Return NameOf([bgs])
    End Function
    Friend Shared Function [bgt]() As String
        Return NameOf([bgt])
    End Function
    Friend Shared Function [bgu]() As String
        Return NameOf([bgu])
    End Function
    Friend Shared Function [bgv]() As String
        Return NameOf([bgv])
    End Function
    Friend Shared Function [bgw]() As String
        Return NameOf([bgw])
    End Function
    Friend Shared Function [bgx]() As String
        Return NameOf([bgx])
    End Function
    Friend Shared Function [bgy]() As String
        Return NameOf([bgy])
    End Function
    Friend Shared Function [bgz]() As String
        Return NameOf([bgz])
    End Function
    Friend Shared Function [bha]() As String
        Return NameOf([bha])
    End Function
    Friend Shared Function [bkj]() As String
        Return NameOf([bkj])
    End Function
    Friend Shared Function [fi]() As String
        Return NameOf([fi])
    End Function
    Friend Shared Function [fk]() As String
        Return NameOf([fk])
    End Function
    Friend Shared Function [fm]() As String
        Return NameOf([fm])
    End Function
    Friend Shared Function [fx]() As String
        Return NameOf([fx])
    End Function
    Friend Shared Function [gn]() As String
        Return NameOf([gn])
    End Function
    Friend Shared Function [gy]() As String
        Return NameOf([gy])
    End Function
    Friend Shared Function [it]() As String
        Return NameOf([it])
    End Function
    Friend Shared Function [jc]() As String
        Return NameOf([jc])
    End Function
    Friend Shared Function [jp]() As String
        Return NameOf([jp])
    End Function
    Friend Shared Function [ka]() As String
        Return NameOf([ka])
    End Function
    Friend Shared Function [mt]() As String
        Return NameOf([mt])
    End Function
    Friend Shared Function [ªκ]() As String
        Return NameOf([ªκ])
    End Function
    Friend Shared Function [а]() As String
        Return NameOf([а])
    End Function
    Friend Shared Function [З]() As String
        Return NameOf([З])
    End Function
    Friend Shared Function [Ң]() As String
        Return NameOf([Ң])
    End Function
End Class
End Namespace
