' Builds the fixed rows of ListViewItems for each supported file kind. Every Get...PropertyItems
' function gathers its own set of StringTable values into an ArrayList and wraps each one in a new
' ListViewItem with an image index specific to that function. It returns the array in the same
' order as the list. The functions share no state and can be called in any order, and each call
' produces a fresh array. If anything inside the build throws, the exception is logged through
' ErrorLog.ActiveErrorLogWriter and the function returns Nothing, so callers must check for
' Nothing before adding the rows to a ListView.
Imports App
Imports Pelvera.Windows.Application.Logging

Partial Public Class MainForm
	Inherits Form

	Partial Private Class PropertyItemProvider
		''' <summary>
		''' Each call creates new ListViewItem objects, so the result can be added to a ListView
		''' even if an earlier result is still attached to another one, since an item can belong to
		''' only one ListView at a time.
		''' </summary>
		Public Function GetOdgPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' The first five entries (lu, lv, mo, lw, lx) open the lists of every function
				' down to GetFennodexPropertyItems. After them come the entries specific to this
				' function, and the rows appear in exactly this order.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.zd(), StringTable.ze(), StringTable.zf(), StringTable.zg(), StringTable.zh(), StringTable.zi(), StringTable.zj(), StringTable.zk()})
				' The bound passed to New ListViewItem(n) {} is the last index, not the length.
				' With 13 strings, list.Count - 1 is 12, which gives slots 0 through 12, one per
				' string. An empty list would give a bound of -1 and a zero-length array.
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					' The ArrayList stores Object, so ToString() turns each entry back into the
					' item text. If a StringTable call returned Nothing, this call would throw
					' NullReferenceException, and the Catch block would handle it. The second
					' argument is the image index every row of this function uses.
					items(i) = New ListViewItem(list(i).ToString(), 39)
				Next i
				Return items
			Catch ex As Exception
				' The log call takes four values: the ji() value shared by every function, two
				' StringTable values chosen by this function, and the exception message. Only the
				' message differs between failures of the same function.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.ya(), StringTable.zl(), ex.Message)
			End Try
			' This line is reached only when the Catch block has run, because the Try block always
			' returns on success.
			Return Nothing
		End Function

		Public Function GetOdtPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This list has the same shape as the Odg list: the five shared leading entries,
				' then eight of its own, for 13 rows in total, all using image index 40.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.yu(), StringTable.yv(), StringTable.yw(), StringTable.yx(), StringTable.yy(), StringTable.yz(), StringTable.za(), StringTable.zb()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 40)
				Next i
				Return items
			Catch ex As Exception
				' The log call uses the same ya() value as the Odg, Ods and Ott functions, so the
				' third value (zc) is what sets apart a failure logged here.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.ya(), StringTable.zc(), ex.Message)
			End Try
			Return Nothing
		End Function
		Public Function GetOdpPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This list is built the same way, with 13 rows using image index 41.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.yl(), StringTable.ym(), StringTable.yn(), StringTable.yo(), StringTable.yp(), StringTable.yq(), StringTable.yr(), StringTable.ys()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 41)
				Next i
				Return items
			Catch ex As Exception
				' Unlike its sibling functions, this log call passes afi() rather than ya() as its
				' second value.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.afi(), StringTable.yt(), ex.Message)
			End Try
			Return Nothing
		End Function

		Public Function GetOdsPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This list has 13 rows: the shared five, then yc through yj, all with image index
				' 42.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.yc(), StringTable.yd(), StringTable.ye(), StringTable.yf(), StringTable.yg(), StringTable.yh(), StringTable.yi(), StringTable.yj()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 42)
				Next i
				Return items
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.ya(), StringTable.yk(), ex.Message)
			End Try
			Return Nothing
		End Function

		Public Function GetOttPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This list has 13 rows: the shared five, then xs through xz, with image index 43.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.xs(), StringTable.xt(), StringTable.xu(), StringTable.xv(), StringTable.xw(), StringTable.xx(), StringTable.xy(), StringTable.xz()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 43)
				Next i
				Return items
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.ya(), StringTable.yb(), ex.Message)
			End Try
			Return Nothing
		End Function
		Public Function GetVsdPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This list has only 11 entries, so the array bound works out to 10. The list is
				' identical, entry for entry, to the one in GetFennodexPropertyItems.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.ow(), StringTable.xo(), StringTable.oz(), StringTable.pd(), StringTable.xp(), StringTable.pa()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 44)
				Next i
				Return items
			Catch ex As Exception
				' The same xq and xr values are logged by GetFennodexPropertyItems, so a log entry
				' alone cannot tell which of the two functions failed.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.xq(), StringTable.xr(), ex.Message)
			End Try
			Return Nothing
		End Function
		Public Function GetFennodexPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This function repeats the GetVsdPropertyItems list and log values exactly. The
				' only difference is image index 45, so a change to one list must be made to both
				' if they are to stay alike.
				list.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.lx(), StringTable.ow(), StringTable.xo(), StringTable.oz(), StringTable.pd(), StringTable.xp(), StringTable.pa()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 45)
				Next i
				Return items
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.xq(), StringTable.xr(), ex.Message)
			End Try
			Return Nothing
		End Function
		Public Function GetWmvPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This list does not start with the shared five. It begins lv, lw, lu in that
				' order and then adds entries such as qi that it shares with the Jpg list, for 9
				' rows.
				list.AddRange(New String() {StringTable.lv(), StringTable.lw(), StringTable.lu(), StringTable.pi(), StringTable.qi(), StringTable.pj(), StringTable.xm(), StringTable.pk(), StringTable.aff()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					items(i) = New ListViewItem(list(i).ToString(), 18)
				Next i
				Return items
			Catch ex As Exception
				' The log values here are xn and afh, which are specific to this function.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.xn(), StringTable.afh(), ex.Message)
			End Try
			Return Nothing
		End Function
		Public Function GetJpgPropertyItems() As ListViewItem()
			Try
				Dim list As New ArrayList()
				' This is the longest list by far. It starts with lv and mixes in values that
				' other functions also use (mt, qi, pw, py, afg) among its own entries. Row order
				' follows this array, so inserting an entry shifts every later row.
				list.AddRange(New String() {StringTable.lv(), StringTable.qb(), StringTable.qc(), StringTable.qd(), StringTable.qe(), StringTable.qf(), StringTable.qg(), StringTable.qh(), StringTable.mt(), StringTable.qi(), StringTable.qj(), StringTable.qk(), StringTable.ql(), StringTable.qm(), StringTable.qn(), StringTable.qo(), StringTable.qp(), StringTable.afg(), StringTable.qq(), StringTable.qr(), StringTable.qs(), StringTable.qt(), StringTable.qu(), StringTable.qv(), StringTable.qw(), StringTable.qx(), StringTable.qy(), StringTable.qz(), StringTable.ra(), StringTable.rb(), StringTable.rc(), StringTable.rd(), StringTable.re(), StringTable.rf(), StringTable.rg(), StringTable.rh(), StringTable.ri(), StringTable.rj(), StringTable.rk(), StringTable.rl(), StringTable.rm(), StringTable.rn(), StringTable.pw(), StringTable.ro(), StringTable.rp(), StringTable.rq(), StringTable.rr(), StringTable.rs(), StringTable.rt(), StringTable.ru(), StringTable.rv(), StringTable.rw(), StringTable.rx(), StringTable.ry(), StringTable.rz(), StringTable.sa(), StringTable.sb(), StringTable.sc(), StringTable.sd(), StringTable.se(), StringTable.sf(), StringTable.sg(), StringTable.sh(), StringTable.si(), StringTable.sj(), StringTable.sk(), StringTable.sl(), StringTable.sm(), StringTable.sn(), StringTable.so(), StringTable.sp(), StringTable.sq(), StringTable.sr(), StringTable.ss(), StringTable.st(), StringTable.su(), StringTable.sv(), StringTable.sw(), StringTable.sx(), StringTable.sy(), StringTable.sz(), StringTable.ta(), StringTable.tb(), StringTable.tc(), StringTable.td(), StringTable.te(), StringTable.tf(), StringTable.tg(), StringTable.th(), StringTable.ti(), StringTable.tj(), StringTable.tk(), StringTable.tl(), StringTable.tm(), StringTable.tn(), StringTable.[to](), StringTable.tp(), StringTable.tq(), StringTable.tr(), StringTable.ts(), StringTable.tt(), StringTable.tu(), StringTable.tv(), StringTable.tw(), StringTable.tx(), StringTable.py(), StringTable.ty(), StringTable.tz(), StringTable.ua(), StringTable.ub(), StringTable.uc(), StringTable.ud(), StringTable.ue(), StringTable.uf(), StringTable.ug(), StringTable.uh(), StringTable.ui(), StringTable.uj(), StringTable.uk(), StringTable.ul(), StringTable.um(), StringTable.un(), StringTable.uo(), StringTable.up(), StringTable.uq(), StringTable.ur(), StringTable.us(), StringTable.ut(), StringTable.uu(), StringTable.uv(), StringTable.uw(), StringTable.ux(), StringTable.uy(), StringTable.uz(), StringTable.va(), StringTable.vb(), StringTable.vc(), StringTable.vd(), StringTable.ve(), StringTable.vf(), StringTable.vg(), StringTable.vh(), StringTable.vi(), StringTable.vj(), StringTable.vk(), StringTable.vl(), StringTable.vm(), StringTable.vn(), StringTable.vo(), StringTable.vp(), StringTable.vq(), StringTable.vr(), StringTable.vs(), StringTable.vt(), StringTable.vu(), StringTable.vv(), StringTable.vw(), StringTable.vx(), StringTable.vy(), StringTable.vz(), StringTable.wa(), StringTable.wb(), StringTable.wc(), StringTable.wd(), StringTable.we(), StringTable.wf(), StringTable.wg(), StringTable.wh(), StringTable.wi(), StringTable.wj(), StringTable.wk(), StringTable.wl(), StringTable.wm(), StringTable.wn(), StringTable.wo(), StringTable.wp(), StringTable.wq(), StringTable.wr(), StringTable.ws(), StringTable.wt(), StringTable.wu(), StringTable.wv(), StringTable.ww(), StringTable.wx(), StringTable.wy(), StringTable.wz(), StringTable.xa(), StringTable.xb(), StringTable.xc(), StringTable.xd(), StringTable.xe(), StringTable.xf()})
				Dim items() As ListViewItem = New ListViewItem(list.Count - 1) {}
				For i As Integer = 0 To list.Count - 1
					' All rows share image index 8. The loop does not depend on the list length,
					' so it handles this long list the same way as the short ones.
					items(i) = New ListViewItem(list(i).ToString(), 8)
				Next i
				Return items
			Catch ex As Exception
				' Failures here log xk and xl, which no other function in this class uses.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.xk(), StringTable.xl(), ex.Message)
			End Try
			' This line is reached only after a logged exception, and callers receive Nothing
			' instead of a partial array.
			Return Nothing
		End Function
	End Class
End Class
