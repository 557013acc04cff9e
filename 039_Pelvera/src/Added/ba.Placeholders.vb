' String table that the code reads and that no file holds: each member returns its own name (placeholder).

Namespace Pelvera.XPlica.UIManagement
    Partial Friend NotInheritable Class ba
        Public Shared Function [aab]() As String
            Return NameOf([aab])
        End Function
        Public Shared Function [aad]() As String
            Return NameOf([aad])
        End Function
        Public Shared Function [abx]() As String
            Return NameOf([abx])
        End Function
        Public Shared Function [acf]() As String
            Return NameOf([acf])
        End Function
        Public Shared Function [axg]() As String
            Return NameOf([axg])
        End Function
        Public Shared Function [axh]() As String
            Return NameOf([axh])
        End Function
        Public Shared Function [axi]() As String
            Return NameOf([axi])
        End Function
        Public Shared Function [axj]() As String
            Return NameOf([axj])
        End Function
        Public Shared Function [axk]() As String
            Return NameOf([axk])
        End Function
        Public Shared Function [axl]() As String
            Return NameOf([axl])
        End Function
        Public Shared Function [axm]() As String
            Return NameOf([axm])
        End Function
        Public Shared Function [axn]() As String
            Return NameOf([axn])
        End Function
        Public Shared Function [axo]() As String
            Return NameOf([axo])
        End Function
        Public Shared Function [axp]() As String
            Return NameOf([axp])
        End Function
        Public Shared Function [axq]() As String
            Return NameOf([axq])
        End Function
        Public Shared Function [axr]() As String
            Return NameOf([axr])
        End Function
        Public Shared Function [axs]() As String
            Return NameOf([axs])
        End Function
        Public Shared Function [axt]() As String
            Return NameOf([axt])
        End Function
        Public Shared Function [axu]() As String
            Return NameOf([axu])
        End Function
        Public Shared Function [axv]() As String
            Return NameOf([axv])
        End Function
        Public Shared Function [axw]() As String
            Return NameOf([axw])
        End Function
        Public Shared Function [axx]() As String
            Return NameOf([axx])
        End Function
        Public Shared Function [axy]() As String
            Return NameOf([axy])
        End Function
        Public Shared Function [axz]() As String
            Return NameOf([axz])
        End Function
        Public Shared Function [aya]() As String
            Return NameOf([aya])
        End Function
        Public Shared Function [ayb]() As String
            Return NameOf([ayb])
        End Function
        Public Shared Function [ayc]() As String
            Return NameOf([ayc])
        End Function
        Public Shared Function [ayd]() As String
            Return NameOf([ayd])
        End Function
        Public Shared Function [aye]() As String
            Return NameOf([aye])
        End Function
        Public Shared Function [ayf]() As String
            Return NameOf([ayf])
        End Function
        Public Shared Function [ayg]() As String
            Return NameOf([ayg])
        End Function
        Public Shared Function [ayh]() As String
            Return NameOf([ayh])
        End Function
        Public Shared Function [ayi]() As String
            Return NameOf([ayi])
        End Function
        Public Shared Function [ayj]() As String
            Return NameOf([ayj])
        End Function
        Public Shared Function [ayk]() As String
            Return NameOf([ayk])
        End Function
        Public Shared Function [ayl]() As String
            Return NameOf([ayl])
        End Function
        Public Shared Function [baz]() As String
            Return NameOf([baz])
        End Function
        Public Shared Function [bbd]() As String
            Return NameOf([bbd])
        End Function
        Public Shared Function [bbf]() As String
            Return NameOf([bbf])
        End Function
        Public Shared Function [bdc]() As String
            Return NameOf([bdc])
        End Function
        Public Shared Function [bfw]() As String
            Return NameOf([bfw])
        End Function
        Public Shared Function [bhj]() As String
            Return NameOf([bhj])
        End Function
        Public Shared Function [bly]() As String
            Return NameOf([bly])
        End Function
        Public Shared Function [bmf]() As String
            Return NameOf([bmf])
        End Function
        Public Shared Function [bmt]() As String
            Return NameOf([bmt])
        End Function
        Public Shared Function [bqs]() As String
            Return NameOf([bqs])
        End Function
        Public Shared Function [bqt]() As String
            Return NameOf([bqt])
        End Function
        Public Shared Function [bqu]() As String
            Return NameOf([bqu])
        End Function
        Public Shared Function [bqv]() As String
            Return NameOf([bqv])
        End Function
        Public Shared Function [bqw]() As String
            Return NameOf([bqw])
        End Function
        Public Shared Function [bqx]() As String
            Return NameOf([bqx])
        End Function
        Public Shared Function [bqy]() As String
            Return NameOf([bqy])
        End Function
        Public Shared Function [bqz]() As String
            Return NameOf([bqz])
        End Function
        Public Shared Function [bra]() As String
            Return NameOf([bra])
        End Function
        Public Shared Function [brb]() As String
            Return NameOf([brb])
        End Function
        Public Shared Function [brc]() As String
            Return NameOf([brc])
        End Function
        Public Shared Function [brd]() As String
            Return NameOf([brd])
        End Function
        Public Shared Function [bre]() As String
            Return NameOf([bre])
        End Function
        Public Shared Function [brf]() As String
            Return NameOf([brf])
        End Function
        Public Shared Function [brg]() As String
            Return NameOf([brg])
        End Function
        Public Shared Function [brh]() As String
            Return NameOf([brh])
        End Function
        Public Shared Function [bri]() As String
            Return NameOf([bri])
        End Function
        Public Shared Function [brj]() As String
            Return NameOf([brj])
        End Function
        Public Shared Function [brk]() As String
            Return NameOf([brk])
        End Function
        Public Shared Function [brl]() As String
            Return NameOf([brl])
        End Function
        Public Shared Function [brm]() As String
            Return NameOf([brm])
        End Function
        Public Shared Function [brn]() As String
            Return NameOf([brn])
        End Function
        Public Shared Function [bro]() As String
            Return NameOf([bro])
        End Function
        Public Shared Function [brp]() As String
            Return NameOf([brp])
        End Function
        Public Shared Function [brq]() As String
            Return NameOf([brq])
        End Function
        Public Shared Function [brr]() As String
            Return NameOf([brr])
        End Function
        Public Shared Function [brs]() As String
            Return NameOf([brs])
        End Function
        Public Shared Function [brt]() As String
            Return NameOf([brt])
        End Function
        Public Shared Function [bru]() As String
            Return NameOf([bru])
        End Function
        Public Shared Function [brv]() As String
            Return NameOf([brv])
        End Function
        Public Shared Function [brw]() As String
            Return NameOf([brw])
        End Function
        Public Shared Function [brx]() As String
            Return NameOf([brx])
        End Function
        Public Shared Function [bry]() As String
            Return NameOf([bry])
        End Function
        Public Shared Function [brz]() As String
            Return NameOf([brz])
        End Function
        Public Shared Function [bsa]() As String
            Return NameOf([bsa])
        End Function
        Public Shared Function [bsb]() As String
            Return NameOf([bsb])
        End Function
        Public Shared Function [bsc]() As String
            Return NameOf([bsc])
        End Function
        Public Shared Function [bsd]() As String
            Return NameOf([bsd])
        End Function
        Public Shared Function [bse]() As String
            Return NameOf([bse])
        End Function
        Public Shared Function [bsf]() As String
            Return NameOf([bsf])
        End Function
        Public Shared Function [bsg]() As String
            Return NameOf([bsg])
        End Function
        Public Shared Function [bsh]() As String
            Return NameOf([bsh])
        End Function
        Public Shared Function [bsi]() As String
            Return NameOf([bsi])
        End Function
        Public Shared Function [bsj]() As String
            Return NameOf([bsj])
        End Function
        Public Shared Function [bsk]() As String
            Return NameOf([bsk])
        End Function
        Public Shared Function [bsl]() As String
            Return NameOf([bsl])
        End Function
        Public Shared Function [bsm]() As String
            Return NameOf([bsm])
        End Function
        Public Shared Function [bsn]() As String
            Return NameOf([bsn])
        End Function
        Public Shared Function [bso]() As String
            Return NameOf([bso])
        End Function
        Public Shared Function [bsp]() As String
            Return NameOf([bsp])
        End Function
        Public Shared Function [bsq]() As String
            Return NameOf([bsq])
        End Function
        Public Shared Function [bsr]() As String
            Return NameOf([bsr])
        End Function
        Public Shared Function [bss]() As String
            Return NameOf([bss])
        End Function
        Public Shared Function [bst]() As String
            Return NameOf([bst])
        End Function
        Public Shared Function [bsu]() As String
            Return NameOf([bsu])
        End Function
        Public Shared Function [bsv]() As String
            Return NameOf([bsv])
        End Function
        Public Shared Function [bsw]() As String
            Return NameOf([bsw])
        End Function
        Public Shared Function [bsx]() As String
            Return NameOf([bsx])
        End Function
        Public Shared Function [bsy]() As String
            Return NameOf([bsy])
        End Function
        Public Shared Function [bsz]() As String
            Return NameOf([bsz])
        End Function
        Public Shared Function [bta]() As String
            Return NameOf([bta])
        End Function
        Public Shared Function [btb]() As String
            Return NameOf([btb])
        End Function
        Public Shared Function [btc]() As String
            Return NameOf([btc])
        End Function
        Public Shared Function [btd]() As String
            Return NameOf([btd])
        End Function
        Public Shared Function [bte]() As String
            Return NameOf([bte])
        End Function
        Public Shared Function [btf]() As String
            Return NameOf([btf])
        End Function
        Public Shared Function [btg]() As String
            Return NameOf([btg])
        End Function
        Public Shared Function [bth]() As String
            Return NameOf([bth])
        End Function
        Public Shared Function [bti]() As String
            Return NameOf([bti])
        End Function
        Public Shared Function [btj]() As String
            Return NameOf([btj])
        End Function
        Public Shared Function [dtx]() As String
            Return NameOf([dtx])
        End Function
        Public Shared Function [dwy]() As String
            Return NameOf([dwy])
        End Function
        Public Shared Function [dwz]() As String
            Return NameOf([dwz])
        End Function
        Public Shared Function [dxa]() As String
            Return NameOf([dxa])
        End Function
        Public Shared Function [dxb]() As String
            Return NameOf([dxb])
        End Function
        Public Shared Function [dxc]() As String
            Return NameOf([dxc])
        End Function
        Public Shared Function [ebl]() As String
            Return NameOf([ebl])
        End Function
        Public Shared Function [ebm]() As String
            Return NameOf([ebm])
        End Function
        Public Shared Function [ebw]() As String
            Return NameOf([ebw])
        End Function
        Public Shared Function [ebz]() As String
            Return NameOf([ebz])
        End Function
        Public Shared Function [ecb]() As String
            Return NameOf([ecb])
        End Function
        Public Shared Function [hl]() As String
            Return NameOf([hl])
        End Function
        Public Shared Function [hm]() As String
            Return NameOf([hm])
        End Function
        Public Shared Function [hn]() As String
            Return NameOf([hn])
        End Function
        Public Shared Function [ho]() As String
            Return NameOf([ho])
        End Function
        Public Shared Function [im]() As String
            Return NameOf([im])
        End Function
        Public Shared Function [io]() As String
            Return NameOf([io])
        End Function
        Public Shared Function [iz]() As String
            Return NameOf([iz])
        End Function
        Public Shared Function [jb]() As String
            Return NameOf([jb])
        End Function
        Public Shared Function [jd]() As String
            Return NameOf([jd])
        End Function
        Public Shared Function [kc]() As String
            Return NameOf([kc])
        End Function
        Public Shared Function [kh]() As String
            Return NameOf([kh])
        End Function
        Public Shared Function [kv]() As String
            Return NameOf([kv])
        End Function
        Public Shared Function [kw]() As String
            Return NameOf([kw])
        End Function
        Public Shared Function [kx]() As String
            Return NameOf([kx])
        End Function
        Public Shared Function [ky]() As String
            Return NameOf([ky])
        End Function
        Public Shared Function [kz]() As String
            Return NameOf([kz])
        End Function
        Public Shared Function [la]() As String
            Return NameOf([la])
        End Function
        Public Shared Function [lb]() As String
            Return NameOf([lb])
        End Function
        Public Shared Function [lc]() As String
            Return NameOf([lc])
        End Function
        Public Shared Function [ld]() As String
            Return NameOf([ld])
        End Function
        Public Shared Function [le]() As String
            Return NameOf([le])
        End Function
        Public Shared Function [lf]() As String
            Return NameOf([lf])
        End Function
        Public Shared Function [lg]() As String
            Return NameOf([lg])
        End Function
        Public Shared Function [lh]() As String
            Return NameOf([lh])
        End Function
        Public Shared Function [li]() As String
            Return NameOf([li])
        End Function
        Public Shared Function [lj]() As String
            Return NameOf([lj])
        End Function
        Public Shared Function [lk]() As String
            Return NameOf([lk])
        End Function
        Public Shared Function [ll]() As String
            Return NameOf([ll])
        End Function
        Public Shared Function [mz]() As String
            Return NameOf([mz])
        End Function
        Public Shared Function [na]() As String
            Return NameOf([na])
        End Function
        Public Shared Function [nb]() As String
            Return NameOf([nb])
        End Function
        Public Shared Function [nc]() As String
            Return NameOf([nc])
        End Function
        Public Shared Function [nd]() As String
            Return NameOf([nd])
        End Function
        Public Shared Function [ne]() As String
            Return NameOf([ne])
        End Function
        Public Shared Function [nf]() As String
            Return NameOf([nf])
        End Function
        Public Shared Function [ng]() As String
            Return NameOf([ng])
        End Function
        Public Shared Function [nh]() As String
            Return NameOf([nh])
        End Function
        Public Shared Function [ni]() As String
            Return NameOf([ni])
        End Function
        Public Shared Function [nj]() As String
            Return NameOf([nj])
        End Function
        Public Shared Function [nk]() As String
            Return NameOf([nk])
        End Function
        Public Shared Function [nl]() As String
            Return NameOf([nl])
        End Function
        Public Shared Function [nm]() As String
            Return NameOf([nm])
        End Function
        Public Shared Function [nn]() As String
            Return NameOf([nn])
        End Function
        Public Shared Function [no]() As String
            Return NameOf([no])
        End Function
        Public Shared Function [np]() As String
            Return NameOf([np])
        End Function
        Public Shared Function [nq]() As String
            Return NameOf([nq])
        End Function
        Public Shared Function [nr]() As String
            Return NameOf([nr])
        End Function
        Public Shared Function [ns]() As String
            Return NameOf([ns])
        End Function
        Public Shared Function [nt]() As String
            Return NameOf([nt])
        End Function
        Public Shared Function [nu]() As String
            Return NameOf([nu])
        End Function
        Public Shared Function [nv]() As String
            Return NameOf([nv])
        End Function
        Public Shared Function [nw]() As String
            Return NameOf([nw])
        End Function
        Public Shared Function [nx]() As String
            Return NameOf([nx])
        End Function
        Public Shared Function [ny]() As String
            Return NameOf([ny])
        End Function
        Public Shared Function [nz]() As String
            Return NameOf([nz])
        End Function
        Public Shared Function [oa]() As String
            Return NameOf([oa])
        End Function
        Public Shared Function [ob]() As String
            Return NameOf([ob])
        End Function
        Public Shared Function [oc]() As String
            Return NameOf([oc])
        End Function
        Public Shared Function [od]() As String
            Return NameOf([od])
        End Function
        Public Shared Function [oe]() As String
            Return NameOf([oe])
        End Function
        Public Shared Function [of]() As String
            Return NameOf([of])
        End Function
        Public Shared Function [oh]() As String
            Return NameOf([oh])
        End Function
        Public Shared Function [oi]() As String
            Return NameOf([oi])
        End Function
        Public Shared Function [ok]() As String
            Return NameOf([ok])
        End Function
        Public Shared Function [ol]() As String
            Return NameOf([ol])
        End Function
        Public Shared Function [oo]() As String
            Return NameOf([oo])
        End Function
        Public Shared Function [op]() As String
            Return NameOf([op])
        End Function
        Public Shared Function [os]() As String
            Return NameOf([os])
        End Function
        Public Shared Function [ot]() As String
            Return NameOf([ot])
        End Function
        Public Shared Function [ou]() As String
            Return NameOf([ou])
        End Function
        Public Shared Function [ov]() As String
            Return NameOf([ov])
        End Function
        Public Shared Function [ow]() As String
            Return NameOf([ow])
        End Function
        Public Shared Function [ox]() As String
            Return NameOf([ox])
        End Function
        Public Shared Function [oy]() As String
            Return NameOf([oy])
        End Function
        Public Shared Function [oz]() As String
            Return NameOf([oz])
        End Function
        Public Shared Function [pa]() As String
            Return NameOf([pa])
        End Function
        Public Shared Function [pb]() As String
            Return NameOf([pb])
        End Function
        Public Shared Function [pc]() As String
            Return NameOf([pc])
        End Function
        Public Shared Function [pd]() As String
            Return NameOf([pd])
        End Function
        Public Shared Function [pe]() As String
            Return NameOf([pe])
        End Function
        Public Shared Function [pf]() As String
            Return NameOf([pf])
        End Function
        Public Shared Function [pg]() As String
            Return NameOf([pg])
        End Function
        Public Shared Function [ph]() As String
            Return NameOf([ph])
        End Function
        Public Shared Function [pi]() As String
            Return NameOf([pi])
        End Function
        Public Shared Function [qo]() As String
            Return NameOf([qo])
        End Function
        Public Shared Function [qy]() As String
            Return NameOf([qy])
        End Function
        Public Shared Function [rx]() As String
            Return NameOf([rx])
        End Function
        Public Shared Function [ry]() As String
            Return NameOf([ry])
        End Function
        Public Shared Function [rz]() As String
            Return NameOf([rz])
        End Function
        Public Shared Function [sa]() As String
            Return NameOf([sa])
        End Function
        Public Shared Function [sb]() As String
            Return NameOf([sb])
        End Function
        Public Shared Function [sc]() As String
            Return NameOf([sc])
        End Function
        Public Shared Function [sd]() As String
            Return NameOf([sd])
        End Function
        Public Shared Function [se]() As String
            Return NameOf([se])
        End Function
        Public Shared Function [sx]() As String
            Return NameOf([sx])
        End Function
        Public Shared Function [sy]() As String
            Return NameOf([sy])
        End Function
        Public Shared Function [th]() As String
            Return NameOf([th])
        End Function
        Public Shared Function [ty]() As String
            Return NameOf([ty])
        End Function
        Public Shared Function [vv]() As String
            Return NameOf([vv])
        End Function
        Public Shared Function [wf]() As String
            Return NameOf([wf])
        End Function
        Public Shared Function [wx]() As String
            Return NameOf([wx])
        End Function
        Public Shared Function [xq]() As String
            Return NameOf([xq])
        End Function
        Public Shared Function [xs]() As String
            Return NameOf([xs])
        End Function
        Public Shared Function [xv]() As String
            Return NameOf([xv])
        End Function
        Public Shared Function [xx]() As String
            Return NameOf([xx])
        End Function
        Public Shared Function [yf]() As String
            Return NameOf([yf])
        End Function
        Public Shared Function [zc]() As String
            Return NameOf([zc])
        End Function
        Public Shared Function [ze]() As String
            Return NameOf([ze])
        End Function
        Public Shared Function [zg]() As String
            Return NameOf([zg])
        End Function
        Public Shared Function [zl]() As String
            Return NameOf([zl])
        End Function
        Public Shared Function [zt]() As String
            Return NameOf([zt])
        End Function
        Public Shared Function [zv]() As String
            Return NameOf([zv])
        End Function
        Public Shared Function [zx]() As String
            Return NameOf([zx])
        End Function
        Public Shared Function [zz]() As String
            Return NameOf([zz])
        End Function
        Public Shared Function [ªЛ]() As String
            Return NameOf([ªЛ])
        End Function
        Public Shared Function [ªФ]() As String
            Return NameOf([ªФ])
        End Function
        Public Shared Function [ªЦ]() As String
            Return NameOf([ªЦ])
        End Function
        Public Shared Function [ªЧ]() As String
            Return NameOf([ªЧ])
        End Function
        Public Shared Function [ªШ]() As String
            Return NameOf([ªШ])
        End Function
        Public Shared Function [ªЪ]() As String
            Return NameOf([ªЪ])
        End Function
        Public Shared Function [ªЫ]() As String
            Return NameOf([ªЫ])
        End Function
        Public Shared Function [ªЬ]() As String
            Return NameOf([ªЬ])
        End Function
        Public Shared Function [ªЭ]() As String
            Return NameOf([ªЭ])
        End Function
        Public Shared Function [ªз]() As String
            Return NameOf([ªз])
        End Function
        Public Shared Function [ªи]() As String
            Return NameOf([ªи])
        End Function
        Public Shared Function [Ή]() As String
            Return NameOf([Ή])
        End Function
        Public Shared Function [Α]() As String
            Return NameOf([Α])
        End Function
        Public Shared Function [θ]() As String
            Return NameOf([θ])
        End Function
        Public Shared Function [κ]() As String
            Return NameOf([κ])
        End Function
        Public Shared Function [λ]() As String
            Return NameOf([λ])
        End Function
        Public Shared Function [μ]() As String
            Return NameOf([μ])
        End Function
        Public Shared Function [Д]() As String
            Return NameOf([Д])
        End Function
        Public Shared Function [И]() As String
            Return NameOf([И])
        End Function
        Public Shared Function [Й]() As String
            Return NameOf([Й])
        End Function
        Public Shared Function [М]() As String
            Return NameOf([М])
        End Function
        Public Shared Function [П]() As String
            Return NameOf([П])
        End Function
        Public Shared Function [Ы]() As String
            Return NameOf([Ы])
        End Function
        Public Shared Function [Ь]() As String
            Return NameOf([Ь])
        End Function
        Public Shared Function [ұ]() As String
            Return NameOf([ұ])
        End Function
        Public Shared Function [Ҳ]() As String
            Return NameOf([Ҳ])
        End Function
        Public Shared Function [Ҹ]() As String
            Return NameOf([Ҹ])
        End Function
    End Class
End Namespace
