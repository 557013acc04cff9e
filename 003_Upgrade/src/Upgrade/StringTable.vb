Namespace Upgrade
''' <summary>
''' The upgrade wizard's string table. Each member returns its own name (placeholder, see BUILD.md).
''' </summary>
Friend NotInheritable Class StringTable
    Private Sub New()
    End Sub

    Friend Shared Function dn() As String
        Return NameOf(dn)
    End Function
    Friend Shared Function dp() As String
        Return NameOf(dp)
    End Function
    Friend Shared Function dq() As String
        Return NameOf(dq)
    End Function
    Friend Shared Function dr() As String
        Return NameOf(dr)
    End Function
    Friend Shared Function ds() As String
        Return NameOf(ds)
    End Function
    Friend Shared Function dt() As String
        Return NameOf(dt)
    End Function
    Friend Shared Function du() As String
        Return NameOf(du)
    End Function
    Friend Shared Function dv() As String
        Return NameOf(dv)
    End Function
    Friend Shared Function dw() As String
        Return NameOf(dw)
    End Function
    Friend Shared Function dx() As String
        Return NameOf(dx)
    End Function
    Friend Shared Function dy() As String
        Return NameOf(dy)
    End Function
    Friend Shared Function dz() As String
        Return NameOf(dz)
    End Function
    Friend Shared Function ea() As String
        Return NameOf(ea)
    End Function
    Friend Shared Function eb() As String
        Return NameOf(eb)
    End Function
    Friend Shared Function ec() As String
        Return NameOf(ec)
    End Function
    Friend Shared Function ed() As String
        Return NameOf(ed)
    End Function
    Friend Shared Function ee() As String
        Return NameOf(ee)
    End Function
    Friend Shared Function ef() As String
        Return NameOf(ef)
    End Function
    Friend Shared Function eg() As String
        Return NameOf(eg)
    End Function
    Friend Shared Function eh() As String
        Return NameOf(eh)
    End Function
    Friend Shared Function ei() As String
        Return NameOf(ei)
    End Function
    Friend Shared Function ej() As String
        Return NameOf(ej)
    End Function
    Friend Shared Function ek() As String
        Return NameOf(ek)
    End Function
    Friend Shared Function el() As String
        Return NameOf(el)
    End Function
    Friend Shared Function ª() As String
        Return NameOf(ª)
    End Function
    Friend Shared Function µ() As String
        Return NameOf(µ)
    End Function
    Friend Shared Function º() As String
        Return NameOf(º)
    End Function
    Friend Shared Function Ѕ() As String
        Return NameOf(Ѕ)
    End Function
    Friend Shared Function І() As String
        Return NameOf(І)
    End Function
    Friend Shared Function Ї() As String
        Return NameOf(Ї)
    End Function
    Friend Shared Function Ј() As String
        Return NameOf(Ј)
    End Function
    Friend Shared Function Љ() As String
        Return NameOf(Љ)
    End Function
    Friend Shared Function Њ() As String
        Return NameOf(Њ)
    End Function
    Friend Shared Function Ћ() As String
        Return NameOf(Ћ)
    End Function
    Friend Shared Function Ќ() As String
        Return NameOf(Ќ)
    End Function
    Friend Shared Function Б() As String
        Return NameOf(Б)
    End Function
    Friend Shared Function В() As String
        Return NameOf(В)
    End Function
    Friend Shared Function Г() As String
        Return NameOf(Г)
    End Function
    Friend Shared Function Д() As String
        Return NameOf(Д)
    End Function
    Friend Shared Function Е() As String
        Return NameOf(Е)
    End Function
    Friend Shared Function Ж() As String
        Return NameOf(Ж)
    End Function
    Friend Shared Function З() As String
        Return NameOf(З)
    End Function
    Friend Shared Function И() As String
        Return NameOf(И)
    End Function
    Friend Shared Function Й() As String
        Return NameOf(Й)
    End Function
    Friend Shared Function К() As String
        Return NameOf(К)
    End Function
    Friend Shared Function Л() As String
        Return NameOf(Л)
    End Function
    Friend Shared Function М() As String
        Return NameOf(М)
    End Function
    Friend Shared Function Н() As String
        Return NameOf(Н)
    End Function
End Class
End Namespace
