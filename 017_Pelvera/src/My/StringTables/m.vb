Namespace My
    ''' <summary>
    ''' String table My.m: the first commit calls it but does not hold it. Each member is a
    ''' placeholder that returns its own name.
    ''' </summary>
    Friend NotInheritable Class m

        Private Sub New()
        End Sub

        Friend Shared Function bc() As String
            Return NameOf(bc)
        End Function

        Friend Shared Function fe() As String
            Return NameOf(fe)
        End Function

        Friend Shared Function ik() As String
            Return NameOf(ik)
        End Function

        Friend Shared Function il() As String
            Return NameOf(il)
        End Function

        Friend Shared Function im() As String
            Return NameOf(im)
        End Function

        Friend Shared Function io() As String
            Return NameOf(io)
        End Function

        Friend Shared Function ip() As String
            Return NameOf(ip)
        End Function

        Friend Shared Function iq() As String
            Return NameOf(iq)
        End Function

        Friend Shared Function ir() As String
            Return NameOf(ir)
        End Function

        Friend Shared Function iu() As String
            Return NameOf(iu)
        End Function

        Friend Shared Function iv() As String
            Return NameOf(iv)
        End Function

        Friend Shared Function iw() As String
            Return NameOf(iw)
        End Function

        Friend Shared Function ix() As String
            Return NameOf(ix)
        End Function

        Friend Shared Function iy() As String
            Return NameOf(iy)
        End Function

        Friend Shared Function iz() As String
            Return NameOf(iz)
        End Function

        Friend Shared Function ja() As String
            Return NameOf(ja)
        End Function

        Friend Shared Function jb() As String
            Return NameOf(jb)
        End Function

        Friend Shared Function jc() As String
            Return NameOf(jc)
        End Function

        Friend Shared Function jd() As String
            Return NameOf(jd)
        End Function

        Friend Shared Function je() As String
            Return NameOf(je)
        End Function

        Friend Shared Function jf() As String
            Return NameOf(jf)
        End Function

        Friend Shared Function jg() As String
            Return NameOf(jg)
        End Function

        Friend Shared Function jh() As String
            Return NameOf(jh)
        End Function

        Friend Shared Function ji() As String
            Return NameOf(ji)
        End Function

        Friend Shared Function jj() As String
            Return NameOf(jj)
        End Function

        Friend Shared Function jk() As String
            Return NameOf(jk)
        End Function

        Friend Shared Function jl() As String
            Return NameOf(jl)
        End Function

        Friend Shared ReadOnly Property М() As String
            Get
                Return NameOf(М)
            End Get
        End Property

        Friend Shared ReadOnly Property д() As String
            Get
                Return NameOf(д)
            End Get
        End Property

        Friend Shared ReadOnly Property е() As String
            Get
                Return NameOf(е)
            End Get
        End Property

        Friend Shared ReadOnly Property ѓ() As String
            Get
                Return NameOf(ѓ)
            End Get
        End Property

        Friend Shared ReadOnly Property є() As String
            Get
                Return NameOf(є)
            End Get
        End Property

        Friend Shared ReadOnly Property ѕ() As String
            Get
                Return NameOf(ѕ)
            End Get
        End Property

        Friend Shared ReadOnly Property і() As String
            Get
                Return NameOf(і)
            End Get
        End Property

        Friend Shared ReadOnly Property ї() As String
            Get
                Return NameOf(ї)
            End Get
        End Property

        Friend Shared ReadOnly Property ј() As String
            Get
                Return NameOf(ј)
            End Get
        End Property

        Friend Shared ReadOnly Property љ() As String
            Get
                Return NameOf(љ)
            End Get
        End Property

        Friend Shared ReadOnly Property њ() As String
            Get
                Return NameOf(њ)
            End Get
        End Property

        Friend Shared ReadOnly Property ћ() As String
            Get
                Return NameOf(ћ)
            End Get
        End Property

        Friend Shared ReadOnly Property ќ() As String
            Get
                Return NameOf(ќ)
            End Get
        End Property

        Friend Shared ReadOnly Property ў() As String
            Get
                Return NameOf(ў)
            End Get
        End Property
    End Class
End Namespace
