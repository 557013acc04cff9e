' Builds the fixed rows of property names that the form lists for several file kinds, one method
' per kind, each turning a hard-coded sequence of StringTable entries into ListViewItem objects.
' Every method follows the same path: it fills an ArrayList in display order, sizes an array to
' its count, copies each entry into a new ListViewItem that carries one image index fixed for that
' method, and returns the array. The methods share no state and need no call order, so each call
' builds a fresh set of items. On any exception a method writes to ErrorLog.ActiveErrorLogWriter
' and ends without a Return, so its caller receives Nothing instead of an array.
Imports App
Imports Pelvera.Windows.Application.Logging

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Partial Private Class PropertyItemProvider
        ''' <summary>
        ''' Builds the PNG row set with image index 10; its list of names is the same as the one in
        ''' GetTifPropertyList, in the same order, and only the image index and log arguments
        ''' differ.
        ''' </summary>
        Public Function GetPngPropertyItems() As ListViewItem()
            Try
                ' The ArrayList is only a staging step: the order of entries in AddRange is the
                ' order of the returned items, so inserting a name here shifts every later row
                ' down by one.
                Dim Types As ArrayList = New ArrayList
                ' The names come straight from StringTable fields, so a new row needs a matching
                ' field there first; a duplicate field in this list simply yields two rows with
                ' the same text, since nothing here checks for repeats.
                Types.AddRange(New String() {StringTable.lv, StringTable.qb, StringTable.qc, StringTable.qd, StringTable.qe, StringTable.qf, _
                                             StringTable.qg, StringTable.qh, StringTable.mt, StringTable.qi, StringTable.qj, StringTable.qk, _
                                             StringTable.ql, StringTable.qm, StringTable.qn, StringTable.qo, StringTable.qp, StringTable.afg, _
                                             StringTable.qq, StringTable.qr, StringTable.qs, StringTable.qt, StringTable.qu, StringTable.qv, _
                                             StringTable.qw, StringTable.qx, StringTable.qy, StringTable.qz, StringTable.ra, StringTable.rb, _
                                             StringTable.rc, StringTable.rd, StringTable.re, StringTable.rf, StringTable.rg, StringTable.rh, _
                                             StringTable.ri, StringTable.rj, StringTable.rk, StringTable.rl, StringTable.rm, StringTable.rn, _
                                             StringTable.pw, StringTable.ro, StringTable.rp, StringTable.rq, StringTable.rr, StringTable.rs, _
                                             StringTable.rt, StringTable.ru, StringTable.rv, StringTable.rw, StringTable.rx, StringTable.ry, _
                                             StringTable.rz, StringTable.sa, StringTable.sb, StringTable.sc, StringTable.sd, StringTable.se, _
                                             StringTable.sf, StringTable.sg, StringTable.sh, StringTable.si, StringTable.sj, StringTable.sk, _
                                             StringTable.sl, StringTable.sm, StringTable.sn, StringTable.so, StringTable.sp, StringTable.sq, _
                                             StringTable.sr, StringTable.ss, StringTable.st, StringTable.su, StringTable.sv, StringTable.sw, _
                                             StringTable.sx, StringTable.sy, StringTable.sz, StringTable.ta, StringTable.tb, StringTable.tc, _
                                             StringTable.td, StringTable.te, StringTable.tf, StringTable.tg, StringTable.th, StringTable.ti, _
                                             StringTable.tj, StringTable.tk, StringTable.tl, StringTable.tm, StringTable.tn, StringTable.[to], _
                                             StringTable.tp, StringTable.tq, StringTable.tr, StringTable.ts, StringTable.tt, StringTable.tu, _
                                             StringTable.tv, StringTable.tw, StringTable.tx, StringTable.py, StringTable.ty, StringTable.tz, _
                                             StringTable.ua, StringTable.ub, StringTable.uc, StringTable.ud, StringTable.ue, StringTable.uf, _
                                             StringTable.ug, StringTable.uh, StringTable.ui, StringTable.uj, StringTable.uk, StringTable.ul, _
                                             StringTable.um, StringTable.un, StringTable.uo, StringTable.up, StringTable.uq, StringTable.ur, _
                                             StringTable.us, StringTable.ut, StringTable.uu, StringTable.uv, StringTable.uw, StringTable.ux, _
                                             StringTable.uy, StringTable.uz, StringTable.va, StringTable.vb, StringTable.vc, StringTable.vd, _
                                             StringTable.ve, StringTable.vf, StringTable.vg, StringTable.vh, StringTable.vi, StringTable.vj, _
                                             StringTable.vk, StringTable.vl, StringTable.vm, StringTable.vn, StringTable.vo, StringTable.vp, _
                                             StringTable.vq, StringTable.vr, StringTable.vs, StringTable.vt, StringTable.vu, StringTable.vv, _
                                             StringTable.vw, StringTable.vx, StringTable.vy, StringTable.vz, StringTable.wa, StringTable.wb, _
                                             StringTable.wc, StringTable.wd, StringTable.we, StringTable.wf, StringTable.wg, StringTable.wh, _
                                             StringTable.wi, StringTable.wj, StringTable.wk, StringTable.wl, StringTable.wm, StringTable.wn, _
                                             StringTable.wo, StringTable.wp, StringTable.wq, StringTable.wr, StringTable.ws, StringTable.wt, _
                                             StringTable.wu, StringTable.wv, StringTable.ww, StringTable.wx, StringTable.wy, StringTable.wz, _
                                             StringTable.xa, StringTable.xb, StringTable.xc, StringTable.xd, StringTable.xe, StringTable.xf})

                ' VB array bounds are upper indices, not lengths, so Count - 1 gives exactly Count
                ' slots; with an empty list this would be Dim (-1), a zero-length array, and the
                ' loop below would not run.
                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                ' The loop walks the same 0 to Count - 1 range used to size the array, so every
                ' slot is filled and none is left as Nothing.
                For i = 0 To Types.Count - 1

                    ' ArrayList holds Object, so ToString turns each entry back into the item
                    ' text; if a StringTable field were Nothing this call would throw, land in the
                    ' Catch below and make the whole method return Nothing.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 10)

                Next i

                ' An array is returned rather than the ArrayList because ListViewItem() is the
                ' shape ListView.Items.AddRange accepts in one call.
                Return myListViewItems

            Catch ex As Exception

                ' The first WriteToLog argument is the same in every method of this class, while
                ' the second and third differ per method, which lets a log entry be traced to the
                ' method that failed; ex.Message is passed without the stack trace.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.xi, StringTable.xj, ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the TIFF row set from the same names as GetPngPropertyItems, tagging each item
        ''' with image index 9 and logging with its own pair of StringTable entries on failure.
        ''' </summary>
        Public Function GetTifPropertyList() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' This list is a separate copy of the PNG list, so a name added or removed in one
                ' method does not reach the other; both must be edited if the two views are meant
                ' to stay identical.
                Types.AddRange(New String() {StringTable.lv, StringTable.qb, StringTable.qc, StringTable.qd, StringTable.qe, StringTable.qf, _
                                             StringTable.qg, StringTable.qh, StringTable.mt, StringTable.qi, StringTable.qj, StringTable.qk, _
                                             StringTable.ql, StringTable.qm, StringTable.qn, StringTable.qo, StringTable.qp, StringTable.afg, _
                                             StringTable.qq, StringTable.qr, StringTable.qs, StringTable.qt, StringTable.qu, StringTable.qv, _
                                             StringTable.qw, StringTable.qx, StringTable.qy, StringTable.qz, StringTable.ra, StringTable.rb, _
                                             StringTable.rc, StringTable.rd, StringTable.re, StringTable.rf, StringTable.rg, StringTable.rh, _
                                             StringTable.ri, StringTable.rj, StringTable.rk, StringTable.rl, StringTable.rm, StringTable.rn, _
                                             StringTable.pw, StringTable.ro, StringTable.rp, StringTable.rq, StringTable.rr, StringTable.rs, _
                                             StringTable.rt, StringTable.ru, StringTable.rv, StringTable.rw, StringTable.rx, StringTable.ry, _
                                             StringTable.rz, StringTable.sa, StringTable.sb, StringTable.sc, StringTable.sd, StringTable.se, _
                                             StringTable.sf, StringTable.sg, StringTable.sh, StringTable.si, StringTable.sj, StringTable.sk, _
                                             StringTable.sl, StringTable.sm, StringTable.sn, StringTable.so, StringTable.sp, StringTable.sq, _
                                             StringTable.sr, StringTable.ss, StringTable.st, StringTable.su, StringTable.sv, StringTable.sw, _
                                             StringTable.sx, StringTable.sy, StringTable.sz, StringTable.ta, StringTable.tb, StringTable.tc, _
                                             StringTable.td, StringTable.te, StringTable.tf, StringTable.tg, StringTable.th, StringTable.ti, _
                                             StringTable.tj, StringTable.tk, StringTable.tl, StringTable.tm, StringTable.tn, StringTable.[to], _
                                             StringTable.tp, StringTable.tq, StringTable.tr, StringTable.ts, StringTable.tt, StringTable.tu, _
                                             StringTable.tv, StringTable.tw, StringTable.tx, StringTable.py, StringTable.ty, StringTable.tz, _
                                             StringTable.ua, StringTable.ub, StringTable.uc, StringTable.ud, StringTable.ue, StringTable.uf, _
                                             StringTable.ug, StringTable.uh, StringTable.ui, StringTable.uj, StringTable.uk, StringTable.ul, _
                                             StringTable.um, StringTable.un, StringTable.uo, StringTable.up, StringTable.uq, StringTable.ur, _
                                             StringTable.us, StringTable.ut, StringTable.uu, StringTable.uv, StringTable.uw, StringTable.ux, _
                                             StringTable.uy, StringTable.uz, StringTable.va, StringTable.vb, StringTable.vc, StringTable.vd, _
                                             StringTable.ve, StringTable.vf, StringTable.vg, StringTable.vh, StringTable.vi, StringTable.vj, _
                                             StringTable.vk, StringTable.vl, StringTable.vm, StringTable.vn, StringTable.vo, StringTable.vp, _
                                             StringTable.vq, StringTable.vr, StringTable.vs, StringTable.vt, StringTable.vu, StringTable.vv, _
                                             StringTable.vw, StringTable.vx, StringTable.vy, StringTable.vz, StringTable.wa, StringTable.wb, _
                                             StringTable.wc, StringTable.wd, StringTable.we, StringTable.wf, StringTable.wg, StringTable.wh, _
                                             StringTable.wi, StringTable.wj, StringTable.wk, StringTable.wl, StringTable.wm, StringTable.wn, _
                                             StringTable.wo, StringTable.wp, StringTable.wq, StringTable.wr, StringTable.ws, StringTable.wt, _
                                             StringTable.wu, StringTable.wv, StringTable.ww, StringTable.wx, StringTable.wy, StringTable.wz, _
                                             StringTable.xa, StringTable.xb, StringTable.xc, StringTable.xd, StringTable.xe, StringTable.xf})

                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    ' Image index 9 is a position in whatever ImageList the receiving ListView
                    ' uses; the number alone decides the icon, so renumbering that ImageList
                    ' changes the icon shown for every TIFF row.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 9)

                Next i

                Return myListViewItems

            Catch ex As Exception

                ' Uses its own pair of StringTable entries for the log record; after logging, the
                ' function ends with no Return, so VB yields the default Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.xg, StringTable.xh, ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the short GIF row set with image index 11; its entries pw and py also appear in
        ''' the PNG and TIFF lists, the rest only here.
        ''' </summary>
        Public Function GetGifPropertyList() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' Worked example: eight entries go in, Types.Count is 8, so the array below is
                ' declared with upper bound 7 and the loop fills indices 0 to 7, each item
                ' carrying image index 11.
                Types.AddRange(New String() {StringTable.mw, StringTable.mx, StringTable.my, StringTable.mz, _
                                             StringTable.pw, StringTable.px, StringTable.na, StringTable.py})

                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    ' Every GIF row gets the same image index, so the icon column does not vary
                    ' between properties of one file kind.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 11)

                Next i

                Return myListViewItems

            Catch ex As Exception

                ' Same failure path as the other methods: log, then return Nothing to the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.pz, StringTable.qa, ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the EML row set, 43 entries with image index 16; many of its entries are shared
        ''' with GetMsgPropertyItems, but pn, ng, nl, nn, no, po, nu, ny, nz, pp, pq, pr, ps and pt
        ''' appear only here.
        ''' </summary>
        Public Function GetEmlPropertyItems() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' The list opens with lu, lw, mp, lx, lv, the same opening five entries used by
                ' GetMsgPropertyItems, so the two views begin with matching rows.
                Types.AddRange(New String() {StringTable.lu, StringTable.lw, StringTable.mp, StringTable.lx, StringTable.lv, _
                                             StringTable.nd, StringTable.pn, StringTable.nf, StringTable.ng, _
                                             StringTable.nh, StringTable.ni, StringTable.nj, StringTable.nk, StringTable.nl, _
                                             StringTable.nm, StringTable.nn, StringTable.no, StringTable.po, StringTable.np, StringTable.nq, _
                                             StringTable.nr, StringTable.ns, StringTable.nt, StringTable.nu, StringTable.nw, StringTable.nx, _
                                             StringTable.lz, StringTable.ny, StringTable.nz, StringTable.pp, StringTable.oa, _
                                             StringTable.ob, StringTable.oc, StringTable.od, StringTable.oe, StringTable.pq, _
                                             StringTable.pr, StringTable.ps, StringTable.pt, StringTable.[of], StringTable.og, StringTable.oh, _
                                             StringTable.oi})

                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    ' Image index 16 is fixed for all 43 rows; the count follows from the list
                    ' above, so the array and loop need no change when entries are added.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 16)

                Next i

                Return myListViewItems

            Catch ex As Exception

                ' On failure the EML view gets Nothing rather than a partial array, because the
                ' array is only returned after the loop finishes.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.pu, StringTable.pv, ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the MP3 row set: seven entries, so the array has upper bound 6 and each item
        ''' carries image index 19.
        ''' </summary>
        Public Function GetMp3PropertyItems() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' lv, lx and lu are shared with the mail and presentation lists, while pi, pj, pk
                ' and aff occur only in this list.
                Types.AddRange(New String() {StringTable.lv, StringTable.lx, StringTable.lu, StringTable.pi, StringTable.pj, StringTable.pk, StringTable.aff})
                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 19)

                Next i

                Return myListViewItems

            Catch ex As Exception

                ' Logs with this method's own pair of StringTable entries and then returns
                ' Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.pl, StringTable.pm, ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the PPS row set of 15 entries with image index 6; GetppsXPropertyItems builds the
        ''' identical list with a different image index.
        ''' </summary>
        Public Function GetPPSPropertyItems() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' The order here, which starts with lu, lv, mo, is the row order shown; keep it
                ' aligned with the PPSX list if both are meant to look the same.
                Types.AddRange(New String() {StringTable.lu, StringTable.lv, StringTable.mo, StringTable.lw, StringTable.mp, _
                                             StringTable.lx, StringTable.ov, StringTable.ow, StringTable.ox, StringTable.oy, _
                                             StringTable.oz, StringTable.pa, StringTable.pb, StringTable.pc, StringTable.pd})
                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    ' Image index 6 is the only thing, apart from the log arguments, that sets
                    ' these rows apart from the PPSX rows.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 6)

                Next i

                Return myListViewItems

            Catch ex As Exception
                ' Failure leaves the caller with Nothing, which it has to handle before adding
                ' rows to a ListView.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.pg, StringTable.ph, ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the PPSX row set: the same 15 entries as GetPPSPropertyItems in the same order,
        ''' with image index 26 and its own log entries.
        ''' </summary>
        Public Function GetppsXPropertyItems() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' A separate copy of the PPS list, so changes to one are not reflected in the
                ' other.
                Types.AddRange(New String() {StringTable.lu, StringTable.lv, StringTable.mo, StringTable.lw, StringTable.mp, _
                                             StringTable.lx, StringTable.ov, StringTable.ow, StringTable.ox, StringTable.oy, _
                                             StringTable.oz, StringTable.pa, StringTable.pb, StringTable.pc, StringTable.pd})
                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    ' Image index 26 is the largest index used in this class, so the ImageList
                    ' behind the view needs at least 27 images for this icon to resolve.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 26)

                Next i

                Return myListViewItems

            Catch ex As Exception
                ' Logs with pe and pf, a pair used by no other method here, then ends without a
                ' return value.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.pe, StringTable.pf, ex.Message)

            End Try
        End Function


        ''' <summary>
        ''' Builds the MSG row set of 37 entries with image index 20; it shares its opening five
        ''' entries and many later ones with the EML list but adds ne, nv, oo, op, oq, os, oj and
        ''' ok.
        ''' </summary>
        Public Function GetMsgPropertyItems() As ListViewItem()
            Try
                Dim Types As ArrayList = New ArrayList
                ' Entries that the EML list includes, such as ng, nl, nn, no and nu, are left out
                ' here, so the two mail views differ by design of these lists rather than by any
                ' filtering in code.
                Types.AddRange(New String() {StringTable.lu, StringTable.lw, StringTable.mp, StringTable.lx, StringTable.lv, _
                                             StringTable.nd, StringTable.ne, StringTable.nf, StringTable.nh, StringTable.ni, StringTable.nj, _
                                             StringTable.nk, StringTable.nm, StringTable.np, StringTable.nq, StringTable.nr, _
                                             StringTable.ns, StringTable.nt, StringTable.nv, _
                                             StringTable.nw, StringTable.nx, StringTable.lz, StringTable.oo, StringTable.op, StringTable.oq, _
                                             StringTable.os, StringTable.oa, StringTable.ob, StringTable.oc, StringTable.od, StringTable.oe, _
                                             StringTable.[of], StringTable.og, StringTable.oh, StringTable.oi, StringTable.oj, StringTable.ok})

                Dim myListViewItems(Types.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To Types.Count - 1

                    ' Each MSG row is tagged with image index 20; like the other methods, the item
                    ' carries only its text and icon, with no subitems for values.
                    myListViewItems(i) = New ListViewItem(Types(i).ToString, 20)

                Next i

                Return myListViewItems

            Catch ex As Exception

                ' Logs with ot and ou, then the function falls through, and VB returns Nothing for
                ' the array.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji, StringTable.ot, StringTable.ou, ex.Message)

            End Try
        End Function

    End Class
End Class
