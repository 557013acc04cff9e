' The resource strings of the task wizard's page FillInFieldPage (its designer reads Global.My.Resources.Resources.*):
' no resource file of the first commit holds them. Placeholders, their own names (the file dialog's filter with "|*.*").
Namespace My.Resources
    Partial Friend Module Resources
        Friend ReadOnly Property COLA() As String
            Get
                Return NameOf(COLA)
            End Get
        End Property
        Friend ReadOnly Property COLB() As String
            Get
                Return NameOf(COLB)
            End Get
        End Property
        Friend ReadOnly Property COLC() As String
            Get
                Return NameOf(COLC)
            End Get
        End Property
        Friend ReadOnly Property COLD() As String
            Get
                Return NameOf(COLD)
            End Get
        End Property
        Friend ReadOnly Property COLE() As String
            Get
                Return NameOf(COLE)
            End Get
        End Property
        Friend ReadOnly Property COLF() As String
            Get
                Return NameOf(COLF)
            End Get
        End Property
        Friend ReadOnly Property COLG() As String
            Get
                Return NameOf(COLG)
            End Get
        End Property
        Friend ReadOnly Property COLH() As String
            Get
                Return NameOf(COLH)
            End Get
        End Property
        Friend ReadOnly Property COLI() As String
            Get
                Return NameOf(COLI)
            End Get
        End Property
        Friend ReadOnly Property COLJ() As String
            Get
                Return NameOf(COLJ)
            End Get
        End Property
        Friend ReadOnly Property COLK() As String
            Get
                Return NameOf(COLK)
            End Get
        End Property
        Friend ReadOnly Property COLL() As String
            Get
                Return NameOf(COLL)
            End Get
        End Property
        Friend ReadOnly Property COLM() As String
            Get
                Return NameOf(COLM)
            End Get
        End Property
        Friend ReadOnly Property COLN() As String
            Get
                Return NameOf(COLN)
            End Get
        End Property
        Friend ReadOnly Property COLNA() As String
            Get
                Return NameOf(COLNA)
            End Get
        End Property
        Friend ReadOnly Property COLNB() As String
            Get
                Return NameOf(COLNB)
            End Get
        End Property
        Friend ReadOnly Property COLNC() As String
            Get
                Return NameOf(COLNC)
            End Get
        End Property
        Friend ReadOnly Property COLND() As String
            Get
                Return NameOf(COLND)
            End Get
        End Property
        Friend ReadOnly Property COLNE() As String
            Get
                Return NameOf(COLNE)
            End Get
        End Property
        Friend ReadOnly Property COLNF() As String
            Get
                Return NameOf(COLNF)
            End Get
        End Property
        Friend ReadOnly Property COLNG() As String
            Get
                Return NameOf(COLNG)
            End Get
        End Property
        Friend ReadOnly Property COLNH() As String
            Get
                Return NameOf(COLNH)
            End Get
        End Property
        Friend ReadOnly Property COLNI() As String
            Get
                Return NameOf(COLNI)
            End Get
        End Property
        Friend ReadOnly Property COLNJ() As String
            Get
                Return NameOf(COLNJ)
            End Get
        End Property
        Friend ReadOnly Property COLNK() As String
            Get
                Return NameOf(COLNK)
            End Get
        End Property
        Friend ReadOnly Property COLNL() As String
            Get
                Return NameOf(COLNL)
            End Get
        End Property
        Friend ReadOnly Property COLNM() As String
            Get
                Return NameOf(COLNM)
            End Get
        End Property
        Friend ReadOnly Property COLNN() As String
            Get
                Return NameOf(COLNN)
            End Get
        End Property
        Friend ReadOnly Property COLO() As String
            Get
                Return NameOf(COLO)
            End Get
        End Property
        Friend ReadOnly Property COLP() As String
            Get
                Return NameOf(COLP)
            End Get
        End Property
        Friend ReadOnly Property COLQ() As String
            Get
                Return NameOf(COLQ)
            End Get
        End Property
        Friend ReadOnly Property COLR() As String
            Get
                Return NameOf(COLR)
            End Get
        End Property
        Friend ReadOnly Property COLS() As String
            Get
                Return NameOf(COLS)
            End Get
        End Property
        Friend ReadOnly Property COLT() As String
            Get
                Return NameOf(COLT)
            End Get
        End Property
        Friend ReadOnly Property COLU() As String
            Get
                Return NameOf(COLU)
            End Get
        End Property
        Friend ReadOnly Property COLV() As String
            Get
                Return NameOf(COLV)
            End Get
        End Property
        Friend ReadOnly Property COLW() As String
            Get
                Return NameOf(COLW)
            End Get
        End Property
        Friend ReadOnly Property CSVFILTER() As String
            Get
                Return NameOf(CSVFILTER) & "|*.*"
            End Get
        End Property
        Friend ReadOnly Property SELECTCOLUMNDEFAULT01() As String
            Get
                Return NameOf(SELECTCOLUMNDEFAULT01)
            End Get
        End Property
        Friend ReadOnly Property SELECTCOLUMNDEFAULT02() As String
            Get
                Return NameOf(SELECTCOLUMNDEFAULT02)
            End Get
        End Property
        Friend ReadOnly Property SELECTCSV() As String
            Get
                Return NameOf(SELECTCSV)
            End Get
        End Property
    End Module
End Namespace
