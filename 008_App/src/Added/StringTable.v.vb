' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace Global.a
    Friend NotInheritable Class v
        Public Shared Function aaa() As String
            Return NameOf(aaa)
        End Function
        Public Shared Function aab() As String
            Return NameOf(aab)
        End Function
        Public Shared Function aac() As String
            Return NameOf(aac)
        End Function
        Public Shared Function aad() As String
            Return NameOf(aad)
        End Function
        Public Shared Function aae() As String
            Return NameOf(aae)
        End Function
        Public Shared Function aaf() As String
            Return NameOf(aaf)
        End Function
        Public Shared Function aag() As String
            Return NameOf(aag)
        End Function
        Public Shared Function aah() As String
            Return NameOf(aah)
        End Function
        Public Shared Function aai() As String
            Return NameOf(aai)
        End Function
        Public Shared Function aaj() As String
            Return NameOf(aaj)
        End Function
        Public Shared Function aak() As String
            Return NameOf(aak)
        End Function
        Public Shared Function kq() As String
            Return NameOf(kq)
        End Function
        Public Shared Function ks() As String
            Return NameOf(ks)
        End Function
        Public Shared Function kz() As String
            Return NameOf(kz)
        End Function
        Public Shared Function la() As String
            Return NameOf(la)
        End Function
        Public Shared Function ld() As String
            Return NameOf(ld)
        End Function
        Public Shared Function le() As String
            Return NameOf(le)
        End Function
        Public Shared Function lf() As String
            Return NameOf(lf)
        End Function
        Public Shared Function lg() As String
            Return NameOf(lg)
        End Function
        Public Shared Function ns() As String
            Return NameOf(ns)
        End Function
        Public Shared Function pw() As String
            Return NameOf(pw)
        End Function
        Public Shared Function px() As String
            Return NameOf(px)
        End Function
        Public Shared Function pz() As String
            Return NameOf(pz)
        End Function
        Public Shared Function qa() As String
            Return NameOf(qa)
        End Function
        Public Shared Function qb() As String
            Return NameOf(qb)
        End Function
        Public Shared Function qc() As String
            Return NameOf(qc)
        End Function
        Public Shared Function qd() As String
            Return NameOf(qd)
        End Function
        Public Shared Function qe() As String
            Return NameOf(qe)
        End Function
        Public Shared Function qf() As String
            Return NameOf(qf)
        End Function
        Public Shared Function qz() As String
            Return NameOf(qz)
        End Function
        Public Shared Function ra() As String
            Return NameOf(ra)
        End Function
        Public Shared Function rb() As String
            Return NameOf(rb)
        End Function
        Public Shared Function rd() As String
            Return NameOf(rd)
        End Function
        Public Shared Function re() As String
            Return NameOf(re)
        End Function
        Public Shared Function rf() As String
            Return NameOf(rf)
        End Function
        Public Shared Function rg() As String
            Return NameOf(rg)
        End Function
        Public Shared Function rh() As String
            Return NameOf(rh)
        End Function
        Public Shared Function ri() As String
            Return NameOf(ri)
        End Function
        Public Shared Function rj() As String
            Return NameOf(rj)
        End Function
        Public Shared Function rm() As String
            Return NameOf(rm)
        End Function
        Public Shared Function ro() As String
            Return NameOf(ro)
        End Function
        Public Shared Function rp() As String
            Return NameOf(rp)
        End Function
        Public Shared Function rq() As String
            Return NameOf(rq)
        End Function
        Public Shared Function rr() As String
            Return NameOf(rr)
        End Function
        Public Shared Function rs() As String
            Return NameOf(rs)
        End Function
        Public Shared Function rt() As String
            Return NameOf(rt)
        End Function
        Public Shared Function ru() As String
            Return NameOf(ru)
        End Function
        Public Shared Function rv() As String
            Return NameOf(rv)
        End Function
        Public Shared Function rw() As String
            Return NameOf(rw)
        End Function
        Public Shared Function rx() As String
            Return NameOf(rx)
        End Function
        Public Shared Function ry() As String
            Return NameOf(ry)
        End Function
        Public Shared Function tw() As String
            Return NameOf(tw)
        End Function
        Public Shared Function vj() As String
            Return NameOf(vj)
        End Function
        Public Shared Function xu() As String
            Return NameOf(xu)
        End Function
        Public Shared Function xv() As String
            Return NameOf(xv)
        End Function
        Public Shared Function zl() As String
            Return NameOf(zl)
        End Function
        Public Shared Function zm() As String
            Return NameOf(zm)
        End Function
        Public Shared Function zn() As String
            Return NameOf(zn)
        End Function
        Public Shared Function zo() As String
            Return NameOf(zo)
        End Function
        Public Shared Function zp() As String
            Return NameOf(zp)
        End Function
        Public Shared Function zq() As String
            Return NameOf(zq)
        End Function
        Public Shared Function zr() As String
            Return NameOf(zr)
        End Function
        Public Shared Function zs() As String
            Return NameOf(zs)
        End Function
        Public Shared Function zt() As String
            Return NameOf(zt)
        End Function
        Public Shared Function zu() As String
            Return NameOf(zu)
        End Function
        Public Shared Function zv() As String
            Return NameOf(zv)
        End Function
        Public Shared Function zw() As String
            Return NameOf(zw)
        End Function
        Public Shared Function zx() As String
            Return NameOf(zx)
        End Function
        Public Shared Function zy() As String
            Return NameOf(zy)
        End Function
        Public Shared Function zz() As String
            Return NameOf(zz)
        End Function
        Public Shared Function в() As String
            Return NameOf(в)
        End Function
        Public Shared Function ї() As String
            Return NameOf(ї)
        End Function
    End Class
End Namespace
