Namespace MacroDialogs
    ''' <summary>
    ''' String table of the macro dialogs, the schedule pages and the wizard base. Its text is not in the first commit:
    ''' each member returns its own name (placeholder).
    ''' </summary>
    Public NotInheritable Class LocalizedText

        Public Shared Function jx() As String
            Return NameOf(jx)
        End Function

        Public Shared Function jy() As String
            Return NameOf(jy)
        End Function

        Public Shared Function jz() As String
            Return NameOf(jz)
        End Function

        Public Shared Function ka() As String
            Return NameOf(ka)
        End Function

        Public Shared Function kb() As String
            Return NameOf(kb)
        End Function

        Public Shared Function kc() As String
            Return NameOf(kc)
        End Function

        Public Shared Function kd() As String
            Return NameOf(kd)
        End Function

        Public Shared Function ke() As String
            Return NameOf(ke)
        End Function

        Public Shared Function kf() As String
            Return NameOf(kf)
        End Function

        Public Shared Function kg() As String
            Return NameOf(kg)
        End Function

        Public Shared Function kh() As String
            Return NameOf(kh)
        End Function

        Public Shared Function ki() As String
            Return NameOf(ki)
        End Function

        Public Shared Function kj() As String
            Return NameOf(kj)
        End Function

        Public Shared Function kk() As String
            Return NameOf(kk)
        End Function

        Public Shared Function kl() As String
            Return NameOf(kl)
        End Function

        Public Shared Function km() As String
            Return NameOf(km)
        End Function

        Public Shared Function kn() As String
            Return NameOf(kn)
        End Function

        Public Shared Function ko() As String
            Return NameOf(ko)
        End Function

        Public Shared Function kp() As String
            Return NameOf(kp)
        End Function

        Public Shared Function kq() As String
            Return NameOf(kq)
        End Function

        Public Shared Function kr() As String
            Return NameOf(kr)
        End Function

        Public Shared Function ks() As String
            Return NameOf(ks)
        End Function

        Public Shared Function kt() As String
            Return NameOf(kt)
        End Function

        Public Shared Function ku() As String
            Return NameOf(ku)
        End Function

        Public Shared Function kv() As String
            Return NameOf(kv)
        End Function

        Public Shared Function kw() As String
            Return NameOf(kw)
        End Function

        Public Shared Function kx() As String
            Return NameOf(kx)
        End Function

        Public Shared Function ky() As String
            Return NameOf(ky)
        End Function

        Public Shared Function kz() As String
            Return NameOf(kz)
        End Function

        Public Shared Function la() As String
            Return NameOf(la)
        End Function

        Public Shared Function lb() As String
            Return NameOf(lb)
        End Function

        Public Shared Function lc() As String
            Return NameOf(lc)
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

        Public Shared Function mc() As String
            Return NameOf(mc)
        End Function

        Public Shared Function md() As String
            Return NameOf(md)
        End Function

        Public Shared Function [me]() As String
            Return NameOf([me])
        End Function

        Public Shared Function mf() As String
            Return NameOf(mf)
        End Function

        Public Shared Function mg() As String
            Return NameOf(mg)
        End Function

        Public Shared Function mh() As String
            Return NameOf(mh)
        End Function

        Public Shared Function mi() As String
            Return NameOf(mi)
        End Function

        Public Shared Function mj() As String
            Return NameOf(mj)
        End Function

        Public Shared Function mk() As String
            Return NameOf(mk)
        End Function

        Public Shared Function ml() As String
            Return NameOf(ml)
        End Function

        Public Shared Function mm() As String
            Return NameOf(mm)
        End Function

        Public Shared Function mn() As String
            Return NameOf(mn)
        End Function

        Public Shared Function mo() As String
            Return NameOf(mo)
        End Function

        Public Shared Function mp() As String
            Return NameOf(mp)
        End Function

        Public Shared Function mq() As String
            Return NameOf(mq)
        End Function

        Public Shared Function mr() As String
            Return NameOf(mr)
        End Function

        Public Shared Function ms() As String
            Return NameOf(ms)
        End Function

        Public Shared Function mt() As String
            Return NameOf(mt)
        End Function

        Public Shared Function mu() As String
            Return NameOf(mu)
        End Function

        Public Shared Function mv() As String
            Return NameOf(mv)
        End Function

        Public Shared Function mw() As String
            Return NameOf(mw)
        End Function

        Public Shared Function mx() As String
            Return NameOf(mx)
        End Function

        Public Shared Function my() As String
            Return NameOf(my)
        End Function

        Public Shared Function mz() As String
            Return NameOf(mz)
        End Function

        Public Shared Function na() As String
            Return NameOf(na)
        End Function

        Public Shared Function nb() As String
            Return NameOf(nb)
        End Function

        Public Shared Function nd() As String
            Return NameOf(nd)
        End Function

        Public Shared Function ª() As String
            Return NameOf(ª)
        End Function

        Public Shared Function µ() As String
            Return NameOf(µ)
        End Function

        Public Shared Function º() As String
            Return NameOf(º)
        End Function

        Public Shared Function Έ() As String
            Return NameOf(Έ)
        End Function

        Public Shared Function Ή() As String
            Return NameOf(Ή)
        End Function

        Public Shared Function Ί() As String
            Return NameOf(Ί)
        End Function

        Public Shared Function Ό() As String
            Return NameOf(Ό)
        End Function

        Public Shared Function Ύ() As String
            Return NameOf(Ύ)
        End Function

        Public Shared Function Ώ() As String
            Return NameOf(Ώ)
        End Function

        Public Shared Function ΐ() As String
            Return NameOf(ΐ)
        End Function

        Public Shared Function Α() As String
            Return NameOf(Α)
        End Function

        Public Shared Function Β() As String
            Return NameOf(Β)
        End Function

        Public Shared Function Γ() As String
            Return NameOf(Γ)
        End Function

        Public Shared Function Δ() As String
            Return NameOf(Δ)
        End Function

        Public Shared Function Ε() As String
            Return NameOf(Ε)
        End Function

        Public Shared Function Ζ() As String
            Return NameOf(Ζ)
        End Function

        Public Shared Function Η() As String
            Return NameOf(Η)
        End Function

        Public Shared Function Θ() As String
            Return NameOf(Θ)
        End Function

        Public Shared Function Ι() As String
            Return NameOf(Ι)
        End Function

        Public Shared Function Κ() As String
            Return NameOf(Κ)
        End Function

        Public Shared Function Λ() As String
            Return NameOf(Λ)
        End Function

        Public Shared Function Μ() As String
            Return NameOf(Μ)
        End Function

        Public Shared Function Ξ() As String
            Return NameOf(Ξ)
        End Function

        Public Shared Function Ο() As String
            Return NameOf(Ο)
        End Function

        Public Shared Function Π() As String
            Return NameOf(Π)
        End Function

        Public Shared Function Ρ() As String
            Return NameOf(Ρ)
        End Function

        Public Shared Function Σ() As String
            Return NameOf(Σ)
        End Function

        Public Shared Function Τ() As String
            Return NameOf(Τ)
        End Function

        Public Shared Function Υ() As String
            Return NameOf(Υ)
        End Function

        Public Shared Function Φ() As String
            Return NameOf(Φ)
        End Function

        Public Shared Function Χ() As String
            Return NameOf(Χ)
        End Function

        Public Shared Function Ψ() As String
            Return NameOf(Ψ)
        End Function

        Public Shared Function Ω() As String
            Return NameOf(Ω)
        End Function

        Public Shared Function Ϊ() As String
            Return NameOf(Ϊ)
        End Function

        Public Shared Function Ϋ() As String
            Return NameOf(Ϋ)
        End Function

        Public Shared Function ά() As String
            Return NameOf(ά)
        End Function

        Public Shared Function ΰ() As String
            Return NameOf(ΰ)
        End Function

        Public Shared Function И() As String
            Return NameOf(И)
        End Function

        Public Shared Function Й() As String
            Return NameOf(Й)
        End Function

        Public Shared Function К() As String
            Return NameOf(К)
        End Function

        Public Shared Function ш() As String
            Return NameOf(ш)
        End Function

        Public Shared Function ў() As String
            Return NameOf(ў)
        End Function

        Public Shared Function ґ() As String
            Return NameOf(ґ)
        End Function

        Public Shared Function Ғ() As String
            Return NameOf(Ғ)
        End Function

        Public Shared Function Җ() As String
            Return NameOf(Җ)
        End Function

        Public Shared Function қ() As String
            Return NameOf(қ)
        End Function

        Public Shared Function Ҝ() As String
            Return NameOf(Ҝ)
        End Function

        Public Shared Function Ң() As String
            Return NameOf(Ң)
        End Function

        Public Shared Function Ү() As String
            Return NameOf(Ү)
        End Function

        Public Shared Function Ұ() As String
            Return NameOf(Ұ)
        End Function

        Public Shared Function Ҳ() As String
            Return NameOf(Ҳ)
        End Function

        Public Shared Function Ҹ() As String
            Return NameOf(Ҹ)
        End Function

        Public Shared Function Һ() As String
            Return NameOf(Һ)
        End Function

        Public Shared Function Ә() As String
            Return NameOf(Ә)
        End Function

        Public Shared Function Ө() As String
            Return NameOf(Ө)
        End Function

    End Class
End Namespace
